' Stand-in for the factory MES server (its HTTP API and firmware files), for 004_Mes's FormMes and
' FormDownload. It answers from its data folder: users.txt (UID,password,ENG or OP), orders.txt
' (WO,DID,firmware file name,quantity[,MD5 the MES holds; empty: that of the file]), OKContent.zpl
' and NGContent.zpl (label templates with <KEY> placeholders) and files\ (the firmware files).
'   MesServer <port> [data folder]     listens on http://127.0.0.1:<port>/
Imports System.Net
Imports System.Security.Cryptography

Public Module MesServer

    Private mData As String
    Private mFilesUrl As String
    Private mLots As New Dictionary(Of String, String)
    Private mLotNo As Integer

    Sub Main(ByVal args() As String)
        Dim data As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        If args.Length > 1 Then data = args(1)
        Start(CInt(args(0)), data)
        Console.WriteLine("MES stand-in on http://127.0.0.1:" & args(0) & "/api.ashx? with data " & data)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on 127.0.0.1:port in the background.</summary>
    Public Function Start(ByVal port As Integer, ByVal data As String) As HttpListener
        mData = data
        mFilesUrl = "http://127.0.0.1:" & port & "/files"
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim loopThread As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
        loopThread.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener)
        Do While listener.IsListening
            Try
                Dim ctx As HttpListenerContext = listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Reply(ctx))
            Catch ex As HttpListenerException
                Exit Do
            End Try
        Loop
    End Sub

    Private Sub Reply(ByVal ctx As HttpListenerContext)
        Dim body() As Byte
        Dim path As String = ctx.Request.Url.AbsolutePath
        If path.StartsWith("/files/") Then
            Dim fn As String = IO.Path.Combine(mData, "files", IO.Path.GetFileName(path))
            If IO.File.Exists(fn) Then
                body = IO.File.ReadAllBytes(fn)
            Else
                ctx.Response.StatusCode = 404
                body = {}
            End If
        Else
            body = Text.Encoding.UTF8.GetBytes(Answer(ctx.Request.QueryString))
        End If
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.Close()
    End Sub

    Private Function Rows(ByVal name As String) As List(Of String())
        Dim list As New List(Of String())
        For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(mData, name))
            If line.Trim <> "" Then list.Add(line.Split(","c))
        Next
        Return list
    End Function

    Private Function Md5Hex(ByVal b() As Byte) As String
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(b)).Replace("-", "")
        End Using
    End Function

    ''' <summary>The user's authority (ENG or OP), or Nothing for an unknown user or a wrong password.</summary>
    Private Function Authority(ByVal q As Specialized.NameValueCollection) As String
        For Each u As String() In Rows("users.txt")
            If u(0) = q("UID") AndAlso String.Equals(Md5Hex(Text.Encoding.UTF8.GetBytes(u(1))), q("PWD"), StringComparison.OrdinalIgnoreCase) Then Return u(2)
        Next
        Return Nothing
    End Function

    Public Function Answer(ByVal q As Specialized.NameValueCollection) As String
        Dim auth As String = Authority(q)
        If auth Is Nothing Then Return "0||工号(UID)或密码(PWD)错误"
        Select Case q("Action")
            Case "BurnChkAuthority"
                Return "1||Authority:" & auth
            Case "BurnRequest"
                For Each o As String() In Rows("orders.txt")
                    If o(0) = q("WO") AndAlso o(1) = q("DID") Then Return "1||" & Order(o)
                Next
                Return "0||找不到工单(WO)" & q("WO") & "的物料号(DID)" & q("DID")
            Case "BurnComplete"
                Return "1||" & Complete(q)
        End Select
        Return "0||未知操作(Action)" & q("Action")
    End Function

    ''' <summary>The order's firmware file (.img, else .bin): its address, byte sum, MD5 and quantity.</summary>
    Private Function Order(ByVal o() As String) As String
        Dim fn As String = IO.Path.Combine(mData, "files", o(2) & ".img")
        If Not IO.File.Exists(fn) Then fn = IO.Path.ChangeExtension(fn, ".bin")
        Dim b() As Byte = IO.File.ReadAllBytes(fn)
        Dim sum As Long = 0
        For Each x As Byte In b
            sum += x
        Next
        Dim md5 As String = Md5Hex(b)
        If o.Length > 4 AndAlso o(4) <> "" Then md5 = o(4)
        Return "FWFile:" & o(2) & ";FWFilePath:" & mFilesUrl & ";CheckSum:" & sum.ToString("X16") & ";MD5:" & md5 & ";Qty:" & o(3) & ";"
    End Function

    ''' <summary>
    ''' New OK and NG lot numbers made from the DID (a reprint gets those issued before), the counts
    ''' and the label templates.
    ''' </summary>
    Private Function Complete(ByVal q As Specialized.NameValueCollection) As String
        Dim key As String = q("DID") & "|" & q("WO")
        If q("Reprint") <> "1" OrElse Not mLots.ContainsKey(key) Then
            mLotNo += 1
            mLots(key) = q("DID") & "-" & mLotNo.ToString("000")
        End If
        Dim ngDid As String = ""
        If Val(q("NgQTY")) > 0 Then ngDid = mLots(key) & "NG"
        Return "OKDID:" & mLots(key) & ";OKQTY:" & q("OkQTY") & ";NGDID:" & ngDid & ";NGQTY:" & q("NgQTY") & ";WO:" & q("WO") &
            ";CheckSum:" & q("CheckSum") & ";FWFile:" & q("FWFile") &
            ";OKContent:" & IO.File.ReadAllText(IO.Path.Combine(mData, "OKContent.zpl")).Trim &
            ";NGContent:" & IO.File.ReadAllText(IO.Path.Combine(mData, "NGContent.zpl")).Trim
    End Function

End Module
