' Imports tab-separated monitoring logs with a .csv extension from a chosen folder into an Access
' database over OLE DB, and shows progress in a log list. The folder comes from a restored setting
' or from a drag-drop onto the text box. The Import button, or a single /S:AUTO command-line
' argument, calls MDBStartImport. MDBStartImport checks the folder, opens mMDBConn through
' MDBConnect, and consults HIS_IMPORT_FILE to choose which files to process. For each chosen file
' it calls MDBFileImport, which inserts new rows into T_BASE or T_DISK and then records the file
' in HIS_IMPORT_FILE. mMDBConn is shared by these steps, mbolEvents blocks a second import while
' one runs, and PutLog writes every step to lstLog.
Imports System.IO
Public Class frmImport
    ''' <summary>
    ''' True while an import is running. cmdImport_Click returns at once while it is set, because
    ''' the DoEvents calls inside the import let the button's click be handled again. Auto mode sets
    ''' it and leaves it set, since the form closes right after.
    ''' </summary>
    Private mbolEvents As Boolean = False
    ''' <summary>
    ''' Makes the command-line handling in frmImport_Shown run only on the first Shown event.
    ''' </summary>
    Private mbolShown As Boolean = False
    Private mbolKeyReturn As Boolean = False
    Private mbolReadData As Boolean = False
    Private mbolTextValueChange As Boolean = False
    ''' <summary>
    ''' Used to write dates into SQL text, history columns and the settings file header.
    ''' </summary>
    Private Const mFORMAT_YMDHMS = "yyyy/MM/dd HH:mm:ss"
    Private Const mFORMAT_YMD = "yyyy/MM/dd"
    ''' <summary>
    ''' Produces today's date as a digit string so it can be compared numerically with file_ymd in
    ''' HIS_IMPORT_FILE.
    ''' </summary>
    Private Const mFORMAT_YMD_NUM = "yyyyMMdd"
    ''' <summary>
    ''' Passed to the connect helper in MDBConnect. The commands in MDBStartImport and MDBFileImport
    ''' both run on this connection.
    ''' </summary>
    Private mMDBConn As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Names both the template database beside the executable and the working copy in the Setting
    ''' folder. Only the copy is opened.
    ''' </summary>
    Private mFILE_MDB As String = "datGalroTixAll.MDB"
    Private Const mPATH_SETTING As String = "Setting"
    Private Const mPATH_LOG As String = "Log"
    Dim mComputerName As String = ""
    ''' <summary>
    ''' Prefix put in front of error lines written to the log list.
    ''' </summary>
    Private Const mMSG_ERROR = "ERR:"
    '-------------------------------------------===
    '-　終了イベント
    '-------------------------------------------===
    Private Sub frmImport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the form's own layout through the shared helper first, then the import folder to
        ' this form's .ini file. Closing from auto mode also passes through here.
        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eSave, Me, True, False, True, False, False, False, False)
        'フォーム設定を保存する
        Call GetSaveFormControlSetting(basComm.eGetSave.eSave)
    End Sub
    Private Sub frmImport_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Restores the form layout, then the saved import folder, so a scheduled /S:AUTO run sees
        ' the last folder chosen by hand.
        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eGet, Me, False, False, True, False, False, False, False)
        'フォーム設定を読み込む
        Call GetSaveFormControlSetting(basComm.eGetSave.eGet)
        Me.Text = Me.Text & " ver : " & basComm.pGetAppVersion(False)
        ' Only txtFolderImport has DragEnter and DragDrop handlers, so drops are acted on only
        ' over the text box.
        Me.AllowDrop = True
        txtFolderImport.AllowDrop = True
        ' The message labels and progress bar stay hidden until an import shows them.
        lblMessage.Visible = False
        lblMessageStatus.Visible = False
        objProgressBar.Visible = False
    End Sub
    '-------------------------------------------===
    '-　Shownイベント
    '-------------------------------------------===
    Private Sub frmImport_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Not mbolShown Then
            mbolShown = True
            Dim strParam As String()
            strParam = System.Environment.GetCommandLineArgs()

            ' GetCommandLineArgs puts the program path at index 0, so a length of 2 means exactly
            ' one user argument.
            If strParam.Length = 2 Then
                ' ToUpper makes the switch match in any letter case.
                Select Case strParam(1).ToUpper
                    Case "/S:AUTO"
                        ' Auto mode: minimize, run one import, then close the form, which also
                        ' saves the settings.
                        Me.WindowState = FormWindowState.Minimized
                        ' Lets the minimize repaint before the long import starts blocking the UI
                        ' thread.
                        Application.DoEvents()
                        ' Keeps a click on the Import button from starting a second import during
                        ' auto mode. It is not cleared, because the form closes.
                        mbolEvents = True
                        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "取込中です..", 3)
                        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
                        '-----------------------------------------------------------
                        pRetVal = MDBStartImport()
                        '-----------------------------------------------------------
                        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "取込中です..", 3)
                        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
                        Me.Close()
                    Case Else
                        ' Any other single argument only brings the form to the front without
                        ' importing.
                        Application.DoEvents()
                        Me.Activate()
                        Me.Focus()
                End Select
            End If
        End If
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
        ' Ignores the click while an import, manual or automatic, is still running.
        If mbolEvents = True Then Exit Sub
        mbolEvents = True
        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "取込中です..", 3)
        ' Disables the command buttons for the duration of the import. The matching call after
        ' MDBStartImport turns them back on.
        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
        '-----------------------------------------------------------
        pRetVal = MDBStartImport()
        '-----------------------------------------------------------
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "取込中です..", 3)
        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
        ' Cleared only after the buttons are re-enabled, so another import can start.
        mbolEvents = False
    End Sub

    Private Sub txtFolderImport_DragDrop(sender As Object, e As DragEventArgs) Handles txtFolderImport.DragDrop
        '単一のファイルであることを確認する
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only the type is declared here. The value is read from the dropped item below.
        Dim attr As FileAttributes
        Dim strMsg As String = ""
        Dim bolEnabled As Boolean = False
        Application.DoEvents()
        ' A drop of more than one item is rejected outright, even when every item is a folder.
        If files.Length > 1 Then
            strMsg = "複数のフォルダは登録できません."
            System.Windows.Forms.MessageBox.Show(
                                  Me,
                                  strMsg,
                                  "確認",
                                  MessageBoxButtons.OK,
                                  MessageBoxIcon.Exclamation)
        Else
            ' The Directory bit of the attributes tells a folder from a file. Only a single folder
            ' is accepted into the text box.
            attr = System.IO.File.GetAttributes(files(0))
            '１つのファイル
            If (attr And FileAttributes.Directory) = FileAttributes.Directory Then
                Me.txtFolderImport.Text = files(0)
                bolEnabled = True
            Else
                strMsg = "ファイルは登録できません."
            End If
            ' The warning box appears only for a single dropped file. A folder is taken silently.
            If bolEnabled = False Then
                Me.Activate()
                System.Windows.Forms.MessageBox.Show(
                                       Me,
                                       strMsg,
                                       "確認",
                                       MessageBoxButtons.OK,
                                       MessageBoxIcon.Exclamation)
            Else
            End If
        End If
        ' Moves focus off the text box after the drop.
        Me.lstLog.Focus()
        Application.DoEvents()
    End Sub

    Private Sub txtFolderImport_DragEnter(sender As Object, e As DragEventArgs) Handles txtFolderImport.DragEnter
        'ドラッグされてきたものがファイルのときは、
        'ドラッグされているときのカーソルを変える
        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then Exit Sub
        ' Setting Copy only when file-drop data is present. Any other drag keeps the default None
        ' effect, so the DragDrop handler is not raised for it.
        e.Effect = DragDropEffects.Copy
    End Sub
    '--------------------------------------------------------------------------------
    '　機能：読込み対象ファイルパス(Settingフォルダ)を戻す
    '　引数：
    '   戻り：
    ' 　備考：
    '--------------------------------------------------------------------------------
    Private Function GetPathSetting() As String
        ' Builds the Setting folder under the executable's folder and creates it if missing, so
        ' callers can write there at once.
        Dim strPath As String
        '設定ファイル保存Folder Exeパス AND Settingフォルダ名
        strPath = basFile.pAdd_PathFileNet(basFile.pGetPath2Exe, mPATH_SETTING)
        Call basFile.pCreateFolder(strPath)
        Return strPath
    End Function
    '--------------------------------------------------------------------------------
    '　機能：ログファイルパス(Logフォルダ)を戻す
    '　引数：
    '   戻り：
    ' 　備考：
    '--------------------------------------------------------------------------------
    Private Function GetPathLog() As String
        ' Same pattern as GetPathSetting, but for the Log folder beside the executable.
        Dim strPath As String
        'ログ保存Folder Exeパス AND Logフォルダ名
        strPath = basFile.pAdd_PathFileNet(basFile.pGetPath2Exe, mPATH_LOG)
        Call basFile.pCreateFolder(strPath)
        Return strPath
    End Function
    '--------------------------------------------------------------------------------
    '　機能：フォーム、入力コントロール内容を読込み・保存する
    '　引数：
    '   戻り：
    ' 　備考：
    '--------------------------------------------------------------------------------
    Private Sub GetSaveFormControlSetting(ByVal bolGet As basComm.eGetSave)

        ' Each form keeps its own settings file. The name joins the application route name, an
        ' underscore, the form name and ".ini".
        Dim strPath As String = basFile.pGetPath2NasubyAppSettingExeRoute
        Dim strFilePathName As String
        Dim strReadLine As String
        Dim i As Integer = 0
        Dim strTitle As String
        Dim strValue As String = ""
        Dim douValue As Double = 0
        Dim bolValue As Boolean = False

        '・パスを付加してフルパスファイル名にする
        strFilePathName = basFile.pAdd_PathFile(strPath, basFile.pGetApp2RouteExecuteName & "_" & Me.Name & ".ini")
        '-----------------------------------------------------------------------
        'ファイルIOパターン
        '   1 : 読込み時ファイルがない
        '       ファイル未存在
        '   2 : 読込み時ファイルあり
        '       設定を読み込む
        '   3 : ファイル保存時存在する。
        '       削除して新規作成する
        '   4 : ファイル保存時存在しない。
        '       新規で作成する。
        '-----------------------------------------------------------------------
        If bolGet = basComm.eGetSave.eGet Then
            '読込処理
            If Not System.IO.File.Exists(strFilePathName) Then Exit Sub
            ' The settings file is read and written as Shift-JIS, so both sides must keep the same
            ' encoding.
            Dim objR As New System.IO.StreamReader(strFilePathName, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                Do
                    ' ReadLine returns Nothing at end of file. VB compares Nothing as equal to "",
                    ' so the test below skips that last pass and the Loop Until condition ends the
                    ' loop.
                    strReadLine = objR.ReadLine
                    If strReadLine <> "" Then
                        ' The line is split at its first colon, and the colon stays in the title.
                        ' For "FOLDER_IMPORT:C:\data", i is 14, the title is "FOLDER_IMPORT:" and
                        ' the value is "C:\data", so the colon inside the path does not matter.
                        i = InStr(strReadLine, ":")
                        If i > 0 Then
                            strTitle = Mid(strReadLine, 1, i)
                            strValue = Mid(strReadLine, i + 1)
                            If UCase(strValue) = "TRUE" Then
                                bolValue = True
                            Else
                                bolValue = False
                            End If
                            douValue = basComm.pIn2Number(strValue)
                            ' Only the FOLDER_IMPORT: key is applied. The dash lines have no
                            ' colon, and the "# File Make Date:" header has a title that matches
                            ' no case, so both fall through.
                            Select Case strTitle
                                Case "FOLDER_IMPORT:"
                                    Me.txtFolderImport.Text = strValue
                            End Select
                        End If
                    End If
                Loop Until strReadLine Is Nothing
                ' Any read error goes to the empty Catch. Fields set before the error keep their
                ' values and the form opens normally.
                objR.Close()
            Catch ex As Exception
            End Try
        Else
            ' On save, an existing file is deleted first. If it cannot be removed, the method
            ' returns without writing, and the old file stays as it was.
            If System.IO.File.Exists(strFilePathName) Then
                Try
                    System.IO.File.Delete(strFilePathName)
                Catch ex As Exception
                End Try
                If System.IO.File.Exists(strFilePathName) Then
                    Exit Sub
                End If
            End If
            '上記処理でファイルがないのが確定
            Dim objW As New System.IO.StreamWriter(strFilePathName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                objW.WriteLine("------------------------------------------------------")
                objW.WriteLine("# File Make Date:" & Format(Now, mFORMAT_YMDHMS))
                objW.WriteLine("------------------------------------------------------")
                ' The folder is stored trimmed, in the same "KEY:value" form the reader parses.
                objW.WriteLine("FOLDER_IMPORT:" & Me.txtFolderImport.Text.Trim)

                objW.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
    '---------------------------------------------------------------------
    '　機能　：AccessDB(MDB)に接続する
    '　引数　：
    '　機能説明：
    '   備考：
    '　　履歴：
    '---------------------------------------------------------------------
    Private Function MDBConnect() As basComm.eRetCode
        ' The result stays failed unless the connect helper reports success. The empty Catch at
        ' the end also leaves it failed.
        MDBConnect = basComm.eRetCode.failed
        Dim strPath As String
        Dim strPathSetting As String
        Dim strPathFile As String
        Dim strPathFileNew As String
        Dim strMsg As String = ""
        Dim bolReady As Boolean = False
        ' Template path is <exe>\datGalroTixAll.MDB. Working path is
        ' <exe>\Setting\datGalroTixAll.MDB.
        strPath = basFile.pGetPath2Exe
        strPathSetting = basFile.pAdd_PathFileNet(strPath, mPATH_SETTING)
        strPathFile = basFile.pAdd_PathFileNet(strPath, mFILE_MDB)
        strPathFileNew = basFile.pAdd_PathFileNet(strPathSetting, mFILE_MDB)

        ' The Setting folder must exist before the copy below can be written into it.
        Call basFile.pCreateFolder(strPathSetting)
        Try
            ' The template is copied only when the working copy is absent. An existing copy is
            ' reused, so imported data builds up in it across runs.
            pRetVal = basFile.pChk_File(strPathFileNew)
            If pRetVal = basComm.eRetCode.failed Then
                '複写存在しない
                Call basFile.pFileCopy(strPathFile, strPathFileNew, True)
                pRetVal = basFile.pChk_File(strPathFileNew)
                If pRetVal = basComm.eRetCode.failed Then
                    Call PutLog("MDBファイルの複写に失敗しました.")
                Else
                    bolReady = True
                End If
            Else
                bolReady = True
            End If
            ' With no working copy even after the copy attempt, the method stops before any
            ' connect attempt.
            If bolReady = False Then Exit Function

            ' Opens the working copy with empty user and password arguments. The template itself
            ' is never opened.
            pRetVal = basAccessDB.pOLEDBConnectDB(strPathFileNew, mMDBConn, "", "", False)
            If pRetVal = basComm.eRetCode.failed Then
                strMsg = "データベースに接続できませんでした."
                strMsg = strMsg & vbCrLf & "管理者に連絡してください."
                Call PutLog(strMsg)
                Exit Function
            Else
                Call PutLog("データベースに接続成功")
                MDBConnect = basComm.eRetCode.ok
            End If
        Catch ex As Exception
        End Try

    End Function

    Private Function MDBStartImport() As basComm.eRetCode

        ' The initial failed value is what the callers receive in pRetVal.
        MDBStartImport = basComm.eRetCode.failed

        Dim strPathData As String = Me.txtFolderImport.Text.Trim
        ' Today as a yyyyMMdd number, compared below with the file_ymd stored for each file.
        Dim lngDateNum As Long = CLng(basComm.pIn2Number(basComm.pIn2String(Now, False, mFORMAT_YMD_NUM, False)))
        Dim lngLoop As Long = 0
        Dim strCSVfile() As String = Nothing
        Dim strFileName As String = ""
        Dim bolImport As Boolean = False
        Dim rsCN As New System.Data.OleDb.OleDbCommand
        Dim rsDr As System.Data.OleDb.OleDbDataReader = Nothing
        Dim strSql As String = ""
        Dim strMsg As String = ""
        Dim lngRecordCount As Integer = 0
        Dim bolAccessFile As Boolean = False
        Dim lngFileDate As Long = 0
        ' The cutoff is seven days before now. Formatting to yyyy/MM/dd and parsing back drops the
        ' time, so the cutoff falls at midnight of that day.
        Dim dteCutOffDate As Date = CDate(DateAdd(DateInterval.Day, -7, Now).ToString(mFORMAT_YMD))
        Dim dteFileDate As Date = Now

        '---------------------------------------------------------------------------------
        lblMessageStatus.Text = " フォルダチェック中です..."
        '---------------------------------------------------------------------------------
        lblMessageStatus.Visible = True
        Application.DoEvents()
        '---------------------------------------------------------------------------------
        pRetVal = basFile.pChk_Folder(strPathData)
        If pRetVal = basComm.eRetCode.failed Then
            Call PutLog(mMSG_ERROR & "フォルダが存在しない.")
            Call PutLog(strPathData, True)
        Else
            '-------------------------------------------------------------------------------
            lblMessageStatus.Text = " AccessDB.接続中です..."
            Application.DoEvents()
            ' The connection is opened only after the folder check passes.
            pRetVal = MDBConnect()
            If pRetVal = basComm.eRetCode.failed Then
                Call PutLog(mMSG_ERROR & "AccessDBに接続できませんでした.")
            Else
                bolImport = True
            End If
        End If

        If bolImport = True Then
            lblMessageStatus.Text = "取込中です..."
            Application.DoEvents()
            Call PutLog(lblMessageStatus.Text.Trim)
            Try
                With rsCN
                    ' One command object is reused for every history lookup in the loop. It is
                    ' disposed in Finally.
                    .Connection = mMDBConn
                End With
                ' AllDirectories makes the search recurse into every subfolder of the import
                ' folder.
                strCSVfile = Directory.GetFiles(strPathData, "*.csv", System.IO.SearchOption.AllDirectories)
                If strCSVfile.Length <> 0 Then
                    '-----------------------------------------------------------------------------
                    Me.objProgressBar.Maximum = strCSVfile.Length + 1
                    Me.objProgressBar.Minimum = 0
                    Me.objProgressBar.Value = 0
                    Me.objProgressBar.Visible = True
                    Application.DoEvents()
                    '-----------------------------------------------------------------------------
                    For lngLoop = 0 To strCSVfile.Length - 1
                        Me.objProgressBar.Value = lngLoop
                        '   進捗バーを表示する
                        lngRecordCount = -1
                        bolAccessFile = False
                        Application.DoEvents()
                        ' Upper-cased and trimmed so the key matches the file_name that
                        ' MDBFileImport stores in history.
                        strFileName = basFile.pGetFilePathName2FileNameNet(strCSVfile(lngLoop)).Trim.ToUpper
                        'Access接続
                        strSql = "Select "
                        strSql &= " file_ymd, rec_count "
                        strSql &= " FROM HIS_IMPORT_FILE"
                        strSql &= " WHERE file_name = ? "
                        ' OLE DB matches ? placeholders by position. The "@file_name" name on the
                        ' parameter is only a label.
                        rsCN.CommandText = strSql
                        rsCN.Parameters.Clear()
                        rsCN.Parameters.AddWithValue("@file_name", strFileName)
                        rsDr = rsCN.ExecuteReader
                        If Not rsDr.HasRows() Then
                            lngRecordCount = -1
                            lngFileDate = 0
                        Else
                            ' Only the first history row for the name is used.
                            rsDr.Read()
                            lngRecordCount = basComm.pIn2Number(rsDr("rec_count"))
                            lngFileDate = basComm.pIn2Number(rsDr("file_ymd"))
                            ' dteFileDate starts as Now and is not reset for each file. Only this call
                            ' could change it before the cutoff test below.
                            basComm.pInDateNum2Date(lngFileDate.ToString, dteFileDate)
                        End If
                        ' The reader must be closed before the same connection runs the next
                        ' command, here or in MDBFileImport.
                        rsDr.Close()
                        ' A file is imported when it has no history row (count left at -1), when
                        ' its stored file_ymd equals today's yyyyMMdd number, or when dteFileDate is on
                        ' or after the cutoff. Otherwise it is skipped.
                        If lngRecordCount = -1 Then
                            bolAccessFile = True
                        ElseIf lngFileDate = lngDateNum Then
                            '対象日は更新
                            bolAccessFile = True
                        ElseIf dteFileDate >= dteCutOffDate Then
                            bolAccessFile = True
                        Else
                            bolAccessFile = False
                        End If
                        If bolAccessFile = False Then
                            Continue For
                        End If
                        ' MDBFileImport catches and logs its own errors, so a bad file does not
                        ' stop the loop. Its result is only stored in pRetVal.
                        pRetVal = MDBFileImport(strCSVfile(lngLoop))
                    Next
                End If
            Catch oExcept As Exception
                strMsg = "MDBStartImport.でエラーがありました"
                strMsg = strMsg & vbCrLf & " " & oExcept.Message
                Call PutLog(strMsg.Replace(vbCrLf, "."), True)
            Finally
                ' Runs on both success and failure.
                rsCN.Dispose()
                rsCN = Nothing
            End Try
        End If

        ' Hides the status and progress controls whatever the outcome.
        lblMessageStatus.Visible = False
        Me.objProgressBar.Visible = False
        Application.DoEvents()

    End Function

    '---------------------------------------------------------------------
    '　機能　：CSVファイルをAccessDBに取り込む
    '　引数　：strFileFull  I  : 取込対象CSVファイル(フルパス)
    '　機能説明：
    '   備考：
    '　　履歴：
    '---------------------------------------------------------------------
    Private Function MDBFileImport(ByVal strFileFull As String) As basComm.eRetCode
        ' Stays failed on a name that does not fit or on any exception. It becomes ok only when
        ' the whole file has been read.
        MDBFileImport = basComm.eRetCode.failed

        Dim rsCN As New System.Data.OleDb.OleDbCommand
        Dim rsDr As System.Data.OleDb.OleDbDataReader = Nothing
        Dim strSql As String = ""
        Dim strMsg As String = ""
        Dim strReadLine As String = ""
        Dim strFileNamePart() As String = Nothing
        Dim strCSVWork() As String = Nothing
        Dim strFileName As String = ""
        Dim CSVFileSR As System.IO.StreamReader = Nothing
        Dim bolClose As Boolean = False
        Dim lngRecordCount As Integer = 0
        Dim lngImportCount As Integer = 0
        Dim dteDate As Date = Now

        Dim strComputerName As String = ""
        Dim strTargetTable As String = ""
        Dim strDriveName As String = ""
        Dim bolImport As Boolean = False
        '---------------------------------------------------------------------------------

        strFileName = basFile.pGetFilePathName2FileNameNet(strFileFull).Trim.ToUpper
        ' With ".CSV" removed, the name must split on underscores into exactly three parts. For
        ' example, "A_LOGBASE_B.CSV" gives A, LOGBASE and B. Part 0 is stored as file_ymd and part
        ' 1 selects the target table. Any other shape returns failed with nothing logged.
        strFileNamePart = strFileName.Replace(".CSV", "").Split("_"c)
        If strFileNamePart.Length <> 3 Then Exit Function
        Try
            ' bolClose is set only after the reader opens, so Finally closes it only when it
            ' exists.
            CSVFileSR = New System.IO.StreamReader(strFileFull, System.Text.Encoding.GetEncoding("Shift-JIS"))
            bolClose = True

            With rsCN
                .Connection = mMDBConn
            End With
            Call PutLog("File : " & strFileName, True)
            Do
                strReadLine = CSVFileSR.ReadLine
                If strReadLine <> "" Then
                    bolImport = False
                    ' Fields are split on tab characters, not commas, despite the .csv extension.
                    strCSVWork = strReadLine.Split(vbTab)
                    ' A line whose first field starts with "#" is a comment and is not counted.
                    If strCSVWork(0).IndexOf("#") = 0 Then
                        'コメント行
                    Else
                        ' Every data line is counted here, including lines later skipped as
                        ' duplicates or as an unknown type. This total is written to rec_count.
                        lngRecordCount += 1
                        ' The first field is converted to Date by VB's implicit String-to-Date
                        ' conversion. A value it cannot parse throws, and the rest of the file is
                        ' abandoned. Rows already inserted remain, since no transaction is used.
                        dteDate = strCSVWork(0)
                        strComputerName = strCSVWork(1).ToUpper

                        ' The middle part of the file name selects the table. An unknown part
                        ' skips every data line, so nothing is inserted and no history is written.
                        Select Case strFileNamePart(1).ToUpper
                            Case "LOGBASE"

                                strSql = "Select "
                                strSql &= " Serach_Date"
                                strSql &= " FROM T_BASE"
                                ' The duplicate check for T_BASE is the date plus the computer
                                ' name. The date is embedded as an Access #...# literal, while the
                                ' name goes in as the single ? parameter.
                                strSql &= " WHERE Serach_Date   = #" & basComm.pIn2String(dteDate, False, mFORMAT_YMDHMS, False) & "#"
                                strSql &= " AND   Computer_name = ?"
                                rsCN.CommandText = strSql
                                rsCN.Parameters.Clear()
                                rsCN.Parameters.AddWithValue("@Computer_name", strComputerName)
                                rsDr = rsCN.ExecuteReader
                                If Not rsDr.HasRows() Then
                                    bolImport = True
                                Else
                                    bolImport = False
                                End If
                                rsDr.Close()
                                ' In a Do...Loop Until, Continue Do jumps to the end-of-file test,
                                ' so a row that already exists is skipped without error.
                                If bolImport = False Then Continue Do
                                ' Counts rows actually inserted. This count decides below whether
                                ' the history table is touched.
                                lngImportCount += 1
                                '-----------------------------------------------------------------------------
                                '▼▼▼ 挿入
                                strSql = " InSert Into T_BASE ( "
                                strSql &= "  Serach_Date"
                                strSql &= " ,Computer_name"
                                strSql &= " ,Memory_max"
                                strSql &= " ,Memory_free"
                                strSql &= " ,Memory_par"
                                strSql &= " ,Pageing_size_max"
                                strSql &= " ,Pageing_size_free"
                                strSql &= " ,Pageing_size_par"
                                strSql &= " ,CPU_par"
                                strSql &= " ,DISK_par"
                                strSql &= " ,Network_send_par"
                                strSql &= " ,Network_received_par"
                                strSql &= " ,Network_send_mb"
                                strSql &= " ,Network_received_mb"
                                strSql &= " ,OverCPUflg"
                                strSql &= " ,OverMemoryflg"
                                strSql &= " ,OverNWSendflg"
                                strSql &= " ,OverNWReceivedflg"
                                strSql &= " ,OverDiskIOflg"
                                strSql &= " ,OverDriveC_GBflg"
                                strSql &= " ,OverDriveC_Parflg"
                                strSql &= " ,OverDriveOther_GBflg"
                                strSql &= " ,OverDriveOther_Parflg"
                                strSql &= " ) Values ("
                                ' Fields 2 to 22 fill the 21 numeric columns in order after the
                                ' date and computer name. A line with fewer than 23 fields throws
                                ' and ends the file's import.
                                strSql &= "  '" & basComm.pIn2String(dteDate, False, mFORMAT_YMDHMS, False) & "'"
                                strSql &= " ,?"
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(2))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(3))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(4))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(5))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(6))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(7))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(8))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(9))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(10))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(11))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(12))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(13))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(14))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(15))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(16))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(17))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(18))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(19))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(20))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(21))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(22))
                                strSql &= " ) "
                                rsCN.CommandText = strSql
                                rsCN.Parameters.Clear()
                                ' The single ? in the VALUES list receives the computer name.
                                rsCN.Parameters.AddWithValue("@Computer_name", strComputerName)
                                rsCN.ExecuteNonQuery()

                            Case "LOGDISK"
                                ' Disk rows are keyed by date, computer and drive letter, so one
                                ' timestamp can hold a row for each drive.
                                strDriveName = strCSVWork(2).ToUpper
                                strSql = "Select "
                                strSql &= " Serach_Date"
                                strSql &= " FROM T_DISK"
                                strSql &= " WHERE Serach_Date   = #" & basComm.pIn2String(dteDate, False, mFORMAT_YMDHMS, False) & "#"
                                strSql &= " AND   Computer_name = ?"
                                strSql &= " AND   drive_name    = ?"
                                rsCN.CommandText = strSql
                                rsCN.Parameters.Clear()
                                rsCN.Parameters.AddWithValue("@Computer_name", strComputerName)
                                ' The parameters are added in the order of the ? marks: computer
                                ' name first, then drive.
                                rsCN.Parameters.AddWithValue("@drive_name", strDriveName)
                                rsDr = rsCN.ExecuteReader
                                If Not rsDr.HasRows() Then
                                    bolImport = True
                                Else
                                    bolImport = False
                                End If
                                rsDr.Close()
                                If bolImport = False Then Continue Do
                                lngImportCount += 1
                                '-----------------------------------------------------------------------------
                                '▼▼▼ 挿入
                                strSql = " InSert Into T_DISK ( "
                                strSql &= "  Serach_Date"
                                strSql &= " ,Computer_name"
                                strSql &= " ,drive_name"
                                strSql &= " ,disk_max"
                                strSql &= " ,disk_free"
                                strSql &= " ,disk_par"
                                strSql &= " ,OverDriveGBflg"
                                strSql &= " ,OverDriveParflg"
                                strSql &= " ) Values ("
                                strSql &= "  '" & basComm.pIn2String(dteDate, False, mFORMAT_YMDHMS, False) & "'"
                                strSql &= " ,?"
                                strSql &= " ,?"
                                ' Fields 3 to 7 fill the five numeric disk columns. A line with
                                ' fewer than 8 fields throws.
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(3))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(4))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(5))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(6))
                                strSql &= " , " & basComm.pIn2Number(strCSVWork(7))
                                strSql &= " ) "
                                rsCN.CommandText = strSql
                                rsCN.Parameters.Clear()
                                rsCN.Parameters.AddWithValue("@Computer_name", strComputerName)
                                rsCN.Parameters.AddWithValue("@drive_name", strDriveName)
                                rsCN.ExecuteNonQuery()

                            Case Else
                                Continue Do
                        End Select
                    End If
                End If
            Loop Until strReadLine Is Nothing
            ' History is written only when at least one row was inserted. A file whose rows all
            ' existed already leaves its history row unchanged.
            If lngImportCount <> 0 Then
                '-----------------------------------------------------------------------------
                strSql = "Select "
                strSql &= " file_name"
                strSql &= " FROM HIS_IMPORT_FILE"
                strSql &= " WHERE file_name     = ?"
                rsCN.CommandText = strSql
                rsCN.Parameters.Clear()
                rsCN.Parameters.AddWithValue("@file_name", strFileName)
                rsDr = rsCN.ExecuteReader
                If Not rsDr.HasRows() Then
                    bolImport = True
                Else
                    bolImport = False
                End If
                rsDr.Close()
                ' The machine running the import is recorded as the creator or updater of the
                ' history row.
                strComputerName = basComm.pGetComputerName
                rsCN.Parameters.Clear()
                If bolImport = True Then
                    '▼▼▼ 挿入
                    strSql = " InSert Into HIS_IMPORT_FILE ( "
                    strSql &= "  file_name"
                    strSql &= " ,file_ymd"
                    strSql &= " ,rec_count"
                    strSql &= " ,mk_date"
                    strSql &= " ,mk_computer"
                    strSql &= " ,upd_date"
                    strSql &= " ,upd_computer"
                    strSql &= " ) Values ("
                    strSql &= "  ?"
                    strSql &= " ,?"
                    ' rec_count holds the data-line total counted above, not the number of rows
                    ' inserted.
                    strSql &= " , " & lngRecordCount.ToString
                    strSql &= " ,'" & basComm.pIn2String(Now, False, mFORMAT_YMDHMS, False) & "'"
                    strSql &= " ,?"
                    strSql &= " ,'" & basComm.pIn2String(Now, False, mFORMAT_YMDHMS, False) & "'"
                    strSql &= " ,?"
                    strSql &= " ) "
                    ' These four parameters must be added in the order of the ? marks: file_name,
                    ' file_ymd, mk_computer, upd_computer.
                    rsCN.Parameters.AddWithValue("@file_name", strFileName)
                    rsCN.Parameters.AddWithValue("@file_ymd", strFileNamePart(0))
                    rsCN.Parameters.AddWithValue("@mk_computer", strComputerName)
                    rsCN.Parameters.AddWithValue("@upd_computer", strComputerName)

                Else
                    '-----------------------------------------------------------------------------
                    '▼▼▼ 更新
                    strSql = " UpDate HIS_IMPORT_FILE"
                    strSql &= " Set "
                    strSql &= "  rec_count      = " & lngRecordCount.ToString
                    strSql &= " ,upd_date       = '" & basComm.pIn2String(Now, False, mFORMAT_YMDHMS, False) & "' "
                    strSql &= " ,upd_computer   = ? "
                    strSql &= " Where file_name = ? "
                    ' Order matches the placeholders: the SET's upd_computer first, then the
                    ' WHERE's file_name.
                    rsCN.Parameters.AddWithValue("@upd_computer", strComputerName)
                    rsCN.Parameters.AddWithValue("@file_name", strFileName)

                End If
                rsCN.CommandText = strSql
                rsCN.ExecuteNonQuery()
            End If

            ' Reached only if every line was read and every statement ran without an exception.
            MDBFileImport = basComm.eRetCode.ok
        Catch oExcept As Exception
            strMsg = "MDBFileImport.でエラーがありました"
            strMsg = strMsg & vbCrLf & " " & oExcept.Message
            Call PutLog(strMsg.Replace(vbCrLf, "."), True)
        Finally
            rsCN.Dispose()
            rsCN = Nothing
            ' The command is always disposed. The file is closed only if it was opened.
            If bolClose = True Then
                CSVFileSR.Close()
                '-----------------------------------------------------------------
            End If
        End Try

    End Function
    '--------------------------------------------------------------------------------
    '　機能：ログ一覧に処理経過ログを表示する
    '　引数：
    '   戻り：
    ' 　備考：
    '--------------------------------------------------------------------------------
    Private Sub PutLog(ByVal strMsg As String, Optional ByVal bolHeaderSpace As Boolean = False)
        Dim strHeader As String = ""
        ' A two-space prefix indents detail lines, such as a file name or a path, under the step
        ' that produced them.
        If bolHeaderSpace Then strHeader = "  "
        ' Turns line breaks into periods so each message takes one entry in the list.
        strMsg = strMsg.Replace(vbCrLf, ".")
        basCommForm.pAddListBoxItem(strHeader & strMsg, Me.lstLog, True, False, True, False, False, False, True)
        ' Repaints the list, so the log shows progress during the long import loops.
        Application.DoEvents()
    End Sub

End Class
