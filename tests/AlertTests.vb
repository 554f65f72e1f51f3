' The alert mail through the SMTP server on 127.0.0.1 and the log copy to the share folder
' (jobs G4, G5), and the rules that decide whether an alert is sent.
<TestFixture>
Public Class AlertTests

    Private mPath As String
    Private mToken As String

    <SetUp>
    Public Sub SetUp()
        mPath = pNewRunFolder()
        ' The random token becomes the mail subject, so pMails picks out only the mails of this
        ' test.
        mToken = "T" & Guid.NewGuid.ToString("N")
    End Sub

    ' Memory is always over a threshold of 0 %.
    Private Sub WriteAlertSetting(ByVal strPort As String, ParamArray strMore() As String)
        ' SEND_ERR_COUNT and the other per-test keys arrive through strMore and are added after
        ' the fixed keys.
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"MEMORY_PAR:0", "SEND_MAIL_FLG:True", "SEND_SUBJECT:" & mToken,
            "SMTP_SERVER:127.0.0.1", "SMTP_PORT:" & strPort, "MAIL_TO:admin@example.com", "MAIL_FROM:galrotix@example.com"}).Concat(strMore).ToArray())
    End Sub

    Private Function StatusDate() As String
        Return pScalar(pDbFile(mPath), "SELECT MEMORY送信日時 FROM 監視情報")
    End Function

    <Test>
    Public Sub G4_AlertMailedAndRecorded()
        WriteAlertSetting(pSmtpPort, "SEND_ERR_COUNT:1")
        pRunGalroTix(mPath)
        Dim lstMail As List(Of String) = pMails(mToken)
        Assert.That(lstMail.Count, [Is].EqualTo(1))
        Assert.That(lstMail(0), Does.Contain("MEMORY(%)").And.Contain("[" & Environment.MachineName & "]"))
        Assert.That(pQuery(pDbFile(mPath), "SELECT 送信状況, subject FROM 送信履歴")(0), [Is].EqualTo({"SEND_OK", "MEMORY(%)"}))
        ' A mail that was sent moves MEMORY送信日時 off "2000/01/01 00:00:00", while the failed send
        ' in the next test leaves it there.
        Assert.That(StatusDate(), [Is].Not.EqualTo("2000/01/01 00:00:00"))
    End Sub

    <Test>
    Public Sub G4_NoServerListening_SendNgAndStatusKept()
        ' Port 0 lets the system pick a free port. After Stop nothing listens there, so the SMTP
        ' connection is refused and the send must end as SEND_NG.
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objListener.Start()
        Dim strPort As String = CType(objListener.LocalEndpoint, Net.IPEndPoint).Port.ToString
        objListener.Stop()
        WriteAlertSetting(strPort, "SEND_ERR_COUNT:1")
        pRunGalroTix(mPath)
        Assert.That(pScalar(pDbFile(mPath), "SELECT 送信状況 FROM 送信履歴"), [Is].EqualTo("SEND_NG"))
        Assert.That(StatusDate(), [Is].EqualTo("2000/01/01 00:00:00"))
    End Sub

    <Test>
    Public Sub G5_LogFilesCopiedToTheShareFolder()
        Dim strShare As String = pNewFolder()
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"SEND_ON_LOG_FOLDER:" & strShare}).ToArray())
        pRunGalroTix(mPath)
        For Each strKind As String In {"logBase", "logDisk"}
            ' The log copy keeps the same layout: a yyyyMM folder holding
            ' yyyyMMdd_kind_machine.csv, compared byte for byte with the file under Log.
            Dim strName As String = Now.ToString("yyyyMMdd") & "_" & strKind & "_" & Environment.MachineName & ".csv"
            Assert.That(File.ReadAllText(Path.Combine(strShare, Now.ToString("yyyyMM"), strName)),
                        [Is].EqualTo(File.ReadAllText(Path.Combine(mPath, "Log", Now.ToString("yyyyMM"), strName))), strKind)
        Next
    End Sub

    <Test>
    Public Sub Rule_SecondAlertInsideTheIntervalNotMailed()
        WriteAlertSetting(pSmtpPort, "SEND_ERR_COUNT:1", "MEMORY_HOUR:1")
        pRunGalroTix(mPath)
        ' The second run comes well inside MEMORY_HOUR:1, so it must add neither a mail nor a 送信履歴
        ' row.
        pRunGalroTix(mPath)
        Assert.That(pMails(mToken).Count, [Is].EqualTo(1))
        Assert.That(pScalar(pDbFile(mPath), "SELECT COUNT(*) FROM 送信履歴"), [Is].EqualTo("1"))
    End Sub

    ' Each drive's over-limit rows are counted apart: a drive with fewer than SEND_ERR_COUNT is
    ' not reported after one with enough.
    <Test>
    Public Sub Rule_OverLimitRowsCountedPerDrive()
        WriteAlertSetting(pSmtpPort, "SEND_ERR_COUNT:3")
        ' With SEND_ERR_COUNT:3, drive A's three rows reach the count and drive B's two do not.
        ' Each row is marked over the GB limit and dated a minute ago.
        For Each strDrive As String In {"A", "A", "A", "B", "B"}
            pQuery(pDbFile(mPath), "INSERT INTO 監視データディスク (computer_name, search_date, drive_name, disk_free, ThresholdOverDriveGBnum, ThresholdOverDriveGBflg, ThresholdOverDriveParflg)" &
                   " VALUES (?, ?, ?, 1, 40, 1, 0)", Environment.MachineName, pYMD(Now.AddMinutes(-1)), strDrive)
        Next
        pRunGalroTix(mPath)
        Dim lstMail As List(Of String) = pMails(mToken)
        Assert.That(lstMail.Count, [Is].EqualTo(1))
        ' The body is the text after the first blank line. The leading line feeds kept by
        ' Substring do no harm, since FromBase64String passes over white space.
        Dim strBody As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(lstMail(0).Substring(lstMail(0).IndexOf(vbLf & vbLf))))
        Assert.That(strBody, Does.Contain("Drive( A )").And.Not.Contain("Drive( B )"))
    End Sub

    <Test>
    Public Sub Rule_FewerOverSamplesThanSendErrCountSendNothing()
        ' One run with nothing inserted gives one over-limit sample, which falls short of
        ' SEND_ERR_COUNT:2.
        WriteAlertSetting(pSmtpPort, "SEND_ERR_COUNT:2")
        pRunGalroTix(mPath)
        Assert.That(pMails(mToken).Count, [Is].EqualTo(0))
        Assert.That(pScalar(pDbFile(mPath), "SELECT COUNT(*) FROM 送信履歴"), [Is].EqualTo("0"))
    End Sub

End Class
