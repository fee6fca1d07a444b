''' <summary>
''' Dialog that connects a device programmer to a remote MES web service. It signs an operator in,
''' asks the server which firmware or image to program for a work order and device ID, and starts
''' the download; later it reports the programmed counts and prints the label templates the server
''' returns as raw printer data. The caller sets Dev, Opt, Sta and Language, shows the form, and
''' reads Ok and Mes after it hides. FormMes_Shown reloads the MES settings and the recent UID/WO
''' lists, and each action that talks to the server first copies the controls into mMes through
''' SetIni; replies arrive as "status||payload" text, and every request and reply is written,
''' password masked, to a daily mass log. Recent lists, print history and count history live in
''' files under the root of the application's drive, and the mBusy flag serializes the handlers and
''' keeps CheckedChanged prompts quiet while the form fills its own controls.
''' </summary>
Public Class FormMes

    ''' <summary>
    ''' Set True only by ButtonOk_Click and Done, and False by ButtonCancel_Click; the caller reads
    ''' it through Ok after the form hides.
    ''' </summary>
    Private mOk As Boolean
    ''' <summary>
    ''' Device description supplied by the caller; only its types field is read, and the value EMMC
    ''' (in any case) is what enables the "don't select device" option.
    ''' </summary>
    Private mDev As UP2013Module.ModuleDLL.gDeviceStructure
    Private mOpt As UP2013Module.ModuleDLL.gOptionStructure
    ''' <summary>
    ''' Statistics supplied by the caller; the Ok and Ng arrays hold per-site counts that are summed
    ''' to get the current good and bad totals for display and printing.
    ''' </summary>
    Private mSta As UP2013Module.ModuleDLL.gStatsStructure
    ''' <summary>
    ''' Lang returns the Chinese text only while this is exactly "Chinese"; any other value selects
    ''' the English text.
    ''' </summary>
    Private mLanguage As String = "Chinese"
    ''' <summary>
    ''' Working copy of the MES settings: loaded from the MES ini in FormMes_Shown, edited by SetIni
    ''' and by server replies, saved on OK or Done, and handed back through Mes.
    ''' </summary>
    Private mMes As UP2013Module.ModuleDLL.gMesStructure
    ''' <summary>
    ''' Starts True so that control events raised while the form fills itself are ignored; action
    ''' handlers also set it for their whole run, so a second click does nothing until the first
    ''' finishes.
    ''' </summary>
    Private mBusy As Boolean = True
    ''' <summary>
    ''' This field and the next four hold the last BurnRequest reply (path with a trailing
    ''' backslash, file name, MD5, checksum and target quantity); they reach mMes only when the user
    ''' accepts the local copy or the download succeeds.
    ''' </summary>
    Private mFwPath As String
    Private mFwFile As String
    Private mMd5 As String
    Private mMesChecksum As String
    Private mQty As Integer
    ''' <summary>
    ''' Copy of the authority code from the last successful CheckMes call: 1, 2 or 0.
    ''' </summary>
    Private mMesAuthority As Integer
    ''' <summary>
    ''' Good and bad counts sent in the next normal BurnComplete request; each print button resets
    ''' them to zero and fills them just before PrintDidLabel.
    ''' </summary>
    Private mPrintOk As Integer = 0
    Private mPrintNg As Integer = 0
    ''' <summary>
    ''' One download dialog instance is kept and reused for every download.
    ''' </summary>
    Private frmDownload As New FormDownload
    Private mAlreadyDownload As Boolean = False
    Private mTestMesSdk As Boolean = False
    Private frmMsg As New FormMsgBox
    ''' <summary>
    ''' Most recently used UIDs and work orders, 20 entries each, newest at index 0; empty slots are
    ''' left out of the combo boxes.
    ''' </summary>
    Private mUID(19), mWo(19) As String
    Private mRepringDid As String = ""
    ''' <summary>
    ''' Lines of MesPrints.ini, each "timestamp||query fragment", loaded when a reprint must look up
    ''' an earlier print.
    ''' </summary>
    Private mReprintLog() As String
    ''' <summary>
    ''' Query fragment starting with "&amp;DID=" that describes one earlier print. It is set after a
    ''' normal print, found in the print history or built from the scan fields for a reprint, and
    ''' cleared when the DID or WO text changes.
    ''' </summary>
    Private mReprintUrl As String = ""
    ''' <summary>
    ''' 0 for a normal print and 1 for a reprint; it decides how GetPrintInfo builds its URL and how
    ''' PrintDidLabel logs.
    ''' </summary>
    Private mReprint As Integer = 0
    ''' <summary>
    ''' DIDs taken from the OKDID and NGDID keys of the last BurnComplete reply; a label of each
    ''' kind is shown and printed only when both its DID and its template are non-empty.
    ''' </summary>
    Private mMesPrintOkDid As String
    Private mMesPrintNgDid As String
    Dim mLogDate As String, mLog() As String

    Public ReadOnly Property Ok() As Boolean
        Get
            Return mOk
        End Get
    End Property

    Public WriteOnly Property Dev() As UP2013Module.ModuleDLL.gDeviceStructure
        Set(ByVal Value As UP2013Module.ModuleDLL.gDeviceStructure)
            mDev = Value
        End Set
    End Property

    Public Property Opt() As UP2013Module.ModuleDLL.gOptionStructure
        Get
            Return mOpt
        End Get
        Set(ByVal Value As UP2013Module.ModuleDLL.gOptionStructure)
            mOpt = Value
        End Set
    End Property

    Public WriteOnly Property Sta() As UP2013Module.ModuleDLL.gStatsStructure
        Set(ByVal Value As UP2013Module.ModuleDLL.gStatsStructure)
            mSta = Value
        End Set
    End Property

    Public WriteOnly Property Language() As String
        Set(ByVal Value As String)
            mLanguage = Value
        End Set
    End Property

    Friend Function Lang(ByVal chi As String, ByVal eng As String) As String
        If mLanguage = "Chinese" Then
            Return chi
        Else
            Return eng
        End If
    End Function

    Public Property Mes() As UP2013Module.ModuleDLL.gMesStructure
        Get
            Return mMes
        End Get
        Set(ByVal Value As UP2013Module.ModuleDLL.gMesStructure)
            mMes = Value
        End Set
    End Property

    ''' <summary>
    ''' Combo box last recorded by myComboxBox_SelectionChanged; the delete menu item acts on its
    ''' selected item.
    ''' </summary>
    Private myCb As ComboBox

    Private Sub FormMes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mBusy = True
        ' The handler is attached in code rather than with Handles, so myCb is recorded whenever
        ' the UID combo box changes its value.
        AddHandler Me.ComboBoxUid.SelectedValueChanged, AddressOf Me.myComboxBox_SelectionChanged
    End Sub

    Private Sub FormMes_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' ReadMesIni loads the saved settings. Authority, MesMode and the request and print flags
        ' are then reset, so they start from zero each time the form is shown.
        UP2013Module.ModuleDLL.ReadMesIni(mMes)
        mMes.Authority = 0
        mMes.MesMode = 0
        mMes.RequestPass = False
        mMes.PrintPass = False

        Dim fn() As String
        ' A file-mode download stores FwFile as name & "//" & extension; splitting strips that
        ' suffix, so "fw01//.bin" becomes "fw01". A name without the suffix splits into one part
        ' and is kept as it is.
        fn = Split(mMes.FwFile, "//")
        If fn.Length = 2 Then
            mMes.FwFile = fn(0)
        End If

        ' The recent lists must be read before DisplayIni runs, because DisplayIni fills the combo
        ' boxes from them.
        ReadMesRecIni()
        DisplayIni()

        ' Fixed values are typed into the fields only when mTestMesSdk is True; each field is
        ' assigned several times, and the last value is the one that remains.
        If mTestMesSdk Then
            ComboBoxWo.Text = "DFLW"
            txtDid.Text = "99999191214000848"
            ComboBoxWo.Text = "L9FO"
            txtDid.Text = "W0001HQ200514004669"
            ComboBoxWo.Text = "LG61"
            txtDid.Text = "W0001HQ200514004757"
            ComboBoxUid.Text = "10000001"
            txtPwd.Text = "<password>"
        End If

        ' SetFileType runs here without toggling Enabled. Clearing mBusy only after this call and
        ' after DisplayIni keeps the CheckedChanged handlers from showing their prompts for values
        ' set by code.
        SetFileType(False)
        mBusy = False
    End Sub

    ''' <summary>
    ''' Copies the controls back into mMes. FwPath, FwFile, Md5, OkQty, MesMode and the pass flags
    ''' are not touched, so callers can set them before calling Done, which runs SetIni again. An
    ''' exception is reported in a message box and swallowed, leaving mMes partly updated.
    ''' </summary>
    Private Sub SetIni()
        Try
            Dim pwdStr As String
            pwdStr = txtPwd.Text
            ' DisplayIni shows the saved hash; only a typed password is hashed.
            If pwdStr <> mMes.Pwd Then CalcMd5(pwdStr, mMes.Pwd)
            mMes.Uid = ComboBoxUid.Text
            mMes.Wo = ComboBoxWo.Text
            mMes.Did = txtDid.Text
            mMes.Url = cbxUrl.Text
            mMes.Station = ComboBoxStation.Text
            mMes.MustRequest = CheckBoxMustRequest.Checked
            mMes.MustPrint = CheckBoxMustPrint.Checked
            mMes.ProgramByOp = CheckBoxProgramByOp.Checked
            mMes.SettingByEng = CheckBoxSettingByEng.Checked
            mMes.CacheImage = CheckBoxCacheImage.Checked
            ' The "don't select device" choice is kept only for EMMC devices; for any other type
            ' it is forced off, whatever the check box shows.
            If UCase(mDev.types) = "EMMC" Then
                mMes.DontSelectDevice = CheckBoxDontSelectDevice.Checked
            Else
                mMes.DontSelectDevice = False
            End If
            mMes.DontNeedStopProgram = CheckBoxDontNeedStopProgram.Checked
        Catch ex As Exception
            MsgBox("SetIni Error!" & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes mMes and the recent lists into the controls, supplies defaults for an empty URL or
    ''' station, and enables the engineer-only options only when Authority is 1.
    ''' </summary>
    Private Sub DisplayIni()
        Try
            Dim i As Integer
            ComboBoxUid.Items.Clear()
            ComboBoxWo.Items.Clear()
            For i = 0 To 19
                If mUID(i) <> "" Then ComboBoxUid.Items.Add(mUID(i))
            Next i
            For i = 0 To 19
                If mWo(i) <> "" Then ComboBoxWo.Items.Add(mWo(i))
            Next i

            txtPwd.Text = mMes.Pwd
            ComboBoxUid.Text = mMes.Uid
            ComboBoxWo.Text = mMes.Wo
            ' An empty URL falls back to the first preset server address.
            If mMes.Url = "" Then mMes.Url = "http://203.0.113.61/API5/api.ashx?"
            Dim url(2) As String
            url(0) = "http://203.0.113.61/API5/api.ashx?"
            url(1) = "http://203.0.113.15/smtapi5/api.ashx?"
            url(2) = "http://203.0.113.92/smtapi5/api.ashx?"
            ' When no preset matches, the For loop leaves i at url.Length (3). The custom URL is
            ' then appended as a fourth entry and the drop-down list is rebuilt, so the saved
            ' address stays selectable. When a preset matches, the list is left as it was.
            For i = 0 To url.Length - 1
                If mMes.Url = url(i) Then
                    Exit For
                End If
            Next
            If i = url.Length Then
                ReDim Preserve url(i)
                url(i) = mMes.Url
                cbxUrl.Items.Clear()
                cbxUrl.Items.AddRange(url)
            End If
            cbxUrl.Text = mMes.Url
            ' An empty station name falls back to "Burn001".
            If mMes.Station = "" Then mMes.Station = "Burn001"
            ComboBoxStation.Text = mMes.Station
            txtFwPath.Text = mMes.FwPath
            txtFwFile.Text = mMes.FwFile
            txtMd5.Text = mMes.Md5
            txtQty.Text = mMes.OkQty.ToString
            ' The OK box shows the sum of all per-site good counts, so sites with 40 and 55 give
            ' 95; a missing Ok array gives 0.
            Dim OkQty As Integer = 0
            If Not mSta.Ok Is Nothing Then
                For i = 0 To mSta.Ok.Length - 1
                    OkQty += mSta.Ok(i)
                Next
            End If
            txtOkQty.Text = OkQty.ToString
            CheckBoxMustRequest.Checked = mMes.MustRequest
            CheckBoxMustPrint.Checked = mMes.MustPrint
            CheckBoxProgramByOp.Checked = mMes.ProgramByOp
            CheckBoxSettingByEng.Checked = mMes.SettingByEng
            CheckBoxCacheImage.Checked = Mes.CacheImage
            CheckBoxDontSelectDevice.Checked = Mes.DontSelectDevice
            CheckBoxDontNeedStopProgram.Checked = Mes.DontNeedStopProgram
            ' Authority 1 unlocks the option check boxes and the OK quantity. Any other value
            ' locks them, including the 0 set in FormMes_Shown.
            If mMes.Authority = 1 Then  ' eng
                CheckBoxSettingByEng.Enabled = True
                CheckBoxProgramByOp.Enabled = True
                CheckBoxMustPrint.Enabled = True
                CheckBoxMustRequest.Enabled = True
                CheckBoxCacheImage.Enabled = True
                CheckBoxDontSelectDevice.Enabled = True
                CheckBoxDontNeedStopProgram.Enabled = True
                txtOkQty.Enabled = True
            Else
                CheckBoxSettingByEng.Enabled = False
                CheckBoxProgramByOp.Enabled = False
                CheckBoxMustPrint.Enabled = False
                CheckBoxMustRequest.Enabled = False
                CheckBoxCacheImage.Enabled = False
                CheckBoxDontSelectDevice.Enabled = False
                CheckBoxDontNeedStopProgram.Enabled = False
                txtOkQty.Enabled = False
            End If
            ' For devices other than EMMC the option is hidden, disabled and unchecked, which
            ' matches SetIni forcing it off.
            If UCase(mDev.types) = "EMMC" Then
                CheckBoxDontSelectDevice.Visible = True
            Else
                CheckBoxDontSelectDevice.Enabled = False
                CheckBoxDontSelectDevice.Visible = False
                CheckBoxDontSelectDevice.Checked = False
            End If
        Catch ex As Exception
            MsgBox("DisplayIni Error!" & vbCrLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters. SetIni updates mMes from the controls, UpdateFileName moves the current
    ''' UID and WO to the front of the recent lists, and only then are both ini files written.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        SetIni()
        UpdateFileName()
        SaveMesRecIni()
        UP2013Module.ModuleDLL.SaveMesIni(mMes)

        mOk = True
        ' The form is hidden rather than closed, so its fields keep their values for the next
        ' showing.
        TopMost = False
        Hide()
    End Sub

    ''' <summary>
    ''' Changes that other handlers already wrote into mMes are not undone; only mOk tells the
    ''' caller that the dialog was cancelled.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        mOk = False
        TopMost = False
        Hide()
    End Sub

    ''' <summary>
    ''' Sends a BurnRequest for the current DID, WO, station and credentials, then reads FWFile,
    ''' FWFilePath, CheckSum, MD5 and Qty from the payload, each taken from after "Key:" up to the
    ''' next ";". For example, "FWFile:a.img;FWFilePath:D:\fw;CheckSum:1A;MD5:9F;Qty:100;" gives
    ''' mFwFile "a.img", mFwPath "D:\fw\", checksum "1A", MD5 "9F" and quantity 100. Any empty value
    ''' or a zero quantity fails with ERM03.
    ''' </summary>
    Private Function RequestMes() As Boolean

        Dim msgText As String
        msgText = ""
        Dim Resp As String = "", url As String
        ' The password sent is the MD5 hex string that SetIni stored in mMes.Pwd. Checksum and MD5
        ' are sent empty because the reply is what supplies them.
        url = mMes.Url & "type=20&Action=BurnRequest&DID=" & mMes.Did & "&WO=" & mMes.Wo & "&Station=" & mMes.Station & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd & "&Checksum=&MD5=&Reprint=0"
        If GetMesInfo(url, Resp) = False Then
            Return False
        End If

        Dim valStr As String()
        ' FWFile and FWFilePath must each appear exactly once (two parts after splitting); a
        ' second occurrence empties the value and the request fails. "FWFilePath:" does not
        ' contain "FWFile:", so the two keys do not collide.
        valStr = Split(Resp, "FWFile:", 0)
        If valStr.Length = 2 Then
            mFwFile = Split(valStr(1), ";")(0)
        Else
            mFwFile = ""
        End If
        valStr = Split(Resp, "FWFilePath:", 0)
        If valStr.Length = 2 Then
            mFwPath = Split(valStr(1), ";")(0)
            ' The path always ends in a backslash here, so a file name can be appended to it
            ' directly.
            If Strings.Right(mFwPath, 1) <> "\" Then mFwPath += "\"
        Else
            mFwPath = ""
        End If
        valStr = Split(Resp, "CheckSum:", 0)
        If valStr.Length > 1 Then
            mMesChecksum = Split(valStr(1), ";")(0)
        Else
            mMesChecksum = ""
        End If
        valStr = Split(Resp, "MD5:", 0)
        If valStr.Length > 1 Then
            mMd5 = Split(valStr(1), ";")(0)
        Else
            mMd5 = ""
        End If
        valStr = Split(Resp, "Qty:", 0)
        If valStr.Length > 1 Then
            ' CInt throws on a non-numeric Qty. This function has no handler, so the exception
            ' passes to the calling click handler.
            mQty = CInt(Split(valStr(1), ";")(0))
        Else
            mQty = 0
        End If
        If mFwFile = "" Or mFwPath = "" Or mMesChecksum = "" Or mMd5 = "" Or mQty = 0 Then
            msgText = "获取烧录信息错误(ERM03)" & vbCrLf & "MES系统返回信息：" & Resp
            MsgOk(msgText)
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns the text between the first "s:" in z and the next ";", or "" when the key is absent;
    ''' s "WO" with z "DID:7;WO:A1;" gives "A1".
    ''' </summary>
    Function FindKey(ByVal s As String, ByVal z As String) As String
        Dim p() As String
        p = Split(z, s & ":")
        If p.Length > 1 Then
            Return Split(p(1), ";")(0)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Replaces each "&lt;key&gt;" placeholder in c with the value FindKey finds for that key in z;
    ''' placeholders whose key is missing stay unchanged. Mid is 1-based, so Mid(c, i + 1, 1) is the
    ''' character at 0-based i. For "&lt;WO&gt;" at the start, "&gt;" is met at j = 4, which gives
    ''' the key Mid(c, 2, 2) = "WO".
    ''' </summary>
    Private Sub RepContent(ByRef c As String, ByVal z As String)  ' 替换关键字
        Dim i, j As Integer
        Dim s As String, k As String
        Dim e As Integer = c.Length - 1
        Dim b As Integer = 0
        For i = b To e
            If Mid(c, i + 1, 1) = "<" Then
                For j = i To e
                    If Mid(c, j, 1) = ">" Then
                        k = Mid(c, i + 2, j - i - 2)
                        s = FindKey(k, z)
                        If s <> "" Then
                            c = Replace(c, "<" & k & ">", s)
                        End If
                        b = j
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parses "key:value;" items. Each item is trimmed, blank items are skipped, and an item is
    ''' kept only when it splits on ":" into exactly two parts, so "T:1:2" is dropped. "WO:A1;
    ''' OKQTY:5;" gives keys {"WO","OKQTY"} and values {"A1","5"}. Returns False when nothing was
    ''' kept; both arrays then hold a single Nothing entry.
    ''' </summary>
    Private Function FindKeyVale(ByVal Str As String, ByRef key() As String, ByRef val() As String) As Boolean

        ReDim key(0)
        ReDim val(0)
        Dim n As Integer = -1
        Dim i As Integer
        Dim s() As String
        Dim k() As String
        s = Split(Str, ";")
        For i = 0 To s.Length - 1
            s(i) = Trim(s(i))
            If s(i) <> "" Then
                k = Split(s(i), ":")
                If k.Length = 2 Then
                    n += 1
                    ReDim Preserve key(n)
                    ReDim Preserve val(n)
                    key(n) = k(0)
                    val(n) = k(1)
                End If
            End If
        Next

        If n = -1 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same placeholder substitution as RepContent, but against parallel key and value arrays with
    ''' case-insensitive keys. Replace swaps every occurrence of a placeholder, and e is refreshed
    ''' because c changes length. The For bound is fixed when that loop starts, so when replacements
    ''' make c longer, the Do loop scans again from the last placeholder found (b).
    ''' "DID:&lt;OKDID&gt;;QTY:&lt;OKQTY&gt;" with OKDID=X1 and OKQTY=5 becomes "DID:X1;QTY:5".
    ''' </summary>
    Private Sub repContents(ByRef c As String, key() As String, val() As String)
        Dim i, j As Integer
        Dim s As String
        Dim keyStr As String
        Dim d As String = c
        Dim e As Integer = c.Length - 1
        Dim b As Integer = 0
        Do
            For i = b To e
                If Mid(c, i + 1, 1) = "<" Then
                    For j = i To e
                        If Mid(c, j, 1) = ">" Then
                            keyStr = Mid(c, i + 2, j - i - 2)
                            s = GetValByKey(key, val, keyStr)
                            If s <> "" Then
                                c = Replace(c, "<" & keyStr & ">", s)
                                e = c.Length - 1
                            End If
                            b = i
                            Exit For
                        End If
                    Next
                End If
            Next
        Loop Until i >= e
    End Sub

    ''' <summary>
    ''' Case-insensitive lookup that returns the first matching value, or "" when the key is absent,
    ''' so callers cannot tell a missing key from an empty value.
    ''' </summary>
    Private Function GetValByKey(key() As String, val() As String, k As String) As String
        Dim s As String = ""
        For i As Integer = 0 To key.Length - 1
            If UCase(key(i)) = UCase(k) Then
                s = val(i)
                Exit For
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Sends BurnComplete and turns the reply into label content. The payload after "||" starts
    ''' with plain "key:value;" pairs, followed by "OKContent:" with the good-label template and
    ''' ";NGContent:" with the bad-label template. The leading pairs fill the placeholders in each
    ''' template, and OKDID, OKQTY, NGQTY, WO and CheckSum are copied into fields. Returns False
    ''' after a message when "||" is missing (EPR01), the status is not "1" (EPR02), or any
    ''' exception occurs (EPR00).
    ''' </summary>
    Private Function GetPrintInfo() As Boolean
        Dim msgText As String
        Try

            Dim Resp As String, url As String
            url = ""
            ' A normal print reports the current settings with mPrintOk and mPrintNg. A reprint
            ' sends the saved fragment in mReprintUrl, so its counts come from the earlier print,
            ' not from this dialog.
            If mReprint = 0 Then
                url = mMes.Url & "type=20&Action=BurnComplete&DID=" & mMes.Did & "&WO=" & mMes.Wo & "&Station=" & mMes.Station & "&FWFile=" & mMes.FwFile & "&CheckSum=" & mMesChecksum & "&MD5=" & mMes.Md5 & "&OkQTY=" & mPrintOk.ToString & "&NgQTY=" & mPrintNg.ToString & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd & "&Reprint=0"
            Else
                url = mMes.Url & "type=20&Action=BurnComplete" & mReprintUrl & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd & "&Reprint=1"
            End If
            Resp = ""
            ' getJson is called directly instead of through GetMesInfo, so the reply needs at
            ' least two "||" parts rather than exactly two, and errors carry the EPR codes.
            If mTestMesSdk = False Then
                Resp = getJson(url)
            End If

            ' When mTestMesSdk is True, no request is sent: the URL is rebuilt only for the log,
            ' the counts are replaced, and the reply is read from a local file.
            If mTestMesSdk Then
                url = mMes.Url & "type=20&Action=BurnComplete&DID=W0001HQ191126000667&WO=EL1Z&Station=Burn002&FWFile=motherb_release-karnak-NMAIN1_userdebug_14&CheckSum=0000000BBA143447&MD5=4BDFAD0706607A07DA9B6BF19B8B3C45&OkQTY=10&NgQTY=0&UID=10000002&PWD=<password-hash>&Reprint=0"
                mPrintOk = 1350
                mPrintNg = 1
                If mReprint = 0 Then
                    url = mMes.Url & "type=20&Action=BurnComplete&DID=" & mMes.Did & "&WO=" & mMes.Wo & "&Station=" & mMes.Station & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd & "&FwFile=" & mMes.FwFile & "&CheckSum=0000000BBA143447&MD5=7a86f7c0f3f4a18123081668d0fd8579&OkQTY=" & mPrintOk & "&NgQTY=" & mPrintNg & "&Reprint=" & mReprint.ToString
                Else
                    url = mMes.Url & "type=20&Action=BurnComplete" & mReprintUrl & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd & "&Reprint=1"
                End If
                Resp = My.Computer.FileSystem.ReadAllText("D:\TestMes\GetPrintInfo.txt")
            End If
            ' The password hash is replaced with *** before the URL is logged.
            SaveLogMass("RequestMes:" & Replace(url, "&PWD=" & mMes.Pwd, "&PWD=***"))
            SaveLogMass("GetMesInfo:" & Resp)

            'SP1 = 1||OKContent:CheckSum:<CheckSum>; FWFile:<FWFile>; OKDID:<DID>; OKQTY:<OKQTY>; WO:<WO>; ;NGContent:CheckSum:<CheckSum>; FWFile:<FWFile>; NGDID:<DID>; NGQTY:<NGQTY>; WO:<WO>;
            Dim okStr, ngStr As String
            Dim key(0), val(0) As String
            Dim sp As String()
            sp = Split(Resp, "||")
            If sp.Length > 1 Then
                If sp(0) = "1" Then

                    Dim s() As String
                    Dim FirstStr As String = ""
                    ' The text before "OKContent:" holds the key/value pairs; without OKContent,
                    ' the text before "NGContent:" is used instead. okStr stops at ";NGContent:",
                    ' while ngStr takes everything after "NGContent:".
                    s = Split(sp(1), "OKContent:")
                    If s.Length > 1 Then
                        FirstStr = s(0)
                        FindKeyVale(FirstStr, key, val)
                        okStr = Split(s(1), ";NGContent:")(0)
                    Else
                        okStr = ""
                    End If
                    s = Split(sp(1), "NGContent:")
                    If s.Length > 1 Then
                        If FirstStr = "" Then
                            FirstStr = s(0)
                            FindKeyVale(FirstStr, key, val)
                        End If
                        ngStr = s(1)
                    Else
                        ngStr = ""
                    End If
                    ' Each template is filled only when its DID key is present. Both branches read
                    ' CheckSum, so mMesChecksum ends as the reply's CheckSum (empty if absent)
                    ' whenever either label is present.
                    mMesPrintOkDid = GetValByKey(key, val, "OKDID")
                    If mMesPrintOkDid <> "" And okStr <> "" Then
                        mMes.PrintDid = mMesPrintOkDid
                        repContents(okStr, key, val)
                        mMesChecksum = GetValByKey(key, val, "CheckSum")
                    End If
                    mMesPrintNgDid = GetValByKey(key, val, "NGDID")
                    If mMesPrintNgDid <> "" And ngStr <> "" Then
                        repContents(ngStr, key, val)
                        mMesChecksum = GetValByKey(key, val, "CheckSum")
                    End If

                    mMes.PrintOKContent = okStr
                    mMes.PrintNgContent = ngStr
                    mMes.PrintDid = GetValByKey(key, val, "OKDID")
                    ' A missing OKQTY or NGQTY makes CInt("") throw, which the Catch below reports
                    ' as EPR00. WO is also taken from the reply and replaces the work order typed
                    ' into the dialog.
                    mMes.PrintOkQty = CInt(GetValByKey(key, val, "OKQTY"))
                    mMes.PrintNgQty = CInt(GetValByKey(key, val, "NGQTY"))
                    mMes.Wo = GetValByKey(key, val, "WO")
                    Return True
                Else
                    msgText = "获取打印信息错误(EPR02)" & vbCrLf & "MES系统返回信息：" & sp(1) & "(R=" & sp(0) & ")"
                    MsgOk(msgText)
                    Return False
                End If
            Else
                msgText = "获取打印信息错误(EPR01)" & vbCrLf & "MES系统返回信息的格式错误：sp.Len=" & sp.Length.ToString
                MsgOk(msgText)
                Return False
            End If
        Catch ex As Exception
            msgText = "获取打印信息错误(EPR00)" & vbCrLf & "错误原因：无法连接网络，服务器没响应，其它错误等"
            MsgOk(msgText)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hands the requested path, file and MD5 to the download dialog with caching turned on and
    ''' waits for it to close. The result is the dialog's Ok, also kept in mAlreadyDownload.
    ''' </summary>
    Private Function Download() As Boolean
        frmDownload.FwPath = mFwPath
        frmDownload.FwFile = mFwFile
        frmDownload.Md5 = mMd5
        frmDownload.Cache = True
        frmDownload.ShowDialog()
        If frmDownload.Ok Then
            mAlreadyDownload = True
            Return True
        End If
        mAlreadyDownload = False
        Return False
    End Function

    ''' <summary>
    ''' Hashes the password bytes in the system's default ANSI code page and writes the 16-byte
    ''' digest as 32 upper-case hex digits. Single-digit bytes are padded, so 0x0A becomes "0A".
    ''' Always returns True; the byte-array overload further down does the same for arbitrary data.
    ''' </summary>
    Private Function CalcMd5(ByVal pwdStr As String, ByRef md5value As String) As Boolean
        Dim i As Integer
        Dim hexByte As String

        Dim pwdData() As Byte = System.Text.Encoding.Default.GetBytes(pwdStr)
        Dim md5CSP As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim dat() As Byte = md5CSP.ComputeHash(pwdData)

        md5value = ""
        For i = 0 To dat.Length - 1
            hexByte = dat(i).ToString("X")
            If hexByte.Length = 1 Then
                hexByte = "0" & hexByte
            End If
            md5value += hexByte
        Next

        Return True
    End Function

    ''' <summary>
    ''' Request helper shared by BurnRequest and BurnChkAuthority. The reply must split on "||" into
    ''' exactly two parts with status "1", and the part after "||" goes to info. Each failure shows
    ''' its own code (ERM01 for format, ERM02 for status, ERM00 for an exception) and returns False
    ''' with info left empty.
    ''' </summary>
    Private Function GetMesInfo(ByVal url As String, ByRef info As String) As Boolean
        Dim msgText As String
        msgText = ""
        Dim resp As String
        resp = ""
        info = ""
        Try
            resp = getJson(url)
            ' The log lines are written only after getJson returns, so a request that throws
            ' leaves no RequestMes entry in the mass log.
            SaveLogMass("RequestMes:" & Replace(url, "&PWD=" & mMes.Pwd, "&PWD=***"))
            SaveLogMass("GetMesInfo:" & resp)
            Dim sp As String()

            sp = Split(resp, "||")
            If sp.Length <> 2 Then
                msgText = "获取烧录信息错误(ERM01)" & vbCrLf & "MES系统返回信息的格式错误：sp.Len=" & sp.Length.ToString
                MsgOk(msgText)
                Return False
            End If
            If sp(0) <> "1" Then
                msgText = "获取烧录信息错误(ERM02)" & vbCrLf & "MES系统返回信息：" & sp(1) & "(R=" & sp(0) & ")"
                MsgOk(msgText)
                Return False
            End If
            info = sp(1)
            Return True
        Catch ex As Exception
            msgText = "获取烧录信息错误(ERM00)" & vbCrLf & "错误原因：无法连接网络，服务器没响应，其它错误等"
            MsgOk(msgText)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks the server for the authority of the current UID at this station. The whole payload,
    ''' lower-cased, must equal "authority:eng" (Authority 1) or "authority:op" (Authority 2);
    ''' anything else gives 0, clears mMd5 and returns False. The outcome is always shown to the
    ''' user. When GetMesInfo fails, Authority keeps its previous value and only GetMesInfo's own
    ''' message appears.
    ''' </summary>
    Private Function CheckMes() As Boolean
        Dim msgText As String
        msgText = ""
        Dim Resp As String = "", url As String
        url = mMes.Url & "type=20&Action=BurnChkAuthority&Station=" & mMes.Station & "&UID=" & mMes.Uid & "&PWD=" & mMes.Pwd
        If GetMesInfo(url, Resp) = False Then
            Return False
        End If

        Dim IsOK As Boolean = False
        If LCase(Resp) = "authority:eng" Then
            mMes.Authority = 1
            msgText += "    权限为：工程"
            IsOK = True
        ElseIf LCase(Resp) = "authority:op" Then
            mMes.Authority = 2
            msgText += "    权限为：操作员"
            IsOK = True
        Else
            mMes.Authority = 0
            mMd5 = ""
            msgText += "    权限为：未知"
            IsOK = False
        End If
        mMesAuthority = mMes.Authority

        If IsOK Then
            msgText = "权限验证通过，权限信息：" & vbCrLf & msgText
        Else
            msgText = "权限验证错误(ECM03)，权限信息：" & vbCrLf & msgText
        End If
        msgText += "，工号(UID)：" & mMes.Uid
        MsgOk(msgText)

        Return IsOK
    End Function

    ''' <summary>
    ''' Performs a plain HTTP GET and returns the whole response body as text. Exceptions are
    ''' rethrown so that each caller's Catch reports its own error code.
    ''' </summary>
    Private Function getJson(ByVal url As String) As String
        Try

            Dim hRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            Dim hResponse As System.Net.HttpWebResponse = hRequest.GetResponse()
            Dim responseStream As New System.IO.StreamReader(hResponse.GetResponseStream())
            Dim depHtml As String = responseStream.ReadToEnd()
            hResponse.Close()
            Return depHtml
        Catch ex As Exception
            Throw
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Shows a modal message with only the confirm button, after recording the text in the normal
    ''' log. The title carries the language-specific prefix and gcAppVersion.
    ''' </summary>
    Private Function MsgOk(ByVal info As String, Optional ByVal title As String = "") As Boolean
        frmMsg.Title = Lang("MES 警告", "MES Warning") & title & " (" & gcAppVersion & ")"
        frmMsg.Info = info
        frmMsg.CancelVisible = False
        ReportSaveLog(Lang("MES 警告信息：", "MES Warning: ") & info, True, False)
        frmMsg.ShowDialog()
        Return frmMsg.Ok
    End Function

    ''' <summary>
    ''' Two-button message. The log entry is written after the dialog closes, so it records which
    ''' button the user pressed; returns True for confirm.
    ''' </summary>
    Private Function Msg(ByVal info As String) As Boolean
        frmMsg.Title = Lang("MES 警告", "MES Warning") & " (" & gcAppVersion & ")"
        frmMsg.Info = info
        frmMsg.CancelVisible = True
        frmMsg.ShowDialog()
        Dim b As Boolean = frmMsg.Ok
        Dim bText As String = Lang("【取消】", "[Cancel]")
        If b Then bText = Lang("【确定】", "[Ok]")
        ReportSaveLog(Lang("MES 警告信息：", "MES Warning: ") & info & Lang(" (用户选择了", ", User selected") & bText & Lang("操作)", ""), True, False)
        Return b
    End Function

    ''' <summary>
    ''' Puts the question on its own line below the message.
    ''' </summary>
    Private Function Msg(ByVal info As String, ByVal question As String) As Boolean
        Return Msg(info & vbCrLf & question)
    End Function

    ''' <summary>
    ''' Routes a message to the normal log, the mass log, or both.
    ''' </summary>
    Private Sub ReportSaveLog(ByVal info As String, ByVal normal As Boolean, ByVal mass As Boolean)
        If normal Then
            SaveLogNormal(info)
        End If
        If mass Then
            SaveLogMass(info)
        End If
    End Sub

    ''' <summary>
    ''' Appends a timestamped line to a daily file in Up848ProLog at the root of the drive holding
    ''' the application; an application in D:\Tools logs to D:\Up848ProLog\. The date part is
    ''' year-month-day without zero padding, so month 3 appears as "3". The folder is created on
    ''' first use.
    ''' </summary>
    Private Sub SaveLogNormal(ByVal logtext As String)
        Dim logDate As String
        logDate = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"
        If Strings.Right(dir, 1) <> "\" Then dir += "\"
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim filename As String
        filename = dir & "Up848ProLog Normal " & logDate & ".log"
        My.Computer.FileSystem.WriteAllText(filename, Now.ToString & ", " & logtext & vbCrLf, True)
    End Sub

    ''' <summary>
    ''' Same layout as SaveLogNormal, but writes the daily Mass file, which receives every MES
    ''' request and reply.
    ''' </summary>
    Private Sub SaveLogMass(ByVal logtext As String)
        Dim logDate As String
        logDate = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"
        If Strings.Right(dir, 1) <> "\" Then dir += "\"
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim filename As String
        filename = dir & "Up848ProLog Mass " & logDate & ".log"
        My.Computer.FileSystem.WriteAllText(filename, Now.ToString & ", " & logtext & vbCrLf, True)
    End Sub

    ''' <summary>
    ''' Moves the current UID and WO to index 0 of their recent lists. An entry found at index i has
    ''' entries 0 to i-1 shifted down by one, so [A,B,C] with C selected becomes [C,A,B]; an entry
    ''' already at 0 leaves the list unchanged. An entry not found leaves i at 20, so everything
    ''' shifts and the oldest entry (index 19) is dropped. Empty text changes nothing.
    ''' </summary>
    Private Sub UpdateFileName()
        Dim s As String
        Dim i, j As Integer
        s = ComboBoxUid.Text
        If s <> "" Then
            For i = 0 To 19
                If s = mUID(i) Then
                    Exit For
                End If
            Next
            If i < 20 Then
                If i > 0 Then
                    For j = i To 1 Step -1
                        mUID(j) = mUID(j - 1)
                    Next
                    mUID(0) = s
                End If
            Else
                For i = 19 To 1 Step -1
                    mUID(i) = mUID(i - 1)
                Next
                mUID(0) = s
            End If
        End If

        s = ComboBoxWo.Text
        If s <> "" Then
            For i = 0 To 19
                If s = mWo(i) Then
                    Exit For
                End If
            Next
            If i < 20 Then
                If i > 0 Then
                    For j = i To 1 Step -1
                        mWo(j) = mWo(j - 1)
                    Next
                    mWo(0) = s
                End If
            Else
                For i = 19 To 1 Step -1
                    mWo(i) = mWo(i - 1)
                Next
                mWo(0) = s
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes MesRec.ini as 41 lines: the version header, UID0 to UID19 and Wo0 to Wo19, such as
    ''' "UID0=10000001". The 8192-entry buffer is trimmed to the lines used before writing. The
    ''' UpAutoIni folder is not created here; any write error is shown and False is returned.
    ''' </summary>
    Public Function SaveMesRecIni() As Boolean
        Try

            Dim s(8191) As String
            Dim i, n As Integer
            n = 0
            s(n) = "MesRecIni=Ver1.0"
            For i = 0 To 19
                n += 1
                s(n) = "UID" & i & "=" & mUID(i)
            Next
            For i = 0 To 19
                n += 1
                s(n) = "Wo" & i & "=" & mWo(i)
            Next
            ReDim Preserve s(n)

            Dim inifn As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath)
            If Strings.Right(inifn, 1) <> IO.Path.DirectorySeparatorChar Then inifn += "\"
            inifn += "UpAutoIni\MesRec.ini"
            IO.File.WriteAllLines(inifn, s)

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the recent lists from MesRec.ini. A missing file, or a header other than "Ver1.0",
    ''' makes every lookup miss. GetS returns "0" for a missing key and that "0" becomes an empty
    ''' slot, so a stored value of exactly "0" also reads back as empty.
    ''' </summary>
    Public Function ReadMesRecIni() As Boolean
        Try
            Dim inifn As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath)
            If Strings.Right(inifn, 1) <> IO.Path.DirectorySeparatorChar Then inifn += "\"
            inifn += "UpAutoIni\MesRec.ini"

            Dim s(0) As String
            Dim validIni As Boolean = False
            If IO.File.Exists(inifn) Then
                s = IO.File.ReadAllLines(inifn)
            Else
                validIni = True
            End If
            If GetS("MesRecIni", s) <> "Ver1.0" Then validIni = True
            If validIni Then ReDim s(0)

            Dim i As Integer
            For i = 0 To 19
                mUID(i) = GetS("UID" & i, s)
                If mUID(i) = "0" Then mUID(i) = ""
            Next
            For i = 0 To 19
                mWo(i) = GetS("Wo" & i, s)
                If mWo(i) = "0" Then mWo(i) = ""
            Next

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the line "key=value" with an exact, case-sensitive key and returns its value. Lines
    ''' that do not split on "=" into exactly two parts are ignored, so a value containing "=" is
    ''' never found. Returns "0" when nothing matches.
    ''' </summary>
    Private Function GetS(ByVal key As String, ByVal s() As String) As String
        Try
            Dim i As Integer
            For i = 0 To s.Length - 1
                Dim a() As String
                a = Split(s(i), "=")
                If a.Length = 2 Then
                    If key = a(0) Then
                        Return a(1)
                    End If
                End If
            Next
            Return "0"
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return "0"
        End Try

    End Function

    Private Function CheckImageFile() As Boolean
        Dim fn1 As String
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848proWebImage\"
        fn1 = dir & mMes.FwFile & ".img"
        Return True
    End Function
    'Verify disk partition free space is enough
    Private Function CheckDiskFreeSpace(ByVal fnSaveTo As String, ByVal fnFromSize As Long) As Boolean
        ' Takes the first three characters of the target path as the drive, for example "D:\". It
        ' warns when free space is already below 5 GiB (5,368,709,120 bytes) or would fall below
        ' that after caching fnFromSize bytes: 6 GiB free and a 2 GiB file leave 4 GiB, which
        ' gives the second warning. The user may still continue; False means they cancelled or an
        ' error occurred.
        Dim total As Long, used As Long, free As Long
        Dim s As String
        s = ""
        Try
            Dim disk As String = Strings.Left(fnSaveTo, 3)
            GetDiskFreeSpace(disk, total, used, free)
            If free < 5L * 1024 * 1024 * 1024 Then
                s = "检测到磁盘分区 " & disk & "可用空间(" & Format(free / 1024 / 1024, "###,###,##0.00") & " MB)，少于5GB。" & vbCrLf
            ElseIf free - fnFromSize < 5L * 1024 * 1024 * 1024 Then
                s = "检测到磁盘分区 " & disk & "可用空间(" & Format(free / 1024 / 1024, "###,###,##0.00") & " MB)，缓存" & gFileTypeName(gFileTypeNo) & "后少于5GB。" & vbCrLf
            End If
            If s <> "" Then
                s += "如果缓存当前" & gFileTypeName(gFileTypeNo) & "(" & Format(fnFromSize / 1024 / 1024, "###,###,##0.00") & " MB)，将可能对操作系统有影响。" & vbCrLf & vbCrLf
                s += "建议先删除部分文件，确定该磁盘分区空间足够后再缓存" & gFileTypeName(gFileTypeNo) & "。  "
                If Msg(s, "是否继续缓存" & gFileTypeName(gFileTypeNo) & "？按【确定】继续操作，按【取消】终止操作") = False Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MsgOk(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Full request path: check authority, request the work order's file, then reuse the local copy
    ''' or download a new one. The reply values reach mMes only on acceptance or after a successful
    ''' download. A failed download clears FwPath, FwFile, Md5 and OkQty.
    ''' </summary>
    Private Sub ButtonDownload_Click(sender As Object, e As EventArgs) Handles ButtonDownload.Click
        If mBusy Then Exit Sub
        mBusy = True
        SetIni()
        If CheckMes() Then
            If RequestMes() Then

                mMes.RequestPass = True
                ' DisplayIni still shows the previous file fields here, because mFwPath, mFwFile
                ' and mMd5 are not yet in mMes.
                DisplayIni()
                ' When path, name and MD5 all match the saved values, choosing Cancel in the
                ' prompt accepts the existing copy without downloading. The quantity is taken from
                ' the reply, MesMode becomes 3, and the dialog closes through Done.
                If mMd5 = mMes.Md5 And mFwPath = mMes.FwPath And mFwFile = mMes.FwFile Then   'MES文件路径、名称、MD5与当前一致
                    Dim str As String
                    str = "当前" & gFileTypeName(gFileTypeNo) & "的路径、名称和MD5与MES系统定义的匹配，可以选择无需重新下载" & vbCrLf
                    str += "选择重新下载，请按【确定】，从远程下载；" & vbCrLf
                    str += "选择无需下载，请按【取消】，从本地导入；"

                    If Msg(str, "按【确定】继续从远程下载吗？") = False Then
                        mMes.FwPath = mFwPath
                        mMes.FwFile = mFwFile
                        mMes.OkQty = mQty
                        mMes.Md5Pass = True
                        mMes.DownloadPass = True
                        mMes.MesMode = 3
                        Done()
                        mBusy = False
                        Exit Sub
                    End If

                End If
                If Download() Then
                    mMes.Md5 = mMd5
                    mMes.FwPath = mFwPath
                    mMes.FwFile = mFwFile
                    mMes.OkQty = mQty
                    mMes.Md5Pass = True
                    mMes.DownloadPass = True
                    ' In file mode the extension is appended after "//" and MesMode becomes 6, and
                    ' FormMes_Shown strips that suffix again; image mode sets MesMode 4.
                    If ckDonwloadBinFile.Checked Then
                        mMes.MesMode = 6
                        mMes.FwFile = mFwFile & "//" & gFileExtName
                    Else
                        mMes.MesMode = 4
                    End If
                    Done()
                Else
                    mMes.Md5 = ""
                    mMes.FwPath = ""
                    mMes.FwFile = ""
                    mMes.OkQty = 0
                    mMes.DownloadPass = False
                End If
            End If
        End If
        mBusy = False
    End Sub

    ''' <summary>
    ''' Common success exit. It refreshes mMes from the controls, updates and saves the recent lists
    ''' and the MES ini, sets mOk and hides the form. SetIni leaves the file fields, quantity and
    ''' MesMode alone, so values set just before this call survive.
    ''' </summary>
    Private Sub Done()
        SetIni()
        UpdateFileName()
        SaveMesRecIni()
        UP2013Module.ModuleDLL.SaveMesIni(mMes)
        mOk = True
        mBusy = False
        TopMost = False
        Hide()
    End Sub

    ''' <summary>
    ''' Like ButtonDownload_Click, but it first shows the work order details from the reply and
    ''' marks the request as passed with MesMode 2 before offering reuse or download. The dialog
    ''' closes only when a file was accepted or downloaded. A failed request leaves MesMode 2 with
    ''' every pass flag cleared; if CheckMes fails, nothing in mMes changes here.
    ''' </summary>
    Private Sub ButtonCheckDid_Click(sender As Object, e As EventArgs) Handles ButtonCheckDid.Click
        If mBusy Then Exit Sub
        mBusy = True
        SetIni()
        Dim msgText As String = ""
        If CheckMes() Then
            If RequestMes() Then
                MsgOk("验证物料通过，工单信息：" & vbCrLf &
                       "工单号(WO)： " & mMes.Wo & "，料件号(DID)：" & mMes.Did & vbCrLf & gFileTypeName(gFileTypeNo) & "地址：" & mFwPath & vbCrLf &
                       gFileTypeName(gFileTypeNo) & "名称：" & mFwFile & vbCrLf &
                       gFileTypeName(gFileTypeNo) & "MD5：" & mMd5 & vbCrLf &
                       "目标数量(QTY)：" & mQty)
                mMes.MesMode = 2
                mMes.RequestPass = True
                mMes.Md5Pass = True
                mMes.DownloadPass = False
                If mFwPath = mMes.FwPath And mFwFile = mMes.FwFile And mMd5 = mMes.Md5 Then   'MES文件路径、名称、MD5与当前一致
                    msgText = "当前" & gFileTypeName(gFileTypeNo) & "匹配MES系统定义的路径、名称与MD5，可以选择无需重新下载" & vbCrLf
                    msgText += "选择重新下载" & gFileTypeName(gFileTypeNo) & "，请按【确定】，从远程MES 下载；" & vbCrLf
                    msgText += "选择无需下载" & gFileTypeName(gFileTypeNo) & "，请按【取消】，从本地缓存导入；"

                    If Msg(msgText, "按【确定】，从远程MES 下载吗？") = False Then
                        mMes.FwPath = mFwPath
                        mMes.FwFile = mFwFile
                        mMes.Md5 = mMd5
                        mMes.OkQty = mQty
                        mMes.DownloadPass = True
                        mMes.MesMode = 3
                        Done()
                        mBusy = False
                        Exit Sub
                    End If

                End If
                If Download() Then
                    mMes.FwPath = mFwPath
                    mMes.FwFile = mFwFile
                    mMes.Md5 = mMd5
                    mMes.OkQty = mQty
                    mMes.Md5Pass = True
                    mMes.DownloadPass = True

                    If ckDonwloadBinFile.Checked Then
                        mMes.MesMode = 6
                        mMes.FwFile = mFwFile & "//" & gFileExtName
                    Else
                        mMes.MesMode = 4
                    End If
                Else
                    mMes.Md5 = ""
                    mMes.FwPath = ""
                    mMes.FwFile = ""
                    mMes.OkQty = 0
                    mMes.DownloadPass = False
                End If
                ' DisplayIni shows the new or cleared file values before Done decides whether the
                ' dialog closes.
                DisplayIni()
                If mMes.DownloadPass Then Done()
                mBusy = False
                Exit Sub
            Else
                mMes.MesMode = 2
                mMes.RequestPass = False
                mMes.Md5Pass = False
                mMes.DownloadPass = False
            End If
        End If
        mBusy = False
    End Sub

    ''' <summary>
    ''' The recent lists are reordered at once but are written to MesRec.ini only on OK or Done.
    ''' </summary>
    Private Sub ComboBoxWo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxWo.SelectedIndexChanged
        If mBusy Then Exit Sub
        mMes.Wo = ComboBoxWo.Text
        SetIni()
        UpdateFileName()
    End Sub

    Private Sub ComboBoxUID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxUid.SelectedIndexChanged
        If mBusy Then Exit Sub
        mMes.Uid = ComboBoxUid.Text
        SetIni()
        UpdateFileName()
    End Sub

    ''' <summary>
    ''' Checks authority only. On failure CheckMes has already shown its message, so nothing more
    ''' happens. On success MesMode becomes 1, and the option controls are unlocked for Authority 1
    ''' and locked for Authority 2.
    ''' </summary>
    Private Sub ButtonAuth_Click(sender As Object, e As EventArgs) Handles ButtonAuth.Click
        If mBusy Then Exit Sub
        mBusy = True

        SetIni()
        If CheckMes() = False Then
        Else
            Dim msgText As String
            Select Case mMes.Authority
                Case 1
                    msgText = "认证成功" & vbCrLf & "当前UID为：工程师" & vbCrLf & "权限为：修改远程通信选项，修改编程器选项、算法设置和自动机设置"
                    MsgOk(msgText)
                    mMes.MesMode = 1
                    CheckBoxSettingByEng.Enabled = True
                    CheckBoxProgramByOp.Enabled = True
                    CheckBoxMustPrint.Enabled = True
                    CheckBoxMustRequest.Enabled = True
                    CheckBoxCacheImage.Enabled = True
                    CheckBoxDontSelectDevice.Enabled = True
                    CheckBoxDontNeedStopProgram.Enabled = True
                    txtOkQty.Enabled = True
                Case 2
                    msgText = "认证成功" & vbCrLf & "当前UID为：操作员" & vbCrLf & "权限为：启动编程器烧录，启动自动机，不能修改编程器选项、算法设置和自动机设置"
                    MsgOk(msgText)
                    mMes.MesMode = 1
                    CheckBoxSettingByEng.Enabled = False
                    CheckBoxProgramByOp.Enabled = False
                    CheckBoxMustPrint.Enabled = False
                    CheckBoxMustRequest.Enabled = False
                    CheckBoxCacheImage.Enabled = False
                    CheckBoxDontSelectDevice.Enabled = False
                    CheckBoxDontNeedStopProgram.Enabled = False
                    txtOkQty.Enabled = False
                Case 0
                    msgText = "认证完成" & vbCrLf & "当前UID为：未知" & vbCrLf & "请联系管理员"
                    MsgOk(msgText)
                    CheckBoxSettingByEng.Enabled = False
                    CheckBoxProgramByOp.Enabled = False
                    CheckBoxMustPrint.Enabled = False
                    CheckBoxMustRequest.Enabled = False
                    CheckBoxCacheImage.Enabled = False
                    CheckBoxDontSelectDevice.Enabled = False
                    CheckBoxDontNeedStopProgram.Enabled = False
                    txtOkQty.Enabled = False
                    mBusy = False
                    Exit Sub
            End Select
        End If
        mBusy = False
    End Sub

    ''' <summary>
    ''' Reports the programmed counts and prints labels. Counts come from the site statistics or,
    ''' when those sum to zero, from the newest MesStaWork.ini entry for the current DID; with
    ''' neither source the request is refused. A positive number in the OK box overrides the count,
    ''' the result is capped at the target, and any shortfall is reported as bad. Target 100,
    ''' statistics 95 good and 3 bad, box 95: good 95, bad 5. Box 98: good 98, bad 2. Statistics
    ''' 120: good 100, bad 0.
    ''' </summary>
    Private Sub ButtonPrint_Click(sender As Object, e As EventArgs) Handles ButtonPrint.Click
        If mBusy Then Exit Sub
        mBusy = True

        mPrintOk = 0
        mPrintNg = 0

        Dim msgText As String = ""
        Dim okCount As Integer, ngCount As Integer, n As Integer
        For n = 0 To mSta.Ok.Length - 1 Step 1
            okCount += mSta.Ok(n)
            ngCount += mSta.Ng(n)
        Next

        If okCount = 0 Then
            If GetStaWork(mMes.Did, okCount, ngCount) = False Then
                msgText = "准备打印标签： " & vbCrLf
                msgText += "MES目标数量(QTY)：" & mMes.OkQty & vbCrLf
                msgText += "当前良品数量(OKQTY)：" & okCount & vbCrLf
                msgText += "不能发起打印申请！请确认操作流程" & vbCrLf
                MsgOk(msgText)
                mBusy = False
                Exit Sub
            End If
        End If

        '20200216 更新 MES工单目标数量
        If okCount >= mMes.OkQty Then
            okCount = mMes.OkQty
            ngCount = 0
        End If

        Dim iTmp As Integer
        ' An empty or non-numeric box parses as 0 and leaves the count alone. DisplayIni fills the
        ' box with the statistics sum, so it differs only after the user edits it or the CID
        ' statistics button sets it.
        Integer.TryParse(txtOkQty.Text, iTmp)
        If iTmp > 0 And okCount <> iTmp Then
            okCount = iTmp
        End If

        If okCount >= mMes.OkQty Then
            okCount = mMes.OkQty
            ngCount = 0
        Else
            ngCount = mMes.OkQty - okCount
        End If
        msgText = "准备打印标签： " & vbCrLf
        msgText += "MES目标数量(QTY)：" & mMes.OkQty & vbCrLf
        msgText += "当前良品数量(OKQTY)：" & okCount & vbCrLf
        If okCount <> mMes.OkQty Then
            msgText += "（两个数量不相等！请确认实际物料数目是否一致）" & vbCrLf
        End If
        If ngCount > 0 Then
            msgText += "当前不良品数量(NGQTY)：" & ngCount & vbCrLf
        End If

        msgText += vbCrLf & "注意：打印标签后，编程器当前量产统计将清零！"
        If Msg(msgText, "按【确定】继续打印标签操作吗？") = False Then
            mBusy = False
            Exit Sub
        End If
        SaveLogMass(msgText & vbCrLf & "用户继续打印标签操作")

        '20200216 保存统计日志
        msgText = "&DID=" & mMes.Did & "&WO=" & mMes.Wo & "&Station=" & mMes.Station & "&FwFile=" & mMes.FwFile & "&CheckSum=" & "&MD5=" & mMes.Md5 & "&OkQTY=" & okCount.ToString & "&NgQTY=" & ngCount.ToString
        ' The entry saved here has the same query-fragment form as the print history, with an
        ' empty CheckSum; GetStaWork reads its OkQTY and NgQTY back later when the statistics are
        ' zero.
        SaveStaWork(msgText)
        mPrintOk = okCount
        mPrintNg = ngCount

        mReprint = 0
        PrintDidLabel()
        mBusy = False
    End Sub

    ''' <summary>
    ''' Prints again, either from history (first radio button) or as a fresh report of saved counts.
    ''' In history mode the DID from txtDidReprint is looked up in MesPrints.ini, newest entry
    ''' first, and its saved fragment is sent with Reprint=1, so the server receives the original
    ''' counts; the counts shown here serve only for confirmation. When the DID is not found, the
    ''' user may build a fragment from the scan-page fields instead.
    ''' </summary>
    Private Sub ButtonReprint_Click(sender As Object, e As EventArgs) Handles ButtonReprint.Click '补印
        If mBusy Then Exit Sub
        mBusy = True

        mPrintOk = 0
        mPrintNg = 0

        Dim msgText As String
        Dim OkCount As Integer, ngCount As Integer

        If txtDidReprint.Text = "" Then
            MsgOk("请先扫码获取补打标签的物料号(DID) ")
            mBusy = False
            Exit Sub
        End If

        mRepringDid = txtDidReprint.Text
        If RadioButtonReprint1.Checked Then 'Reprint
            mReprint = 1
            '有同样的DID
            If InStr(mReprintUrl, mRepringDid) = 0 Then
                If LoadLogPrint(mReprintLog) = False Then
                    MsgOk("没有找到打印标签历史记录 " & vbCrLf & "请先扫码获取正确的物料号(DID) ")
                    mBusy = False
                    Exit Sub
                End If
                mReprintUrl = ""
                ' Walking from the last line finds the newest print of this DID; the line must
                ' split on "||" into exactly two parts, the timestamp and the fragment.
                For i As Integer = mReprintLog.Length - 1 To 0 Step -1
                    If InStr(mReprintLog(i), mRepringDid) > 0 Then
                        Dim s() As String
                        s = Split(mReprintLog(i), "||")
                        If s.Length = 2 Then
                            mReprintUrl = s(1)
                            Exit For
                        End If
                    End If
                Next
            End If
            If mReprintUrl = "" Then
                If MsgOk("没有找到打印标签历史记录里的当前物料号(DID) " & vbCrLf & "请先扫码获取正确的物料号(DID) 或者按[扫码]页输入的DID、WO、OKQTY值尝试向MES申请补打标签" & "DID：" & txtDid.Text & "WO：" & ComboBoxWo.Text & "OKQTY：" & txtOkQty.Text & "按【确定】后继续尝试申请补打标签", "警告！") Then
                    mReprintUrl = "&DID=" & txtDid.Text & "&WO=" & ComboBoxWo.Text & "&Station=" & mMes.Station & "&FwFile=" & mMes.FwFile & "&CheckSum=" & mMesChecksum & "&MD5=" & mMes.Md5 & "&OkQTY=" & txtOkQty.Text & "&NgQTY=0"
                Else
                    mBusy = False
                    Exit Sub
                End If
            End If
            ' mPrintOk was set to 0 above, so this block always runs. The good count defaults to 1
            ' unless the OK box holds a positive number, and bad is the target minus good; with
            ' target 100 and an empty box this shows 1 good and 99 bad.
            OkCount = 1
            If mPrintOk <= 0 Then
                Dim iTmp As Integer
                Integer.TryParse(txtOkQty.Text, iTmp)
                If iTmp > 0 And OkCount <> iTmp Then
                    OkCount = iTmp
                End If
                ngCount = mMes.OkQty - OkCount
            End If

            msgText = "准备补打标签： " & vbCrLf
            msgText += "物料号(DID)：" & mRepringDid & vbCrLf
            msgText += "MES目标数量(QTY)：" & mMes.OkQty & vbCrLf
            msgText += "当前良品数量(OKQTY)：" & OkCount & vbCrLf
            If OkCount <> mMes.OkQty Then
                msgText += "（两个数量不相等！请确认实际物料数目是否一致）" & vbCrLf
            End If
            If ngCount > 0 Then
                msgText += "当前不良品数量(NGQTY)：" & ngCount & vbCrLf
            End If

            If Msg(msgText, "按【确定】继续补打标签操作吗？") = False Then
                mBusy = False
                Exit Sub
            End If
            SaveLogMass(msgText & vbCrLf & "用户继续补打标签操作")

        Else

            mReprint = 0
            ' The other choice is a normal print that uses the newest saved counts for mMes.Did,
            ' not the reprint DID, and stops when no entry is saved.
            If GetStaWork(mMes.Did, OkCount, ngCount) = False Then
                msgText = "准备打印标签： " & vbCrLf
                msgText += "MES目标数量：" & mMes.OkQty & vbCrLf
                msgText += "当前良品数量：" & OkCount
                msgText += "不能发起打印申请！请确认操作流程" & vbCrLf
                MsgOk(msgText)
                mBusy = False
                Exit Sub
            End If

            msgText = "准备打印标签： " & vbCrLf
            msgText += "MES目标数量(QTY)：" & mMes.OkQty & vbCrLf
            msgText += "当前良品数量(OKQTY)：" & OkCount & vbCrLf
            If OkCount <> mMes.OkQty Then
                msgText += "（两个数量不相等！请确认实际物料数目是否一致）" & vbCrLf
            End If
            If ngCount > 0 Then
                msgText += "当前不良品数量(NGQTY)：" & ngCount & vbCrLf
            End If
            If Msg(msgText, "按【确定】继续补打标签操作吗？") = False Then
                mBusy = False
                Exit Sub
            End If
            SaveLogMass(msgText & vbCrLf & "用户继续补打标签操作")
        End If

        mPrintOk = OkCount
        mPrintNg = ngCount

        PrintDidLabel()

        mBusy = False
    End Sub

    ''' <summary>
    ''' Common print sequence: check authority, send BurnComplete through GetPrintInfo, record a
    ''' normal print in MesPrints.ini so it can be reprinted, show the returned label data for
    ''' confirmation, then send each present template to a printer. PrintPass is True only when
    ''' every attempted label printed; a label kind that is absent counts as printed. After
    ''' printing, Done runs whatever the result and closes the dialog, while cancelling only writes
    ''' a log entry and keeps the dialog open.
    ''' </summary>
    Private Sub PrintDidLabel()
        Try

            mMes.MesMode = 5

            SetIni()
            If CheckMes() Then
                If GetPrintInfo() Then

                    If mReprint = 0 Then
                        ' mMes.Wo here is the WO from the reply, which GetPrintInfo has just
                        ' stored.
                        mReprintUrl = "&DID=" & mMes.Did & "&WO=" & mMes.Wo & "&Station=" & mMes.Station & "&FwFile=" & mMes.FwFile & "&CheckSum=" & mMesChecksum & "&MD5=" & mMes.Md5 & "&OkQTY=" & mPrintOk & "&NgQTY=" & mPrintNg
                        SaveLogPrint(mReprintUrl)
                    End If

                    ' Unset entries are Nothing, which VB compares equal to "", so a label kind
                    ' that is not present is neither logged nor printed.
                    Dim logtxt(1) As String
                    Dim msgText As String
                    If mMes.PrintOKContent <> "" Or mMes.PrintNgContent <> "" Then
                        msgText = "接收到MES返回标签内容如下：" & vbCrLf & vbCrLf
                        If mMesPrintOkDid <> "" And mMes.PrintOKContent <> "" Then
                            msgText += "烧录良品标签：" & vbCrLf
                            msgText += "物料新号(DID)：" & mMesPrintOkDid & " (MES)" & vbCrLf
                            msgText += "物料旧号(DID)：" & mMes.PrintDid & vbCrLf
                            msgText += "工单号(WO)： " & mMes.Wo & vbCrLf
                            msgText += "良品数目(OKQTY)：" & mMes.PrintOkQty & vbCrLf
                            msgText += "工号(UID)：" & mMes.Uid & vbCrLf & vbCrLf
                            logtxt(0) = "烧录良品(OK料), 物料新号(DID):" & mMesPrintOkDid & "(MES)" &
                            ", 物料旧号(DID):" & mMes.PrintDid & ", 工单号(WO):" & mMes.Wo & ", 良品数目(OKQTY):" & mMes.PrintOkQty & ", 工号(UID):" & mMes.Uid & ", 自动机编号:" & mMes.Station & ", " & gFileTypeName(gFileTypeNo) & "地址:" & mMes.FwPath & ", " & gFileTypeName(gFileTypeNo) & "名称:" & mMes.FwFile & ", " & gFileTypeName(gFileTypeNo) & "MD5:" & mMes.Md5 & ", 数据CHECKSUM:" & mMesChecksum
                        End If
                        If mMesPrintNgDid <> "" And mMes.PrintNgContent <> "" Then
                            msgText += "烧录不良品标签：" & vbCrLf
                            msgText += "物料新号(DID)：" & mMesPrintNgDid & " (MES)" & vbCrLf
                            msgText += "物料旧号(DID)：" & mMes.PrintDid & vbCrLf
                            msgText += "工单号(WO)： " & mMes.Wo & vbCrLf & vbCrLf
                            msgText += "不良品数目(NGQTY)：" & mMes.PrintNgQty & vbCrLf
                            msgText += "工号(UID)：" & mMes.Uid & vbCrLf & vbCrLf
                            logtxt(1) = "烧录不良品标签, 物料新号(DID):" & mMesPrintNgDid & "(MES)" &
                            ", 物料旧号(DID):" & mMes.PrintDid & ", 工单号(WO):" & mMes.Wo & ", 不良品数目(NGQTY):" & mMes.PrintNgQty & ", 工号(UID):" & mMes.Uid & ", 自动机编号:" & mMes.Station & ", " & gFileTypeName(gFileTypeNo) & "地址:" & mMes.FwPath & ", " & gFileTypeName(gFileTypeNo) & "名称:" & mMes.FwFile & ", " & gFileTypeName(gFileTypeNo) & "MD5:" & mMes.Md5 & ", 数据CHECKSUM:" & mMesChecksum
                        End If

                        ' The MES log marks each label as either a print or a reprint.
                        If mReprint = 0 Then
                            If logtxt(0) <> "" Then
                                SaveMesLog("正在打印标签:" & logtxt(0))
                            End If
                            If logtxt(1) <> "" Then
                                SaveMesLog("正在打印标签:" & logtxt(1))
                            End If
                            msgText += "注意！ 打印标签后，编程器量产统计将清零。"
                        Else
                            If logtxt(0) <> "" Then
                                SaveMesLog("正在补打标签:" & logtxt(0))
                            End If
                            If logtxt(1) <> "" Then
                                SaveMesLog("正在补打标签:" & logtxt(1))
                            End If
                            msgText += "这是一次补打标签操作。"
                        End If
                        If Msg(msgText, "按【确定】继续打印标签操作吗？") Then
                            Dim b1 As Boolean = True
                            Dim b2 As Boolean = True
                            If mMesPrintOkDid <> "" And mMes.PrintOKContent <> "" Then
                                b1 = Print(mMes.PrintOKContent)
                            End If
                            If mMesPrintNgDid <> "" And mMes.PrintNgContent <> "" Then
                                b2 = Print(mMes.PrintNgContent)
                            End If
                            If b1 And b2 Then
                                mMes.PrintPass = True
                                SaveMesLog("斑马打印机完成打印标签操作")
                            Else
                                mMes.PrintPass = False
                                SaveMesLog("斑马打印机没有成功打印标签！")
                            End If
                            Done()
                        Else
                            SaveMesLog("操作员已取消打印标签操作!")
                        End If
                    Else
                        msgText = "获取标签模板为空，不能打印。" & vbCrLf & "请联系MES系统管理员。"
                        MsgOk(msgText)
                        SaveMesLog(msgText)
                    End If
                End If
            End If

        Catch ex As Exception
            Dim msgText As String
            msgText = "打印错误(EPR00)" & vbCrLf & "错误原因：其它错误等"
            MsgOk(msgText)
            SaveMesLog("打印错误(EPR00)!错误原因：其它错误等" & vbCrLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Appends "timestamp||fragment" to UpAutoIni\MesPrints.ini, the history that
    ''' ButtonReprint_Click searches, then pauses 200 ms. A failure is reported and logged but
    ''' printing goes on, with no history entry for this print.
    ''' </summary>
    Private Function SaveLogPrint(ByVal text As String) As Boolean
        Try

            Dim dir As String
            dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "UpAutoIni\"
            If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

            Dim filename As String
            filename = dir & "MesPrints.ini"
            My.Computer.FileSystem.WriteAllText(filename, Now.ToString & "||" & text & vbCrLf, True)
            System.Threading.Thread.Sleep(200)
            Return True
        Catch ex As Exception
            MsgOk("本地保存打印日志(物料DID等信息)时发生错误！补打标签功能失效 " & vbCrLf & "确定后继续打印标签操作")
            SaveMesLog("本地保存打印日志(物料DID等信息)时发生错误!补打标签功能失效,确定后继续打印标签操作")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends "timestamp//fragment" to MesStaWork.ini and pauses 500 ms; GetStaWork reads these
    ''' entries back.
    ''' </summary>
    Private Function SaveStaWork(ByVal text As String) As Boolean
        Try

            Dim dir As String
            dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "UpAutoIni\"
            If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

            Dim filename As String
            filename = dir & "MesStaWork.ini"
            My.Computer.FileSystem.WriteAllText(filename, Now.ToString & "//" & text & vbCrLf, True)
            System.Threading.Thread.Sleep(500)
            Return True
        Catch ex As Exception
            MsgOk("本地保存工单统计信息日志(物料DID等信息)时发生错误 ")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans MesStaWork.ini from the newest line for one containing did and reads the counts that
    ''' follow "OkQTY=", so "...&amp;OkQTY=95&amp;NgQTY=5" gives 95 and 5. The line must split on
    ''' "//" into exactly two parts, so an entry whose FwFile still carries a "//" suffix is
    ''' skipped. An empty did matches any line, because InStr finds an empty string at position 1.
    ''' Empty counts leave woOk and woNg unchanged; a missing file or no match returns False.
    ''' </summary>
    Private Function GetStaWork(ByVal did As String, ByRef woOk As Integer, ByRef woNg As Integer) As Boolean  '得到最新的did匹配
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "UpAutoIni\"
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim filename As String
        filename = dir & "MesStaWork.ini"
        Dim sp As String()
        Dim i As Integer
        ReDim sp(0)
        If System.IO.File.Exists(filename) = False Then
            ReDim sp(0)
            sp(0) = ""
            Return False
        End If

        sp = System.IO.File.ReadAllLines(filename)

        Dim sS As String = ""
        Dim b As Boolean = False
        Dim t() As String
        For i = sp.Length - 1 To 0 Step -1
            If InStr(sp(i), did) > 0 Then
                t = Split(sp(i), "//")
                If t.Length = 2 Then
                    sS = Split(t(1), "OkQTY=")(1)
                    t = Split(sS, "&NgQTY=")
                    If t(0) <> "" Then
                        woOk = CInt(t(0))
                    End If
                    If t(1) <> "" Then
                        woNg = CInt(t(1))
                    End If
                    b = True
                    Exit For
                End If
            End If
        Next

        Return b
    End Function

    ''' <summary>
    ''' Returns the print history lines, or a single empty line and False when MesPrints.ini does
    ''' not exist.
    ''' </summary>
    Private Function LoadLogPrint(ByRef text() As String) As Boolean
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "UpAutoIni\"
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim filename As String
        filename = dir & "MesPrints.ini"
        If System.IO.File.Exists(filename) = False Then
            ReDim text(0)
            text(0) = ""
            Return False
        End If

        text = System.IO.File.ReadAllLines(filename)
        Return True


    End Function

    Private Sub CheckBoxSaveImg_Click(sender As Object, e As EventArgs) Handles CheckBoxCacheImage.Click, CheckBoxDontSelectDevice.Click, CheckBoxDontNeedStopProgram.Click, ckDonwloadBinFile.Click

    End Sub

    ''' <summary>
    ''' This handler and the similar ones below only explain an option when the user turns it on;
    ''' mBusy silences them while DisplayIni sets the boxes.
    ''' </summary>
    Private Sub CheckBoxCacheImage_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCacheImage.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxCacheImage.Checked Then
            MsgOk("启动【缓存" & gFileTypeName(gFileTypeNo) & "到本地】，在下载远程" & gFileTypeName(gFileTypeNo) & "时，如果存在同名同MD5的本地" & gFileTypeName(gFileTypeNo) & "，则无需下载。" & vbCrLf & "注意：如果MES系统的MD5与远程" & gFileTypeName(gFileTypeNo) & "不匹配，将发生严重后果，请务必保证远程" & gFileTypeName(gFileTypeNo) & "与其MD5相匹配。")
        End If
    End Sub

    Private Sub CheckBoxMustRequest_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMustRequest.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxMustRequest.Checked Then
            MsgOk("启动【必须验证物料】后，编程器软件将收到MES控制。")
        End If
    End Sub

    Private Sub CheckBoxMustPrint_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMustPrint.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxMustPrint.Checked Then
            MsgOk("启动【必须打印标签】后，每次量产烧录完成后打印标签操作后，才可继续下一次量产。")
        End If
    End Sub

    Private Sub CheckBoxProgramByOp_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxProgramByOp.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxProgramByOp.Checked Then
            MsgOk("启动【只允许操作员进行烧录】后，允许由MES指定权限的操作员进行量产烧录操作。")
        End If
    End Sub

    Private Sub CheckBoxSettingByEng_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSettingByEng.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxSettingByEng.Checked Then
            MsgOk("启动【只允许工程师修改设置】后，允许由MES指定权限的工程师进行编程器与" & gFileTypeName(gFileTypeNo) & "的修改设置操作。")
        End If
    End Sub

    Private Sub CheckBoxDontSelectDevice_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDontSelectDevice.CheckedChanged
        If mBusy Then Exit Sub
        If CheckBoxDontSelectDevice.Checked Then
            MsgOk("勾选【打开镜像后不自动选型】后，打开镜像将导入数据、更新选项与算法设置，不自动选型，仍按当前已选器件型号。")
        End If

    End Sub

    Private Sub ComboBoxStation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStation.SelectedIndexChanged, cbxUrl.SelectedIndexChanged

    End Sub

    Private Sub txtDid_TextChanged(sender As Object, e As EventArgs) Handles txtDid.TextChanged
        If mBusy Then Exit Sub
        ' A different DID or WO makes the cached reprint fragment invalid.
        mReprintUrl = ""
    End Sub

    Private Sub ComboBoxWo_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxWo.TextChanged
        If mBusy Then Exit Sub
        mReprintUrl = ""
    End Sub

    Private Sub TextBoxOkQty_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub TextBoxNgQty_TextChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Lets the user pick a printer, then sends the template text unchanged as raw data through
    ''' ClassRawPrinterHelper. Cancelling the printer dialog returns False, because the implicit
    ''' return variable keeps its default.
    ''' </summary>
    Private Function Print(ByVal zpl As String) As Boolean
        Try
            Dim pd As New PrintDialog

            '设置PrinterSettings属性
            pd.PrinterSettings = New System.Drawing.Printing.PrinterSettings

            If pd.ShowDialog = DialogResult.OK Then
                Print = ClassRawPrinterHelper.SendStringToPrinter(pd.PrinterSettings.PrinterName, zpl)
            End If

            System.Threading.Thread.Sleep(200)   '不加延迟，导致被覆盖
            Return Print
        Catch ex As Exception
            MsgOk("向斑马打印机申请打印时发生错误 " & vbCrLf & "请排查PC的打印驱动等 ")
            SaveMesLog("向斑马打印机申请打印时发生错误!请排查PC的打印驱动等")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The serial port raises DataReceived on a worker thread, so the read is marshalled to the UI
    ''' thread with Invoke before any control is touched.
    ''' </summary>
    Public Sub SerialPort1_DataReceived(
         ByVal sender As Object,
         ByVal e As System.IO.Ports.SerialDataReceivedEventArgs
     ) Handles SerialPort1.DataReceived
        Me.Invoke(New EventHandler(AddressOf sp_Receiving))
    End Sub

    ''' <summary>
    ''' Shows the pending byte count, waits 100 ms so the rest of a scan can arrive, reads what is
    ''' buffered, discards anything left and puts the text into txtDid. The same text is also typed
    ''' into the focused control with SendKeys.
    ''' </summary>
    Private Sub sp_Receiving(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtDid.Text = Str(SerialPort1.BytesToRead)
            If (SerialPort1.BytesToRead > 0) Then
                System.Threading.Thread.Sleep(100)
                Dim strRec As String = Me.SerialPort1.ReadExisting().ToString()
                SerialPort1.DiscardInBuffer()
                txtDid.Text = strRec
                My.Computer.Keyboard.SendKeys(strRec, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

    End Sub

    Private Sub txtDidReprint_TextChanged(sender As Object, e As EventArgs) Handles txtDidReprint.TextChanged

    End Sub

    Private Sub TextBoxNgQty_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.KeyChar = GetKeyCharNumeral(e.KeyChar)
    End Sub

    Private Sub TextBoxOkQty_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.KeyChar = GetKeyCharNumeral(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Characters with code 26 or less, such as Backspace (8), pass through. Any other character
    ''' that is not a digit becomes the null character, and digits come back unchanged.
    ''' </summary>
    Public Function GetKeyCharNumeral(ByVal keychar As Char) As Char
        If (Asc(keychar) > 26) Then
            Dim regex = New System.Text.RegularExpressions.Regex("^[0-9]+$")
            If (Not regex.IsMatch(keychar)) Then
                keychar = Nothing
            Else
                keychar = UCase(keychar)
            End If
        End If
        Return keychar
    End Function
    ''' <summary>
    ''' Opens the print history in the editor at its fixed Program Files path if that exists,
    ''' otherwise in the system Notepad; nothing happens when the history file is absent.
    ''' </summary>
    Private Sub Label5_DoubleClick(sender As Object, e As EventArgs) Handles Label5.DoubleClick
        Dim dstfn As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "UpAutoIni\MesPrints.ini"
        Dim mTextdat As String = ""
        If Not IO.File.Exists(dstfn) Then Exit Sub
        mTextdat = My.Computer.FileSystem.ReadAllText(dstfn)
        Dim appstring As String = "c:\Program Files\Notepad++\notepad++.exe"
        If Not IO.File.Exists(appstring) Then
            appstring = Environment.SystemDirectory & "\notepad.exe"
        End If
        If IO.File.Exists(appstring) Then
            Shell(appstring & " " & Chr(34) & dstfn & Chr(34), AppWinStyle.NormalFocus, False)
        End If
    End Sub

    ''' <summary>
    ''' Year-month-day without zero padding, the same form the log file names use.
    ''' </summary>
    Private Function CalcDate(ByVal d As DateTime) As String
        Dim s As String
        s = d.Year.ToString & "-" & d.Month.ToString & "-" & d.Day.ToString
        Return s
    End Function

    ''' <summary>
    ''' Opens the MES log for mLogDate. It tries the editor at its fixed Program Files path, then
    ''' the copy under mOpt.BasePath\Tools, then the system Notepad.
    ''' </summary>
    Private Function DisplayMesLog() As Boolean
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"

        Dim logFn As String
        logFn = dir & "Up848MesLog " & mLogDate & ".log"

        If Not IO.File.Exists(logFn) Then
            MsgOk("未找到指定日期的日志")
            Return False
        End If

        Dim appstring As String = "c:\Program Files\Notepad++\notepad++.exe"
        If Not IO.File.Exists(appstring) Then
            appstring = mOpt.BasePath & "\Tools\Notepad++\notepad++.exe"
        End If
        If Not IO.File.Exists(appstring) Then
            appstring = Environment.SystemDirectory & "\notepad.exe"
        End If

        If IO.File.Exists(appstring) Then
            Shell(appstring & " " & Chr(34) & logFn & Chr(34), AppWinStyle.NormalFocus, False)
        Else
            MsgBox("Not Found Residential System Program " & Chr(34) & "notepad.exe" & Chr(34) & ".  ",
               MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Me.Text)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends to the daily MES log and keeps the file read-only between writes: the attribute is
    ''' cleared before appending and set again afterwards.
    ''' </summary>
    Private Sub SaveMesLog(ByVal logtext As String)
        Dim d As String = CalcDate(DateTime.Now)

        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim logFn As String
        logFn = dir & "Up848MesLog " & d & ".log"

        Dim finfo As System.IO.FileInfo
        finfo = New System.IO.FileInfo(logFn)
        If System.IO.File.Exists(logFn) Then
            finfo.Attributes = System.IO.FileAttributes.Normal
        End If

        My.Computer.FileSystem.WriteAllText(logFn, Now.ToString & "||" & logtext & vbCrLf, True)
        finfo.Attributes = IO.FileAttributes.ReadOnly
        finfo = Nothing

    End Sub

    Private Sub txtOkQty_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOkQty.KeyPress
        e.KeyChar = GetKeyCharNumeral(e.KeyChar)

    End Sub

    ''' <summary>
    ''' Counts distinct good CIDs in today's and yesterday's CID logs for this work order and caps
    ''' the count at the target. If the user agrees, the count goes into the OK quantity box and the
    ''' CID lists are saved. The file name joins WO and DID the same way ReadLogCid does, for
    ''' example "CID A1 123 OKQTY=95". The saved list still holds every distinct CID; only the count
    ''' in the name is capped. Repeated CIDs go to a second file when there are any.
    ''' </summary>
    Private Sub ButtonStatsOkCid_Click(sender As Object, e As EventArgs) Handles ButtonStatsOkCid.Click
        If mBusy Then Exit Sub
        mBusy = True
        Dim OkCidCount As Integer, DisCidCount As Integer, RepetCidCount As Integer
        Dim OKCid(0) As String, DisCid(0) As String, RepetCid(0) As String
        Dim cidFilename As String = ""
        Dim cidLogCount As Integer = 0

        If CalcOKCidCount(OkCidCount, DisCidCount, RepetCidCount, OKCid, DisCid, RepetCid, cidFilename, cidLogCount) = False Then
            mBusy = False
            Return
        End If

        If OkCidCount >= mMes.OkQty Then
            OkCidCount = mMes.OkQty
        End If
        Dim msgText As String = "统计烧录工单为："
        msgText += "目标数量(QTY)=" & mMes.OkQty.ToString
        msgText += ", 良品数量(OKQTY)=" & OkCidCount.ToString
        msgText += vbCrLf & "基于" & cidLogCount.ToString & "个CID日志：" & vbCrLf & cidFilename

        If OkCidCount = 0 Then
            MsgOk(msgText & vbCrLf & "没有在CID日志里搜索到量产良品CID！")
            mBusy = False
            Return
        End If

        If Msg(msgText, "按【确定】继续使用该统计值作为当前烧录良品数量(OKQTY)吗？") Then


            txtOkQty.Text = OkCidCount.ToString
            ToolTip1.SetToolTip(txtOkQty, msgText)


            Dim fn As String
            fn = "CID"
            If Not mMes.Wo Is Nothing Then
                If mMes.Wo.Trim <> "" Then
                    fn += " " & mMes.Wo.Trim
                End If
            End If
            If Not mMes.Did Is Nothing Then
                If mMes.Did.Trim <> "" Then
                    fn += " " & mMes.Did.Trim
                End If
            End If
            If fn = "CID" Then
                If ComboBoxWo.Text.Trim <> "" Then
                    fn += " " & ComboBoxWo.Text.Trim
                End If
                If txtDid.Text.Trim <> "" Then
                    fn += " " & txtDid.Text.Trim
                End If
            End If

            ' save
            SaveLogCid(fn & " OKQTY=" & OkCidCount.ToString, OKCid)
            If RepetCidCount > 0 Then
                SaveLogCid(fn & " REPET=" & RepetCid.Length.ToString, RepetCid)
            End If

            SaveLogMass(msgText)
            SaveLogMass("用户已确定使用该统计值作为当前烧录良品数量(OKQTY)")

        End If

        mBusy = False
    End Sub

    ''' <summary>
    ''' The last comma-separated field of each line is its CID. Lines with ",MassProgram," are
    ''' programmed parts, and lines with ",ReCalcSta," are collected separately. Programmed CIDs are
    ''' walked from last to first: a first sighting counts as good, and a later one marks it as
    ''' repeated, once. [A,B,A,C] gives good {C,A,B}, repeated {A} and a count of 3. Returns True
    ''' even when no programmed CID is found, with the count left at 0.
    ''' </summary>
    Private Function CalcOKCidCount(ByRef okcidCount As Integer, ByRef disCidCount As Integer, ByRef repetCidCount As Integer, ByRef okCid() As String, ByRef disCid() As String, ByRef repetCid() As String, ByRef cidFilename As String, ByRef cidLogCount As Integer) As Boolean
        okcidCount = 0
        disCidCount = 0
        repetCidCount = 0
        cidFilename = ""
        cidLogCount = 0

        Dim cidLog(1) As String

        If ReadLogCid(cidLog, cidFilename) = False Then
            Return False
        End If

        Dim c, l As Integer
        Dim lns As Integer
        Dim cid As String = ""
        ReDim okCid(0)
        ReDim repetCid(0)
        Dim tlines() As String
        Dim tvals() As String
        Dim massCids As New ArrayList
        Dim disCids As New ArrayList
        ' Log 0 is today's and log 1 is yesterday's; a missing log is an empty string and is
        ' skipped.
        For c = 0 To 1
            If cidLog(c) = "" Then
                Continue For
            End If

            cidLogCount += 1

            tlines = Split(cidLog(c), vbCrLf)
            For l = 0 To tlines.Length - 1

                tvals = Split(tlines(l), ",")
                cid = tvals(tvals.Length - 1).Trim
                If InStr(tlines(l), ",MassProgram,") > 0 Then
                    massCids.Add(cid)
                ElseIf InStr(tlines(l), ",ReCalcSta,") > 0 Then
                    disCids.Add(cid)
                End If
            Next l

        Next c


        disCidCount = disCids.Count
        If massCids.Count > 0 Then

            Dim uniqueCids As New ArrayList
            Dim repetCids As New ArrayList
            For l = massCids.Count - 1 To 0 Step -1
                cid = massCids(l).ToString
                If uniqueCids.Contains(cid) Then
                    If repetCids.Contains(cid) Then

                    Else
                        repetCids.Add(cid)
                    End If
                Else
                    uniqueCids.Add(cid)
                End If
            Next l

            If disCidCount > 0 Then

                lns = disCidCount - 1
                ReDim disCid(lns)
                For l = 0 To lns
                    disCid(l) = disCids(l).ToString
                Next l
            End If

            If repetCids.Count > 0 Then
                repetCidCount = repetCids.Count
                lns = repetCidCount - 1
                ReDim repetCid(lns)
                For l = 0 To lns
                    repetCid(l) = repetCids(l).ToString
                Next l
            End If

            If uniqueCids.Count > 0 Then

                okcidCount = uniqueCids.Count
                lns = okcidCount - 1
                ReDim okCid(lns)
                For l = 0 To lns
                    ' Filling from the end reverses the order, so okCid ends as [B,A,C] in the
                    ' example above.
                    okCid(lns - l) = uniqueCids(l).ToString
                Next l
                Return True
            End If

        End If

        Return True
    End Function


    ''' <summary>
    ''' Asks the user to confirm the change and sets the box back when they decline. That reset
    ''' raises CheckedChanged again, which exits at once because mBusy is set; SetFileType then
    ''' refreshes the labels and the shared file-type values.
    ''' </summary>
    Private Sub ckDonwloadBinFile_CheckedChanged(sender As Object, e As EventArgs) Handles ckDonwloadBinFile.CheckedChanged
        If mBusy Then Exit Sub
        mBusy = True
        If ckDonwloadBinFile.Checked Then
            Dim msgText As String
            msgText = "勾选了【" & ckDonwloadBinFile.Text & "】，将只下载与打开文件。" & "特别注意：根据MES配置的文件扩展名选择 .img 或者 .bin"
            If Not Msg(msgText, "【确定】勾选该项值吗？") Then
                ckDonwloadBinFile.Checked = False
            End If


        Else
            Dim msgText As String
            msgText = "不勾选【" & ckDonwloadBinFile.Text & "】，将下载镜像与打开镜像。"
            If CheckBoxDontSelectDevice.Checked Then
                msgText += CheckBoxDontSelectDevice.Text
            End If
            If Not Msg(msgText, "【确定】不勾选该项值吗？") Then
                ckDonwloadBinFile.Checked = True
            End If
        End If
        SetFileType(True)
        mBusy = False
    End Sub

    ''' <summary>
    ''' Sets the shared gFileTypeNo (1 for file mode, 0 for image mode) and gFileExtName (".bin"
    ''' only in file mode with the second extension button, otherwise ".img"). It then relabels the
    ''' path, file and MD5 captions through gFileTypeName. With setEn True, the check box's Enabled
    ''' state is flipped for 50 ms and then restored.
    ''' </summary>
    Private Sub SetFileType(Optional ByVal setEn As Boolean = False)
        Dim bEn As Boolean = ckDonwloadBinFile.Enabled
        If setEn Then
            ckDonwloadBinFile.Enabled = Not bEn
            System.Threading.Thread.Sleep(50)

        End If

        If ckDonwloadBinFile.Checked Then
            gFileTypeNo = 1
            ButtonDownload.Text = "下 载 文 件*"
            If rbDownloadBinFileExt1.Checked Then
                gFileExtName = ".bin"
            Else
                gFileExtName = ".img"
            End If
            ToolTip1.SetToolTip(lbFwFile, "特别注意：务必核对MES配置的文件扩展名是已选项 " & gFileExtName)
            ToolTip1.SetToolTip(ButtonDownload, "特别注意：务必核对MES配置的文件扩展名是已选项 " & gFileExtName)
        Else
            gFileTypeNo = 0
            ToolTip1.SetToolTip(lbFwFile, "MES配置的镜像扩展名必须是 *.img")
            ButtonDownload.Text = "下 载 镜 像"
            ToolTip1.SetToolTip(ButtonDownload, "MES配置的镜像扩展名必须是 *.img")
            gFileExtName = ".img"
        End If
        lbFwPath.Text = gFileTypeName(gFileTypeNo) & "地址(FwPath)"
        lbFwFile.Text = gFileTypeName(gFileTypeNo) & "名称(FwFile)  *" & gFileExtName
        lbFwMd5.Text = gFileTypeName(gFileTypeNo) & "MD5(MD5)"

        If setEn Then ckDonwloadBinFile.Enabled = bEn
    End Sub

    ''' <summary>
    ''' Copies this radio button's checked state into the file-mode check box; mBusy keeps the check
    ''' box's own handler from prompting.
    ''' </summary>
    Private Sub rbDownloadBinFileExt0_CheckedChanged(sender As Object, e As EventArgs) Handles rbDownloadBinFileExt0.CheckedChanged
        If mBusy Then Exit Sub
        mBusy = True
        ckDonwloadBinFile.Checked = rbDownloadBinFileExt0.Checked
        SetFileType(True)
        mBusy = False
    End Sub

    Private Sub rbDownloadBinFileExt1_CheckedChanged(sender As Object, e As EventArgs) Handles rbDownloadBinFileExt1.CheckedChanged
        If mBusy Then Exit Sub
        mBusy = True
        ckDonwloadBinFile.Checked = rbDownloadBinFileExt1.Checked
        SetFileType(True)
        mBusy = False
    End Sub

    ''' <summary>
    ''' Builds the log name from "CID" plus the WO and DID in mMes, using the screen fields only
    ''' when both are empty. It reads that name's log for today into logtext(0) and for yesterday
    ''' into logtext(1), and fileCid lists the files found. Fails with ELR00 when Up848ProLog does
    ''' not exist and with ELR02 when neither file exists.
    ''' </summary>
    Private Function ReadLogCid(ByRef logtext() As String, ByRef fileCid As String) As Boolean
        Dim dir As String
        dir = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"
        If Not System.IO.Directory.Exists(dir) Then
            MsgOk("读取工单日志时发生错误(ELR00)")
            Return False
        End If

        Dim fn As String
        fn = "CID"
        If Not mMes.Wo Is Nothing Then
            If mMes.Wo.Trim <> "" Then
                fn += " " & mMes.Wo.Trim
            End If
        End If
        If Not mMes.Did Is Nothing Then
            If mMes.Did.Trim <> "" Then
                fn += " " & mMes.Did.Trim
            End If
        End If
        If fn = "CID" Then
            If ComboBoxWo.Text.Trim <> "" Then
                fn += " " & ComboBoxWo.Text.Trim
            End If
            If txtDid.Text.Trim <> "" Then
                fn += " " & txtDid.Text.Trim
            End If
        End If

        Try

            ReDim logtext(1)
            logtext(0) = ""
            logtext(1) = ""
            fileCid = ""

            Dim logDate As String
            logDate = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
            Dim filename As String
            filename = dir & "Up848ProLog " & fn & " " & logDate & ".log"
            If IO.File.Exists(filename) Then
                logtext(0) = My.Computer.FileSystem.ReadAllText(filename)
                fileCid += "Up848ProLog " & fn & " " & logDate & ".log"
            End If


            ' Yesterday comes from AddDays(-1), so on the first day of a month it reaches back
            ' into the previous month.
            logDate = (Now.AddDays(-1)).Year.ToString & "-" & (Now.AddDays(-1)).Month.ToString & "-" & (Now.AddDays(-1)).Day.ToString
            filename = dir & "Up848ProLog " & fn & " " & logDate & ".log"
            If IO.File.Exists(filename) Then
                logtext(1) = My.Computer.FileSystem.ReadAllText(filename)
                fileCid += vbCrLf & "Up848ProLog " & fn & " " & logDate & ".log"
            End If

            If fileCid = "" Then
                MsgOk("读取工单日志时发生错误(ELR02)" & vbCrLf & "没有找到该工单的CID日志：" & fn & vbCrLf & "请确认输入正确工单信息(WO/DID)")
                Return False
            End If

            Return True

        Catch ex As Exception
            MsgOk("读取工单日志时发生错误(ELR01)" & vbCrLf & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Overwrites a daily log named from s with one CID per line, then adds the MD5 of all those
    ''' lines, line breaks included, as a final line with no line break; CIDs A and B give "A", "B"
    ''' and the hash of "A\r\nB\r\n".
    ''' </summary>
    Private Function SaveLogCid(ByVal s As String, ByVal valcid() As String) As Boolean
        Dim d As String = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
        Dim dir As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath) & "Up848ProLog\"
        If Not IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim logFn As String
        logFn = dir & "Up848ProLog " & s & " " & d & ".log"

        Dim bin(0) As Byte
        Dim binHeadStr As String = ""
        Dim k As Integer, t As String

        For k = 0 To valcid.Length - 1
            binHeadStr += valcid(k) & vbCrLf
        Next
        t = ""
        bin = System.Text.Encoding.Default.GetBytes(binHeadStr)
        If CalcMd5(bin, t) Then
            binHeadStr += t
        End If

        Try

            My.Computer.FileSystem.WriteAllText(logFn, binHeadStr, False)
            SaveLogMass("统计后的CID已经保存文件：" & "Up848ProLog " & s & " " & d & ".log")
            Return True
        Catch ex As Exception
            Dim mm As String = "本地保存工单日志时发生错误(ELC02)" & vbCrLf & ex.ToString
            MsgOk(mm)
            SaveLogMass(mm)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns l bytes of d, starting at index s, as upper-case hex with two digits each:
    ''' {&amp;H0A, &amp;HFF} with s 0 and l 2 gives "0AFF", and l 0 gives "". l is decremented first
    ''' so it can serve as the last offset.
    ''' </summary>
    Public Function HexALL(ByVal d() As Byte, ByVal s As Integer, ByVal l As Integer) As String '数组d() 起始位置=s 长度=l
        l -= 1
        Dim i As Integer, a As String, k As String
        k = ""
        For i = 0 To l
            a = Hex(d(s + i))
            If Len(a) = 1 Then a = "0" & a
            k = k & a
        Next
        Return k
    End Function

    ''' <summary>
    ''' Byte-array form of CalcMd5, used by SaveLogCid.
    ''' </summary>
    Private Function CalcMd5(ByVal dat() As Byte, ByRef md5s As String) As Boolean
        Dim i As Integer
        Dim hexByte As String

        md5s = ""
        Dim md5CSP As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim dat2() As Byte = md5CSP.ComputeHash(dat)
        For i = 0 To dat2.Length - 1
            hexByte = dat2(i).ToString("X")
            If hexByte.Length = 1 Then
                hexByte = "0" & hexByte
            End If
            md5s += hexByte
        Next

        Return True
    End Function


    ''' <summary>
    ''' A right click opens the context menu at the click point; it is ignored while busy.
    ''' </summary>
    Private Sub ComboBoxUid_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxUid.MouseClick
        If mBusy Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(ComboBoxUid, e.X, e.Y)
        End If
    End Sub
    ''' <summary>
    ''' Records which combo box raised the change so the context menu knows its target.
    ''' </summary>
    Private Sub myComboxBox_SelectionChanged(sender As Object, e As EventArgs)
        myCb = DirectCast(sender, ComboBox)

    End Sub

    Private Sub ToolStripMenuItemDeleteThisItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDeleteThisItem.Click
        ' Shows the selected item of myCb in a message box when both the combo box and its
        ' selection exist.
        If myCb IsNot Nothing AndAlso myCb.SelectedItem IsNot Nothing Then MsgBox(myCb.SelectedItem().ToString)
    End Sub

End Class
