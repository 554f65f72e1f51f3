Public Module basComm

    Public Enum eRetCode
        ok = 0
        failed = -1
    End Enum

    Public Enum eGetSave
        eGet = 0
        eSave = 1
    End Enum

    '直前の処理結果
    Public pRetVal As eRetCode = eRetCode.ok

    'メール送信情報
    Public Structure pinfMail
        Public Smtp As String
        Public SMTPUser As String
        Public SMTPPass As String
        Public SMTPPort As Integer
        Public bolSMTPSSL As Boolean
        Public Mailfrom As String
        Public Mailto As String
        Public Subject As String
        Public Body As String
    End Structure

    ''' <summary>
    ''' Number of a value; Nothing, DBNull and text that is not a number give 0.
    ''' </summary>
    Public Function pIn2Number(ByVal objValue As Object) As Double
        Try
            If IsNothing(objValue) OrElse IsDBNull(objValue) Then Return 0
            If IsNumeric(objValue) Then Return CDbl(objValue)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Text of a value in strFormat (a date or number format; "" for plain text); Nothing and DBNull
    ''' give "".
    ''' </summary>
    Public Function pIn2String(ByVal objValue As Object, ByVal bolTrim As Boolean, ByVal strFormat As String, ByVal bolZeroToBlank As Boolean) As String
        Dim strRet As String = ""
        If IsNothing(objValue) OrElse IsDBNull(objValue) Then Return ""
        If strFormat.Length = 0 Then
            strRet = CStr(objValue)
        ElseIf TypeOf objValue Is Date Then
            strRet = CDate(objValue).ToString(strFormat)
        ElseIf IsNumeric(objValue) Then
            If bolZeroToBlank AndAlso CDbl(objValue) = 0 Then Return ""
            strRet = CDbl(objValue).ToString(strFormat)
        ElseIf IsDate(objValue) Then
            strRet = CDate(objValue).ToString(strFormat)
        Else
            strRet = CStr(objValue)
        End If
        If bolTrim Then strRet = strRet.Trim
        Return strRet
    End Function

    ''' <summary>
    ''' yyyyMMdd text to a date; rDate is left as it is when the text is no such date.
    ''' </summary>
    Public Function pInDateNum2Date(ByVal strYMD As String, ByRef rDate As Date) As eRetCode
        Dim datWork As Date
        If Date.TryParseExact(strYMD, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datWork) Then
            rDate = datWork
            Return eRetCode.ok
        End If
        Return eRetCode.failed
    End Function

    Public Function pGetComputerName() As String
        Return System.Environment.MachineName
    End Function

    Private Function GetAppAssembly() As System.Reflection.Assembly
        Dim objAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        If objAsm Is Nothing Then objAsm = System.Reflection.Assembly.GetExecutingAssembly()
        Return objAsm
    End Function

    ''' <summary>
    ''' Version of the running program: major.minor.build, with the revision when bolRevision.
    ''' </summary>
    Public Function pGetAppVersion(ByVal bolRevision As Boolean) As String
        Dim objVer As Version = GetAppAssembly().GetName().Version
        If bolRevision Then Return objVer.ToString(4)
        Return objVer.ToString(3)
    End Function

    '実行ファイル名(拡張子なし)
    Public Function pGetAppExeName() As String
        Return System.IO.Path.GetFileNameWithoutExtension(GetAppAssembly().Location)
    End Function

    '実行フォルダ
    Public Function pGetAppPath() As String
        Return basFile.pGetPath2Exe()
    End Function

    ''' <summary>
    ''' Adds strAdd to rStrBase, on a new line when bolNewLine and rStrBase is not empty, or in front
    ''' of it when bolHead.
    ''' </summary>
    Public Sub pAddString(ByVal strAdd As String, ByRef rStrBase As String, ByVal bolHead As Boolean, ByVal bolNewLine As Boolean)
        Dim strSep As String = ""
        If bolNewLine AndAlso rStrBase.Length <> 0 Then strSep = vbCrLf
        If bolHead Then
            rStrBase = strAdd & strSep & rStrBase
        Else
            rStrBase = rStrBase & strSep & strAdd
        End If
    End Sub

    '区切り文字付きで追加する
    Public Sub pAddStringSeparator(ByVal strAdd As String, ByVal strSeparator As String, ByRef rStrBase As String)
        If rStrBase.Length <> 0 Then rStrBase &= strSeparator
        rStrBase &= strAdd
    End Sub

    Public Function pBase64Encord(ByVal strValue As String, ByVal strEncoding As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.GetEncoding(strEncoding).GetBytes(strValue))
    End Function

    ' Text that is not Base64 gives "".
    Public Function pBase64Decord(ByVal strValue As String, ByVal strEncoding As String) As String
        Try
            Return System.Text.Encoding.GetEncoding(strEncoding).GetString(Convert.FromBase64String(strValue))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Runs a batch file through the command interpreter and waits for it to end.
    ''' </summary>
    Public Function pExecuteFile(ByVal strFile As String) As eRetCode
        Dim objInfo As New System.Diagnostics.ProcessStartInfo("cmd", "/c """ & strFile & """")
        objInfo.UseShellExecute = False
        objInfo.CreateNoWindow = True
        Using objProc As System.Diagnostics.Process = System.Diagnostics.Process.Start(objInfo)
            objProc.WaitForExit()
            If objProc.ExitCode <> 0 Then Return eRetCode.failed
        End Using
        Return eRetCode.ok
    End Function

End Module
