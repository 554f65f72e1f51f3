' Partial form that edits the monitoring and mail settings and tracks unsaved edits. Load sizes
' and lays out the controls, restores the saved window position, and picks common or individual
' mode from the first command-line argument. Shown runs the one-time loading through
' SetServiceList and GetSetting. Control events then show lblChange as the unsaved-changes flag,
' and cmdUpdate validates with ChkFrom and saves with UpdateSetting. mbolEvents blocks re-entry
' into the longer handlers, and mbolReadData stops change tracking while it is True.
Option Strict Off
Option Explicit On

Imports common_lib.basCommForm
Imports common_lib.basComm
Imports common_lib.basFile
Imports common_lib.basSQL

Imports System.IO
Imports System.Management  'WMI

Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each guarded handler tests this flag, returns at once if it is set, and otherwise sets it
    ''' and clears it when done. This stops a second click, or a double-click routed to a button
    ''' handler, from running while the first is still inside DoEvents or a message box.
    ''' </summary>
    Dim mbolEvents As Boolean = False   'イベント制御用(処理中はtrueにし、再入を抑止する)
    ''' <summary>
    ''' Set on the first pass through Shown. Until then lstErr_SelectedIndexChanged ignores
    ''' selection changes.
    ''' </summary>
    Dim mbolShown As Boolean = False   'イベント制御用(一回だけ通らす)
    ''' <summary>
    ''' In this file it is only ever cleared, on Enter or Down in KeyDown.
    ''' </summary>
    Dim mbolKeyReturn As Boolean = False  'returnキー押下

    ''' <summary>
    ''' While True, every TextChanged and CheckedChanged handler here skips setting lblChange.
    ''' Values loaded into controls are therefore not counted as user edits.
    ''' </summary>
    Dim mbolReadData As Boolean = False                '参照中
    ''' <summary>
    ''' The three TextChanged handlers return early while this is True, so edits made under it never
    ''' show lblChange.
    ''' </summary>
    Dim mbolTextValueChange As Boolean = False         'MaskEditBox値変更

    'フォーム位置(小)
    Dim mFORM_HEIGHT As Integer = 620                     '高さ
    ''' <summary>
    ''' Base client size. Load adds the status bar height to mFORM_HEIGHT before applying it. With a
    ''' 22-pixel bar the form becomes 665 by 642.
    ''' </summary>
    Dim mFORM_WIDTH As Integer = 665                    '幅

    ''' <summary>
    ''' Uses the same flag arguments as the eGet call in Load, with eSave in place of eGet. What
    ''' Load restores therefore matches what is stored here.
    ''' </summary>
    Private Sub frmSetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '終了時フォーム位置の保存
        pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Runs before the form is shown. It only arranges controls and picks the mode; the settings
    ''' are loaded later in Shown.
    ''' </summary>
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strArg() As String
        '開始時フォーム位置
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False)

        ' Load runs once per form instance, so the height grows only once. A second pass would add
        ' the status bar height again.
        mFORM_HEIGHT += objStatusBar.Height

        Me.Width = mFORM_WIDTH
        Me.Height = mFORM_HEIGHT

        ' lblIndividual is placed exactly over lblComm. Only one of them is visible, as set by the
        ' line assigning lblComm.Visible below.
        lblIndividual.Left = lblComm.Left
        lblIndividual.Top = lblComm.Top
        lblMessage.Visible = False

        lblMessageStatus.Visible = False

        ' Key events reach the form before the focused control. This is what lets
        ' frmSetting_KeyDown handle Enter and arrow navigation for every field.
        Me.KeyPreview = True                   'キーをフォームで集中して受けとる
        Me.AllowDrop = True                       'ドラッグ＆ドロップ (Drag and Drop)を許可する

        ' The two share-folder boxes accept drops. Their DragEnter handlers allow Copy only when
        ' the data carries file paths.
        txtShareFolderLog.AllowDrop = True
        txtShareFolderSetting.AllowDrop = True
        lblChange.Visible = False

        cmdCloseErr.Visible = False
        ' cmdCloseErr and lstErr sit over panCheck, so the error list covers the check panel when
        ' shown.
        cmdCloseErr.Left = panCheck.Left
        cmdCloseErr.Top = panCheck.Top

        ' The list sits 15% of the button height below the button top. Option Strict Off converts
        ' the Double result to Integer with banker's rounding. A button at top 10 with height 30
        ' gives 10 + 34.5 = 44.5, which rounds to 44.
        lstErr.Top = cmdCloseErr.Top + (cmdCloseErr.Height * 1.15)
        lstErr.Left = panCheck.Left
        lstErr.Visible = False

        ' panService is stacked on panCommMail. cmdSettingMail and cmdSettingService switch
        ' between them by toggling Visible.
        panService.Left = panCommMail.Left
        panService.Top = panCommMail.Top

        ' Element 0 is the program path, so a length of 1 means no arguments were given. Only a
        ' first argument equal to "COMM" in any letter case ("comm", "Comm") selects common mode.
        ' Any other argument falls back to individual mode, like no argument.
        strArg = Environment.GetCommandLineArgs
        If strArg.Length = 1 Then
            lblIndividual.Visible = True
            chkCommMail.Visible = True
            Me.Text = Me.Text & " 【個別】"
        ElseIf strArg(1).ToUpper = "COMM" Then
            lblIndividual.Visible = False
            Me.Text = Me.Text & " 【共通】"
            chkCommMail.Visible = False
            ' chkCommMail is hidden and forced off in common mode, so no hidden common-mail value
            ' stays checked.
            chkCommMail.Checked = False
        Else
            lblIndividual.Visible = True
            chkCommMail.Visible = True
            Me.Text = Me.Text & " 【個別】"
        End If
        ' The two mode labels are always opposite. panCheck follows individual mode, so the check
        ' panel is hidden in common mode.
        lblComm.Visible = Not lblIndividual.Visible
        panCheck.Visible = lblIndividual.Visible

        lblSendMailOK.Visible = False
        lblNoSendMail.Visible = False

        ' The title is built up in steps: base text, then the mode tag, then the version. Each
        ' step appends to the last.
        Me.Text = Me.Text & " ver : " & pGetAppVersion(False)

        panService.Visible = False

    End Sub

    ''' <summary>
    ''' Loading is done here rather than in Load, so the window is already on screen while the "準備中"
    ''' message is displayed.
    ''' </summary>
    Private Sub frmSetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If mbolShown = False Then
            mbolShown = True
            ' Activate and DoEvents let the window paint and come to front before the buttons are
            ' disabled and the slow loading starts.
            Me.Activate()
            Application.DoEvents()
            pEnabledCommandBoutton(Me, False, False, True)
            pShowMessageLabel(Me, lblMessage, True, "準備中です...", 3)

            ' SetServiceList is called before GetSetting. Keep this order if either one fills the
            ' service lists the other uses.
            SetServiceList()
            GetSetting()
            ' The first field is selected only when it holds text after loading.
            If txtCPU.Text.Trim.Length = 0 Then
            Else
                txtCPU.SelectAll()
            End If

            lblMessageStatus.Visible = True
            lblMessageStatus.Text = " " & pGetAppPath()


            Application.DoEvents()
        End If
        ' These two lines sit outside the one-time block. They run on every Shown and re-enable
        ' the buttons that were disabled above.
        pEnabledCommandBoutton(Me, True, False, True)
        pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)

    End Sub

    Private Sub frmSetting_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Or here evaluates both sides (no short-circuit), which is harmless for these
        ' comparisons. Enter and Down move to the next control in tab order, wrapping at the end.
        ' Shift+Enter moves backward. The test compares Modifiers for equality, so
        ' Ctrl+Shift+Enter still moves forward.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then      'Enterキー, Downキー
            mbolKeyReturn = False
            Dim bolForward As Boolean = If(e.Modifiers = Keys.Shift, False, True)
            Me.SelectNextControl(Me.ActiveControl, bolForward, True, True, True)
            ' Marks only the KeyDown as handled. The Enter character still reaches KeyPress, which
            ' is why the TextBox KeyPress handlers below swallow it again.
            e.Handled = True

        ElseIf e.KeyCode = Keys.Up Then   'UP
            ' Up moves backward but does not set e.Handled, so the focused control also receives
            ' the Up key.
            Me.SelectNextControl(Me.ActiveControl, False, True, True, True)

        End If
    End Sub

    '終了
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    '変更内容を保存
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim strMsg As String = ""

        If mbolEvents = True Then Exit Sub

        mbolEvents = True
        ' Focus goes to txtCPU before the check, so the field being edited has lost focus by the
        ' time ChkFrom runs.
        txtCPU.Focus()

        If lblChange.Visible = False Then
            strMsg = "変更されていません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            pEnabledCommandBoutton(Me, False, False, True)
            pShowMessageLabel(Me, lblMessage, True, "チェック中です...", 3)

            ' pRetVal is shared, not local. ChkFrom's result is tested here, then replaced by
            ' UpdateSetting's result.
            pRetVal = ChkFrom()
            If pRetVal = eRetCode.failed Then
            Else
                pShowMessageLabel(Me, lblMessage, True, "保存中です...", 3)
                pRetVal = UpdateSetting()
                If pRetVal = eRetCode.failed Then
                Else
                    ' If either step reports failure, lblChange stays visible, so the user can
                    ' retry and the edits are still counted as unsaved.
                    lblChange.Visible = False
                End If

            End If
        End If

        ' Buttons, message label and re-entry flag are restored on every path through the method,
        ' including "not changed" and failed checks.
        pEnabledCommandBoutton(Me, True, False, True)
        pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        mbolEvents = False
    End Sub

    'メールテスト() 
    Private Sub CmdSendTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSendTest.Click

        If mbolEvents = True Then Exit Sub
        mbolEvents = True

        pEnabledCommandBoutton(Me, False, False, True)
        pShowMessageLabel(Me, lblMessage, True, "チェック中です...", 3)

        SendTestMail()


        pEnabledCommandBoutton(Me, True, False, True)
        pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)

        mbolEvents = False

    End Sub

    '全てチェック
    Private Sub cmdChkSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChkSelectAll.Click

        ' Each assignment that actually changes a box raises its CheckedChanged handler. That
        ' handler recolors the box and, unless mbolReadData is set, shows lblChange. Boxes already
        ' checked raise nothing. chkMailSend, ChkSMTPSSL and chkCommMail are not part of this set.
        chkCPU.Checked = True               ' 1 CPU使用率.                              =True
        chkMemory.Checked = True            ' 2 メモリー使用率.                          =True
        chkNWSend.Checked = True            ' 3 使用帯域（送信）.                        =True
        chkNWReceived.Checked = True        ' 4 使用帯域（受信）.                        =True
        chkDiskIO.Checked = True            ' 5 ディスクI/O
        chkDriveC.Checked = True            ' 6 ドライブ（ドライブC）.                   =True
        chkOther.Checked = True             ' 7 ドライブ他.
        chkPageingFile.Checked = True       ' 8 ページングファイル.                     =True
        chkMinute.Checked = True            ' 9 同じ警告が出た場合の通知間隔.           =True
        chkCount.Checked = True             '10 同じ警告が回数.                         =True
        chkLanSpeedMaxMB.Checked = True     '11 チェックするNIC回線速度.                =True

        txtCPU.Focus()
    End Sub

    '全てチェック解除
    Private Sub cmdChkUnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChkUnSelectAll.Click
        ' Mirror of the select-all handler for the same eleven boxes. Only boxes that were checked
        ' raise CheckedChanged and mark the form changed.
        chkCPU.Checked = False              ' 1 CPU使用率.
        chkMemory.Checked = False           ' 2 メモリー使用率.
        chkNWSend.Checked = False           ' 3 使用帯域（送信）.
        chkNWReceived.Checked = False       ' 4 使用帯域（受信）.
        chkDiskIO.Checked = False           ' 5 ディスクI/O
        chkDriveC.Checked = False           ' 6 ドライブ（ドライブC）.
        chkOther.Checked = False            ' 7 ドライブ他.
        chkPageingFile.Checked = False      ' 8 ページングファイル.
        chkMinute.Checked = False           ' 9 同じ警告が出た場合の通知間隔.
        chkCount.Checked = False            '10 同じ警告が回数.
        chkLanSpeedMaxMB.Checked = False    '11 チェックするNIC回線速度.

        txtCPU.Focus()

    End Sub

    'サービス定期更新() 追加 >>
    Private Sub cmdAdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd1.Click
        If mbolEvents = True Then Exit Sub

        '追加
        mbolEvents = True

        If lstServiceAll.Items.Count = 0 Then
        Else

            ' lblChange is shown after this call whatever the list held before. Adding an entry
            ' already present still marks the form changed.
            pAddListBoxItem(lstServiceAll.Text, lstServiceSelect, True, False, True, False, False, False, True)
            lblChange.Visible = True

        End If
        mbolEvents = False
    End Sub

    'サービス定期更新() 削除 <<
    Private Sub cmdDel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel1.Click
        Dim strMsg As String = ""
        Dim strListBoxText As String = ""

        If mbolEvents = True Then Exit Sub

        mbolEvents = True

        If lstServiceSelect.Items.Count = 0 Then
        Else
            Try
                strListBoxText = lstServiceSelect.Text
                ' Removing by value takes out the first matching item. Any exception is swallowed,
                ' and lblChange is then left as it was.
                lstServiceSelect.Items.Remove(strListBoxText)
                lblChange.Visible = True
            Catch ex As Exception

            End Try

        End If
        mbolEvents = False
    End Sub

    'サービス定期更新() 全てクリア <<
    Private Sub cmdDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelAll.Click
        lstServiceSelect.Items.Clear()
        lblChange.Visible = True
    End Sub

    'エラーのクリア
    Private Sub cmdCloseErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseErr.Click
        lstErr.Visible = False
        txtCPU.Focus()
    End Sub

    Private Sub cmdSettingMail_Click(sender As Object, e As EventArgs) Handles cmdSettingMail.Click
        ' Shows the mail panel and hides the service panel that shares its position. The focus
        ' target is inside the panel just shown.
        panCommMail.Visible = True
        panService.Visible = False
        Application.DoEvents()
        panCommMail.BringToFront()
        txtLogDeleteMonth.Focus()
    End Sub

    Private Sub cmdSettingService_Click(sender As Object, e As EventArgs) Handles cmdSettingService.Click
        panCommMail.Visible = False
        panService.Visible = True
        Application.DoEvents()
        panService.BringToFront()
        lstServiceSelect.Focus()
    End Sub

    '「lstServiceAll」のダブルクリックイベント
    Private Sub lstServiceAll_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstServiceAll.DoubleClick
        ' Routes through the button handler, so the double-click gets the same re-entry guard and
        ' empty-list check.
        cmdAdd1_Click(sender, e)
    End Sub

    Private Sub lstServiceSelect_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstServiceSelect.DoubleClick
        cmdDel1_Click(sender, e)
    End Sub

    'drag and drop() 
    Private Sub txtShareFolderLog_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtShareFolderLog.DragDrop
        ' DragEnter allows a drop only when FileDrop data is present, so by this point the data is
        ' an array of paths.
        Dim strDropPath() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())   'path
        Dim FileAtt As System.IO.FileAttributes
        Dim strMsg As String = ""
        Dim bolOK As Boolean = False

        Application.DoEvents()

        '複数のファイルをチェックする()
        If strDropPath.Length > 1 Then
            strMsg = "複数のフォルダは登録できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            'フォルダかファイルかを調べる
            FileAtt = System.IO.File.GetAttributes(strDropPath(0))
            ' The Directory bit is tested with a mask, because a folder may carry other attribute
            ' bits as well, such as ReadOnly.
            If (FileAtt And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                '共有フォルダのみ
                If strDropPath(0).IndexOf(":\") > -1 Then
                    strMsg = "共有フォルダ以外は登録できません."
                Else
                    txtShareFolderLog.Text = strDropPath(0)
                    bolOK = True
                End If
            Else
                strMsg = "ファイルは登録できません."
            End If
            If bolOK = False Then
                ' The form is activated before the warning so the message box appears over it. The
                ' multiple-path branch above shows its warning without this step.
                Me.Activate()
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                lblChange.Visible = True
            End If
        End If
        txtShareFolderLog.Focus()
        Application.DoEvents()

    End Sub

    Private Sub txtShareFolderLog_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtShareFolderLog.DragEnter
        ' Without setting Effect, the effect stays None and DragDrop is not raised. Non-file drags
        ' are refused here.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
    ''' <summary>
    ''' Same rules as txtShareFolderLog_DragDrop: one folder, network paths only. A valid drop
    ''' writes into txtShareFolderSetting and shows lblChange.
    ''' </summary>
    Private Sub txtShareFolderSetting_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtShareFolderSetting.DragDrop
        Dim strDropPath() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())   'path
        Dim FileAtt As System.IO.FileAttributes
        Dim strMsg As String = ""
        Dim bolOK As Boolean = False

        Application.DoEvents()
        '複数のファイルをチェックする()
        If strDropPath.Length > 1 Then
            strMsg = "複数のフォルダは登録できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            'フォルダかファイルかを調べる
            FileAtt = System.IO.File.GetAttributes(strDropPath(0))
            If (FileAtt And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                '共有フォルダのみ
                If strDropPath(0).IndexOf(":\") > -1 Then
                    strMsg = "共有フォルダ以外は登録できません."
                Else
                    txtShareFolderSetting.Text = strDropPath(0)
                    bolOK = True
                End If
            Else
                strMsg = "ファイルは登録できません."
            End If
            If bolOK = False Then
                Me.Activate()
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                lblChange.Visible = True
            End If
        End If

        txtShareFolderSetting.Focus()
        Application.DoEvents()

    End Sub

    Private Sub txtShareFolderSetting_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtShareFolderSetting.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected error line as a tooltip, so long messages can be read in full. It does
    ''' nothing during loading or before the first Shown.
    ''' </summary>
    Private Sub lstErr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstErr.SelectedIndexChanged
        If mbolReadData = True Then Exit Sub
        If mbolShown = False Then Exit Sub

        If lstErr.Items.Count = 0 Then
        Else
            objToolTip.SetToolTip(lstErr, lstErr.Text.Trim())

        End If
    End Sub

    Private Sub TextBoxAll_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDISKOther_GB.KeyPress, txtDiskC_GB.KeyPress, txtDiskIO.KeyPress, txtDriveC.KeyPress, txtDriveOther.KeyPress, txtLanSpeedMaxMB.KeyPress, txtMemory.KeyPress, txtNWReceived.KeyPress, txtNWSend.KeyPress, txtPageingFile.KeyPress, _
            txtCPU.KeyPress, txtCount.KeyPress, txtMinute.KeyPress, txtLogDeleteMonth.KeyPress, TxtFromMailAddr.KeyPress, TxtSendtoMailAddr.KeyPress, TxtSMTPAddr.KeyPress, TxtSMTPPass.KeyPress, TxtSMTPPort.KeyPress, TxtSMTPUser.KeyPress

        ' Swallows Enter and Escape characters in these boxes, so a single-line TextBox does not
        ' act on them. Navigation on Enter is done in frmSetting_KeyDown instead.
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Escape) Then e.Handled = True
    End Sub

    Private Sub TextBoxHour_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDiskIOHour.KeyPress, txtDriveCHour.KeyPress, txtCPUHour.KeyPress, txtMemoryHour.KeyPress, txtNWSendHour.KeyPress, txtNWReceivedHour.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Escape) Then e.Handled = True
    End Sub

    Private Sub TextBoxMinute_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCPUMinute.KeyPress, txtMemoryMinute.KeyPress, txtNWSendMinute.KeyPress, txtNWReceivedMinute.KeyPress, txtDiskIOMinute.KeyPress, txtDriveCMinute.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Escape) Then e.Handled = True
    End Sub

    'MainTextBoxTextChanged()        
    Private Sub TextBoxAll_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDISKOther_GB.TextChanged, txtDiskC_GB.TextChanged, txtDiskIO.TextChanged, txtDriveC.TextChanged, txtDriveOther.TextChanged, txtLanSpeedMaxMB.TextChanged, txtMemory.TextChanged, txtNWReceived.TextChanged, txtNWSend.TextChanged, txtPageingFile.TextChanged, _
            txtCPU.TextChanged, txtCount.TextChanged, txtMinute.TextChanged, txtLogDeleteMonth.TextChanged, TxtFromMailAddr.TextChanged, TxtSendtoMailAddr.TextChanged, TxtSMTPAddr.TextChanged, TxtSMTPPass.TextChanged, TxtSMTPPort.TextChanged, TxtSMTPUser.TextChanged, txtSubjectString.TextChanged

        If mbolReadData = True Then Exit Sub            '参照中
        If mbolTextValueChange = True Then Exit Sub     'MaskedEditBox変更
        ' These checks test the focused control, not the sender. Text changed by code while focus
        ' is elsewhere, or while the focused control is disabled, is not counted as an edit.
        If IsNothing(Me.ActiveControl) Then Exit Sub
        If Me.ActiveControl.Enabled = False Then Exit Sub

        '値変更時() 
        If mbolTextValueChange = False Then
            lblChange.Visible = True
        Else
            ''コード値変更時(コードtext, 名称のセットをしない)
        End If

    End Sub

    Private Sub TextBoxHour_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDiskIOHour.TextChanged, txtDriveCHour.TextChanged, txtCPUHour.TextChanged, txtMemoryHour.TextChanged, txtNWSendHour.TextChanged, txtNWReceivedHour.TextChanged

        If mbolReadData = True Then Exit Sub            '参照中
        If mbolTextValueChange = True Then Exit Sub     'MaskedEditBox変更
        If IsNothing(Me.ActiveControl) Then Exit Sub
        If Me.ActiveControl.Enabled = False Then Exit Sub

        '値変更時() 
        If mbolTextValueChange = False Then
            lblChange.Visible = True
        Else
            ''コード値変更時(コードtext, 名称のセットをしない)
        End If


    End Sub

    Private Sub TextBoxMinute_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCPUMinute.TextChanged, txtMemoryMinute.TextChanged, txtNWSendMinute.TextChanged, txtNWReceivedMinute.TextChanged, txtDiskIOMinute.TextChanged, txtDriveCMinute.TextChanged

        If mbolReadData = True Then Exit Sub            '参照中
        If mbolTextValueChange = True Then Exit Sub     'MaskedEditBox変更
        If IsNothing(Me.ActiveControl) Then Exit Sub
        If Me.ActiveControl.Enabled = False Then Exit Sub

        '値変更時() 
        If mbolTextValueChange = False Then
            lblChange.Visible = True
        Else
            ''コード値変更時(コードtext, 名称のセットをしない)
        End If


    End Sub

    '「txtDISKOther_GB, txtDiskC_GB」フォーカスを取得 
    Private Sub TextBoxHeader_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDISKOther_GB.GotFocus, txtDiskC_GB.GotFocus, txtDiskIO.GotFocus, txtDriveC.GotFocus, txtDriveOther.GotFocus, txtLanSpeedMaxMB.GotFocus, txtMemory.GotFocus, txtNWReceived.GotFocus, txtNWSend.GotFocus, txtPageingFile.GotFocus, _
            txtCPU.GotFocus, txtCount.GotFocus, txtMinute.GotFocus
        Dim strName As String = ""

        Try
            ' The focused control is cast, not sender. If it is not a TextBox, the cast throws and
            ' the empty Catch ends the handler without changing anything.
            Dim objTxt1 As TextBox = CType(Me.ActiveControl, TextBox)
            objTxt1.ImeMode = ImeMode.Off
            If objTxt1.ReadOnly = True Then
            Else
                strName = Me.ActiveControl.Name.ToLower

                Select Case strName
                    Case "txtcpu"
                    Case Else
                End Select
            End If

            ' Empty boxes are not selected. Boxes with text have all of it selected, so the first
            ' key typed replaces the old value.
            If objTxt1.Text.Length = 0 Then
            Else
                objTxt1.SelectAll()
            End If

            Application.DoEvents()

            'Tab stop off
            If objTxt1.TabStop = False Then
                SetHeaderTextBoxTabStop(True)
            End If

        Catch ex As Exception
        End Try
    End Sub

    '「txtDiskIOHour, txtDriveCHour」フォーカスを取得 
    Private Sub TextBoxHour_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDiskIOHour.GotFocus, txtDriveCHour.GotFocus, txtCPUHour.GotFocus, txtMemoryHour.GotFocus, txtNWSendHour.GotFocus, txtNWReceivedHour.GotFocus
        Dim strName As String = ""

        Try
            Dim objTxt1 As TextBox = CType(Me.ActiveControl, TextBox)
            objTxt1.ImeMode = ImeMode.Off
            If objTxt1.ReadOnly = True Then
            Else
                strName = Me.ActiveControl.Name.ToLower

                Select Case strName
                    Case "txtcpu"
                    Case Else
                End Select
            End If

            If objTxt1.Text.Length = 0 Then
            Else
                objTxt1.SelectAll()
            End If

            Application.DoEvents()

            'Tab stop off
            If objTxt1.TabStop = False Then
                SetHeaderTextBoxTabStop(True)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the hour boxes for the per-item minute boxes, including the cast of
    ''' ActiveControl and the silent Catch.
    ''' </summary>
    Private Sub TextBoxMinute_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCPUMinute.GotFocus, txtMemoryMinute.GotFocus, txtNWSendMinute.GotFocus, txtNWReceivedMinute.GotFocus, txtDiskIOMinute.GotFocus, txtDriveCMinute.GotFocus
        Dim strName As String = ""

        Try
            Dim objTxt1 As TextBox = CType(Me.ActiveControl, TextBox)
            objTxt1.ImeMode = ImeMode.Off
            If objTxt1.ReadOnly = True Then
            Else
                strName = Me.ActiveControl.Name.ToLower

                Select Case strName
                    Case "txtcpu"
                    Case Else
                End Select
            End If

            If objTxt1.Text.Length = 0 Then
            Else
                objTxt1.SelectAll()
            End If

            Application.DoEvents()

            'Tab stop off
            If objTxt1.TabStop = False Then
                SetHeaderTextBoxTabStop(True)
            End If

        Catch ex As Exception
        End Try

    End Sub

    '「txtSMTPPort, TxtFromMailAddr,, TxtSendtoMailAddr, TxtSMTPPass, TxtSMTPUser, TxtSMTPAddr」フォーカスを取得 
    Private Sub TextBoxComm_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogDeleteMonth.GotFocus, TxtSMTPPort.GotFocus, TxtFromMailAddr.GotFocus, TxtSendtoMailAddr.GotFocus, TxtSMTPPass.GotFocus, TxtSMTPUser.GotFocus, TxtSMTPAddr.GotFocus

        Dim strName As String = ""

        Try
            Dim objTxt1 As TextBox = CType(Me.ActiveControl, TextBox)

            objTxt1.ImeMode = ImeMode.Off
            If objTxt1.ReadOnly = True Then
            Else
                strName = Me.ActiveControl.Name.ToLower

                Select Case strName
                    Case "txtcpu"
                    Case Else
                End Select
            End If

            If objTxt1.Text.Length = 0 Then
            Else
                objTxt1.SelectAll()
            End If

            Application.DoEvents()

            'Tab stop off
            If objTxt1.TabStop = False Then
                SetHeaderTextBoxTabStop(False)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The color is set before the mbolReadData test. Loaded values therefore still show green when
    ''' checked, but do not mark the form changed. The other CheckedChanged handlers below follow
    ''' the same pattern.
    ''' </summary>
    Private Sub chkCPU_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCPU.CheckedChanged
        If chkCPU.Checked = True Then
            chkCPU.BackColor = Color.LightGreen
        Else
            chkCPU.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    ''' <summary>
    ''' Same pattern as chkCPU_CheckedChanged: green when checked, form background color otherwise,
    ''' and lblChange only outside loading.
    ''' </summary>
    Private Sub chkMemory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMemory.CheckedChanged
        If chkMemory.Checked = True Then
            chkMemory.BackColor = Color.LightGreen
        Else
            chkMemory.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkNWSend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNWSend.CheckedChanged
        If chkNWSend.Checked = True Then
            chkNWSend.BackColor = Color.LightGreen
        Else
            chkNWSend.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkNWReceived_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNWReceived.CheckedChanged
        If chkNWReceived.Checked = True Then
            chkNWReceived.BackColor = Color.LightGreen
        Else
            chkNWReceived.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkDiskIO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiskIO.CheckedChanged
        If chkDiskIO.Checked = True Then
            chkDiskIO.BackColor = Color.LightGreen
        Else
            chkDiskIO.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub

    Private Sub chkDriveC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDriveC.CheckedChanged
        If chkDriveC.Checked = True Then
            chkDriveC.BackColor = Color.LightGreen
        Else
            chkDriveC.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub

    Private Sub chkOther_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOther.CheckedChanged
        If chkOther.Checked = True Then
            chkOther.BackColor = Color.LightGreen
        Else
            chkOther.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkPageingFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPageingFile.CheckedChanged
        If chkPageingFile.Checked = True Then
            chkPageingFile.BackColor = Color.LightGreen
        Else
            chkPageingFile.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkMinute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMinute.CheckedChanged
        If chkMinute.Checked = True Then
            chkMinute.BackColor = Color.LightGreen
        Else
            chkMinute.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    Private Sub chkCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCount.CheckedChanged
        If chkCount.Checked = True Then
            chkCount.BackColor = Color.LightGreen
        Else
            chkCount.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub

    Private Sub chkLanSpeedMaxMB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLanSpeedMaxMB.CheckedChanged
        If chkLanSpeedMaxMB.Checked = True Then
            chkLanSpeedMaxMB.BackColor = Color.LightGreen
        Else
            chkLanSpeedMaxMB.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    ''' <summary>
    ''' Same pattern for the mail-send box. It is outside the select-all set, so it changes only by
    ''' user action or loading.
    ''' </summary>
    Private Sub chkMailSend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMailSend.CheckedChanged
        If chkMailSend.Checked = True Then
            chkMailSend.BackColor = Color.LightGreen
        Else
            chkMailSend.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub

    ''' <summary>
    ''' Same pattern for the SMTP SSL box, also outside the select-all set.
    ''' </summary>
    Private Sub ChkSMTPSSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSMTPSSL.CheckedChanged
        If ChkSMTPSSL.Checked = True Then
            ChkSMTPSSL.BackColor = Color.LightGreen
        Else
            ChkSMTPSSL.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub
    ''' <summary>
    ''' Same pattern for chkCommMail. Load hides this box and forces it off in common mode.
    ''' </summary>
    Private Sub chkCommMail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCommMail.CheckedChanged
        If chkCommMail.Checked = True Then
            chkCommMail.BackColor = Color.LightGreen
        Else
            chkCommMail.BackColor = Me.BackColor
        End If

        If mbolReadData = True Then Exit Sub     '参照中

        lblChange.Visible = True
    End Sub

    '!必須
    Public Sub New()
        ' InitializeComponent creates the controls. Every handler in this file, Load included,
        ' depends on it having run first.
        MyBase.New()

        'この呼び出しは必須です。
        InitializeComponent()

        '初期化は InitializeComponent() 呼び出しの後で追加します。

    End Sub

End Class   '===class end===
