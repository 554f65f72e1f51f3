' frmSetting through its controls (jobs L1-L5); "COMM" mode through tests.exe's own command line.
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LorviRoTests

    ''' <summary>
    ''' Typing 30 in each of these six boxes keeps every hour and minute pair off 0; their count
    ''' matches the six zero-time errors expected by the range test.
    ''' </summary>
    Private ReadOnly mMINUTES As String() = {"txtCPUMinute", "txtMemoryMinute", "txtNWSendMinute", "txtNWReceivedMinute", "txtDiskIOMinute", "txtDriveCMinute"}

    ' A common file that passes every check of the window.
    Private ReadOnly pCOMM_VALID As String() = {"CPU_PAR:90", "MEMORY_PAR:90", "NETWORK_SEND_PAR:90", "NETWORK_RECEIVE_PAR:90",
        "DISK_IO_PAR:70", "DISK_C_PAR:80", "DISK_OTHER_PAR:80", "DISK_C_LIMIT_GB:40", "DISK_OTHER_LIMIT_GB:40", "PAGING_FILE:1",
        "TIME_INTERVAL_MINUTE:30", "SEND_ERR_COUNT:3", "CPU_MINUTE:30", "MEMORY_MINUTE:30", "NETWORK_SEND_MINUTE:30",
        "NETWORK_RECEIVE_MINUTE:30", "DISK_IO_MINUTE:30", "DISK_C_MINUTE:30"}

    <SetUp>
    Public Sub SetUp()
        ' The windows keep their files under pPathBase, so each test starts with no Setting or Log
        ' folder and fresh copies of both databases.
        pCleanBase()
    End Sub

    Private Function OpenSetting() As lorviRo.frmSetting
        Dim frm As New lorviRo.frmSetting
        ' pShow pumps messages so Load has read the settings before any box is typed in.
        pShow(frm)
        Return frm
    End Function

    ' Every hour and minute pair must not be 0 together, and the paging file not 0.
    Private Sub TypeRequired(ByVal frm As Form)
        For Each strName As String In mMINUTES
            pType(frm, strName, "30")
        Next
        pType(frm, "txtPageingFile", "1")
    End Sub

    Private Function SettingFile(ByVal strFile As String) As String
        ' The settings files are written in Shift-JIS, so they are read back with that encoding.
        Return File.ReadAllText(Path.Combine(pPathBase, "Setting", strFile), pSJIS)
    End Function

    <Test>
    Public Sub L1_SavedValuesReadBackByGalroTix()
        Dim frm As lorviRo.frmSetting = OpenSetting()
        TypeRequired(frm)
        pType(frm, "txtCPU", "77")
        ' pClick returns the captions of the message boxes the click opened; an empty list means
        ' the update raised none.
        Assert.That(pClick(frm, "cmdUpdate"), [Is].Empty)
        frm.Close()
        Dim infSetting As New galroTix.basSurveillance.pinfSetting
        ' Reading the saved file with galroTix's own routine checks that both programs agree on
        ' its format: 77 typed directly and 30 from TypeRequired.
        galroTix.basSurveillance.pGetSetting(False, infSetting)
        Assert.That({infSetting.int02_CPUPar, infSetting.int10_DiskCMinute}, [Is].EqualTo({77, 30}))
    End Sub

    <Test>
    Public Sub L1_MinuteBoxEditAloneSaved()
        ' The hours are set to 1 so zero minutes pass the check, which lets a single minute box be
        ' the only edit.
        pWriteSetting(pPathBase, "iniSettinglo.txt", "CPU_HOUR:1", "MEMORY_HOUR:1", "NETWORK_SEND_HOUR:1", "NETWORK_RECEIVE_HOUR:1", "DISK_IO_HOUR:1", "DISK_C_HOUR:1", "PAGING_FILE:1")
        Dim frm As lorviRo.frmSetting = OpenSetting()
        pType(frm, "txtCPUMinute", "15")
        pClick(frm, "cmdUpdate")
        frm.Close()
        Assert.That(SettingFile("iniSettinglo.txt"), Does.Contain("CPU_MINUTE:15"))
    End Sub

    <Test>
    Public Sub L2_CommonModeSavesTheCommonFile()
        pWriteSetting(pPathBase, "iniSettingComm.txt", pCOMM_VALID)
        ' pRun starts tests.exe through mono in pPathBase; basFormDriver passes "COMM" to the
        ' window and types 55 into txtCPU.
        Dim strOut As String = pRun(pPathBase, "tests.exe", "COMM txtCPU=55")
        ' Every entry of the window's error list is printed with "ERR ", so none of these lines
        ' means the values passed.
        Assert.That(strOut, Does.Not.Contain("ERR "))
        Dim strFile As String = SettingFile("iniSettingComm.txt")
        Assert.That(strFile, Does.Contain("CPU_PAR:55"))
        ' Common mode must write no COMM_ switches and must not create the local file.
        Assert.That(strFile, Does.Not.Contain("COMM_CPU:"))
        Assert.That(File.Exists(Path.Combine(pPathBase, "Setting", "iniSettinglo.txt")), [Is].False)
    End Sub

    <Test>
    Public Sub L3_TestMailSentAndSavedAsTested()
        ' A unique address lets pMails find only this test's mail in the shared maildir.
        Dim strTo As String = "T" & Guid.NewGuid.ToString("N") & "@example.com"
        Dim frm As lorviRo.frmSetting = OpenSetting()
        pType(frm, "TxtSMTPAddr", "127.0.0.1")
        pType(frm, "TxtSMTPPort", pSmtpPort)
        pType(frm, "TxtSendtoMailAddr", strTo)
        pType(frm, "TxtFromMailAddr", "lorviro@example.com")
        pClick(frm, "CmdSendTest")
        ' The label is shown after the test send succeeds; exactly one mail must reach the server.
        Assert.That(pCtrl(Of Label)(frm, "lblSendMailOK").Visible, [Is].True)
        Assert.That(pMails(strTo).Count, [Is].EqualTo(1))
        TypeRequired(frm)
        pClick(frm, "cmdUpdate")
        frm.Close()
        ' The key is spelled as the settings file spells it.
        Assert.That(SettingFile("iniSettinglo.txt"), Does.Contain("SEND_MAIL_TEST_SATUS:True"))
    End Sub

    <Test>
    Public Sub L4_MachineServicesListedOneAddedOneRemoved()
        pWriteSetting(pPathBase, "listService.txt", "svcA")
        Dim frm As lorviRo.frmSetting = OpenSetting()
        Dim lstAll As ListBox = pCtrl(Of ListBox)(frm, "lstServiceAll")
        Dim lstSelect As ListBox = pCtrl(Of ListBox)(frm, "lstServiceSelect")
        ' The left list must show exactly the services pServices reports for this machine, in any
        ' order.
        Assert.That(lstAll.Items.Cast(Of String), [Is].EquivalentTo(pServices().Keys))
        pClick(frm, "cmdSettingService")
        lstAll.SelectedIndex = 0
        pClick(frm, "cmdAdd1")
        lstSelect.SelectedItem = "svcA"
        pClick(frm, "cmdDel1")
        ' After svcA is removed and the first machine service added, the selection holds only that
        ' service.
        Assert.That(lstSelect.Items.Cast(Of String), [Is].EqualTo({lstAll.Items(0)}))
        TypeRequired(frm)
        pClick(frm, "cmdUpdate")
        frm.Close()
        ' Blank lines and "#" lines are dropped, so only the saved service names are compared.
        Assert.That(pReadSetting(pPathBase, "listService.txt").Where(Function(s) s <> "" AndAlso Not s.StartsWith("#")), [Is].EqualTo({lstAll.Items(0)}))
    End Sub

    <Test>
    Public Sub L5_DroppedShareFolderAndCheckAll()
        Dim strFolder As String = pNewFolder()
        Dim frm As lorviRo.frmSetting = OpenSetting()
        pDrop(pCtrl(Of TextBox)(frm, "txtShareFolderSetting"), strFolder)
        Assert.That(pCtrl(Of TextBox)(frm, "txtShareFolderSetting").Text, [Is].EqualTo(strFolder))
        pClick(frm, "cmdChkSelectAll")
        ' The select-all button must tick every check box in the panel and show the change label.
        Assert.That(pCtrl(Of Panel)(frm, "panCheck").Controls.OfType(Of CheckBox).All(Function(c) c.Checked), [Is].True)
        Assert.That(pCtrl(Of Label)(frm, "lblChange").Visible, [Is].True)
        frm.Close()
    End Sub

    <Test>
    Public Sub Rule_OutOfRangeAndZeroTimeListedNothingSaved()
        Dim frm As lorviRo.frmSetting = OpenSetting()
        ' 150 is over the 99 maximum. TypeRequired is not called, so the six zero-time errors
        ' appear as well.
        pType(frm, "txtCPU", "150")
        pClick(frm, "cmdUpdate")
        Dim lstErr As String() = pCtrl(Of ListBox)(frm, "lstErr").Items.Cast(Of String).ToArray()
        frm.Close()
        Assert.That(lstErr, Has.Some.EndsWith("入力値が規定値より大きい。99"))
        Assert.That(lstErr.Count(Function(s) s.EndsWith("時間・分の両方が0(Zero)です.")), [Is].EqualTo(6))
        ' The window must save nothing while its error list has entries.
        Assert.That(File.Exists(Path.Combine(pPathBase, "Setting", "iniSettinglo.txt")), [Is].False)
    End Sub

    <Test>
    Public Sub Rule_MailOnWithEmptyServerRefusedInCommonMode()
        pWriteSetting(pPathBase, "iniSettingComm.txt", pCOMM_VALID)
        Dim strOut As String = pRun(pPathBase, "tests.exe", "COMM chkMailSend=True")
        Assert.That(strOut, Does.Contain("ERR メールサーバーが未設定です."))
        ' The refused value must not reach the common file.
        Assert.That(SettingFile("iniSettingComm.txt"), Does.Not.Contain("SEND_MAIL_FLG:True"))
    End Sub

End Class
