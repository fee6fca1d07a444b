''' <summary>
''' Reads FileName through on the caller's thread and reports through ReportFile: "Start" first,
''' then "Right" with the file's MD5 in Info, or "Err" with what went wrong.
''' </summary>
Public Class ClassFile

    Public Event ReportFile(rep As Object)

    ''' <summary>
    ''' Read only between 1 MiB blocks and never reset here, so once it is set every later call also
    ''' ends as cancelled after its first read.
    ''' </summary>
    Public Cancel As Boolean
    Public FileName As String

    Public Function CalcCheckSum() As Boolean
        Dim rep As New modMain.gReportStructure
        rep.ResAll = "Start"
        RaiseEvent ReportFile(rep)
        ' Preset to Err so a missing file, a cancel and an exception all report as errors; only
        ' the success branch changes it.
        rep.ResAll = "Err"
        Try
            If Not IO.File.Exists(FileName) Then
                rep.Info = "找不到文件：" & FileName
            Else
                Using fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read), md5 As New Security.Cryptography.MD5CryptoServiceProvider
                    ' Upper bound 1048575 gives a 1 MiB buffer, so a 2.5 MiB file takes three
                    ' TransformBlock calls of 1, 1 and 0.5 MiB.
                    Dim buf(1048575) As Byte
                    Dim n As Integer = fs.Read(buf, 0, buf.Length)
                    Do While n > 0 And Not Cancel
                        md5.TransformBlock(buf, 0, n, Nothing, 0)
                        n = fs.Read(buf, 0, buf.Length)
                    Loop
                    If Cancel Then
                        rep.Info = "已取消：" & FileName
                    Else
                        ' The empty final block only closes the hash; md5.Hash cannot be read
                        ' before this call.
                        md5.TransformFinalBlock(buf, 0, 0)
                        rep.ResAll = "Right"
                        rep.Info = BitConverter.ToString(md5.Hash).Replace("-", "")
                    End If
                End Using
            End If
        Catch ex As Exception
            rep.Info = ex.Message
        End Try
        RaiseEvent ReportFile(rep)
        Return rep.ResAll = "Right"
    End Function

End Class
