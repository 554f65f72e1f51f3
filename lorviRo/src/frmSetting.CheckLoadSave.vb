' Validates, loads and saves the monitoring-settings form, and also fills the installed-service
' list, switches tab stops between two groups of text boxes, and sends a test mail. GetSetting
' reads a pinfSetting record and copies it into the controls, and UpdateSetting builds a new
' record from the same controls and passes it to pSaveSetting, so the two methods must keep the
' same field-to-control mapping. ChkFrom reports invalid input into lstErr and returns failed. The
' visibility of lblComm selects the mode throughout. When it is visible, the per-item checkboxes
' and the service list are neither loaded nor saved. The visibility of lblSendMailOK is the
' test-mail status that SendTestMail sets, ChkFrom checks and UpdateSetting stores.
Imports System.ComponentModel

Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form
    '---------------------------------------------------------------------------------------------------------------------
    '■チェック・既定値セット

    Private Function ChkFrom() As eRetCode
        ' The result starts as ok and becomes failed only in the catch block or when lstErr ends
        ' up with at least one entry.
        ChkFrom = eRetCode.ok
        Dim str_Message As String = ""
        Dim obj_Ctrl As TextBox = Nothing
        Dim obj_Minute As TextBox = Nothing
        Dim I As Integer = 0
        ' These starting bounds are never used, because every loop pass resets the bounds to 1 and
        ' 99 before selecting a control.
        Dim int_min As Integer = 50
        Dim int_MAX As Integer = 99
        Dim int_Value As Integer = 0
        Dim bolException As Boolean = False
        ' The folder and mail checks after the loop run only when lblComm is visible, and the
        ' value is read once at entry.
        Dim bolComm As Boolean = lblComm.Visible
        Dim bolSetSMTPFlg As Boolean = False
        Dim bolTime As Boolean = False

        lstErr.Items.Clear()
        ' Turning sorting off keeps the messages in the order the checks ran, which follows the
        ' control order of the Select below.
        lstErr.Sorted = False
        lstErr.Visible = False
        cmdCloseErr.Visible = False

        ' Lets the cleared and hidden error list repaint before the checks start.
        Application.DoEvents()
        Try
            ' Only indices 0 to 29 are handled. At 30 the Case Else jumps to skip01, which leaves
            ' the loop, so the upper bound of 40 is never reached.
            For I = 0 To 40

                str_Message = ""
                ' These defaults apply to every case that does not override them, so
                ' percentage-style fields accept 1 to 99.
                int_min = 1
                int_MAX = 99
                bolTime = False

                Select Case I
                    Case 0
                        obj_Ctrl = txtCPU
                    Case 1
                        obj_Ctrl = txtMemory
                    Case 2
                        obj_Ctrl = txtNWSend
                    Case 3
                        obj_Ctrl = txtNWReceived
                    Case 4
                        obj_Ctrl = txtDiskIO
                    Case 5
                        obj_Ctrl = txtDriveC
                    Case 6
                        obj_Ctrl = txtDiskC_GB
                        int_MAX = 999
                    Case 7
                        obj_Ctrl = txtDriveOther
                    Case 8
                        obj_Ctrl = txtDISKOther_GB
                        int_MAX = 999
                    Case 9
                        obj_Ctrl = txtPageingFile
                    Case 10
                        obj_Ctrl = txtMinute
                        int_min = 1
                        int_MAX = 59
                    Case 11
                        obj_Ctrl = txtCount
                        int_min = 1
                        int_MAX = 9
                    Case 12
                        obj_Ctrl = txtCPUHour
                        ' Hour and minute fields lower the minimum to 0, so a zero hour or minute
                        ' passes the single-field check, and the pairs are checked together in
                        ' cases 24 to 29.
                        int_min = 0
                        int_MAX = 24
                    Case 13
                        obj_Ctrl = txtMemoryHour
                        int_min = 0
                        int_MAX = 24
                    Case 14
                        obj_Ctrl = txtNWSendHour
                        int_min = 0
                        int_MAX = 24
                    Case 15
                        obj_Ctrl = txtNWReceivedHour
                        int_min = 0
                        int_MAX = 24
                    Case 16
                        obj_Ctrl = txtDiskIOHour
                        int_min = 0
                        int_MAX = 24
                    Case 17
                        obj_Ctrl = txtDriveCHour
                        int_min = 0
                        int_MAX = 24
                    Case 18
                        obj_Ctrl = txtCPUMinute
                        int_min = 0
                        int_MAX = 59
                    Case 19
                        obj_Ctrl = txtMemoryMinute
                        int_min = 0
                        int_MAX = 59
                    Case 20
                        obj_Ctrl = txtNWSendMinute
                        int_min = 0
                        int_MAX = 59
                    Case 21
                        obj_Ctrl = txtNWReceivedMinute
                        int_min = 0
                        int_MAX = 59
                    Case 22
                        obj_Ctrl = txtDiskIOMinute
                        int_min = 0
                        int_MAX = 59
                    Case 23
                        obj_Ctrl = txtDriveCMinute
                        int_min = 0
                        int_MAX = 59
                    Case 24
                        ' Cases 24 to 29 skip the range test and check an hour box and its minute
                        ' box as a pair. For example, hour "0" with minute "5" passes, while hour
                        ' "0" with minute "0" adds the both-zero message.
                        bolTime = True
                        obj_Ctrl = txtCPUHour
                        obj_Minute = txtCPUMinute
                    Case 25
                        bolTime = True
                        obj_Ctrl = txtMemoryHour
                        obj_Minute = txtMemoryMinute
                    Case 26
                        bolTime = True
                        obj_Ctrl = txtNWSendHour
                        obj_Minute = txtNWSendMinute
                    Case 27
                        bolTime = True
                        obj_Ctrl = txtNWReceivedHour
                        obj_Minute = txtNWReceivedMinute
                    Case 28
                        bolTime = True
                        obj_Ctrl = txtDiskIOHour
                        obj_Minute = txtDiskIOMinute
                    Case 29
                        bolTime = True
                        obj_Ctrl = txtDriveCHour
                        obj_Minute = txtDriveCMinute

                    Case Else
                        GoTo skip01
                End Select

                ' For range cases the zero test comes first, so a 0 in a field whose minimum is 1
                ' gets the zero message with the full range rather than the too-small message. For
                ' example, txtMinute "75" is not 0 and not below 1, so it gets the too-large
                ' message with 59.
                If bolTime = False Then
                    int_Value = pIn2Number(obj_Ctrl.Text)
                    If int_Value = 0 And int_min <> 0 Then
                        str_Message = "入力値が 0 です。範囲( " & int_min.ToString & " から " & int_MAX.ToString & " )"
                    ElseIf int_Value < int_min Then
                        str_Message = "入力値が規定値より小さい。" & int_min.ToString
                    ElseIf int_Value > int_MAX Then
                        str_Message = "入力値が規定値より大きい。" & int_MAX.ToString
                    End If
                Else
                    ' The pair fails only when the two converted values add up to 0.
                    If pIn2Number(obj_Ctrl.Text) + pIn2Number(obj_Minute.Text) = 0 Then
                        str_Message = "時間・分の両方が0(Zero)です."
                    Else
                    End If
                End If

                If str_Message.Length = 0 Then
                Else
                    ' The control's Tag provides the label that prefixes each message. Each
                    ' failing control takes focus in turn, so the last failing control in loop
                    ' order keeps the focus.
                    str_Message = obj_Ctrl.Tag & " : " & str_Message
                    lstErr.Items.Add(str_Message)
                    obj_Ctrl.Focus()
                End If
            Next
skip01:
            If bolComm = False Then
            Else

                ' An empty folder path is accepted. Only a non-empty, trimmed path is passed to
                ' pChk_Folder, and a failed result adds one message per folder.
                If txtShareFolderSetting.Text.Length = 0 Then
                Else
                    pRetVal = pChk_Folder(txtShareFolderSetting.Text.Trim)
                    If pRetVal = eRetCode.failed Then
                        str_Message = "共有設定フォルダが存在しないか. アクセス不可です."
                        lstErr.Items.Add(str_Message)
                    Else
                    End If
                End If

                If txtShareFolderLog.Text.Length = 0 Then
                Else
                    pRetVal = pChk_Folder(txtShareFolderLog.Text.Trim)
                    If pRetVal = eRetCode.failed Then
                        str_Message = "共有ログフォルダが存在しないか. アクセス不可です."
                        lstErr.Items.Add(str_Message)
                    Else
                    End If
                End If

                If chkMailSend.Checked = False Then
                Else

                    ' The flag starts True and is cleared by any missing mail setting, so the
                    ' test-mail requirement below is raised only when every field is filled in.
                    bolSetSMTPFlg = True

                    If TxtSMTPAddr.Text.Trim.Length = 0 Then
                        str_Message = "メールサーバーが未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If TxtSMTPUser.Text.Trim.Length = 0 Then
                        str_Message = "ユーザー名が未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If TxtSMTPPass.Text.Trim.Length = 0 Then
                        str_Message = "パスワードが未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If TxtSMTPPort.Text.Trim.Length = 0 Then
                        str_Message = "PORTが未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    ' This check runs in addition to the blank check above, so it also applies to
                    ' port text that is present but converts to 0.
                    If pIn2Number(TxtSMTPPort.Text.Trim) = 0 Then
                        str_Message = "PORTの値が、0(Zero)または数字以外が設定されています."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If TxtSendtoMailAddr.Text.Trim.Length = 0 Then
                        str_Message = "メール送信先(To)が未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If TxtFromMailAddr.Text.Trim.Length = 0 Then
                        str_Message = "メール送信元(From)が未設定です."
                        lstErr.Items.Add(str_Message)
                        bolSetSMTPFlg = False
                    End If

                    If bolSetSMTPFlg = False Then
                    Else
                        ' When all mail settings are present, a mail test that has not succeeded
                        ' still counts as an error.
                        If Not lblSendMailOK.Visible Then
                            str_Message = "メールの送信テストが行われていません."
                            lstErr.Items.Add(str_Message)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' An exception ends the checks early and is shown immediately in its own message box.
            ' The flag set below prevents a second, generic box from being shown.
            str_Message = "ChkFrom.でエラーがありました."
            str_Message &= vbCrLf & " " & ex.Message
            str_Message &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, str_Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bolException = True
            ChkFrom = eRetCode.failed
        End Try
        ' With no messages the function returns its current result: ok normally, or failed if an
        ' exception occurred before any message was added.
        If lstErr.Items.Count = 0 Then
            Exit Function
        End If
        ' The error list and its close button are shown over the other controls, and DoEvents
        ' paints them before the modal box appears.
        lstErr.Visible = True
        cmdCloseErr.Visible = True
        cmdCloseErr.BringToFront()
        Application.DoEvents()

        If bolException Then Exit Function

        ' Reached only when there are messages and no exception, so the generic warning is shown
        ' once and the result becomes failed.
        str_Message = "ChkFrom.でエラーがありました."
        MessageBox.Show(Me, str_Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ChkFrom = eRetCode.failed

    End Function

    ''' <summary>
    ''' Fills every control from a freshly created record. In normal mode the record comes from
    ''' pGetSetting, and in the other mode it comes from pGetSettingComm. pGetSettingMail then adds
    ''' the mail and folder part in both modes.
    ''' </summary>
    Private Sub GetSetting()
        Dim recSetting As pinfSetting = New pinfSetting
        Dim bolComm As Boolean = lblComm.Visible
        Dim strServiceList() As String = Nothing
        Dim I As Integer = 0
        ' The flag stays True for the whole fill and is reset only as the last step.
        mbolReadData = True

        If bolComm = False Then
            pGetSetting(bolComm, recSetting)
            ' In normal mode the service count label is cleared first and set again after the
            ' saved service list has been loaded below.
            lblServiceNum.Text = ""
        Else
            ' In the other mode every COMM flag on the record is set to True before the record is
            ' handed to pGetSettingComm.
            recSetting.bol00_COMM_TIME_INTERVAL_MINUTE = True
            recSetting.bol01_COMM_SEND_ERR_COUNT = True
            recSetting.bol02_COMM_CPU = True
            recSetting.bol03_COMM_MEMORY = True
            recSetting.bol04_COMM_NETWORK_SEND = True
            recSetting.bol05_COMM_NETWORK_RECEIVED = True
            recSetting.bol06_COMM_DISK_IO = True
            recSetting.bol10_COMM_DISK_C = True
            recSetting.bol11_COMM_DISK_OTHER = True
            recSetting.bol14_COMM_PAGING_FILE = True
            recSetting.bol15_COMM_LAN_SPEED_MAX_MB = True
            recSetting.bol20_COMM_MAIL_SETTING = True
            pGetSettingComm(recSetting)
        End If

        ' The numeric fields are written back as plain integer strings, which are the same texts
        ' that ChkFrom and UpdateSetting convert with pIn2Number.
        txtCPU.Text = recSetting.int02_CPUPar.ToString
        txtMemory.Text = recSetting.int03_MemoryPar.ToString
        txtNWSend.Text = recSetting.int04_Network_SendPar.ToString
        txtNWReceived.Text = recSetting.int05_Network_ReceivedPar.ToString
        txtDiskIO.Text = recSetting.int06_Disk_IOPar.ToString
        txtDriveC.Text = recSetting.int10_DiskCPar.ToString
        txtDiskC_GB.Text = recSetting.int12_DiskC_LIMIT_GB.ToString
        txtDriveOther.Text = recSetting.int11_DiskOtherPar.ToString
        txtDISKOther_GB.Text = recSetting.int13_DiskOther_LIMIT_GB.ToString
        txtPageingFile.Text = recSetting.int14_Paging_File.ToString
        txtLanSpeedMaxMB.Text = recSetting.int15_LanSpeedMaxMB.ToString

        txtCPUHour.Text = recSetting.int02_CPUHour.ToString
        txtMemoryHour.Text = recSetting.int03_MemoryHour.ToString
        txtNWSendHour.Text = recSetting.int04_Network_SendHour.ToString
        txtNWReceivedHour.Text = recSetting.int05_Network_ReceivedHour.ToString
        txtDiskIOHour.Text = recSetting.int06_Disk_IOHour.ToString
        txtDriveCHour.Text = recSetting.int10_DiskCHour.ToString

        txtCPUMinute.Text = recSetting.int02_CPUMinute.ToString
        txtMemoryMinute.Text = recSetting.int03_MemoryMinute.ToString
        txtNWSendMinute.Text = recSetting.int04_Network_SendMinute.ToString
        txtNWReceivedMinute.Text = recSetting.int05_Network_ReceivedMinute.ToString
        txtDiskIOMinute.Text = recSetting.int06_Disk_IOMinute.ToString
        txtDriveCMinute.Text = recSetting.int10_DiskCMinute.ToString

        txtMinute.Text = recSetting.int00_TimeInterValMinute.ToString
        txtCount.Text = recSetting.int01_Send_Err_Count.ToString

        ' The checkboxes and the saved service list are loaded only in normal mode. In the other
        ' mode these controls keep whatever state they had.
        If bolComm = False Then
            chkCPU.Checked = recSetting.bol02_COMM_CPU
            chkMemory.Checked = recSetting.bol03_COMM_MEMORY
            chkNWSend.Checked = recSetting.bol04_COMM_NETWORK_SEND
            chkNWReceived.Checked = recSetting.bol05_COMM_NETWORK_RECEIVED
            chkDiskIO.Checked = recSetting.bol06_COMM_DISK_IO
            chkDriveC.Checked = recSetting.bol10_COMM_DISK_C
            chkOther.Checked = recSetting.bol11_COMM_DISK_OTHER
            chkPageingFile.Checked = recSetting.bol14_COMM_PAGING_FILE
            chkLanSpeedMaxMB.Checked = recSetting.bol15_COMM_LAN_SPEED_MAX_MB
            chkCommMail.Checked = recSetting.bol20_COMM_MAIL_SETTING

            chkMinute.Checked = recSetting.bol00_COMM_TIME_INTERVAL_MINUTE
            chkCount.Checked = recSetting.bol01_COMM_SEND_ERR_COUNT

            lstServiceSelect.Items.Clear()
            lstServiceSelect.Sorted = False
            ' Called with True, the routine fills strServiceList, and every element is then copied
            ' into the list box.
            pGetSaveServiceList(True, strServiceList)

            For I = 0 To strServiceList.Length - 1
                lstServiceSelect.Items.Add(strServiceList(I))
            Next
            ' Items are added unsorted and sorting is enabled once at the end, after which the
            ' count label shows the number of items.
            lstServiceSelect.Sorted = True

            lblServiceNum.Text = lstServiceSelect.Items.Count.ToString
            Application.DoEvents()
        Else

        End If

        ' Runs after the mode-specific load, so the mail and folder fields below come from this
        ' call in both modes.
        pGetSettingMail(bolComm, recSetting)

        txtLogDeleteMonth.Text = recSetting.int51_LogDeleteMonth.ToString
        ' The stored test status drives both labels, which always show opposite states.
        lblSendMailOK.Visible = recSetting.bol61_SendMailTestStatus
        lblNoSendMail.Visible = Not lblSendMailOK.Visible
        txtSubjectString.Text = recSetting.str62_SubjectString.Trim
        ' Each path and mail string goes through pIn2String with the same arguments that
        ' UpdateSetting uses when it saves the value.
        txtShareFolderSetting.Text = pIn2String(recSetting.str21_ShareFolderSetting, False, "", False)
        txtShareFolderLog.Text = pIn2String(recSetting.str22_ShareFolderSendLogFolder, False, "", False)
        chkMailSend.Checked = recSetting.bol60_SendMailFlg
        TxtSMTPAddr.Text = pIn2String(recSetting.str70_SMTP_SERVER, False, "", False)
        TxtSMTPUser.Text = pIn2String(recSetting.str71_SMTP_USER, False, "", False)
        TxtSMTPPass.Text = pIn2String(recSetting.str72_SMTP_PASSWORD, False, "", False)
        TxtSMTPPort.Text = recSetting.int74_SMTP_PORT.ToString
        ChkSMTPSSL.Checked = recSetting.bol73_SMTP_SSL
        TxtSendtoMailAddr.Text = pIn2String(recSetting.str80_MAIL_TO, False, "", False)
        TxtFromMailAddr.Text = pIn2String(recSetting.str81_MAIL_FROM, False, "", False)
        mbolReadData = False
    End Sub

    ''' <summary>
    ''' Collects every control into a new record and saves it. The result stays failed unless
    ''' pSaveSetting returns something other than failed.
    ''' </summary>
    Private Function UpdateSetting() As eRetCode
        UpdateSetting = eRetCode.failed

        Dim recSetting As pinfSetting = New pinfSetting
        Dim bolComm As Boolean = lblComm.Visible
        Dim I As Integer = 0
        Dim strSaveService() As String = Nothing
        ' This mapping mirrors GetSetting field for field, so a new setting must be added to both
        ' methods and, if it has a range, to ChkFrom.
        recSetting.int02_CPUPar = pIn2Number(txtCPU.Text)
        recSetting.int03_MemoryPar = pIn2Number(txtMemory.Text)
        recSetting.int04_Network_SendPar = pIn2Number(txtNWSend.Text)
        recSetting.int05_Network_ReceivedPar = pIn2Number(txtNWReceived.Text)
        recSetting.int06_Disk_IOPar = pIn2Number(txtDiskIO.Text)
        recSetting.int10_DiskCPar = pIn2Number(txtDriveC.Text)
        recSetting.int12_DiskC_LIMIT_GB = pIn2Number(txtDiskC_GB.Text)
        recSetting.int11_DiskOtherPar = pIn2Number(txtDriveOther.Text)
        recSetting.int13_DiskOther_LIMIT_GB = pIn2Number(txtDISKOther_GB.Text)
        recSetting.int14_Paging_File = pIn2Number(txtPageingFile.Text)
        recSetting.int15_LanSpeedMaxMB = pIn2Number(txtLanSpeedMaxMB.Text)

        recSetting.int02_CPUHour = pIn2Number(txtCPUHour.Text)
        recSetting.int03_MemoryHour = pIn2Number(txtMemoryHour.Text)
        recSetting.int04_Network_SendHour = pIn2Number(txtNWSendHour.Text)
        recSetting.int05_Network_ReceivedHour = pIn2Number(txtNWReceivedHour.Text)
        recSetting.int06_Disk_IOHour = pIn2Number(txtDiskIOHour.Text)
        recSetting.int10_DiskCHour = pIn2Number(txtDriveCHour.Text)

        recSetting.int02_CPUMinute = pIn2Number(txtCPUMinute.Text)
        recSetting.int03_MemoryMinute = pIn2Number(txtMemoryMinute.Text)
        recSetting.int04_Network_SendMinute = pIn2Number(txtNWSendMinute.Text)
        recSetting.int05_Network_ReceivedMinute = pIn2Number(txtNWReceivedMinute.Text)
        recSetting.int06_Disk_IOMinute = pIn2Number(txtDiskIOMinute.Text)
        recSetting.int10_DiskCMinute = pIn2Number(txtDriveCMinute.Text)

        recSetting.int00_TimeInterValMinute = pIn2Number(txtMinute.Text)
        recSetting.int01_Send_Err_Count = pIn2Number(txtCount.Text)
        recSetting.int51_LogDeleteMonth = pIn2Number(txtLogDeleteMonth.Text)

        recSetting.str21_ShareFolderSetting = pIn2String(txtShareFolderSetting.Text, False, "", False)
        recSetting.str22_ShareFolderSendLogFolder = pIn2String(txtShareFolderLog.Text, False, "", False)
        recSetting.bol60_SendMailFlg = chkMailSend.Checked
        ' The test-mail status is saved from the label's visibility, which only a successful
        ' SendTestMail sets to True.
        recSetting.bol61_SendMailTestStatus = lblSendMailOK.Visible
        recSetting.str62_SubjectString = txtSubjectString.Text.Trim
        recSetting.str70_SMTP_SERVER = pIn2String(TxtSMTPAddr.Text, False, "", False)
        recSetting.str71_SMTP_USER = pIn2String(TxtSMTPUser.Text, False, "", False)
        recSetting.str72_SMTP_PASSWORD = pIn2String(TxtSMTPPass.Text, False, "", False)
        recSetting.int74_SMTP_PORT = pIn2Number(TxtSMTPPort.Text)
        recSetting.bol73_SMTP_SSL = ChkSMTPSSL.Checked
        recSetting.str80_MAIL_TO = pIn2String(TxtSendtoMailAddr.Text, False, "", False)
        recSetting.str81_MAIL_FROM = pIn2String(TxtFromMailAddr.Text, False, "", False)

        ' In the other mode the COMM flags and the service list are not collected, and the record
        ' keeps the default values of a new pinfSetting.
        If bolComm = False Then
            recSetting.bol02_COMM_CPU = chkCPU.Checked
            recSetting.bol03_COMM_MEMORY = chkMemory.Checked
            recSetting.bol04_COMM_NETWORK_SEND = chkNWSend.Checked
            recSetting.bol05_COMM_NETWORK_RECEIVED = chkNWReceived.Checked
            recSetting.bol06_COMM_DISK_IO = chkDiskIO.Checked
            recSetting.bol10_COMM_DISK_C = chkDriveC.Checked
            recSetting.bol11_COMM_DISK_OTHER = chkOther.Checked
            recSetting.bol14_COMM_PAGING_FILE = chkPageingFile.Checked
            recSetting.bol15_COMM_LAN_SPEED_MAX_MB = chkLanSpeedMaxMB.Checked
            recSetting.bol20_COMM_MAIL_SETTING = chkCommMail.Checked

            recSetting.bol00_COMM_TIME_INTERVAL_MINUTE = chkMinute.Checked
            recSetting.bol01_COMM_SEND_ERR_COUNT = chkCount.Checked

            ' An empty selection is passed on as a one-element array holding an empty string,
            ' never as Nothing.
            ReDim strSaveService(0)
            strSaveService(0) = ""

            If lstServiceSelect.Items.Count = 0 Then
            Else
                ' For a non-empty selection the array is resized to the item count and filled in
                ' display order, which is sorted after GetSetting.
                ReDim strSaveService(lstServiceSelect.Items.Count - 1)
                For I = 0 To lstServiceSelect.Items.Count - 1
                    strSaveService(I) = lstServiceSelect.Items(I)
                Next
            End If

            ' Called with False, the routine receives the selection to store, which is the
            ' opposite direction from the True call in GetSetting.
            pGetSaveServiceList(False, strSaveService)
        Else

        End If

        ' The record is saved in both modes, and bolComm tells pSaveSetting which mode it came
        ' from.
        pRetVal = pSaveSetting(recSetting, bolComm)

        If pRetVal = eRetCode.failed Then
            Exit Function
        End If
        UpdateSetting = eRetCode.ok
    End Function

    ''' <summary>
    ''' Lists the display name of every service on the machine in lstServiceAll, as returned by
    ''' ServiceController.GetServices.
    ''' </summary>
    Private Sub SetServiceList()
        Dim sca() As System.ServiceProcess.ServiceController = Nothing
        Dim sc As System.ServiceProcess.ServiceController
        'サービスの一覧を取得する
        lstServiceAll.Items.Clear()
        lstServiceAll.Sorted = False
        ' Any exception from the service query is ignored, so the list may be empty or partial. It
        ' is still sorted at the end.
        Try
            sca = System.ServiceProcess.ServiceController.GetServices()
            'コンピュータ上のサービスの表示名を一覧に追加する
            For Each sc In sca
                lstServiceAll.Items.Add(sc.DisplayName)
            Next
        Catch ex As Exception
        End Try
        lstServiceAll.Sorted = True
    End Sub

    ''' <summary>
    ''' Places one group of text boxes in the tab order and takes the other group out. The
    ''' threshold, hour, minute, interval, count and LAN-speed boxes get the given value, and the
    ''' log and mail boxes get its opposite.
    ''' </summary>
    Private Sub SetHeaderTextBoxTabStop(ByVal bolTrue As Boolean)
        txtCPU.TabStop = bolTrue
        txtMemory.TabStop = bolTrue
        txtNWSend.TabStop = bolTrue
        txtNWReceived.TabStop = bolTrue
        txtDiskIO.TabStop = bolTrue
        txtDriveC.TabStop = bolTrue
        txtDiskC_GB.TabStop = bolTrue
        txtDriveOther.TabStop = bolTrue
        txtDISKOther_GB.TabStop = bolTrue
        txtPageingFile.TabStop = bolTrue
        txtCPUHour.TabStop = bolTrue
        txtMemoryHour.TabStop = bolTrue
        txtNWSendHour.TabStop = bolTrue
        txtNWReceivedHour.TabStop = bolTrue
        txtDiskIOHour.TabStop = bolTrue
        txtDriveCHour.TabStop = bolTrue
        txtCPUMinute.TabStop = bolTrue
        txtMemoryMinute.TabStop = bolTrue
        txtNWSendMinute.TabStop = bolTrue
        txtNWReceivedMinute.TabStop = bolTrue
        txtDiskIOMinute.TabStop = bolTrue
        txtDriveCMinute.TabStop = bolTrue
        txtMinute.TabStop = bolTrue
        txtCount.TabStop = bolTrue
        txtLanSpeedMaxMB.TabStop = bolTrue

        txtLogDeleteMonth.TabStop = Not bolTrue
        txtSubjectString.TabStop = Not bolTrue
        TxtSMTPAddr.TabStop = Not bolTrue
        TxtSMTPUser.TabStop = Not bolTrue
        TxtSMTPPass.TabStop = Not bolTrue
        TxtSMTPPort.TabStop = Not bolTrue
        TxtSendtoMailAddr.TabStop = Not bolTrue
        TxtFromMailAddr.TabStop = Not bolTrue
    End Sub
    'メールの送信テスト
    Private Sub SendTestMail()
        Dim infMail As pinfMail = New pinfMail
        Dim str_Message As String = ""

        ' The status is reset to "not tested" before sending, so a failed or interrupted attempt
        ' cannot leave an earlier success showing. DoEvents repaints the labels before the send,
        ' which may take some time.
        lblSendMailOK.Visible = False
        lblNoSendMail.Visible = True

        Application.DoEvents()

        ' Every value is read directly from the current text boxes, so a test can run on settings
        ' that have not been saved yet.
        infMail.Smtp = TxtSMTPAddr.Text.Trim
        infMail.SMTPUser = TxtSMTPUser.Text.Trim
        infMail.SMTPPass = TxtSMTPPass.Text.Trim
        infMail.SMTPPort = pIn2Number(TxtSMTPPort.Text)
        infMail.bolSMTPSSL = ChkSMTPSSL.Checked
        infMail.Mailfrom = TxtFromMailAddr.Text.Trim
        infMail.Mailto = TxtSendtoMailAddr.Text.Trim

        infMail.Subject = "※テスト※.監視ツールテストメール"
        infMail.Body = "テストメールです."

        ' pSendMailSurveillance returns a status and writes any error text into str_Message, which
        ' is shown as is when the send fails.
        pRetVal = pSendMailSurveillance(infMail, str_Message, 120000)
        If pRetVal = eRetCode.failed Then
            MessageBox.Show(Me, str_Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Only a successful send sets the OK label. ChkFrom requires it before accepting mail
            ' settings, and UpdateSetting stores it as the test status.
            lblSendMailOK.Visible = True
            str_Message = "正常に送信しました."
            MessageBox.Show(Me, str_Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Keeps the two status labels in opposite states after either outcome.
        lblNoSendMail.Visible = Not lblSendMailOK.Visible
    End Sub

#Region " コンポーネント デザイナで必要です。"
    '---------------------------------------------------------------------------------------------------------------------

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's components container is disposed only on an explicit dispose call. The
        ' Finally block makes sure the base form is disposed even if that step throws.
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
