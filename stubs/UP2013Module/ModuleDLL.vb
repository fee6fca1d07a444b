' Stand-in for the host's module (the programmer software's UP2013Module.ModuleDLL): the structures
' that the MES dialog shares with its host, and the host's MES settings kept in UpAutoIni\Mes.ini at
' the root of the program's drive.
Public Module ModuleDLL

    Public Structure gDeviceStructure
        Dim types As String
    End Structure

    Public Structure gOptionStructure
        Dim BasePath As String
    End Structure

    ''' <summary>
    ''' Good and failed counts, one per programmer site.
    ''' </summary>
    Public Structure gStatsStructure
        Dim Ok() As Integer
        Dim Ng() As Integer
    End Structure

    Public Structure gMesStructure
        Dim Authority As Integer
        Dim MesMode As Integer
        Dim OkQty As Integer
        Dim PrintOkQty As Integer
        Dim PrintNgQty As Integer
        Dim RequestPass As Boolean
        Dim PrintPass As Boolean
        Dim Md5Pass As Boolean
        Dim DownloadPass As Boolean
        Dim MustRequest As Boolean
        Dim MustPrint As Boolean
        Dim ProgramByOp As Boolean
        Dim SettingByEng As Boolean
        Dim CacheImage As Boolean
        Dim DontSelectDevice As Boolean
        Dim DontNeedStopProgram As Boolean
        Dim Uid As String
        Dim Pwd As String
        Dim Wo As String
        Dim Did As String
        Dim Url As String
        Dim Station As String
        Dim FwPath As String
        Dim FwFile As String
        Dim Md5 As String
        Dim PrintDid As String
        Dim PrintOKContent As String
        Dim PrintNgContent As String
    End Structure

    Private Function MesIniFile() As String
        Dim dir As String = IO.Path.Combine(IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath), "UpAutoIni")
        IO.Directory.CreateDirectory(dir)
        Return IO.Path.Combine(dir, "Mes.ini")
    End Function

    ''' <summary>
    ''' Each member is read back from its "name=value" line; members with no line stay empty.
    ''' </summary>
    Public Sub ReadMesIni(ByRef mes As gMesStructure)
        Dim fn As String = MesIniFile()
        Dim lines() As String = {}
        If IO.File.Exists(fn) Then lines = IO.File.ReadAllLines(fn)
        Dim boxed As ValueType = New gMesStructure
        For Each f As Reflection.FieldInfo In GetType(gMesStructure).GetFields()
            Dim value As String = ""
            For Each line As String In lines
                If line.StartsWith(f.Name & "=") Then value = line.Substring(f.Name.Length + 1)
            Next
            If f.FieldType Is GetType(String) Then
                f.SetValue(boxed, value)
            ElseIf value <> "" Then
                f.SetValue(boxed, Convert.ChangeType(value, f.FieldType))
            End If
        Next
        mes = CType(boxed, gMesStructure)
    End Sub

    Public Sub SaveMesIni(ByVal mes As gMesStructure)
        Dim lines As New List(Of String)
        For Each f As Reflection.FieldInfo In GetType(gMesStructure).GetFields()
            lines.Add(f.Name & "=" & Convert.ToString(f.GetValue(mes)))
        Next
        IO.File.WriteAllLines(MesIniFile(), lines)
    End Sub

End Module
