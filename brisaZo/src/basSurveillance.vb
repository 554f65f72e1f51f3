' Runs one monitoring pass for this computer. Main connects to a working copy of the MDB database,
' reads the local and then the common settings file, and AnalyzeAll samples CPU, memory, network,
' fixed drives and listed services, storing one set of rows stamped with a single datSearch.
' MDBCheckThresholdOver reads recent rows back and raises a category only when the newest
' Send_Err_Count samples are all over threshold. It mails at most once per subject within the
' resend window and writes the daily tab-separated logs. Module fields share the connection, the
' computer name, the error log writer and the performance counters, so settings must be loaded
' before sampling.
Option Strict Off
Option Explicit On

Imports brisaZo.basComm
Imports brisaZo.basSurveillance
Imports brisaZo.basFile
Imports brisaZo.basCommNet4

Imports System.Management
Imports System.Threading
Imports System.IO

Module basSurveillance
    ''' <summary>
    ''' Opened by MDBConnect on the copy under the Setting folder and used by every MDB* routine
    ''' through its own OleDbCommand. Main closes it before MDBCompress runs, so any database work
    ''' must come before that call.
    ''' </summary>
    Private mMDBConn As System.Data.OleDb.OleDbConnection      'DB接続

    ''' <summary>
    ''' Folder under the executable's directory that holds the settings files, the daily marker
    ''' files, listService.txt and the working copy of the MDB file.
    ''' </summary>
    Private Const mPATH_SETTING As String = "Setting"  '設定情報ファイル格納場所(共通)
    ''' <summary>
    ''' Error logs go directly into this folder. The CSV writers put their files one level deeper,
    ''' in a yyyyMM subfolder, and build the base path from pGetAppPath rather than pGetPath2Exe.
    ''' </summary>
    Private Const mPATH_LOG As String = "Log"

    ''' <summary>
    ''' Wrapped around the SMTP password before Base64 encoding in pSaveSetting and removed after
    ''' decoding in pGetSettingMail. The Replace there strips every occurrence of the sequence, not
    ''' only the two ends.
    ''' </summary>
    Private Const mCHAR_ADD As String = "_@|@|@|@_"

    'ファイル種類ID
    Private Const mINT_UNDER As Integer = 0
    ''' <summary>
    ''' Values stored in the ThresholdOver*flg fields and columns. MDBCheckThresholdOver tests only
    ''' for mINT_UNDER, so any value other than 0 that is read back counts as over.
    ''' </summary>
    Private Const mINT_OVER As Integer = 1

    ''' <summary>
    ''' Indent that PutLog inserts after the timestamp when bolHeaderSpace is True, used to nest
    ''' step messages under their section message.
    ''' </summary>
    Private Const mSPACE2 As String = "  "

    ''' <summary>
    ''' Number formats for log and mail text: grouped integer, two decimals and four decimals. For
    ''' example 1234.56 prints as 1,235, 1,234.56 and 1,234.5600, with separators taken from the
    ''' current culture.
    ''' </summary>
    Private Const mFORMAT_NUM0 As String = "#,0"
    Private Const mFORMAT_NUM2 As String = "#,0.00"
    Private Const mFORMAT_NUM4 As String = "#,0.0000"
    ''' <summary>
    ''' Timestamp format for database literals, CSV columns and string comparisons.
    ''' MDBCheckThresholdOver finds this run's rows by formatting search_date with it and comparing
    ''' the result to strTargetDataDB, so both sides must keep using the same format.
    ''' </summary>
    Private Const mFORMAT_YMDHMS As String = "yyyy/MM/dd HH:mm:ss"
    ''' <summary>
    ''' Eight-digit day stamp used in log file names and in the marker files, where it is also read
    ''' back as a number, so a later day compares greater.
    ''' </summary>
    Private Const mFORMAT_YMD_NUM As String = "yyyyMMdd"


    ''' <summary>
    ''' Every key ends with this colon. The readers split each line at its first colon and keep the
    ''' colon in the key, so the line 'SHAER_FOLDER:C:\share' yields key 'SHAER_FOLDER:' and value
    ''' 'C:\share'.
    ''' </summary>
    Public Const KEY_KUGI As String = ":"
    '全体設定ファイルの設定用キー
    Public Const KEY_00_TIME_INTERVAL_MINUTE As String = "TIME_INTERVAL_MINUTE" & KEY_KUGI
    ''' <summary>
    ''' Numeric keys read from both the local and the common file. In the common file each one takes
    ''' effect only when the matching COMM_ flag from the local file is True.
    ''' </summary>
    Public Const KEY_01_SEND_ERR_COUNT As String = "SEND_ERR_COUNT" & KEY_KUGI
    Public Const KEY_02_CPU_PAR As String = "CPU_PAR" & KEY_KUGI
    Public Const KEY_03_MEMORY_PAR As String = "MEMORY_PAR" & KEY_KUGI
    Public Const KEY_04_NETWORK_SEND_PAR As String = "NETWORK_SEND_PAR" & KEY_KUGI
    Public Const KEY_05_NETWORK_RECEIVE_PAR As String = "NETWORK_RECEIVE_PAR" & KEY_KUGI
    Public Const KEY_06_DISK_IO_PAR As String = "DISK_IO_PAR" & KEY_KUGI
    Public Const KEY_10_DISK_C_PAR As String = "DISK_C_PAR" & KEY_KUGI
    Public Const KEY_11_DISK_OTHER_PAR As String = "DISK_OTHER_PAR" & KEY_KUGI
    Public Const KEY_12_DISK_C_LIMIT_GB As String = "DISK_C_LIMIT_GB" & KEY_KUGI
    Public Const KEY_13_DISK_OTHER_LIMIT_GB As String = "DISK_OTHER_LIMIT_GB" & KEY_KUGI
    Public Const KEY_14_PAGING_FILE As String = "PAGING_FILE" & KEY_KUGI
    Public Const KEY_15_LAN_SPEED_MAX_MB As String = "LAN_SPEED_MAX_MB" & KEY_KUGI

    ''' <summary>
    ''' Share folders. The first is where CopySettingFile fetches the common settings file; the
    ''' second is where CopyLogFileToShareFolder places the daily logs. An empty value turns that
    ''' feature off.
    ''' </summary>
    Public Const KEY_21_SHAER_FOLDER As String = "SHAER_FOLDER" & KEY_KUGI
    Public Const KEY_22_SEND_ON_LOG_FOLDER As String = "SEND_ON_LOG_FOLDER" & KEY_KUGI

    ''' <summary>
    ''' Boolean keys written and read only for the local file. Each decides whether pGetSettingComm
    ''' may overwrite the matching value from the common file; the two disk flags also cover the
    ''' matching GB limits.
    ''' </summary>
    Public Const KEY_COMM_00_TIME_INTERVAL_MINUTE As String = "COMM_TIME_INTERVAL_MINUTE" & KEY_KUGI
    Public Const KEY_COMM_01_SEND_ERR_COUNT As String = "COMM_SEND_ERR_COUNT" & KEY_KUGI
    Public Const KEY_COMM_02_CPU As String = "COMM_CPU" & KEY_KUGI
    Public Const KEY_COMM_03_MEMORY As String = "COMM_MEMORY" & KEY_KUGI
    Public Const KEY_COMM_04_NETWORK_SEND As String = "COMM_NETWORK_SEND" & KEY_KUGI
    Public Const KEY_COMM_05_NETWORK_RECEIVE As String = "COMM_NETWORK_RECEIVE" & KEY_KUGI
    Public Const KEY_COMM_06_DISK_IO As String = "COMM_DISK_IO" & KEY_KUGI
    Public Const KEY_COMM_10_DISK_C As String = "COMM_DISK_C" & KEY_KUGI
    Public Const KEY_COMM_11_DISK_OTHER As String = "COMM_DISK_OTHER" & KEY_KUGI
    Public Const KEY_COMM_14_PAGING_FILE As String = "COMM_PAGING_FILE" & KEY_KUGI
    Public Const KEY_COMM_15_LAN_SPEED_MAX_MB As String = "COMM_LAN_SPEED_MAX_MB" & KEY_KUGI

    ''' <summary>
    ''' Chooses the file pGetSettingMail reads: the common file when True, the local file when
    ''' False. It also lets the common file override both share folder paths.
    ''' </summary>
    Public Const KEY_COMM_20_COMM_MAIL_SETTING As String = "COMM_MAIL_SETTING" & KEY_KUGI

    ''' <summary>
    ''' Handled only by pGetSettingComm and not tied to any COMM_ flag, so these two values come
    ''' solely from the common file. pGetSetting has no case for them, even though pSaveSetting
    ''' writes them into the local file too.
    ''' </summary>
    Public Const KEY_50_TIME_INTERVAL_SEND_HOUR As String = "TIME_INTERVAL_SEND_HOUR" & KEY_KUGI
    Public Const KEY_51_LOG_DELET_MONTH As String = "LOG_DELET_MONTH" & KEY_KUGI

    ''' <summary>
    ''' Mail keys read by pGetSettingMail. The password value is stored Base64 encoded, with the
    ''' mCHAR_ADD wrapper inside the encoding.
    ''' </summary>
    Public Const KEY_60_SEND_MAIL_FLG As String = "SEND_MAIL_FLG" & KEY_KUGI
    Public Const KEY_61_SEND_MAIL_TEST_SATUS As String = "SEND_MAIL_TEST_SATUS" & KEY_KUGI

    Public Const KEY_70_SMTP_SERVER As String = "SMTP_SERVER" & KEY_KUGI
    Public Const KEY_71_SMTP_USER As String = "SMTP_USER" & KEY_KUGI
    Public Const KEY_72_SMTP_PASSWORD As String = "SMTP_PASSWORD" & KEY_KUGI
    Public Const KEY_73_SMTP_SSL As String = "SMTP_SSL" & KEY_KUGI
    Public Const KEY_74_SMTP_PORT As String = "SMTP_PORT" & KEY_KUGI
    Public Const KEY_80_MAIL_TO As String = "MAIL_TO" & KEY_KUGI
    Public Const KEY_81_MAIL_FROM As String = "MAIL_FROM" & KEY_KUGI

    ''' <summary>
    ''' Template database beside the executable. MDBConnect copies it into the Setting folder only
    ''' when no working copy exists there, and all reads, writes and compaction use that copy.
    ''' </summary>
    Private mFILE_MDB As String = "datGalroTix.MDB"
    ''' <summary>
    ''' Set near the start of Main and used for record keys, the error log name and the CSV names,
    ''' so it must be assigned before the first error is logged.
    ''' </summary>
    Private mComputerName As String = ""
    ''' <summary>
    ''' Status text stored in 送信履歴.送信状況. Only rows with mMSG_SEND_OK suppress a repeat mail, so a
    ''' failed send is tried again on the next run whose conditions still hold.
    ''' </summary>
    Private mMSG_SEND_OK As String = "SEND_OK"
    Private mMSG_SEND_NG As String = "SEND_NG"

    ''' <summary>
    ''' Per-PC settings file. It alone carries the COMM_ flags that decide what the common file may
    ''' override.
    ''' </summary>
    Public pFILE_SETTING_LOCAL As String = "iniSettinglo.txt" '各PCの設定ファイル
    Public pFILE_SETTING_LOCAL_MAIL As String = "iniSettingloMail.txt" 'ローカル保存のファイル名
    ''' <summary>
    ''' Common settings file, read from the Setting folder. CopySettingFile refreshes it from
    ''' str21_ShareFolderSetting when that path is set.
    ''' </summary>
    Public pFILE_SETTING_COMM As String = "iniSettingComm.txt" '共通設定ファイル
    Public pFILE_SETTING_COMM_MAIL As String = "iniSettingCommMail.txt" 'Mail設定共通ファイル

    ''' <summary>
    ''' Marker files, each holding the yyyyMMdd of the last run of a daily task: log folder cleanup,
    ''' database row purge and compaction. pGetSaveDeleteYMD reads and writes them.
    ''' </summary>
    Private mFILE_YMD_DEL_FILE_LOG As String = "iniLogDeleteLogFile.txt" '過去Logの削除
    Private mFILE_YMD_DEL_MDB_DATA As String = "iniLogDeleteMDBdata.txt" 'MDBデータの削除
    Private mFILE_YMD_COMPRESS_MDB As String = "iniLogCompressMDB.txt" 'MDBの圧縮

    ''' <summary>
    ''' Passed as bolGet to pGetSaveDeleteYMD: mFILE_GET reads a marker, and mFILE_SAVE writes
    ''' today's stamp.
    ''' </summary>
    Private mFILE_GET As Boolean = True
    Private mFILE_SAVE As Boolean = False

    ''' <summary>
    ''' The error log writer is opened by the first PutLog call with bolErr True. It stays open,
    ''' shared by later calls, until Main closes it at the end of the run.
    ''' </summary>
    Private mbolOpenLogFile As Boolean = False
    Private mLogSw As StreamWriter = Nothing
    ''' <summary>
    ''' Writes every message to the console as 'yyyy/MM/dd HH:mm:ss : ', an optional two-space
    ''' indent and the text; only error messages are also appended to the daily error file. Failures
    ''' while writing that file are reported on the console and are not thrown to the caller.
    ''' </summary>
    Private Sub PutLog(strMsg As String, bolMailSend As Boolean, bolHeaderSpace As Boolean, bolErr As Boolean)
        Dim strDateTime As String = Now.ToString(mFORMAT_YMDHMS)
        Dim strSpace As String = ""
        Dim strLogLine As String = ""

        If bolHeaderSpace = False Then
            'なにもしない
        Else
            strSpace = mSPACE2
        End If
        strLogLine = strDateTime & " : " & strSpace & strMsg
        Console.WriteLine(strLogLine)

        ' Non-error messages stop here, so the error file is created only on a run that actually
        ' logs an error.
        If bolErr = False Then
            Exit Sub
        End If
        Try
            ' On the first error of the run, opens Log\yyyyMMdd_logError_<computer>.csv in append
            ' mode and writes the header block. A file hit by several runs in one day therefore
            ' gets one header per run.
            If mbolOpenLogFile = False Then
                Dim strPath As String = pGetPathLog()

                Dim STR_FILE_NM As String = Now.ToString(mFORMAT_YMD_NUM) & "_logError_" & mComputerName & ".csv"
                mLogSw = New StreamWriter(pAdd_PathFileNet(strPath, STR_FILE_NM), True, System.Text.Encoding.GetEncoding("Shift-JIS"))

                mLogSw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                mLogSw.WriteLine("# App      : " & pGetAppExeName)
                mLogSw.WriteLine("# Version  : " & pGetAppVersion(True))
                mLogSw.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                mLogSw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                mLogSw.WriteLine("")

                ' Adds the day stamp after the header, before the first message line.
                mLogSw.WriteLine(pIn2String(Now, False, mFORMAT_YMD_NUM, False))

                mbolOpenLogFile = True
            End If
            ' The writer is not flushed after each line, so lines may stay buffered until Main
            ' closes it.
            mLogSw.WriteLine(strLogLine)

        Catch ex As Exception
            Console.WriteLine(strDateTime & " : ログファイル出力に失敗しました.")
            Console.WriteLine(strDateTime & " : " & ex.Message)
        End Try

    End Sub

    Public Sub Main()
        ' Main runs the whole pass once and returns. The order of the calls matters because each
        ' step reads state prepared by the one before.
        Call PutLog("開始", False, False, False)

        Dim infSetting As pinfSetting

        infSetting = New pinfSetting
        ' Must come before any error logging, since the error file name and every stored record
        ' use mComputerName.
        mComputerName = pGetComputerName()

        ' Nothing else can run without a connection, so a failure jumps straight to the closing
        ' log handling.
        pRetVal = MDBConnect()
        If pRetVal = eRetCode.failed Then
            GoTo ExitPath
        End If

        ' Local file first: pGetSetting resets the defaults and loads the COMM_ flags, and
        ' pGetSettingComm then overrides only the flagged values. Swapping the two calls would let
        ' pGetSetting reset everything the common file supplied.
        Call pGetSetting(False, infSetting)
        Call pGetSettingComm(infSetting)
        ' Loads the date of the last log folder cleanup. When the marker file is missing it
        ' defaults to today, which PutFileLogBase treats as due.
        Call pGetSaveDeleteYMD(mFILE_GET, infSetting.lngDeleteFileYMD, mFILE_YMD_DEL_FILE_LOG)

        ' With no share folder configured, the common file already in the Setting folder is used
        ' unchanged.
        If infSetting.str21_ShareFolderSetting.Length = 0 Then
        Else
            ' The common file was already read above, so a newly copied version takes effect on
            ' the next run. The return value is not checked.
            pRetVal = CopySettingFile(infSetting)
        End If

        ' Sampling inserts this run's rows first. The threshold check then reads them back
        ' together with the rest of the window, and the row purge follows.
        Call AnalyzeAll(infSetting)
        Call MDBCheckThresholdOver(infSetting)
        Call MDBDeleteData(infSetting)
        ' The connection is closed before compaction, which works on the database file itself.
        Call pOLEDBDisConnectDB(mMDBConn)

        Call MDBCompress()

ExitPath:
        Call PutLog("終了", False, False, False)

        ' Nothing to close when no error was logged this run.
        If mbolOpenLogFile = False Then
            Exit Sub
        End If

        Dim strDateTimeErr As String = Now.ToString(mFORMAT_YMDHMS)
        Try
            mLogSw.Close()

        Catch ex As Exception
            Console.WriteLine(strDateTimeErr & " : ログファイル出力に失敗しました.")
            Console.WriteLine(strDateTimeErr & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns &lt;exe folder&gt;\Setting and creates it if it is missing, so callers can open
    ''' files there without checking first.
    ''' </summary>
    Public Function pGetPathSetting() As String
        Dim strPath As String

        strPath = pAdd_PathFileNet(pGetPath2Exe, mPATH_SETTING)
        pCreateFolder(strPath)
        pGetPathSetting = strPath

    End Function
    ''' <summary>
    ''' Returns &lt;exe folder&gt;\Log and creates it first. Only the error log uses this path.
    ''' </summary>
    Public Function pGetPathLog() As String
        Dim strPath As String

        strPath = pAdd_PathFileNet(pGetPath2Exe, mPATH_LOG)
        pCreateFolder(strPath)
        pGetPathLog = strPath

    End Function
    ''' <summary>
    ''' Returns ok only after connecting to the working copy. The template is copied only when the
    ''' working copy is absent, so data already collected in an existing copy is not replaced by the
    ''' template.
    ''' </summary>
    Private Function MDBConnect() As eRetCode
        Dim rRet As eRetCode = eRetCode.failed

        Dim strFolder As String = pGetPath2Exe()
        Dim strFolderWK As String = pAdd_PathFileNet(strFolder, mPATH_SETTING)

        Dim strFileMDB As String = pAdd_PathFileNet(strFolder, mFILE_MDB)
        Dim strFileMDBWK As String = pAdd_PathFileNet(strFolderWK, mFILE_MDB)
        Dim strMsg As String = ""
        Dim bolMdbOk As Boolean = False

        ' Creates the Setting folder first so that the copy has somewhere to go.
        pCreateFolder(strFolderWK)

        Try

            pRetVal = pChk_File(strFileMDBWK)
            If pRetVal = eRetCode.failed Then

                ' The file check right after the copy decides success, not the copy's return
                ' value.
                pFileCopy(strFileMDB, strFileMDBWK, True)

                pRetVal = pChk_File(strFileMDBWK)

                If pRetVal = eRetCode.failed Then
                    Call PutLog("MDBファイルの複写に失敗しました.", True, True, True)
                Else
                    bolMdbOk = True
                End If
            Else
                bolMdbOk = True
            End If

            ' Connects only when the working copy exists. Errors are logged with bolErr True, so
            ' they also go into the error file.
            If bolMdbOk = False Then
            Else
                pRetVal = pOLEDBConnectDB(strFileMDBWK, mMDBConn, "", "", False)
                If pRetVal = eRetCode.failed Then
                    strMsg = "データベースに接続できませんでした."
                    strMsg = strMsg & vbCrLf & "管理者に連絡してください."
                    Call PutLog(strMsg, True, True, True)
                Else
                    Call PutLog("データベースに接続成功", False, True, False)
                    rRet = eRetCode.ok
                End If
            End If

        Catch ex As Exception
        End Try

        ' Any exception is swallowed by the empty Catch and the function returns failed, which
        ' makes Main skip the whole pass.
        MDBConnect = rRet
    End Function

    ''' <summary>
    ''' 設定ファイルの共通ファイルを置く共通フォルダから複写する
    ''' </summary>
    ''' <param name="infSetting"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CopySettingFile(infSetting As pinfSetting) As eRetCode

        ' Copies the common settings file from the share into the Setting folder. The local copy
        ' is kept when the share file is missing, and deleted once the share file is found.
        Dim rRet As eRetCode = eRetCode.failed

        ' Source file in the share, the live local copy in the Setting folder, and a .temp name
        ' beside it that receives the copy before it is moved into place.
        Dim STR_FILE_COMM As String = pAdd_PathFileNet(infSetting.str21_ShareFolderSetting, pFILE_SETTING_COMM)
        Dim STR_FILE As String = pAdd_PathFileNet(pGetPathSetting, pFILE_SETTING_COMM)
        Dim STR_FILE_TEMP As String = pAdd_PathFileNet(pGetPathSetting, pFILE_SETTING_COMM & ".temp")

        Dim infBeforeTo As pinfFile = New pinfFile
        Dim infAfterTo As pinfFile = New pinfFile

        Try
            pRetVal = pChk_File(STR_FILE_COMM)
            If pRetVal = eRetCode.failed Then
                Call PutLog("CopySettingFile.でエラーがありました.", False, True, False)
                Call PutLog("CopySettingFile.MESSAGE : 共通ファイルが存在しません.", False, True, False)
                Call PutLog("CopySettingFile.FileFrom : " & STR_FILE_COMM, False, True, False)
                GoTo Exit_Path
            End If

            ' The write time of the current copy is captured before deletion, so the result can be
            ' compared afterwards.
            infBeforeTo = pGetFileInfo(STR_FILE, False, True)
            '一旦未更新にしておく
            Call pFileDelete(STR_FILE, "")


            ' If this copy fails, the local file has already been deleted. pGetSettingComm on the
            ' next run then finds no common file, logs an error and keeps the local values.
            pRetVal = pFileCopy(STR_FILE_COMM, STR_FILE_TEMP, True)
            If pRetVal = eRetCode.failed Then
                Call PutLog("CopySettingFile.でエラーがありました.", False, True, True)
                Call PutLog("CopySettingFile.MESSAGE : 複写に失敗しました.", False, True, True)
                GoTo Exit_Path
            End If

            ' Half-second pauses separate the copy, the delete and the move.
            Call pSleepDoEvents(500)

            ' A second delete of the target right before the move, so the .temp file is moved onto
            ' a free name.
            Call pFileDelete(STR_FILE, "")
            Call pSleepDoEvents(500)

            Call pFileMove(STR_FILE_TEMP, STR_FILE)

            infAfterTo = pGetFileInfo(STR_FILE, False, True)

            ' A newer write time than before is only logged; the settings are not read again
            ' during this run.
            If infAfterTo.DateWrite > infBeforeTo.DateWrite Then
                '更新あり
                Call PutLog("CopySettingFile.変更があったようです.", False, True, False)
            End If

        Catch ex As Exception
            Call PutLog("CopySettingFile.でエラーがありました.", False, True, True)
            Call PutLog("CopySettingFile.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

Exit_Path:

        CopySettingFile = rRet

    End Function

    ''' <summary>
    ''' Maps bolComm to the path of the local or the common settings file under the Setting folder.
    ''' </summary>
    Private Function GetSettingFile(bolComm As Boolean) As String
        Dim STR_PATH As String = pGetPathSetting()

        Dim STR_FILE As String = ""
        If bolComm = False Then
            STR_FILE = pAdd_PathFileNet(STR_PATH, pFILE_SETTING_LOCAL)
        Else
            STR_FILE = pAdd_PathFileNet(STR_PATH, pFILE_SETTING_COMM)
        End If

        GetSettingFile = STR_FILE
    End Function

    ''' <summary>
    ''' 設定ファイルを読み込む
    ''' </summary>
    ''' <param name="rInfSetting"></param>
    ''' <remarks></remarks>
    Public Sub pGetSetting(bolComm As Boolean, ByRef rInfSetting As pinfSetting)

        ' Which file is read depends on bolComm. Main passes False, so this normally reads the
        ' per-PC file.
        Dim FILE_SETTING As String = GetSettingFile(bolComm)

        Dim strBuffer As String
        Dim intPos As Integer = 0
        Dim strKEY As String
        Dim strValueC As String = ""
        Dim dblValueN As Double = 0
        Dim bolValue As Boolean = False
        Dim objReaderS As StreamReader = Nothing

        ' Defaults are set before reading, so a missing file or key keeps them. int14_Paging_File
        ' gets no default and keeps whatever the caller's structure held, which is 0 for a new
        ' pinfSetting.
        rInfSetting.int00_TimeInterValMinute = 30
        rInfSetting.int01_Send_Err_Count = 3
        rInfSetting.int02_CPUPar = 90
        rInfSetting.int03_MemoryPar = 90
        rInfSetting.int04_Network_SendPar = 90
        rInfSetting.int05_Network_ReceivedPar = 90
        rInfSetting.int06_Disk_IOPar = 70
        rInfSetting.int10_DiskCPar = 80
        rInfSetting.int11_DiskOtherPar = 80
        rInfSetting.int12_DiskC_LIMIT_GB = 40
        rInfSetting.int13_DiskOther_LIMIT_GB = 40
        rInfSetting.int15_LanSpeedMaxMB = 100

        ' All COMM_ flags start False, so the common file overrides nothing unless the local file
        ' turns a flag on.
        rInfSetting.bol00_COMM_TIME_INTERVAL_MINUTE = False
        rInfSetting.bol01_COMM_SEND_ERR_COUNT = False
        rInfSetting.bol02_COMM_CPU = False
        rInfSetting.bol03_COMM_MEMORY = False
        rInfSetting.bol04_COMM_NETWORK_SEND = False
        rInfSetting.bol05_COMM_NETWORK_RECEIVED = False
        rInfSetting.bol06_COMM_DISK_IO = False
        rInfSetting.bol10_COMM_DISK_C = False
        rInfSetting.bol11_COMM_DISK_OTHER = False
        rInfSetting.bol14_COMM_PAGING_FILE = False
        rInfSetting.bol15_COMM_LAN_SPEED_MAX_MB = False

        rInfSetting.bol20_COMM_MAIL_SETTING = False

        ' Share folders default to empty, which disables both copy features.
        rInfSetting.str21_ShareFolderSetting = ""


        rInfSetting.str22_ShareFolderSendLogFolder = ""


        ' A 12-hour resend window and 12-month retention, unless the common file supplies other
        ' values.
        rInfSetting.int50_TimeIntervalSendHour = 12
        rInfSetting.int51_LogDeleteMonth = 12

        Try
            objReaderS = New StreamReader(FILE_SETTING, System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' ReadLine returns Nothing at the end of the file. In VB, Nothing = "" is True, so
            ' that last pass takes the blank-line branch and Loop Until then ends the loop.
            Do
                strBuffer = objReaderS.ReadLine

                If strBuffer = "" Then
                    '空行はなにもしない
                Else
                    ' InStr and Mid are 1-based. For 'CPU_PAR:85', intPos is 8, strKEY is
                    ' 'CPU_PAR:' and strValueC is '85'. Lines without a colon are ignored, and so
                    ' are header lines whose text before the colon matches no key.
                    intPos = InStr(strBuffer, KEY_KUGI)
                    If intPos > 0 Then
                        strKEY = Mid(strBuffer, 1, intPos)
                        strValueC = Mid(strBuffer, intPos + 1)
                        ' Booleans accept 'TRUE' in any case. Any other text, including '1' or
                        ' 'yes', reads as False.
                        If UCase(strValueC) = "TRUE" Then
                            bolValue = True
                        Else
                            bolValue = False
                        End If
                        ' Every value is also converted to a number, but only the numeric keys use
                        ' the result.
                        dblValueN = pIn2Number(strValueC)

                        ' Unknown keys are ignored, and a repeated key keeps the last value read.
                        Select Case strKEY
                            ' Option Strict Off lets the Double go into an Integer field with
                            ' banker's rounding, so 30.5 becomes 30 and 31.5 becomes 32.
                            Case KEY_00_TIME_INTERVAL_MINUTE : rInfSetting.int00_TimeInterValMinute = dblValueN
                            Case KEY_01_SEND_ERR_COUNT : rInfSetting.int01_Send_Err_Count = dblValueN
                            Case KEY_02_CPU_PAR : rInfSetting.int02_CPUPar = dblValueN
                            Case KEY_03_MEMORY_PAR : rInfSetting.int03_MemoryPar = dblValueN
                            Case KEY_04_NETWORK_SEND_PAR : rInfSetting.int04_Network_SendPar = dblValueN
                            Case KEY_05_NETWORK_RECEIVE_PAR : rInfSetting.int05_Network_ReceivedPar = dblValueN
                            Case KEY_06_DISK_IO_PAR : rInfSetting.int06_Disk_IOPar = dblValueN
                            Case KEY_10_DISK_C_PAR : rInfSetting.int10_DiskCPar = dblValueN
                            Case KEY_11_DISK_OTHER_PAR : rInfSetting.int11_DiskOtherPar = dblValueN
                            Case KEY_12_DISK_C_LIMIT_GB : rInfSetting.int12_DiskC_LIMIT_GB = dblValueN
                            Case KEY_13_DISK_OTHER_LIMIT_GB : rInfSetting.int13_DiskOther_LIMIT_GB = dblValueN
                            Case KEY_14_PAGING_FILE : rInfSetting.int14_Paging_File = dblValueN
                            Case KEY_15_LAN_SPEED_MAX_MB : rInfSetting.int15_LanSpeedMaxMB = dblValueN

                            Case KEY_21_SHAER_FOLDER : rInfSetting.str21_ShareFolderSetting = strValueC
                            Case KEY_22_SEND_ON_LOG_FOLDER : rInfSetting.str22_ShareFolderSendLogFolder = strValueC

                            Case KEY_COMM_00_TIME_INTERVAL_MINUTE : rInfSetting.bol00_COMM_TIME_INTERVAL_MINUTE = bolValue
                            Case KEY_COMM_01_SEND_ERR_COUNT : rInfSetting.bol01_COMM_SEND_ERR_COUNT = bolValue
                            Case KEY_COMM_02_CPU : rInfSetting.bol02_COMM_CPU = bolValue
                            Case KEY_COMM_03_MEMORY : rInfSetting.bol03_COMM_MEMORY = bolValue
                            Case KEY_COMM_04_NETWORK_SEND : rInfSetting.bol04_COMM_NETWORK_SEND = bolValue
                            Case KEY_COMM_05_NETWORK_RECEIVE : rInfSetting.bol05_COMM_NETWORK_RECEIVED = bolValue
                            Case KEY_COMM_06_DISK_IO : rInfSetting.bol06_COMM_DISK_IO = bolValue
                            Case KEY_COMM_10_DISK_C : rInfSetting.bol10_COMM_DISK_C = bolValue
                            Case KEY_COMM_11_DISK_OTHER : rInfSetting.bol11_COMM_DISK_OTHER = bolValue
                            Case KEY_COMM_14_PAGING_FILE : rInfSetting.bol14_COMM_PAGING_FILE = bolValue
                            Case KEY_COMM_15_LAN_SPEED_MAX_MB : rInfSetting.bol15_COMM_LAN_SPEED_MAX_MB = bolValue

                            Case KEY_COMM_20_COMM_MAIL_SETTING : rInfSetting.bol20_COMM_MAIL_SETTING = bolValue
                        End Select
                    End If
                End If
            Loop Until strBuffer Is Nothing

            objReaderS.Close()
            objReaderS = Nothing

        Catch ex As Exception
            ' A missing or unreadable file ends up here. The defaults set above stay in force, the
            ' error goes to the error file, and the reader is closed if it was opened.
            Call PutLog("GetSetting.でエラーがありました.", False, True, True)
            Call PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)
            If objReaderS IsNot Nothing Then objReaderS.Close()
        End Try

    End Sub

    ''' <summary>
    ''' 設定(共通)ファイルを読み込む
    ''' </summary>
    ''' <param name="rInfSetting"></param>
    ''' <remarks></remarks>
    Public Sub pGetSettingComm(ByRef rInfSetting As pinfSetting)

        ' Reads the common file whatever bol20 says. Each value is applied only when the local
        ' file set the matching COMM_ flag, so pGetSetting must run first.
        Dim FILE_SETTING As String = pAdd_PathFileNet(pGetPathSetting(), pFILE_SETTING_COMM)

        Dim strBuffer As String
        Dim intPos As Integer = 0
        Dim strKEY As String
        Dim strValueC As String = ""
        Dim dblValueN As Double = 0
        Dim bolValue As Boolean = False
        Dim objReaderS As StreamReader = Nothing

        Try
            objReaderS = New StreamReader(FILE_SETTING, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Do
                strBuffer = objReaderS.ReadLine

                If strBuffer = "" Then
                    '空行はなにもしない
                Else
                    intPos = InStr(strBuffer, KEY_KUGI)
                    If intPos > 0 Then
                        strKEY = Mid(strBuffer, 1, intPos)
                        strValueC = Mid(strBuffer, intPos + 1)
                        If UCase(strValueC) = "TRUE" Then
                            bolValue = True
                        Else
                            bolValue = False
                        End If
                        dblValueN = pIn2Number(strValueC)

                        Select Case strKEY
                            Case KEY_00_TIME_INTERVAL_MINUTE : If rInfSetting.bol00_COMM_TIME_INTERVAL_MINUTE = True Then rInfSetting.int00_TimeInterValMinute = dblValueN
                            Case KEY_01_SEND_ERR_COUNT : If rInfSetting.bol01_COMM_SEND_ERR_COUNT = True Then rInfSetting.int01_Send_Err_Count = dblValueN
                            Case KEY_02_CPU_PAR : If rInfSetting.bol02_COMM_CPU = True Then rInfSetting.int02_CPUPar = dblValueN
                            Case KEY_03_MEMORY_PAR : If rInfSetting.bol03_COMM_MEMORY = True Then rInfSetting.int03_MemoryPar = dblValueN
                            Case KEY_04_NETWORK_SEND_PAR : If rInfSetting.bol04_COMM_NETWORK_SEND = True Then rInfSetting.int04_Network_SendPar = dblValueN
                            Case KEY_05_NETWORK_RECEIVE_PAR : If rInfSetting.bol05_COMM_NETWORK_RECEIVED = True Then rInfSetting.int05_Network_ReceivedPar = dblValueN
                            Case KEY_06_DISK_IO_PAR : If rInfSetting.bol06_COMM_DISK_IO = True Then rInfSetting.int06_Disk_IOPar = dblValueN
                            Case KEY_10_DISK_C_PAR : If rInfSetting.bol10_COMM_DISK_C = True Then rInfSetting.int10_DiskCPar = dblValueN
                            Case KEY_11_DISK_OTHER_PAR : If rInfSetting.bol11_COMM_DISK_OTHER = True Then rInfSetting.int11_DiskOtherPar = dblValueN
                            ' The GB limits share the percentage flags: bol10 covers both drive C
                            ' values, and bol11 covers both other-drive values.
                            Case KEY_12_DISK_C_LIMIT_GB : If rInfSetting.bol10_COMM_DISK_C = True Then rInfSetting.int12_DiskC_LIMIT_GB = dblValueN
                            Case KEY_13_DISK_OTHER_LIMIT_GB : If rInfSetting.bol11_COMM_DISK_OTHER = True Then rInfSetting.int13_DiskOther_LIMIT_GB = dblValueN
                            Case KEY_14_PAGING_FILE : If rInfSetting.bol14_COMM_PAGING_FILE = True Then rInfSetting.int14_Paging_File = dblValueN
                            Case KEY_15_LAN_SPEED_MAX_MB : If rInfSetting.bol15_COMM_LAN_SPEED_MAX_MB = True Then rInfSetting.int15_LanSpeedMaxMB = dblValueN

                            ' The share folder paths are gated by bol20_COMM_MAIL_SETTING, the
                            ' same flag that chooses the mail settings file.
                            Case KEY_21_SHAER_FOLDER : If rInfSetting.bol20_COMM_MAIL_SETTING = True Then rInfSetting.str21_ShareFolderSetting = strValueC
                            Case KEY_22_SEND_ON_LOG_FOLDER : If rInfSetting.bol20_COMM_MAIL_SETTING = True Then rInfSetting.str22_ShareFolderSendLogFolder = strValueC

                            ' Applied without a flag and clamped: 0 or less becomes 12, and
                            ' anything above 24 becomes 24. For example, 36 is stored as 24.
                            Case KEY_50_TIME_INTERVAL_SEND_HOUR
                                If dblValueN <= 0 Then dblValueN = 12
                                If dblValueN > 24 Then dblValueN = 24
                                rInfSetting.int50_TimeIntervalSendHour = dblValueN
                            ' Clamped the same way: -3 becomes 12 and 150 becomes 99.
                            ' MDBDeleteData narrows the value further for database rows.
                            Case KEY_51_LOG_DELET_MONTH
                                If dblValueN <= 0 Then dblValueN = 12
                                If dblValueN > 99 Then dblValueN = 99
                                rInfSetting.int51_LogDeleteMonth = dblValueN
                        End Select
                    End If
                End If
            Loop Until strBuffer Is Nothing

            objReaderS.Close()
            objReaderS = Nothing

        Catch ex As Exception
            ' A missing common file ends up here. The local values stay, and the error opens the
            ' error log file.
            Call PutLog("GetSetting.でエラーがありました.", False, True, True)
            Call PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)
            If objReaderS IsNot Nothing Then objReaderS.Close()
        End Try

    End Sub
    ''' <summary>
    ''' 設定ファイルを読み込む
    ''' </summary>
    ''' <param name="rinfSetting"></param>
    ''' <remarks></remarks>
    Public Sub pGetSettingMail(bolComm As Boolean, ByRef rinfSetting As pinfSetting)

        ' bolComm selects the file. MDBCheckThresholdOver passes bol20_COMM_MAIL_SETTING, so True
        ' reads the common file and False the per-PC file.
        Dim FILE_SETTING As String = GetSettingFile(bolComm)

        Dim strBuffer As String
        Dim intPos As Integer = 0
        Dim strKEY As String
        Dim strValueC As String = ""
        Dim dblValueN As Double = 0
        Dim bolValue As Boolean = False
        Dim objReaderS As StreamReader = Nothing

        ' Mail fields are cleared first, so a file without them leaves an empty server, empty
        ' addresses and port 25. pSendMailSurveillance passes these to SmtpClient as they are.
        rinfSetting.bol60_SendMailFlg = False
        rinfSetting.bol61_SendMailTestStatus = False
        rinfSetting.str70_SMTP_SERVER = ""
        rinfSetting.str71_SMTP_USER = ""
        rinfSetting.str72_SMTP_PASSWORD = ""
        rinfSetting.bol73_SMTP_SSL = False
        rinfSetting.int74_SMTP_PORT = 25
        rinfSetting.str80_MAIL_TO = ""
        rinfSetting.str81_MAIL_FROM = ""

        Try
            objReaderS = New StreamReader(FILE_SETTING, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Do
                strBuffer = objReaderS.ReadLine

                If strBuffer = "" Then
                    '空行はなにもしない
                Else
                    intPos = InStr(strBuffer, KEY_KUGI)
                    If intPos > 0 Then
                        strKEY = Mid(strBuffer, 1, intPos)
                        strValueC = Mid(strBuffer, intPos + 1)
                        If UCase(strValueC) = "TRUE" Then
                            bolValue = True
                        Else
                            bolValue = False
                        End If
                        dblValueN = pIn2Number(strValueC)

                        Select Case strKEY
                            Case KEY_60_SEND_MAIL_FLG : rinfSetting.bol60_SendMailFlg = bolValue
                            Case KEY_61_SEND_MAIL_TEST_SATUS : rinfSetting.bol61_SendMailTestStatus = bolValue
                            Case KEY_70_SMTP_SERVER : rinfSetting.str70_SMTP_SERVER = strValueC
                            Case KEY_71_SMTP_USER : rinfSetting.str71_SMTP_USER = strValueC
                            Case KEY_72_SMTP_PASSWORD
                                ' Reverses pSaveSetting: the Base64 text is decoded as UTF-8 and
                                ' the mCHAR_ADD wrapper is removed, leaving the plain password in
                                ' memory.
                                rinfSetting.str72_SMTP_PASSWORD = pBase64Decord(strValueC, "UTF-8")
                                rinfSetting.str72_SMTP_PASSWORD = rinfSetting.str72_SMTP_PASSWORD.Replace(mCHAR_ADD, "")

                            Case KEY_73_SMTP_SSL : rinfSetting.bol73_SMTP_SSL = bolValue
                            ' The port goes through the same rounding conversion as the other
                            ' numbers. A value of 0 makes pSendMailSurveillance leave the
                            ' SmtpClient port at its default.
                            Case KEY_74_SMTP_PORT : rinfSetting.int74_SMTP_PORT = dblValueN
                            Case KEY_80_MAIL_TO : rinfSetting.str80_MAIL_TO = strValueC
                            Case KEY_81_MAIL_FROM : rinfSetting.str81_MAIL_FROM = strValueC
                        End Select
                    End If
                End If
            Loop Until strBuffer Is Nothing

            objReaderS.Close()
            objReaderS = Nothing

        Catch ex As Exception
            Call PutLog("pGetSaveSettingMail.GET.でエラーがありました.", False, True, True)
            Call PutLog("pGetSaveSettingMail.GET.MESSAGE : " & ex.Message.ToString, False, True, True)
            If objReaderS IsNot Nothing Then objReaderS.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Overwrites the file with every setting as a 'KEY:value' line after a '#' header. The header
    ''' lines contain a colon, but their text before it matches no key, so the readers skip them.
    ''' Returns ok only when the file was written and closed.
    ''' </summary>
    Public Function pSaveSetting(infSetting As pinfSetting, bolComm As Boolean) As eRetCode
        Dim rRet As eRetCode = eRetCode.failed

        Dim STR_PATH As String = pGetPathSetting()

        Dim FILE_SETTING_LOCAL As String = ""
        'ファイル書き込み
        Dim objWriterS As StreamWriter = Nothing

        ' bolComm picks the common or the per-PC file name. Only the per-PC file also gets the
        ' COMM_ flags.
        If bolComm = False Then
            FILE_SETTING_LOCAL = pAdd_PathFileNet(STR_PATH, pFILE_SETTING_LOCAL)
        Else
            FILE_SETTING_LOCAL = pAdd_PathFileNet(STR_PATH, pFILE_SETTING_COMM)
        End If

        Try
            objWriterS = New StreamWriter(FILE_SETTING_LOCAL, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
            objWriterS.WriteLine("# App      : " & pGetAppExeName)
            objWriterS.WriteLine("# Version  : " & pGetAppVersion(True))
            objWriterS.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
            objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_00_TIME_INTERVAL_MINUTE & infSetting.int00_TimeInterValMinute.ToString)
            objWriterS.WriteLine(KEY_01_SEND_ERR_COUNT & infSetting.int01_Send_Err_Count.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_02_CPU_PAR & infSetting.int02_CPUPar.ToString)
            objWriterS.WriteLine(KEY_03_MEMORY_PAR & infSetting.int03_MemoryPar.ToString)
            objWriterS.WriteLine(KEY_04_NETWORK_SEND_PAR & infSetting.int04_Network_SendPar.ToString)
            objWriterS.WriteLine(KEY_05_NETWORK_RECEIVE_PAR & infSetting.int05_Network_ReceivedPar.ToString)
            objWriterS.WriteLine(KEY_06_DISK_IO_PAR & infSetting.int06_Disk_IOPar.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_10_DISK_C_PAR & infSetting.int10_DiskCPar.ToString)
            objWriterS.WriteLine(KEY_11_DISK_OTHER_PAR & infSetting.int11_DiskOtherPar.ToString)
            objWriterS.WriteLine(KEY_12_DISK_C_LIMIT_GB & infSetting.int12_DiskC_LIMIT_GB.ToString)
            objWriterS.WriteLine(KEY_13_DISK_OTHER_LIMIT_GB & infSetting.int13_DiskOther_LIMIT_GB.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_14_PAGING_FILE & infSetting.int14_Paging_File.ToString)
            objWriterS.WriteLine(KEY_15_LAN_SPEED_MAX_MB & infSetting.int15_LanSpeedMaxMB.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_21_SHAER_FOLDER & infSetting.str21_ShareFolderSetting)
            objWriterS.WriteLine(KEY_22_SEND_ON_LOG_FOLDER & infSetting.str22_ShareFolderSendLogFolder)
            objWriterS.WriteLine("")
            ' infSetting is a structure passed ByVal, so wrapping the password here changes only
            ' this method's copy. The wrapped value is Base64 encoded when it is written further
            ' down.
            infSetting.str72_SMTP_PASSWORD = mCHAR_ADD & infSetting.str72_SMTP_PASSWORD & mCHAR_ADD
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_50_TIME_INTERVAL_SEND_HOUR & infSetting.int50_TimeIntervalSendHour.ToString)
            objWriterS.WriteLine(KEY_51_LOG_DELET_MONTH & infSetting.int51_LogDeleteMonth.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_60_SEND_MAIL_FLG & infSetting.bol60_SendMailFlg.ToString)
            objWriterS.WriteLine(KEY_61_SEND_MAIL_TEST_SATUS & infSetting.bol61_SendMailTestStatus.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_70_SMTP_SERVER & infSetting.str70_SMTP_SERVER)
            objWriterS.WriteLine(KEY_71_SMTP_USER & infSetting.str71_SMTP_USER)
            ' pGetSettingMail decodes with the same UTF-8 encoding and strips the wrapper, so the
            ' two must change together.
            objWriterS.WriteLine(KEY_72_SMTP_PASSWORD & pBase64Encord(infSetting.str72_SMTP_PASSWORD, "UTF-8"))
            objWriterS.WriteLine(KEY_73_SMTP_SSL & infSetting.bol73_SMTP_SSL.ToString)
            objWriterS.WriteLine(KEY_74_SMTP_PORT & infSetting.int74_SMTP_PORT.ToString)
            objWriterS.WriteLine("")
            objWriterS.WriteLine(KEY_80_MAIL_TO & infSetting.str80_MAIL_TO)
            objWriterS.WriteLine(KEY_81_MAIL_FROM & infSetting.str81_MAIL_FROM)

            ' Only the per-PC file carries the COMM_ flags, since pGetSettingComm has no case that
            ' reads them.
            If bolComm = False Then
                'ローカルの場合
                objWriterS.WriteLine("")
                objWriterS.WriteLine(KEY_COMM_00_TIME_INTERVAL_MINUTE & infSetting.bol00_COMM_TIME_INTERVAL_MINUTE.ToString)
                objWriterS.WriteLine(KEY_COMM_01_SEND_ERR_COUNT & infSetting.bol01_COMM_SEND_ERR_COUNT.ToString)
                objWriterS.WriteLine("")
                objWriterS.WriteLine(KEY_COMM_02_CPU & infSetting.bol02_COMM_CPU.ToString)
                objWriterS.WriteLine(KEY_COMM_03_MEMORY & infSetting.bol03_COMM_MEMORY.ToString)
                objWriterS.WriteLine(KEY_COMM_04_NETWORK_SEND & infSetting.bol04_COMM_NETWORK_SEND.ToString)
                objWriterS.WriteLine(KEY_COMM_05_NETWORK_RECEIVE & infSetting.bol05_COMM_NETWORK_RECEIVED.ToString)
                objWriterS.WriteLine(KEY_COMM_06_DISK_IO & infSetting.bol06_COMM_DISK_IO.ToString)
                objWriterS.WriteLine("")
                objWriterS.WriteLine(KEY_COMM_10_DISK_C & infSetting.bol10_COMM_DISK_C.ToString)
                objWriterS.WriteLine(KEY_COMM_11_DISK_OTHER & infSetting.bol11_COMM_DISK_OTHER.ToString)
                objWriterS.WriteLine(KEY_COMM_14_PAGING_FILE & infSetting.bol14_COMM_PAGING_FILE.ToString)
                objWriterS.WriteLine(KEY_COMM_15_LAN_SPEED_MAX_MB & infSetting.bol15_COMM_LAN_SPEED_MAX_MB.ToString)

                objWriterS.WriteLine(KEY_COMM_20_COMM_MAIL_SETTING & infSetting.bol20_COMM_MAIL_SETTING.ToString)
            Else
            End If
            ' rRet becomes ok only after Close. An exception leaves it failed and may leave the
            ' file partly written.
            objWriterS.Close()
            rRet = eRetCode.ok

        Catch ex As Exception
            Call PutLog("GetSetting.でエラーがありました.", False, True, True)
            Call PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

        pSaveSetting = rRet

    End Function

    ''' <summary>
    ''' When bolGet is true, reads listService.txt into rServiceName. When it is false, writes
    ''' the array out one name per line after a header, including entry 0. If the file is missing or
    ''' unreadable on read, a single empty entry is left, which GetServiceStat treats as no
    ''' services.
    ''' </summary>
    Public Sub pGetSaveServiceList(bolGet As Boolean, ByRef rServiceName() As String)

        ' The list lives in the Setting folder. Each non-comment line is one service display name,
        ' which GetServiceStat matches without regard to case.
        Dim STR_PATH As String = pGetPathSetting()

        Dim STR_FILE As String = pAdd_PathFileNet(STR_PATH, "listService.txt")
        Dim strRecData As String = ""
        Dim intRec As Integer = -1

        Dim intPos As Integer = 0

        If bolGet = True Then
            ReDim rServiceName(0)
            rServiceName(0) = ""

            Dim objReaderS As StreamReader = Nothing
            Try
                objReaderS = New StreamReader(STR_FILE, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    strRecData = objReaderS.ReadLine

                    If strRecData = "" Then
                        '空行はなにもしない
                    Else
                        ' Any line that contains '#' anywhere counts as a comment, so a name
                        ' containing '#' cannot be listed.
                        intPos = InStr(strRecData, "#")
                        If intPos > 0 Then
                            'コメント行はなにもしない
                        Else

                            ' intRec starts at -1, so the first name overwrites the empty
                            ' placeholder at index 0 and the array then grows by one slot per
                            ' name.
                            intRec = intRec + 1
                            ReDim Preserve rServiceName(intRec)
                            rServiceName(intRec) = strRecData
                        End If

                    End If
                Loop Until strRecData Is Nothing

                objReaderS.Close()
                objReaderS = Nothing

            Catch ex As Exception
                Call PutLog("GetSetting.Get.でエラーがありました.", False, True, True)
                Call PutLog("GetSetting.Get.MESSAGE : " & ex.Message.ToString, False, True, True)

            End Try

        Else
            Dim objWriterS As StreamWriter = Nothing

            Try
                objWriterS = New StreamWriter(STR_FILE, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                objWriterS.WriteLine("# App      : " & pGetAppExeName)
                objWriterS.WriteLine("# Version  : " & pGetAppVersion(True))
                objWriterS.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")

                objWriterS.WriteLine("")
                ' Names are written back without '#', so a saved list reads back the same. An
                ' empty entry 0 becomes a blank line, which the reader skips.
                For intRec = 0 To rServiceName.Length - 1
                    objWriterS.WriteLine(rServiceName(intRec))
                Next

                objWriterS.Close()

            Catch ex As Exception
                Call PutLog("GetSetting.Save.でエラーがありました.", False, True, True)
                Call PutLog("GetSetting.Save.MESSAGE : " & ex.Message.ToString, False, True, True)

            End Try

        End If
    End Sub

    ''' <summary>
    ''' On get, rYMD ends up as the last non-comment line of the marker file, as a number, or as
    ''' today when the file is missing or has no such line. On save, today's stamp is written and
    ''' the incoming rYMD is ignored, which is why callers pass 0.
    ''' </summary>
    Public Sub pGetSaveDeleteYMD(bolGet As Boolean, ByRef rYMD As Long, strFileNm As String)
        Dim strProcessNm As String = "pGetSaveDeleteYMD_" & strFileNm
        Dim STR_PATH As String = pGetPathSetting()

        Dim STR_FILE As String = pAdd_PathFileNet(STR_PATH, strFileNm)
        Dim strRecData As String = ""

        Dim intPos As Integer = 0

        If bolGet = True Then
            ' Today is set first, so a missing or empty marker file reads as today.
            rYMD = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))

            Dim objReaderS As StreamReader = Nothing
            Try
                objReaderS = New StreamReader(STR_FILE, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    strRecData = objReaderS.ReadLine

                    If strRecData = "" Then
                        '空行はなにもしない
                    Else
                        intPos = InStr(strRecData, "#")
                        If intPos > 0 Then
                            'コメント行はなにもしない
                        Else

                            ' Each data line overwrites rYMD, so only the last one counts.
                            rYMD = pIn2Number(strRecData)
                        End If

                    End If
                Loop Until strRecData Is Nothing

                objReaderS.Close()
                objReaderS = Nothing

            Catch ex As Exception
                Call PutLog(strProcessNm & ".Get.でエラーがありました.", False, True, True)
                Call PutLog(strProcessNm & ".Get.MESSAGE : " & ex.Message.ToString, False, True, True)

            End Try

        Else
            Dim objWriterS As StreamWriter = Nothing

            Try
                objWriterS = New StreamWriter(STR_FILE, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                objWriterS.WriteLine("# App      : " & pGetAppExeName)
                objWriterS.WriteLine("# Version  : " & pGetAppVersion(True))
                objWriterS.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                objWriterS.WriteLine("#----+----+----+----+----+----+----+----+----+----+")

                objWriterS.WriteLine("")
                ' The file holds only the header and one yyyyMMdd line, which the get branch reads
                ' back.
                objWriterS.WriteLine(pIn2String(Now, False, mFORMAT_YMD_NUM, False))
                objWriterS.Close()

            Catch ex As Exception
                Call PutLog(strProcessNm & ".Save.でエラーがありました.", False, True, True)
                Call PutLog(strProcessNm & ".Save.MESSAGE : " & ex.Message.ToString, False, True, True)

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Collects one snapshot and stores it. Every record shares datSearch, the single timestamp
    ''' MDBCheckThresholdOver later uses to pick out this run's rows. The thresholds in force are
    ''' copied into the PC record, so each stored row carries the limits it was judged against.
    ''' </summary>
    Private Sub AnalyzeAll(ByRef infSetting As pinfSetting)

        Dim datSearch As Date = Now

        Dim rinfPC As pinfRecPCData = Nothing
        Dim infDisk() As minfRecDiskData = Nothing
        Dim listInfNetWork As IList(Of pinfNetworkVolume) = New List(Of pinfNetworkVolume)()
        Dim infNetWork As pinfNetworkVolume = Nothing
        Dim infService() As minfRecService = Nothing
        Dim i As Integer = 0

        Call PutLog("AnalyzeAll", False, False, False)

        ' infSetting is ByRef, so the computer name and datSearch set here reach
        ' MDBCheckThresholdOver and the log writers.
        infSetting.strComputerName = mComputerName
        infSetting.datSearch = datSearch

        ' rinfPC was declared as Nothing, which for a structure means every field at its default;
        ' the zeros set here keep that explicit.
        rinfPC.strComputerName = mComputerName
        rinfPC.datSearch = datSearch
        rinfPC.sgnMemoryMax = 0
        rinfPC.sgnMemoryFree = 0
        rinfPC.sgnMemoryPar = 0
        rinfPC.sgnPagingFileMax = 0
        rinfPC.sgnPagingFileFree = 0
        rinfPC.sgnCPUPar = 0
        rinfPC.sgnDiskIOPar = 0
        rinfPC.sgnNWSendPar = 0
        rinfPC.sgnNWReceivedPar = 0
        rinfPC.sgnNWSendMB = 0
        rinfPC.sgnNWReveivedMB = 0

        rinfPC.int02ThresholdOverCPUNum = infSetting.int02_CPUPar
        rinfPC.int03ThresholdOverMemoryNum = infSetting.int03_MemoryPar
        rinfPC.int04ThresholdOverNWSendNum = infSetting.int04_Network_SendPar
        rinfPC.int05ThresholdOverNWReceivedNum = infSetting.int05_Network_ReceivedPar
        rinfPC.int06ThresholdOverDiskIONum = infSetting.int06_Disk_IOPar
        rinfPC.int10ThresholdOverDriveC_ParNum = infSetting.int10_DiskCPar
        rinfPC.int11ThresholdOverDriveOther_ParNum = infSetting.int11_DiskOtherPar
        rinfPC.int12ThresholdOverDriveC_GBNum = infSetting.int12_DiskC_LIMIT_GB
        rinfPC.int13ThresholdOverDriveOther_GBNum = infSetting.int13_DiskOther_LIMIT_GB

        ' Flags start as under. CheckInfoPC and the drive loop further down raise them.
        rinfPC.int02ThresholdOverCPUflg = mINT_UNDER
        rinfPC.int03ThresholdOverMemoryflg = mINT_UNDER
        rinfPC.int04ThresholdOverNWSendflg = mINT_UNDER
        rinfPC.int05ThresholdOverNWReceivedflg = mINT_UNDER
        rinfPC.int06ThresholdOverDiskIOflg = mINT_UNDER

        rinfPC.int12ThresholdOverDriveC_GBflg = mINT_UNDER
        rinfPC.int10ThresholdOverDriveC_Parflg = mINT_UNDER
        rinfPC.int13ThresholdOverDriveOther_GBflg = mINT_UNDER
        rinfPC.int11ThresholdOverDriveOther_Parflg = mINT_UNDER

        ReDim infDisk(0)

        Call PutLog("CPU情報取得", False, True, False)
        ' Busy percentage, computed as 100 minus the averaged idle time.
        rinfPC.sgnCPUPar = GetPerformance2CPUIdlePar()

        Call PutLog("メモリ情報取得", False, True, False)
        rinfPC.sgnMemoryMax = My.Computer.Info.TotalPhysicalMemory
        rinfPC.sgnMemoryFree = My.Computer.Info.AvailablePhysicalMemory
        ' Memory in use as a percentage: 16 GB total with 4 GB free gives 100 - 25 = 75.
        rinfPC.sgnMemoryPar = 100 - ((rinfPC.sgnMemoryFree / rinfPC.sgnMemoryMax) * 100)
        ' Virtual memory figures are converted from bytes to GB, so 34359738368 bytes becomes 32.
        rinfPC.sgnPagingFileMax = My.Computer.Info.TotalVirtualMemory / (1024 * 1024 * 1024)
        rinfPC.sgnPagingFileFree = My.Computer.Info.AvailableVirtualMemory / (1024 * 1024 * 1024)

        Call PutLog("ネットワーク情報取得", False, True, False)
        ' Only the list from the second call, taken after a 1.1-second pause, is used.
        listInfNetWork = pGetNetDataVolume()
        pSleepDoEvents(1100)
        listInfNetWork = pGetNetDataVolume()

        '未使用のLANが入るので、MACアドレスが同じ=1つとしない。
        For i = 0 To listInfNetWork.Count - 1
            infNetWork = listInfNetWork(i)
            ' Adapters without a MAC are skipped. The first adapter that has one supplies all the
            ' network values, and Exit For ends the loop.
            If infNetWork.strMAC.Length = 0 Then
                Continue For
            End If

            rinfPC.sgnNWSendMB = infNetWork.dblSendMB
            rinfPC.sgnNWReveivedMB = infNetWork.dblReceivedMB

            ' With LanSpeedMaxMB set to 0, the percentages come from the adapter data. Otherwise
            ' the MB figures are scaled against it, so 25 MB with a 100 MB maximum gives 25%.
            If infSetting.int15_LanSpeedMaxMB = 0 Then
                rinfPC.sgnNWSendPar = infNetWork.dblSendPercent
                rinfPC.sgnNWReceivedPar = infNetWork.dblReceivedPercent
            Else
                rinfPC.sgnNWSendPar = (infNetWork.dblSendMB / infSetting.int15_LanSpeedMaxMB) * 100
                rinfPC.sgnNWReceivedPar = (infNetWork.dblReceivedMB / infSetting.int15_LanSpeedMaxMB) * 100
            End If

            Exit For
        Next

        Call PutLog("ディスク(I/O)情報取得", False, True, False)
        ' Disk busy percentage from the LogicalDisk _Total idle counter, computed the same way as
        ' the CPU value.
        rinfPC.sgnDiskIOPar = GetPerformance2DiskIdlePar()

        Call PutLog("ディスク(ドライブ)情報取得", False, True, False)
        ' Fills infDisk with one entry per usable fixed drive, flags included, or leaves a single
        ' blank placeholder.
        Call GetDriveInfo(datSearch, infSetting, infDisk)

        Call PutLog("サービス稼働状況", False, True, False)

        If GetSyetemUpTimeMinute() <= 5 Then
        End If

        ' Sets the CPU, memory, network and disk I/O flags; the drive flags are merged from
        ' infDisk next.
        Call CheckInfoPC(infSetting, rinfPC)

        '入ってなかったらスルー
        For i = 0 To infDisk.Length - 1
            ' Drive C's flags are copied as they are. Other drives can only raise the shared Other
            ' flags, so with D under and E over the Other flag ends up over. The blank placeholder
            ' falls into Case Else with zero flags and changes nothing.
            Select Case infDisk(i).strDriveNm
                Case "C"
                    rinfPC.int12ThresholdOverDriveC_GBflg = infDisk(i).intThresholdOverDriveGBflg
                    rinfPC.int10ThresholdOverDriveC_Parflg = infDisk(i).intThresholdOverDriveParflg
                Case Else
                    If infDisk(i).intThresholdOverDriveGBflg = mINT_OVER Then
                        rinfPC.int13ThresholdOverDriveOther_GBflg = infDisk(i).intThresholdOverDriveGBflg
                    Else
                    End If
                    If infDisk(i).intThresholdOverDriveParflg = mINT_OVER Then
                        rinfPC.int11ThresholdOverDriveOther_Parflg = infDisk(i).intThresholdOverDriveParflg
                    Else
                    End If
            End Select
        Next

        ' GetServiceStat does nothing during the first five minutes after boot, and infService
        ' then stays Nothing.
        Call GetServiceStat(infSetting, infService)

        Call PutLog("データベースへ保存", False, False, False)
        ' Return values are not checked; a failed insert is only logged, and MDBCheckThresholdOver
        ' then works with whatever rows exist. When no fixed drive was used, the blank placeholder
        ' entry is inserted as a disk row.
        Call MDBPutDataInfoPC(rinfPC)
        Call MDBPutDataInfoDisk(infDisk)
        Call MDBPutDataInfoService(infService)

    End Sub

    ''' <summary>
    ''' The tests are strictly greater-than, so a CPU reading of exactly 90 against a threshold of
    ''' 90 stays under.
    ''' </summary>
    Private Sub CheckInfoPC(infSetting As pinfSetting, ByRef rinfPC As pinfRecPCData)
        If rinfPC.sgnCPUPar > infSetting.int02_CPUPar Then rinfPC.int02ThresholdOverCPUflg = mINT_OVER
        If rinfPC.sgnMemoryPar > infSetting.int03_MemoryPar Then rinfPC.int03ThresholdOverMemoryflg = mINT_OVER
        If rinfPC.sgnNWSendPar > infSetting.int04_Network_SendPar Then rinfPC.int04ThresholdOverNWSendflg = mINT_OVER
        If rinfPC.sgnNWReceivedPar > infSetting.int05_Network_ReceivedPar Then rinfPC.int05ThresholdOverNWReceivedflg = mINT_OVER
        If rinfPC.sgnDiskIOPar > infSetting.int06_Disk_IOPar Then rinfPC.int06ThresholdOverDiskIOflg = mINT_OVER

    End Sub

    ''' <summary>
    ''' The performance counters are created on first use and kept for the life of the process, so
    ''' later calls skip the priming read. If creation fails the flag stays False, and creation is
    ''' tried again on the next call.
    ''' </summary>
    Private mbolinfCpu As Boolean = False
    Private mbolinfDisk As Boolean = False
    Private minfCPU As PerformanceCounter = Nothing 'CPU Counter
    Private minfDisk As PerformanceCounter = Nothing 'Disk Counter

    ''' <summary>
    ''' Returns the busy CPU percentage. Ten idle-time samples taken about 10 ms apart are averaged,
    ''' capped at 100 and subtracted from 100, so an average idle of 85 gives 15. Returns 0 when the
    ''' counter cannot be created.
    ''' </summary>
    Private Function GetPerformance2CPUIdlePar() As Double

        Dim dblPar As Double = 0
        Dim intRec As Integer = 0

        Dim sngPer As Double = 0
        Dim i As Integer = 0

        If mbolinfCpu = False Then

            '初期化
            Try
                minfCPU = New System.Diagnostics.PerformanceCounter()

                minfCPU.CategoryName = "Processor"
                minfCPU.CounterName = "% Idle Time"
                minfCPU.InstanceName = "_Total"

                ' The first NextValue of a rate counter returns 0, so it is read once here to set
                ' a baseline.
                minfCPU.NextValue()
                mbolinfCpu = True

            Catch ex As Exception
                GetPerformance2CPUIdlePar = 0D

                Exit Function
            End Try
        End If

        If mbolinfCpu = True Then
            ' An exception partway through the loop keeps the samples already gathered, and the
            ' average divides by intRec, the number actually read.
            Try
                For i = 0 To 9
                    pSleepDoEvents(10)
                    'パフォーマンスカウンタを取得
                    sngPer = sngPer + minfCPU.NextValue()
                    intRec = intRec + 1
                Next
            Catch ex As Exception

            End Try
            dblPar = sngPer / intRec

        End If

        ' Caps idle at 100 so the result does not drop below 0.
        If dblPar > 100 Then dblPar = 100

        GetPerformance2CPUIdlePar = 100D - dblPar
    End Function

    ''' <summary>
    ''' Samples the LogicalDisk '% Idle Time' counter for _Total the same way as the CPU function,
    ''' so an average idle of 30 returns 70.
    ''' </summary>
    Private Function GetPerformance2DiskIdlePar() As Double

        Dim sngAvg As Double = 0
        Dim i As Integer = 0
        Dim intReci As Integer = 0

        If mbolinfDisk = False Then

            '初期化
            Try
                minfDisk = New System.Diagnostics.PerformanceCounter()

                minfDisk.CategoryName = "LogicalDisk"
                minfDisk.CounterName = "% Idle Time"
                minfDisk.InstanceName = "_Total"

                minfDisk.NextValue()
                mbolinfDisk = True

            Catch ex As Exception
                GetPerformance2DiskIdlePar = 0D

                Exit Function
            End Try
        End If

        If mbolinfDisk = True Then
            Try
                For i = 0 To 9
                    pSleepDoEvents(10)
                    'パフォーマンスカウンタを取得
                    sngAvg = sngAvg + minfDisk.NextValue()
                    intReci = intReci + 1
                Next
            Catch ex As Exception

            End Try
            sngAvg = sngAvg / intReci

        End If

        If sngAvg > 100 Then sngAvg = 100

        GetPerformance2DiskIdlePar = 100D - sngAvg
    End Function

    ''' <summary>
    ''' One row of 監視データディスク. GetDriveInfo builds these, and MDBCheckThresholdOver rebuilds this
    ''' run's rows from the database for the disk CSV.
    ''' </summary>
    Public Structure minfRecDiskData
        Public strComputerName As String
        Public datSearch As Date
        Public strDriveNm As String
        Public sgnDriveMaxGB As Single
        Public sgnDriveFreeGB As Single
        Public sgnDrivePar As Single
        Public intThresholdOverDriveGBNum As Integer
        Public intThresholdOverDriveParNum As Integer
        Public intThresholdOverDriveGBflg As Integer
        Public intThresholdOverDriveParflg As Integer
    End Structure
    ''' <summary>
    ''' One row of 監視データサービス. intStatflg holds mINT_RUNNING or mINT_STOP, and intInstallflg holds
    ''' mINT_OK_SERVICE or mINT_NO_SERVICE.
    ''' </summary>
    Public Structure minfRecService
        Public strComputerName As String
        Public datSearch As Date
        Public strServiceName As String
        Public intStatflg As Integer
        Public intInstallflg As Integer
    End Structure
    ''' <summary>
    ''' One row of 監視データ基本. When sampling, the Num fields hold the threshold in effect and the flg
    ''' fields hold mINT_UNDER or mINT_OVER. In MDBCheckThresholdOver the Num fields instead count
    ''' consecutive over samples, and the str fields hold the mail text for each category.
    ''' </summary>
    Public Structure pinfRecPCData
        Dim strComputerName As String
        Dim datSearch As Date
        Public sgnMemoryMax As Single
        Public sgnMemoryFree As Single
        Public sgnMemoryPar As Single
        Public sgnPagingFileMax As Single
        Public sgnPagingFileFree As Single
        Public sgnPagingFilePar As Single
        Public sgnCPUPar As Single
        Public sgnDiskIOPar As Single
        Public sgnNWSendPar As Single
        Public sgnNWReceivedPar As Single
        Public sgnNWSendMB As Single
        Public sgnNWReveivedMB As Single
        Public int02ThresholdOverCPUNum As Integer
        Public int03ThresholdOverMemoryNum As Integer
        Public int04ThresholdOverNWSendNum As Integer
        Public int05ThresholdOverNWReceivedNum As Integer
        Public int06ThresholdOverDiskIONum As Integer
        Public int10ThresholdOverDriveC_ParNum As Integer
        Public int11ThresholdOverDriveOther_ParNum As Integer
        Public int12ThresholdOverDriveC_GBNum As Integer
        Public int13ThresholdOverDriveOther_GBNum As Integer

        Public int02ThresholdOverCPUflg As Integer
        Public int03ThresholdOverMemoryflg As Integer
        Public int04ThresholdOverNWSendflg As Integer
        Public int05ThresholdOverNWReceivedflg As Integer
        Public int06ThresholdOverDiskIOflg As Integer
        Public int10ThresholdOverDriveC_Parflg As Integer
        Public int11ThresholdOverDriveOther_Parflg As Integer
        Public int12ThresholdOverDriveC_GBflg As Integer
        Public int13ThresholdOverDriveOther_GBflg As Integer
        Public intServiceStopflg As Integer

        Public strCPU As String
        Public strMemory As String
        Public strNWSend As String
        Public strNWReceived As String
        Public strDiskIO As String
        Public strSerive As String

        ''' <summary>
        ''' Filled only in MDBCheckThresholdOver, with this run's disk and service rows for the CSV
        ''' writers; elsewhere they stay Nothing.
        ''' </summary>
        Public infDisk() As minfRecDiskData
        Public infService() As minfRecService

    End Structure

    ''' <summary>
    ''' Holds the settings loaded from the files plus per-run data. The computer name and datSearch
    ''' come from AnalyzeAll, the log cleanup date from Main, and the CSV paths from the log writers
    ''' for CopyLogFileToShareFolder.
    ''' </summary>
    Public Structure pinfSetting
        Public strComputerName As String
        Public datSearch As Date
        Public int00_TimeInterValMinute As Integer
        Public int01_Send_Err_Count As Integer
        Public int02_CPUPar As Integer
        Public int03_MemoryPar As Integer
        Public int04_Network_SendPar As Integer
        Public int05_Network_ReceivedPar As Integer
        Public int06_Disk_IOPar As Integer
        Public int10_DiskCPar As Integer
        Public int11_DiskOtherPar As Integer
        Public int12_DiskC_LIMIT_GB As Integer
        Public int13_DiskOther_LIMIT_GB As Integer
        Public int14_Paging_File As Integer
        Public int15_LanSpeedMaxMB As Integer
        Public str21_ShareFolderSetting As String
        Public str22_ShareFolderSendLogFolder As String
        Public int50_TimeIntervalSendHour As Integer
        Public int51_LogDeleteMonth As Integer
        Public bol00_COMM_TIME_INTERVAL_MINUTE As Boolean
        Public bol01_COMM_SEND_ERR_COUNT As Boolean
        Public bol02_COMM_CPU As Boolean
        Public bol03_COMM_MEMORY As Boolean
        Public bol04_COMM_NETWORK_SEND As Boolean
        Public bol05_COMM_NETWORK_RECEIVED As Boolean
        Public bol06_COMM_DISK_IO As Boolean
        Public bol10_COMM_DISK_C As Boolean
        Public bol11_COMM_DISK_OTHER As Boolean
        Public bol14_COMM_PAGING_FILE As Boolean
        Public bol15_COMM_LAN_SPEED_MAX_MB As Boolean
        Public bol20_COMM_MAIL_SETTING As Boolean
        Public bol60_SendMailFlg As Boolean
        Public bol61_SendMailTestStatus As Boolean
        Public str70_SMTP_SERVER As String
        Public str71_SMTP_USER As String
        Public str72_SMTP_PASSWORD As String
        Public bol73_SMTP_SSL As Boolean
        Public int74_SMTP_PORT As Integer
        Public str80_MAIL_TO As String
        Public str81_MAIL_FROM As String
        Public lngDeleteFileYMD As Long
        Public strFileLogBase As String
        Public strFileLogDisk As String
        Public strFileLogService As String
    End Structure

    ''' <summary>
    ''' Codes stored in 監視データサービス. Stopped and not-installed share the value 0, and
    ''' MDBCheckThresholdOver counts any stat_flg other than mINT_RUNNING as stopped.
    ''' </summary>
    Private mINT_STOP As Integer = 0
    Private mINT_RUNNING As Integer = 1
    Private mINT_NO_SERVICE As Integer = 0
    Private mINT_OK_SERVICE As Integer = 1

    ''' <summary>
    ''' Fills rInf with one entry per fixed drive whose size can be read. The GB flag is raised when
    ''' free space is below the limit, and the percent flag when used space exceeds the limit. If no
    ''' drive qualifies, a single blank entry remains.
    ''' </summary>
    Private Sub GetDriveInfo(datSearch As Date, infSetting As pinfSetting, ByRef rInf() As minfRecDiskData)

        Dim drivesAR() As DriveInfo = DriveInfo.GetDrives()

        Dim strDrive As String = ""
        Dim lngMaxByte As Long = 0
        Dim lngFreeByte As Long = 0

        Dim intLimitGB As Integer = 0
        Dim intLimitPar As Integer = 0
        Dim bolUseDrive As Boolean = False
        Dim intDisk As Integer = -1

        ReDim rInf(0)
        rInf(0).strDriveNm = ""
        rInf(0).sgnDriveMaxGB = 0
        rInf(0).sgnDriveFreeGB = 0
        rInf(0).sgnDrivePar = 0


        Try

            For Each drv2 As DriveInfo In drivesAR
                bolUseDrive = False

                ' The drive letter is the first character of the root name, upper-cased, so 'd:\'
                ' gives 'D'.
                strDrive = Mid(drv2.Name, 1, 1).ToUpper
                pRetVal = pDriveExists(strDrive)
                If pRetVal = eRetCode.failed Then
                    Continue For
                End If

                ' Only fixed drives are measured; every other drive type falls through without
                ' adding an entry.
                Select Case drv2.DriveType
                    Case DriveType.CDRom
                        '処理なし
                    Case DriveType.Fixed
                        'IFカード SDカードは挙動がおかしいので使わないことにした
                        If strDrive = "C" Then
                            ' Drive C is read outside the inner Try, so an exception here ends the
                            ' whole loop in the outer Catch and keeps only the drives already
                            ' added.
                            lngMaxByte = drv2.TotalSize                       'GB表示だと小数点以下が切り捨てられる
                            lngFreeByte = drv2.AvailableFreeSpace               'GB表示だと小数点以下が切り捨てられる
                            intLimitPar = infSetting.int10_DiskCPar
                            intLimitGB = infSetting.int12_DiskC_LIMIT_GB
                            bolUseDrive = True
                        Else
                            ' Other fixed drives that throw while their size is read are skipped
                            ' without a log entry.
                            Try
                                lngMaxByte = drv2.TotalSize                       'GB表示だと小数点以下が切り捨てられる
                                lngFreeByte = drv2.AvailableFreeSpace               'GB表示だと小数点以下が切り捨てられる
                                intLimitPar = infSetting.int11_DiskOtherPar
                                intLimitGB = infSetting.int13_DiskOther_LIMIT_GB
                                bolUseDrive = True

                            Catch ex As Exception
                            End Try
                        End If

                        If bolUseDrive = False Then
                            Continue For
                        End If

                        ' intDisk starts at -1, so the first usable drive overwrites the
                        ' placeholder.
                        intDisk = intDisk + 1
                        ReDim Preserve rInf(intDisk)
                        rInf(intDisk).strComputerName = mComputerName
                        rInf(intDisk).datSearch = datSearch
                        rInf(intDisk).strDriveNm = strDrive
                        ' Bytes to GB: 536870912000 bytes becomes 500.
                        rInf(intDisk).sgnDriveMaxGB = lngMaxByte / (1024 * 1024 * 1024)
                        rInf(intDisk).sgnDriveFreeGB = lngFreeByte / (1024 * 1024 * 1024)
                        ' Used percentage: 90 GB free out of 500 gives 100 - 18 = 82.
                        rInf(intDisk).sgnDrivePar = 100 - ((lngFreeByte / lngMaxByte) * 100)
                        rInf(intDisk).intThresholdOverDriveGBNum = intLimitGB
                        rInf(intDisk).intThresholdOverDriveParNum = intLimitPar

                        ' With a 40 GB limit, 35.5 GB free raises the GB flag; with an 80% limit,
                        ' 82% used raises the percent flag. A flag that is not raised keeps the
                        ' element's default of 0, which is mINT_UNDER.
                        If rInf(intDisk).intThresholdOverDriveGBNum > rInf(intDisk).sgnDriveFreeGB Then
                            rInf(intDisk).intThresholdOverDriveGBflg = mINT_OVER
                        End If
                        If rInf(intDisk).sgnDrivePar > rInf(intDisk).intThresholdOverDriveParNum Then
                            rInf(intDisk).intThresholdOverDriveParflg = mINT_OVER
                        End If

                    Case DriveType.Network
                        '処理なし
                    Case DriveType.NoRootDirectory
                        '処理なし
                    Case DriveType.Ram
                        '処理なし
                    Case DriveType.Removable
                        '処理なし
                    Case DriveType.Unknown
                        '処理なし
                End Select
            Next drv2

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the records for the listed services. A listed service found among the installed ones
    ''' gets a running or stopped record, and a listed name with no match gets a stopped,
    ''' not-installed record. Installed services that are not listed are ignored.
    ''' </summary>
    Private Sub GetServiceStat(infSetting As pinfSetting, ByRef rService() As minfRecService)

        Dim intLoop As Integer = 0
        Dim bolFind As Boolean = False
        Dim strDispName As String = ""
        Dim intRecS As Integer = -1
        Dim intServiceCount As Integer = 0
        Dim lngSysUpTime As Long = GetSyetemUpTimeMinute()

        Dim strList_Service() As String = Nothing
        Dim bolServiceChkFound() As Boolean = Nothing

        ' An uptime of 0 minutes, which GetSyetemUpTimeMinute also returns when its counter fails,
        ' skips the check as well.
        If lngSysUpTime < 5 Then
            Call PutLog("GetServiceStat.OS 起動 5分以内は処理しない.", False, False, False)

            Exit Sub
        End If

        Call pGetSaveServiceList(True, strList_Service)

        ' An empty first entry means pGetSaveServiceList found no names.
        If strList_Service(0).Length = 0 Then
            'サービスの登録無し
            Exit Sub
        End If
        intServiceCount = strList_Service.Length

        ' Sized one larger than needed; only indexes 0 to intServiceCount - 1 are used.
        ReDim bolServiceChkFound(intServiceCount)

        '小文字へ変更
        For intLoop = 0 To intServiceCount - 1
            ' Lower-cased once here, so the comparison with each lower-cased display name ignores
            ' case.
            strList_Service(intLoop) = strList_Service(intLoop).ToLower
            bolServiceChkFound(intLoop) = False
        Next intLoop

        Dim services As System.ServiceProcess.ServiceController()

        Try
            services = System.ServiceProcess.ServiceController.GetServices()

            For Each service As System.ServiceProcess.ServiceController In services

                bolFind = False
                strDispName = service.DisplayName.ToLower

                ' The scan stops at the first match. When a name appears twice in the list, only
                ' its first copy is marked as found, and the second is reported as not installed.
                For intLoop = 0 To intServiceCount - 1
                    If strList_Service(intLoop) = strDispName Then
                        '見つかった場合'該当サービスは存在している
                        bolServiceChkFound(intLoop) = True
                        bolFind = True
                        Exit For
                    End If
                Next intLoop

                If bolFind = True Then
                    'サービスが存在している
                    intRecS = intRecS + 1
                    ReDim Preserve rService(intRecS)

                    With rService(intRecS)
                        .strComputerName = infSetting.strComputerName
                        .datSearch = infSetting.datSearch
                        ' The stored name is the lower-cased display name, which
                        ' MDBCheckThresholdOver later groups on.
                        .strServiceName = strDispName

                        ' Only Running counts as running; paused, starting and stopping services
                        ' are all recorded as stopped.
                        If service.Status = System.ServiceProcess.ServiceControllerStatus.Running Then
                            .intStatflg = mINT_RUNNING
                        Else
                            .intStatflg = mINT_STOP
                        End If
                        .intInstallflg = mINT_OK_SERVICE
                    End With
                End If

            Next service

            ' Listed names with no installed match are appended after the found services, each as
            ' a stopped, not-installed record.
            For intLoop = 0 To intServiceCount - 1
                If bolServiceChkFound(intLoop) = True Then
                    'サービスが見つかった場合.
                Else
                    '存在が確認できないサービスがある.
                    intRecS = intRecS + 1
                    ReDim Preserve rService(intRecS)

                    With rService(intRecS)
                        .strComputerName = infSetting.strComputerName
                        .datSearch = infSetting.datSearch
                        .strServiceName = strList_Service(intLoop)

                        .intStatflg = mINT_STOP
                        .intInstallflg = mINT_NO_SERVICE
                    End With
                End If
            Next intLoop

        Catch ex As Exception
            ' If the enumeration fails, the records gathered so far stay in rService and are still
            ' inserted.
            Call PutLog("GetServiceStat.でエラーがありました.", False, True, True)
            Call PutLog("GetServiceStat.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

    End Sub

    'システムアップタイム取得関数
    Public Function GetSyetemUpTimeMinute() As Long
        ' Returns whole minutes since boot from the System Up Time counter, which reports seconds.
        ' 2 days 3 h 10 min 40 s gives 2*1440 + 180 + 10 = 3070. Any failure returns 0.
        Dim lngRet As Long = 0
        Dim ts As TimeSpan

        Try
            Dim pc As New PerformanceCounter("System", "System Up Time")
            ' The first read primes the counter, and the second gives the actual value.
            pc.NextValue()

            ts = TimeSpan.FromSeconds(pc.NextValue())
            pc.Dispose()
            lngRet = (ts.Days * 24 * 60) + (ts.Hours * 60) + ts.Minutes

        Catch ex As Exception

        End Try

        GetSyetemUpTimeMinute = lngRet
    End Function


    ''' <summary>
    ''' Inserts the PC row as one SQL text with the values inlined: strings and the date are quoted
    ''' with single quotes doubled, and numbers use ToString. The column list and the value list
    ''' must stay in the same order, including drive C GB before percent although the fields are
    ''' numbered 12 and 10.
    ''' </summary>
    Private Function MDBPutDataInfoPC(infPC As pinfRecPCData) As eRetCode
        Dim rRet As eRetCode = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand

        Try

            dbCmd.Connection = mMDBConn

            strSQL = " InSert Into 監視データ基本 ( "

            strSQL = strSQL & "  computer_name"
            strSQL = strSQL & " ,search_date"

            strSQL = strSQL & " ,memory_max"
            strSQL = strSQL & " ,memory_free"
            strSQL = strSQL & " ,memory_par"

            strSQL = strSQL & " ,pageing_size_max"
            strSQL = strSQL & " ,pageing_size_free"
            strSQL = strSQL & " ,pageing_size_par"

            strSQL = strSQL & " ,cpu_par"
            strSQL = strSQL & " ,disk_par"

            strSQL = strSQL & " ,network_send_par"
            strSQL = strSQL & " ,network_received_par"

            strSQL = strSQL & " ,network_send_mb"
            strSQL = strSQL & " ,network_received_mb"

            strSQL = strSQL & " ,ThresholdOverCPUnum"
            strSQL = strSQL & " ,ThresholdOverMemorynum"
            strSQL = strSQL & " ,ThresholdOverNWSendnum"
            strSQL = strSQL & " ,ThresholdOverNWReceivednum"
            strSQL = strSQL & " ,ThresholdOverDiskIOnum"

            strSQL = strSQL & " ,ThresholdOverDriveC_GBnum"
            strSQL = strSQL & " ,ThresholdOverDriveC_Parnum"
            strSQL = strSQL & " ,ThresholdOverDriveOther_GBnum"
            strSQL = strSQL & " ,ThresholdOverDriveOther_Parnum"

            strSQL = strSQL & " ,ThresholdOverCPUflg"
            strSQL = strSQL & " ,ThresholdOverMemoryflg"
            strSQL = strSQL & " ,ThresholdOverNWSendflg"
            strSQL = strSQL & " ,ThresholdOverNWReceivedflg"
            strSQL = strSQL & " ,ThresholdOverDiskIOflg"

            strSQL = strSQL & " ,ThresholdOverDriveC_GBflg"
            strSQL = strSQL & " ,ThresholdOverDriveC_Parflg"
            strSQL = strSQL & " ,ThresholdOverDriveOther_GBflg"
            strSQL = strSQL & " ,ThresholdOverDriveOther_Parflg"

            strSQL = strSQL & " ) Values ("
            strSQL = strSQL & "  '" & Replace(infPC.strComputerName, "'", "''") & "'"
            ' The date goes in as quoted text in mFORMAT_YMDHMS, the same text that
            ' MDBCheckThresholdOver later compares against.
            strSQL = strSQL & " ,'" & Format(infPC.datSearch, mFORMAT_YMDHMS) & "'"

            strSQL = strSQL & " , " & infPC.sgnMemoryMax.ToString
            strSQL = strSQL & " , " & infPC.sgnMemoryFree.ToString
            strSQL = strSQL & " , " & infPC.sgnMemoryPar.ToString
            strSQL = strSQL & " , " & infPC.sgnPagingFileMax.ToString
            strSQL = strSQL & " , " & infPC.sgnPagingFileFree.ToString
            strSQL = strSQL & " , " & infPC.sgnPagingFilePar.ToString
            strSQL = strSQL & " , " & infPC.sgnCPUPar.ToString
            strSQL = strSQL & " , " & infPC.sgnDiskIOPar.ToString
            strSQL = strSQL & " , " & infPC.sgnNWSendPar.ToString
            strSQL = strSQL & " , " & infPC.sgnNWReceivedPar.ToString
            strSQL = strSQL & " , " & infPC.sgnNWSendMB.ToString
            strSQL = strSQL & " , " & infPC.sgnNWReveivedMB.ToString

            strSQL = strSQL & " , " & infPC.int02ThresholdOverCPUNum.ToString
            strSQL = strSQL & " , " & infPC.int03ThresholdOverMemoryNum.ToString
            strSQL = strSQL & " , " & infPC.int04ThresholdOverNWSendNum.ToString
            strSQL = strSQL & " , " & infPC.int05ThresholdOverNWReceivedNum.ToString
            strSQL = strSQL & " , " & infPC.int06ThresholdOverDiskIONum.ToString

            strSQL = strSQL & " , " & infPC.int12ThresholdOverDriveC_GBNum.ToString
            strSQL = strSQL & " , " & infPC.int10ThresholdOverDriveC_ParNum.ToString
            strSQL = strSQL & " , " & infPC.int13ThresholdOverDriveOther_GBNum.ToString
            strSQL = strSQL & " , " & infPC.int11ThresholdOverDriveOther_ParNum.ToString

            strSQL = strSQL & " , " & infPC.int02ThresholdOverCPUflg.ToString
            strSQL = strSQL & " , " & infPC.int03ThresholdOverMemoryflg.ToString
            strSQL = strSQL & " , " & infPC.int04ThresholdOverNWSendflg.ToString
            strSQL = strSQL & " , " & infPC.int05ThresholdOverNWReceivedflg.ToString
            strSQL = strSQL & " , " & infPC.int06ThresholdOverDiskIOflg.ToString

            strSQL = strSQL & " , " & infPC.int12ThresholdOverDriveC_GBflg.ToString
            strSQL = strSQL & " , " & infPC.int10ThresholdOverDriveC_Parflg.ToString
            strSQL = strSQL & " , " & infPC.int13ThresholdOverDriveOther_GBflg.ToString
            strSQL = strSQL & " , " & infPC.int11ThresholdOverDriveOther_Parflg.ToString


            strSQL = strSQL & " ) "

            dbCmd.CommandText = strSQL
            dbCmd.ExecuteNonQuery()

            rRet = eRetCode.ok


        Catch ex As Exception
            Call PutLog("MDBPutDataInfoPC.でエラーがありました.", False, True, True)
            Call PutLog("MDBPutDataInfoPC.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            ' Only the command is disposed; mMDBConn stays open for the next routine.
            dbCmd.Dispose()
        End Try

        MDBPutDataInfoPC = rRet

    End Function

    ''' <summary>
    ''' Runs one INSERT per array element, including a blank placeholder. The first failure stops
    ''' the remaining inserts, keeps those already done and returns failed.
    ''' </summary>
    Private Function MDBPutDataInfoDisk(infDisk() As minfRecDiskData) As eRetCode
        Dim rRet As eRetCode = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0

        Try

            dbCmd.Connection = mMDBConn

            For i = 0 To infDisk.Length - 1
                strSQL = " InSert Into 監視データディスク ( "

                strSQL = strSQL & "  computer_name"
                strSQL = strSQL & " ,search_date"
                strSQL = strSQL & " ,drive_name"

                strSQL = strSQL & " ,disk_max"
                strSQL = strSQL & " ,disk_free"
                strSQL = strSQL & " ,disk_par"

                strSQL = strSQL & " ,ThresholdOverDriveGBnum"
                strSQL = strSQL & " ,ThresholdOverDriveParnum"
                strSQL = strSQL & " ,ThresholdOverDriveGBflg"
                strSQL = strSQL & " ,ThresholdOverDriveParflg"

                strSQL = strSQL & " ) Values ("
                strSQL = strSQL & "  '" & Replace(infDisk(i).strComputerName, "'", "''") & "'"
                strSQL = strSQL & " ,'" & Format(infDisk(i).datSearch, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Replace(infDisk(i).strDriveNm, "'", "''") & " '"

                strSQL = strSQL & " , " & infDisk(i).sgnDriveMaxGB.ToString
                strSQL = strSQL & " , " & infDisk(i).sgnDriveFreeGB.ToString
                strSQL = strSQL & " , " & infDisk(i).sgnDrivePar.ToString
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveGBNum.ToString
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveParNum.ToString
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveGBflg.ToString
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveParflg.ToString

                strSQL = strSQL & " ) "

                dbCmd.CommandText = strSQL
                dbCmd.ExecuteNonQuery()

            Next

            rRet = eRetCode.ok

        Catch ex As Exception
            Call PutLog("MDBPutDataInfoDisk.でエラーがありました.", False, True, True)
            Call PutLog("MDBPutDataInfoDisk.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

        MDBPutDataInfoDisk = rRet

    End Function

    ''' <summary>
    ''' Nothing or an empty array inserts nothing and returns failed, which the caller does not
    ''' check. Otherwise it runs one INSERT per record and stops at the first error.
    ''' </summary>
    Private Function MDBPutDataInfoService(infService() As minfRecService) As eRetCode
        Dim rRet As eRetCode = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim intCnt As Integer = 0

        If IsNothing(infService) = True Then
            intCnt = 0
        Else
            intCnt = infService.Length
        End If

        If intCnt = 0 Then
        Else
            Try

                dbCmd.Connection = mMDBConn

                For i = 0 To intCnt - 1
                    strSQL = " InSert Into 監視データサービス ( "

                    strSQL = strSQL & "  computer_name"
                    strSQL = strSQL & " ,search_date"
                    strSQL = strSQL & " ,service_name"

                    strSQL = strSQL & " ,stat_flg"
                    strSQL = strSQL & " ,install_service_flg"

                    strSQL = strSQL & " ) Values ("
                    strSQL = strSQL & "  '" & Replace(infService(i).strComputerName, "'", "''") & "'"
                    strSQL = strSQL & " ,'" & Format(infService(i).datSearch, mFORMAT_YMDHMS) & "'"
                    strSQL = strSQL & " ,'" & Replace(infService(i).strServiceName, "'", "''") & " '"

                    strSQL = strSQL & " , " & infService(i).intStatflg.ToString
                    strSQL = strSQL & " , " & infService(i).intInstallflg.ToString

                    strSQL = strSQL & " ) "

                    dbCmd.CommandText = strSQL
                    dbCmd.ExecuteNonQuery()

                Next

                rRet = eRetCode.ok

            Catch ex As Exception
                Call PutLog("MDBPutDataInfoService.でエラーがありました.", False, True, True)
                Call PutLog("MDBPutDataInfoService.MESSAGE : " & ex.Message.ToString, False, True, True)

            Finally
                dbCmd.Dispose()
            End Try
        End If

        MDBPutDataInfoService = rRet

    End Function

    ''' <summary>
    ''' Decides alerts from the stored rows rather than from the fresh sample. For each metric the
    ''' newest intErrCount rows in the window are scanned, newest first: an under row resets the
    ''' counter and an over row adds one, so the counter reaches intErrCount only when all of those
    ''' rows are over. With a count of 3, flags 1,1,1 alert, while 1,0,1 end at 1 and 0,1,1 end at
    ''' 2.
    ''' </summary>
    Private Sub MDBCheckThresholdOver(infSetting As pinfSetting)
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim datReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim strMsg As String = ""
        Dim i As Integer = 0
        Dim rInfRecPC As pinfRecPCData = Nothing
        Dim infDataRecInsert As pinfRecPCData = Nothing
        ' The window holds rows newer than datSearch minus the sample interval. With
        ' Send_Err_Count of 1 or more, a window holding fewer rows than that count cannot alert
        ' for that metric.
        Dim dategetOldData As DateTime = DateAdd(DateInterval.Minute, infSetting.int00_TimeInterValMinute * -1, infSetting.datSearch)
        ' Resend window: a mail with the same subject sent successfully after datSearch minus
        ' int50 hours blocks a new one. The extra minute subtracted further down widens it, so 12
        ' hours becomes 12 hours 1 minute.
        Dim datSendMailFrom As DateTime = DateAdd(DateInterval.Hour, infSetting.int50_TimeIntervalSendHour * -1, infSetting.datSearch)

        ' With intErrCount at 0, the loops exit on their first row and every 0 >= 0 test passes.
        ' Every category, and every drive and service found in the window, then enters the alert.
        Dim intErrCount As Integer = infSetting.int01_Send_Err_Count
        Dim intCount As Integer = 0
        Dim intRecNo As Integer = -1
        Dim intRecNoService As Integer = -1
        Dim intThresholdOverNumOn As Integer = 0

        Dim strSubject As String = ""
        Dim strMailBody As String = ""
        Dim strDisk() As String = Nothing
        Dim intRecNoDisk As Integer = -1
        Dim strService() As String = Nothing
        Dim intRecNoServiceName As Integer = -1

        Dim intRecNoDiskGBCount As Integer = 0
        Dim intRecNoDiskParCount As Integer = 0
        Dim intRecNoDiskGBThresholdOver As Integer = 0
        Dim intRecNoDiskParThresholdOver As Integer = 0
        Dim intRecNoServiceCount As Integer = 0
        Dim intRecNoServiceThresholdOver As Integer = 0

        Dim strDriveOverRank1 As String = ""
        Dim strDriveOverParRank1 As String = ""
        Dim strServiceStopRank1 As String = ""
        Dim strDriveOverRank2 As String = ""
        Dim strDriveOverParRank2 As String = ""
        Dim strServiceStopRank2 As String = ""

        Dim bol申請 As Boolean = False

        Dim infMail As pinfMail = New pinfMail

        ' This run's timestamp as text; rows whose formatted search_date equals it are this run's
        ' own rows.
        Dim strTargetDataDB As String = pIn2String(infSetting.datSearch, False, mFORMAT_YMDHMS, False)

        rInfRecPC.int02ThresholdOverCPUNum = 0
        rInfRecPC.int03ThresholdOverMemoryNum = 0
        rInfRecPC.int04ThresholdOverNWSendNum = 0
        rInfRecPC.int05ThresholdOverNWReceivedNum = 0
        rInfRecPC.int06ThresholdOverDiskIONum = 0

        rInfRecPC.int12ThresholdOverDriveC_GBNum = 0
        rInfRecPC.int10ThresholdOverDriveC_ParNum = 0
        rInfRecPC.int13ThresholdOverDriveOther_GBNum = 0
        rInfRecPC.int11ThresholdOverDriveOther_ParNum = 0

        ' '-' marks a category that has no text yet, and the Length = 1 tests further down fill it
        ' from the newest over row only. A category that never went over keeps '-', which is also
        ' what gets stored in the send history.
        rInfRecPC.strCPU = "-"
        rInfRecPC.strMemory = "-"
        rInfRecPC.strNWSend = "-"
        rInfRecPC.strNWReceived = "-"
        rInfRecPC.strDiskIO = "-"
        rInfRecPC.strSerive = "-"

        ' Single-slot arrays, so the name lists exist even when the queries return nothing. The
        ' per-name loops run up to the last filled index, which stays -1 when nothing was found.
        ReDim strDisk(0)
        ReDim strService(0)

        '申請起動短縮時間
        datSendMailFrom = DateAdd(DateInterval.Minute, -1, datSendMailFrom)


        Try

            dbCmd.Connection = mMDBConn
            '=================================================
            '機器情報(共通情報)
            '=================================================

            strSQL = "Select "
            strSQL = strSQL & " * "
            strSQL = strSQL & " FROM 監視データ基本"
            strSQL = strSQL & " WHERE computer_name  = '" & Replace(infSetting.strComputerName, "'", "''") & "' "

            ' Dates in WHERE clauses use # delimiters, unlike the quoted text used in the inserts.
            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            strSQL = strSQL & " ORDER BY search_date DESC"
            dbCmd.CommandText = strSQL

            datReader = dbCmd.ExecuteReader()
            If datReader.HasRows = False Then
            Else
                Do While datReader.Read()

                    intCount = intCount + 1
                    ' Rows beyond the newest intErrCount are not judged, so older history cannot
                    ' keep a resolved alert alive.
                    If intCount > intErrCount Then
                        'エラー回数を越えた 判定は抜ける
                        Exit Do
                    End If

                    If pIn2Number(datReader("ThresholdOverCPUflg")) = mINT_UNDER Then

                        rInfRecPC.int02ThresholdOverCPUNum = 0

                    Else

                        rInfRecPC.int02ThresholdOverCPUNum = rInfRecPC.int02ThresholdOverCPUNum + 1

                        If rInfRecPC.strCPU.Length = 1 Then
                            rInfRecPC.strCPU = "CPU(%) : " & pIn2String(datReader("cpu_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverCPUnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                        End If
                    End If

                    If pIn2Number(datReader("ThresholdOverMemoryflg")) = mINT_UNDER Then

                        rInfRecPC.int03ThresholdOverMemoryNum = 0
                    Else

                        rInfRecPC.int03ThresholdOverMemoryNum = rInfRecPC.int03ThresholdOverMemoryNum + 1

                        If rInfRecPC.strMemory.Length = 1 Then
                            rInfRecPC.strMemory = "MEMORY(%) : " & pIn2String(datReader("memory_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverMemorynum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            rInfRecPC.strMemory = rInfRecPC.strMemory & "  MEMORY FREE : " & pIn2String(datReader("memory_free"), False, mFORMAT_NUM0, False)
                            rInfRecPC.strMemory = rInfRecPC.strMemory & "  MEMORY MAX  : " & pIn2String(datReader("memory_max"), False, mFORMAT_NUM0, False)

                        End If
                    End If

                    If pIn2Number(datReader("ThresholdOverNWSendflg")) = mINT_UNDER Then

                        rInfRecPC.int04ThresholdOverNWSendNum = 0
                    Else

                        rInfRecPC.int04ThresholdOverNWSendNum = rInfRecPC.int04ThresholdOverNWSendNum + 1
                        If rInfRecPC.strNWSend.Length = 1 Then
                            rInfRecPC.strNWSend = "NW Send(%) : " & pIn2String(datReader("network_send_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverNWSendnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            rInfRecPC.strNWSend = rInfRecPC.strNWSend & "  NW Send(MB) : " & pIn2String(datReader("network_send_mb"), False, mFORMAT_NUM0, False)
                        End If
                    End If

                    If pIn2Number(datReader("ThresholdOverNWReceivedflg")) = mINT_UNDER Then

                        rInfRecPC.int05ThresholdOverNWReceivedNum = 0
                    Else

                        rInfRecPC.int05ThresholdOverNWReceivedNum = rInfRecPC.int05ThresholdOverNWReceivedNum + 1
                        If rInfRecPC.strNWReceived.Length = 1 Then
                            rInfRecPC.strNWReceived = "NW Received(%) : " & pIn2String(datReader("network_received_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverNWReceivednum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            rInfRecPC.strNWReceived = rInfRecPC.strNWReceived & "  NW Received(MB) : " & pIn2String(datReader("network_received_mb"), False, mFORMAT_NUM0, False)
                        End If
                    End If

                    If pIn2Number(datReader("ThresholdOverDiskIOflg")) = mINT_UNDER Then

                        rInfRecPC.int06ThresholdOverDiskIONum = 0
                    Else

                        rInfRecPC.int06ThresholdOverDiskIONum = rInfRecPC.int06ThresholdOverDiskIONum + 1
                        If rInfRecPC.strDiskIO.Length = 1 Then
                            rInfRecPC.strDiskIO = "Disk I/O(%) : " & pIn2String(datReader("disk_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverDiskIOnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                        End If
                    End If

                    ' The first (newest) row supplies the readings for the CSV logs. Its datSearch
                    ' is set to dategetOldData, the window start.
                    If intCount = 1 Then
                        ' Copies rInfRecPC as it stands after the first row, then replaces the
                        ' readings with that row's stored values; the nested disk and service
                        ' arrays are added further down. If no row is found, infDataRecInsert
                        ' keeps its defaults, and the base CSV still gets a line of them.
                        infDataRecInsert = rInfRecPC
                        With infDataRecInsert
                            .strComputerName = pGetComputerName()
                            .datSearch = dategetOldData

                            .sgnMemoryMax = pIn2Number(datReader("memory_max"))
                            .sgnMemoryFree = pIn2Number(datReader("memory_free"))
                            .sgnMemoryPar = pIn2Number(datReader("memory_par"))
                            .sgnPagingFileMax = pIn2Number(datReader("pageing_size_max"))
                            .sgnPagingFileFree = pIn2Number(datReader("pageing_size_free"))
                            .sgnPagingFilePar = pIn2Number(datReader("pageing_size_par"))
                            .sgnCPUPar = pIn2Number(datReader("cpu_par"))
                            .sgnDiskIOPar = pIn2Number(datReader("disk_par"))
                            .sgnNWSendPar = pIn2Number(datReader("network_send_par"))
                            .sgnNWReceivedPar = pIn2Number(datReader("network_received_par"))

                            .sgnNWSendMB = pIn2Number(datReader("network_send_mb"))
                            .sgnNWReveivedMB = pIn2Number(datReader("network_received_mb"))
                            .int02ThresholdOverCPUflg = pIn2Number(datReader("ThresholdOverCPUflg"))
                            .int03ThresholdOverMemoryflg = pIn2Number(datReader("ThresholdOverMemoryflg"))
                            .int04ThresholdOverNWSendflg = pIn2Number(datReader("ThresholdOverNWSendflg"))
                            .int05ThresholdOverNWReceivedflg = pIn2Number(datReader("ThresholdOverNWReceivedflg"))
                            .int06ThresholdOverDiskIOflg = pIn2Number(datReader("ThresholdOverDiskIOflg"))
                            .int10ThresholdOverDriveC_Parflg = pIn2Number(datReader("ThresholdOverDriveC_Parflg"))
                            .int11ThresholdOverDriveOther_Parflg = pIn2Number(datReader("ThresholdOverDriveOther_Parflg"))
                            .int12ThresholdOverDriveC_GBflg = pIn2Number(datReader("ThresholdOverDriveC_GBflg"))
                            .int13ThresholdOverDriveOther_GBflg = pIn2Number(datReader("ThresholdOverDriveOther_GBflg"))
                        End With
                    End If

                Loop
            End If

            ' Each reader is closed before the same command runs its next query on the shared
            ' connection.
            datReader.Close()
            '=================================================
            'ドライブ情報(ディスク使用率、空き容量 ドライブ数)
            '=================================================

            strSQL = "Select "
            ' GROUP BY yields each drive name seen in the window once, so a drive that has since
            ' disappeared is still judged on its older rows.
            strSQL = strSQL & " drive_name "
            strSQL = strSQL & " FROM 監視データディスク"
            strSQL = strSQL & " WHERE computer_name  = '" & Replace(infSetting.strComputerName, "'", "''") & "' "

            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            strSQL = strSQL & " GROUP BY drive_name"
            dbCmd.CommandText = strSQL

            datReader = dbCmd.ExecuteReader()
            If datReader.HasRows = False Then
            Else
                Do While datReader.Read()

                    intRecNoDisk = intRecNoDisk + 1
                    ReDim Preserve strDisk(intRecNoDisk)
                    strDisk(intRecNoDisk) = pIn2String(datReader("drive_name"), False, "", False)

                Loop
            End If

            datReader.Close()

            For i = 0 To intRecNoDisk

                ' Per-drive state is reset here, but intRecNo is not, so this run's drive rows
                ' accumulate in infDataRecInsert.infDisk across all drives.
                intCount = 0
                intRecNoDiskGBCount = 0
                intRecNoDiskParCount = 0
                strDriveOverRank1 = ""
                strDriveOverParRank1 = ""

                strSQL = "Select "
                strSQL = strSQL & " * "
                strSQL = strSQL & " FROM 監視データディスク"
                strSQL = strSQL & " WHERE computer_name  = '" & Replace(infSetting.strComputerName, "'", "''") & "' "

                strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
                strSQL = strSQL & " AND   drive_name     = '" & Replace(strDisk(i), "'", "''") & "' "
                strSQL = strSQL & " order by search_date desc "
                dbCmd.CommandText = strSQL

                datReader = dbCmd.ExecuteReader()
                If datReader.HasRows = False Then
                Else
                    Do While datReader.Read()

                        intCount = intCount + 1
                        If intCount > intErrCount Then
                            'エラー回数を越えた 判定は抜ける
                            Exit Do
                        End If
                        If pIn2Number(datReader("ThresholdOverDriveGBflg")) = mINT_UNDER Then
                            intRecNoDiskGBCount = 0
                        Else
                            intRecNoDiskGBCount = intRecNoDiskGBCount + 1

                            ' The newest over row of this drive supplies its text.
                            If strDriveOverRank1.Length = 0 Then
                                strDriveOverRank1 = "Drive( " & strDisk(i) & " ) GB : " & pIn2String(datReader("disk_free"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverDriveGBnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            End If

                        End If

                        If pIn2Number(datReader("ThresholdOverDriveParflg")) = mINT_UNDER Then
                            intRecNoDiskParCount = 0
                        Else
                            intRecNoDiskParCount = intRecNoDiskParCount + 1
                            If strDriveOverParRank1.Length = 0 Then
                                strDriveOverParRank1 = "Drive( " & strDisk(i) & " ) %  : " & pIn2String(datReader("disk_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(datReader("ThresholdOverDriveParnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                                strDriveOverParRank1 = strDriveOverParRank1 & "  DISK FREE(GB) " & pIn2String(datReader("disk_free"), False, mFORMAT_NUM2, False)
                                strDriveOverParRank1 = strDriveOverParRank1 & "  DISK MAX (GB) " & pIn2String(datReader("disk_max"), False, mFORMAT_NUM2, False)

                            End If

                        End If

                        ' Only this run's row for the drive is copied into infDataRecInsert.infDisk,
                        ' so the disk CSV gets one line per drive. Because the rows are sorted
                        ' newest first, it is always among the judged rows.
                        If pIn2String(datReader("search_date"), False, mFORMAT_YMDHMS, False) = strTargetDataDB Then

                            intRecNo = intRecNo + 1
                            ReDim Preserve infDataRecInsert.infDisk(intRecNo)
                            With infDataRecInsert.infDisk(intRecNo)
                                .strComputerName = pGetComputerName()
                                ' datSearch is set to the window start, not to the sample time, so
                                ' the CSV lines carry that earlier timestamp.
                                .datSearch = dategetOldData

                                .strDriveNm = strDisk(i)
                                .sgnDriveMaxGB = pIn2Number(datReader("disk_max"))
                                .sgnDriveFreeGB = pIn2Number(datReader("disk_free"))
                                .sgnDrivePar = pIn2Number(datReader("disk_par"))

                                .intThresholdOverDriveGBflg = pIn2Number(datReader("ThresholdOverDriveGBflg"))
                                .intThresholdOverDriveParflg = pIn2Number(datReader("ThresholdOverDriveParflg"))
                            End With
                        End If

                    Loop
                End If

                datReader.Close()
                ' A drive joins the Disk(GB) alert when its counter reaches intErrCount.
                ' intRecNoDiskGBThresholdOver counts such drives, and their texts are gathered in
                ' strDriveOverRank2.
                If intRecNoDiskGBCount >= intErrCount Then
                    intRecNoDiskGBThresholdOver = intRecNoDiskGBThresholdOver + 1
                    pAddString(strDriveOverRank1, strDriveOverRank2, False, True)
                End If

                If intRecNoDiskParCount >= intErrCount Then
                    intRecNoDiskParThresholdOver = intRecNoDiskParThresholdOver + 1
                    pAddString(strDriveOverParRank1, strDriveOverParRank2, False, True)
                End If

            Next i

            '=================================================
            'サービス情報(サービス起動状態 使用者) N/A対応 
            '=================================================
            strSQL = "Select "
            ' Service names seen in the window, once each. A service removed from listService.txt
            ' is still judged on its older rows until they leave the window.
            strSQL = strSQL & " service_name "
            strSQL = strSQL & " FROM 監視データサービス"
            strSQL = strSQL & " WHERE computer_name  = '" & Replace(infSetting.strComputerName, "'", "''") & "' "

            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            strSQL = strSQL & " GROUP BY service_name"
            dbCmd.CommandText = strSQL

            datReader = dbCmd.ExecuteReader()
            If datReader.HasRows = False Then
            Else
                Do While datReader.Read()

                    intRecNoServiceName = intRecNoServiceName + 1
                    ReDim Preserve strService(intRecNoServiceName)
                    strService(intRecNoServiceName) = pIn2String(datReader("service_name"), False, "", False)

                Loop
            End If

            datReader.Close()

            ' Each service starts with intRecNoServiceCount at 0 and an empty text.
            For i = 0 To intRecNoServiceName
                intCount = 0
                intRecNoServiceCount = 0
                strServiceStopRank1 = ""

                strSQL = "Select "
                strSQL = strSQL & " * "
                strSQL = strSQL & " FROM 監視データサービス"
                strSQL = strSQL & " WHERE computer_name  = '" & Replace(infSetting.strComputerName, "'", "''") & "' "

                strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
                strSQL = strSQL & " AND   service_name   = '" & Replace(strService(i), "'", "''") & "' "
                strSQL = strSQL & " order by search_date desc"
                dbCmd.CommandText = strSQL

                datReader = dbCmd.ExecuteReader()
                If datReader.HasRows = False Then
                Else
                    Do While datReader.Read()

                        intCount = intCount + 1
                        If intCount > intErrCount Then
                            'エラー回数を越えた 判定は抜ける
                            Exit Do
                        End If

                        ' Any stat_flg other than running counts as stopped, including
                        ' not-installed records, so a listed service that is missing alerts like a
                        ' stopped one.
                        If pIn2Number(datReader("stat_flg")) = mINT_RUNNING Then

                            intRecNoServiceCount = 0

                        Else

                            intRecNoServiceCount = intRecNoServiceCount + 1

                            If strServiceStopRank1.Length = 0 Then
                                strServiceStopRank1 = "Service Name STOP : " & strService(i)
                            End If

                        End If

                        ' This run's row for the service feeds the service CSV, with the window
                        ' start as its timestamp.
                        If pIn2String(datReader("search_date"), False, mFORMAT_YMDHMS, False) = strTargetDataDB Then

                            intRecNoService = intRecNoService + 1
                            ReDim Preserve infDataRecInsert.infService(intRecNoService)
                            With infDataRecInsert.infService(intRecNoService)
                                .strComputerName = pGetComputerName()
                                .datSearch = dategetOldData

                                .strServiceName = strService(i)
                                .intStatflg = pIn2Number(datReader("stat_flg"))
                                .intInstallflg = pIn2Number(datReader("install_service_flg"))
                            End With
                        End If

                    Loop
                End If

                If intRecNoServiceCount >= intErrCount Then
                    intRecNoServiceThresholdOver = intRecNoServiceThresholdOver + 1

                    pAddString(strServiceStopRank1, strServiceStopRank2, False, True)

                End If

                datReader.Close()

            Next i


            ' Categories enter the subject in a fixed order, joined by ' / ', as in 'CPU(%) /
            ' Disk(GB)'. The same text is the key for the resend check, so a different combination
            ' counts as a new subject.
            If rInfRecPC.int02ThresholdOverCPUNum >= intErrCount Then
                pAddStringSeparator("CPU(%)", " / ", strSubject)
                pAddString(rInfRecPC.strCPU, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
                'IgnorCPU
            End If

            If rInfRecPC.int03ThresholdOverMemoryNum >= intErrCount Then
                pAddStringSeparator("MEMORY(%)", " / ", strSubject)
                pAddString(rInfRecPC.strMemory, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
                'Ignore Memory
            End If

            If rInfRecPC.int04ThresholdOverNWSendNum >= intErrCount Then
                pAddStringSeparator("NW.Send(%)", " / ", strSubject)
                pAddString(rInfRecPC.strNWSend, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
                'Ignore NW send
            End If

            If rInfRecPC.int05ThresholdOverNWReceivedNum >= intErrCount Then
                pAddStringSeparator("NW.Receive(%)", " / ", strSubject)
                pAddString(rInfRecPC.strNWReceived, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
                'Ignore NW Receive
            End If

            If rInfRecPC.int06ThresholdOverDiskIONum >= intErrCount Then
                pAddStringSeparator("Disk I/O(%)", " / ", strSubject)
                pAddString(rInfRecPC.strDiskIO, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
                'Ignore Disk IO
            End If

            ' Drive and service categories use the per-item results gathered above. A single over
            ' drive is enough to add Disk(GB), and the body lists the text of each such drive.
            If intRecNoDiskGBThresholdOver > 0 Then
                pAddStringSeparator("Disk(GB)", " / ", strSubject)
                pAddString(strDriveOverRank2, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            End If
            If intRecNoDiskParThresholdOver > 0 Then
                pAddStringSeparator("Disk(%)", " / ", strSubject)
                pAddString(strDriveOverParRank2, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1
            Else
            End If
            If intRecNoServiceThresholdOver > 0 Then
                pAddStringSeparator("ServiceStop", " / ", strSubject)
                pAddString(strServiceStopRank2, strMailBody, False, True)
                intThresholdOverNumOn = intThresholdOverNumOn + 1

            Else
            End If


            ' With no category over, the mail steps are skipped, but the CSV logs after the Try
            ' are still written.
            If intThresholdOverNumOn = 0 Then
                GoTo NO_SEND_MAIL
            End If
            '==============================
            'メール送信管理レコードを参照する
            '==============================
            strSQL = "SELECT "
            strSQL = strSQL & " send_date,subject"
            strSQL = strSQL & " FROM 送信履歴 "
            strSQL = strSQL & " WHERE computer_name = '" & Replace(infSetting.strComputerName, "'", "''") & "' "
            ' Only SEND_OK rows with exactly the same subject inside the resend window block a new
            ' mail; SEND_NG rows do not.
            strSQL = strSQL & " AND   send_date    >= #" & Format(datSendMailFrom, mFORMAT_YMDHMS) & "# "
            strSQL = strSQL & " AND   subject       = '" & Replace(strSubject, "'", "''") & "' "
            strSQL = strSQL & " AND   送信状況      = '" & mMSG_SEND_OK & "' "

            dbCmd.CommandText = strSQL
            datReader = dbCmd.ExecuteReader()

            If datReader.HasRows = False Then
                bol申請 = True
            Else
                ' The row itself is not used; HasRows alone decides.
                Call datReader.Read()
                bol申請 = False
            End If

            datReader.Close()

            If bol申請 = False Then

                'すでにメールを送信している
                GoTo NO_SEND_MAIL
            End If

            ' Mail settings are loaded only when a mail is actually due.
            Call pGetSettingMail(infSetting.bol20_COMM_MAIL_SETTING, infSetting)
            strMailBody = "管理者様" & vbCrLf & vbCrLf & strMailBody

            infMail.Smtp = infSetting.str70_SMTP_SERVER
            infMail.SMTPUser = infSetting.str71_SMTP_USER
            infMail.SMTPPass = infSetting.str72_SMTP_PASSWORD
            infMail.SMTPPort = infSetting.int74_SMTP_PORT
            infMail.bolSMTPSSL = infSetting.bol73_SMTP_SSL
            infMail.Mailfrom = infSetting.str81_MAIL_FROM
            infMail.Mailto = infSetting.str80_MAIL_TO
            ' The mail subject becomes '※警告(MM/dd HH:mm)※.[computer] ' followed by the categories,
            ' while the history stores the category text alone.
            infMail.Subject = "※警告(" & Now.ToString("MM/dd HH:mm") & ")※.[" & pGetComputerName() & "] " & strSubject
            infMail.Body = strMailBody
            ' Two-minute SMTP timeout. Success or failure is recorded below, so a failed send is
            ' tried again on a later run.
            pRetVal = pSendMailSurveillance(infMail, strMsg, 120000)

            ' Records the attempt with its status and the category texts. The service stop text
            ' has no column here.
            strSQL = " InSert Into 送信履歴 ( "

            strSQL = strSQL & "  computer_name"
            strSQL = strSQL & " ,send_date"
            strSQL = strSQL & " ,subject"
            strSQL = strSQL & " ,送信状況"

            strSQL = strSQL & " ,CPU文字"
            strSQL = strSQL & " ,MEMORY文字"
            strSQL = strSQL & " ,NWSEND文字"
            strSQL = strSQL & " ,NWRECEIVED文字"
            strSQL = strSQL & " ,DISKGB文字"
            strSQL = strSQL & " ,DISKPAR文字"

            strSQL = strSQL & " ) Values ("
            strSQL = strSQL & "  '" & Replace(infSetting.strComputerName, "'", "''") & "'"
            ' send_date is this run's sampling time, which later runs compare with datSendMailFrom.
            strSQL = strSQL & " ,'" & Format(infSetting.datSearch, mFORMAT_YMDHMS) & "'"
            strSQL = strSQL & " ,'" & Replace(strSubject, "'", "''") & "'"
            If pRetVal = eRetCode.failed Then
                strSQL = strSQL & " ,'" & mMSG_SEND_NG & "'"
            Else
                strSQL = strSQL & " ,'" & mMSG_SEND_OK & "'"
            End If

            strSQL = strSQL & " ,'" & Replace(rInfRecPC.strCPU, "'", "''") & "'"
            strSQL = strSQL & " ,'" & Replace(rInfRecPC.strMemory, "'", "''") & "'"
            strSQL = strSQL & " ,'" & Replace(rInfRecPC.strNWSend, "'", "''") & "'"
            strSQL = strSQL & " ,'" & Replace(rInfRecPC.strNWReceived, "'", "''") & "'"
            strSQL = strSQL & " ,'" & Replace(strDriveOverRank2, "'", "''") & "'"
            strSQL = strSQL & " ,'" & Replace(strDriveOverParRank2, "'", "''") & "'"

            strSQL = strSQL & " ) "

            dbCmd.CommandText = strSQL
            dbCmd.ExecuteNonQuery()


' Both skip paths land inside the Try, so the Finally still disposes the command.
NO_SEND_MAIL:


        Catch ex As Exception
            ' Any database error ends the check here. The CSV logs below are written anyway, from
            ' whatever infDataRecInsert holds at that point.
            Call PutLog("MDBCheckThresholdOver.でエラーがありました.", False, True, True)
            Call PutLog("MDBCheckThresholdOver.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

        ' The CSV logs come after the database check because they are built from infDataRecInsert.
        ' Each writer stores its file path in infSetting for the share copy.
        Call PutFileLogBase(infDataRecInsert, infSetting)
        Call PutFileLogDisk(infDataRecInsert, infSetting)
        Call PutFileLogService(infDataRecInsert, infSetting)

        ' With a share log folder configured, the three CSV files are copied there through a
        ' generated batch file.
        If infSetting.str22_ShareFolderSendLogFolder.Length = 0 Then
            '送信なし
        Else
            Call CopyLogFileToShareFolder(infSetting)
        End If

    End Sub
    ''' <summary>
    ''' Compacts the working MDB at most once a day, using its marker file. Files under 1.5 GB
    ''' (1610612736 bytes) only update the marker; larger ones are compacted, and the marker is
    ''' updated only when that succeeds.
    ''' </summary>
    Private Function MDBCompress() As eRetCode
        Dim rRet As eRetCode = eRetCode.failed
        Dim lngMarkerYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))
        '現在のDATE
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))

        Dim strFolder As String = pGetPath2Exe()
        Dim strFolderWK As String = pAdd_PathFileNet(strFolder, mPATH_SETTING)
        Dim strFileMDBWK As String = pAdd_PathFileNet(strFolderWK, mFILE_MDB)
        ' File info is read before the marker check. Main has already closed the connection when
        ' this runs.
        Dim infFile As pinfFile = pGetFileInfo(strFileMDBWK, False, True)

        Call pGetSaveDeleteYMD(mFILE_GET, lngMarkerYMD, mFILE_YMD_COMPRESS_MDB)

        If lngMarkerYMD = lngNowYMD Then
            'すでに更新済み
            Return eRetCode.ok
        End If
        ' Updating the marker here means the size is checked only once a day, even when no
        ' compaction is needed.
        If infFile.Size < 1.5 * 1024 * 1024 * 1024 Then
            Call pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_COMPRESS_MDB)
            Return eRetCode.ok
        End If

        Call PutLog("MDBファイルの圧縮 : " & (infFile.Size / 1024 / 1024).ToString(mFORMAT_NUM4) & " MB", False, True, False)

        Try

            Call pCompactDatabase40(strFileMDBWK)
            ' Saved only after success, so a failed compaction is tried again on the next run.
            Call pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_COMPRESS_MDB)

            rRet = eRetCode.ok

        Catch ex As Exception
            Call PutLog("MDBCompress.でエラーがありました.", False, True, True)
            Call PutLog("MDBCompress.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

        MDBCompress = rRet

    End Function

    ''' <summary>
    ''' Deletes rows older than the first day of the month int51 months back from the three
    ''' monitoring tables, at most once a day through its marker file. 送信履歴 is not in the table
    ''' list, so send history is kept.
    ''' </summary>
    Private Function MDBDeleteData(infSetting As pinfSetting) As eRetCode
        Dim rRet As eRetCode = eRetCode.failed
        Dim intDeleteMonth As Integer = infSetting.int51_LogDeleteMonth

        '現在のDATE
        Dim lngMarkerYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))

        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim strTableNm As String = ""
        Dim STR_DEL_YMD As String = ""

        ' The months are clamped to 6..36 here, so 3 becomes 6 and 48 becomes 36.
        If intDeleteMonth < 6 Then
            intDeleteMonth = 6

        End If
        If intDeleteMonth > 36 Then
            intDeleteMonth = 36
        End If

        Call pGetSaveDeleteYMD(mFILE_GET, lngMarkerYMD, mFILE_YMD_DEL_MDB_DATA)

        If lngMarkerYMD = lngNowYMD Then
            'すでに更新済み
            Return eRetCode.ok
        End If

        ' First day of the month intDeleteMonth months ago. With 12, a run on the 20th of a month
        ' deletes rows dated before the 1st of that month a year earlier. The text goes through
        ' CDate and back to a string before it is used in the # literal.
        STR_DEL_YMD = DateAdd(DateInterval.Month, -intDeleteMonth, Now).ToString("yyyy/MM") & "/01"

        STR_DEL_YMD = CDate(STR_DEL_YMD)
        Call PutLog("MDBデータ削除 : " & STR_DEL_YMD & " より以前", False, True, False)

        Try

            dbCmd.Connection = mMDBConn

            For i = 0 To 10
                'テーブルごとにMDBデータ削除
                Select Case i
                    Case 0 : strTableNm = "監視データサービス"
                    Case 1 : strTableNm = "監視データディスク"
                    Case 2 : strTableNm = "監視データ基本"

                    Case Else
                        strTableNm = ""
                        Exit For
                End Select

                If strTableNm.Length = 0 Then
                    Continue For
                End If

                strSQL = "DELETE * FROM [" & strTableNm & "] "

                strSQL = strSQL & " WHERE search_date < #" & STR_DEL_YMD & "# "

                dbCmd.CommandText = strSQL
                dbCmd.ExecuteNonQuery()

            Next i

            ' Saved only after all three deletes succeed. An error leaves the marker unchanged, so
            ' the purge runs again next time.
            Call pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_MDB_DATA)

            rRet = eRetCode.ok

        Catch ex As Exception
            Call PutLog("MDBDeleteData.でエラーがありました.", False, True, True)
            Call PutLog("MDBDeleteData.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

        MDBDeleteData = rRet

    End Function

    ''' <summary>
    ''' Appends one tab-separated line to Log\yyyyMM\yyyyMMdd_logBase_&lt;computer&gt;.csv, writing
    ''' a header first when the file is new. It records the path in rinfSetting for
    ''' CopyLogFileToShareFolder, then runs the log folder cleanup when that is due.
    ''' </summary>
    Private Sub PutFileLogBase(infPC As pinfRecPCData, ByRef rinfSetting As pinfSetting)

        Dim strPath As String = pAdd_PathFileNet(pGetAppPath, mPATH_LOG)
        Dim strfolder As String = ""
        Dim STR_FILE_NM As String = Now.ToString(mFORMAT_YMD_NUM) & "_logBase_" & mComputerName & ".csv"

        Dim bolNewCreate As Boolean = False

        Dim objStreamS As System.IO.StreamWriter = Nothing
        Dim strSend As String = ""
        Dim bol日付更新 As Boolean = False
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))


        ' The month folder follows Now, while CopyLogFileToShareFolder names its target month from
        ' datSearch.
        strfolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        STR_FILE_NM = pAdd_PathFileNet(strfolder, STR_FILE_NM)

        '月別にして欲しいとのことで月別folderに

        pCreateFolder(strfolder)

        ' Existence is checked before opening, because the append-mode StreamWriter creates the
        ' file.
        pRetVal = pChk_File(STR_FILE_NM)
        If pRetVal = eRetCode.failed Then
            bolNewCreate = True
        Else
            bolNewCreate = False
        End If

        rinfSetting.strFileLogBase = STR_FILE_NM

        'ファイル書き込み

        Try
            objStreamS = New StreamWriter(STR_FILE_NM, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            If bolNewCreate = True Then

                '新規作成時にヘッダーを作成()
                strSend = "#Search_Date"

                strSend = strSend & vbTab & "Computer_name"

                strSend = strSend & vbTab & "Memory_max"
                strSend = strSend & vbTab & "Memory_free"
                strSend = strSend & vbTab & "Memory_par"

                strSend = strSend & vbTab & "Pageing_size_max"
                strSend = strSend & vbTab & "Pageing_size_free"
                strSend = strSend & vbTab & "Pageing_size_par"

                strSend = strSend & vbTab & "CPU_par"
                strSend = strSend & vbTab & "DISK_par"
                strSend = strSend & vbTab & "Network_send_par"
                strSend = strSend & vbTab & "Network_received_par"

                strSend = strSend & vbTab & "Network_send_mb"
                strSend = strSend & vbTab & "Network_received_mb"

                strSend = strSend & vbTab & "OverCPUflg"
                strSend = strSend & vbTab & "OverMemoryflg"
                strSend = strSend & vbTab & "OverNWSendflg"
                strSend = strSend & vbTab & "OverNWReceivedflg"
                strSend = strSend & vbTab & "OverDiskIOflg"

                strSend = strSend & vbTab & "OverDriveC_GBflg"
                strSend = strSend & vbTab & "OverDriveC_Parflg"
                strSend = strSend & vbTab & "OverDriveOther_GBflg"
                strSend = strSend & vbTab & "OverDriveOther_Parflg"

                objStreamS.WriteLine(strSend)

            End If

            strSend = pIn2String(infPC.datSearch, False, mFORMAT_YMDHMS, False)

            strSend = strSend & vbTab & infPC.strComputerName

            ' Memory is written in bytes with grouping. Paging sizes are in GB but formatted with
            ' no decimals, so 15.7 GB is written as 16.
            strSend = strSend & vbTab & infPC.sgnMemoryMax.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.sgnMemoryFree.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.sgnMemoryPar.ToString(mFORMAT_NUM4)
            strSend = strSend & vbTab & infPC.sgnPagingFileMax.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.sgnPagingFileFree.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.sgnPagingFilePar.ToString(mFORMAT_NUM4)

            strSend = strSend & vbTab & infPC.sgnCPUPar.ToString(mFORMAT_NUM4)
            strSend = strSend & vbTab & infPC.sgnDiskIOPar.ToString(mFORMAT_NUM4)
            strSend = strSend & vbTab & infPC.sgnNWSendPar.ToString(mFORMAT_NUM4)
            strSend = strSend & vbTab & infPC.sgnNWReceivedPar.ToString(mFORMAT_NUM4)

            strSend = strSend & vbTab & infPC.sgnNWSendMB.ToString(mFORMAT_NUM4)
            strSend = strSend & vbTab & infPC.sgnNWReveivedMB.ToString(mFORMAT_NUM4)

            ' Flags are written as 0 or 1, in the same column order as the header.
            strSend = strSend & vbTab & infPC.int02ThresholdOverCPUflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int03ThresholdOverMemoryflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int04ThresholdOverNWSendflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int05ThresholdOverNWReceivedflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int06ThresholdOverDiskIOflg.ToString(mFORMAT_NUM0)

            strSend = strSend & vbTab & infPC.int12ThresholdOverDriveC_GBflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int10ThresholdOverDriveC_Parflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int13ThresholdOverDriveOther_GBflg.ToString(mFORMAT_NUM0)
            strSend = strSend & vbTab & infPC.int11ThresholdOverDriveOther_Parflg.ToString(mFORMAT_NUM0)

            objStreamS.WriteLine(strSend)

            objStreamS.Close()

        Catch ex As Exception
            Call PutLog("PutFileLogBase.でエラーがありました.", False, True, True)
            Call PutLog("PutFileLogBase.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            If objStreamS IsNot Nothing Then objStreamS.Dispose()
        End Try

        ' Cleanup is due when today is on or after the stored date. The saved marker is today, so
        ' the next run compares equal and the cleanup runs again; PutFileLogDisk repeats the same
        ' check during this run.
        If rinfSetting.lngDeleteFileYMD = lngNowYMD Then
            bol日付更新 = True
        Else
            If lngNowYMD > rinfSetting.lngDeleteFileYMD Then
                bol日付更新 = True
            End If
        End If

        If bol日付更新 = False Then
            Exit Sub
        End If

        Call DelFileLogFolder(strPath, rinfSetting)

        Call pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_FILE_LOG)

    End Sub

    ''' <summary>
    ''' Works like PutFileLogBase for this run's disk rows, writing one line per entry of
    ''' infPC.infDisk.
    ''' </summary>
    Private Sub PutFileLogDisk(infPC As pinfRecPCData, ByRef rinfSetting As pinfSetting)

        Dim strPath As String = pAdd_PathFileNet(pGetAppPath, mPATH_LOG)
        Dim strfolder As String = ""
        Dim STR_FILE_NM As String = Now.ToString(mFORMAT_YMD_NUM) & "_logDisk_" & mComputerName & ".csv"

        Dim bolNewCreate As Boolean = False

        Dim objStreamS As System.IO.StreamWriter = Nothing
        Dim strSend As String = ""
        Dim i As Integer = 0
        Dim bol日付更新 As Boolean = False
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))


        strfolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        STR_FILE_NM = pAdd_PathFileNet(strfolder, STR_FILE_NM)

        '月別にして欲しいとのことで月別folderに

        pCreateFolder(strfolder)

        pRetVal = pChk_File(STR_FILE_NM)
        If pRetVal = eRetCode.failed Then
            bolNewCreate = True
        Else
            bolNewCreate = False
        End If

        rinfSetting.strFileLogDisk = STR_FILE_NM

        'ファイル書き込み

        Try
            objStreamS = New StreamWriter(STR_FILE_NM, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            If bolNewCreate = True Then

                '新規作成時にヘッダーを作成()
                strSend = "#Search_Date"

                strSend = strSend & vbTab & "Computer_name"
                strSend = strSend & vbTab & "drive_name"

                strSend = strSend & vbTab & "disk_max"
                strSend = strSend & vbTab & "disk_free"
                strSend = strSend & vbTab & "disk_par"
                strSend = strSend & vbTab & "OverDriveGBflg"
                strSend = strSend & vbTab & "OverDriveParflg"

                objStreamS.WriteLine(strSend)

            End If

            ' infDisk holds only rows whose search_date matched this run, which normally means one
            ' line per drive.
            For i = 0 To infPC.infDisk.Length - 1
                With infPC.infDisk(i)

                    strSend = pIn2String(.datSearch, False, mFORMAT_YMDHMS, False)
                    strSend = strSend & vbTab & .strComputerName
                    strSend = strSend & vbTab & .strDriveNm

                    strSend = strSend & vbTab & .sgnDriveMaxGB.ToString(mFORMAT_NUM4)
                    strSend = strSend & vbTab & .sgnDriveFreeGB.ToString(mFORMAT_NUM4)
                    strSend = strSend & vbTab & .sgnDrivePar.ToString(mFORMAT_NUM4)
                    strSend = strSend & vbTab & .intThresholdOverDriveGBflg.ToString(mFORMAT_NUM0)
                    strSend = strSend & vbTab & .intThresholdOverDriveParflg.ToString(mFORMAT_NUM0)

                    objStreamS.WriteLine(strSend)
                End With
            Next

            objStreamS.Close()

        Catch ex As Exception
            Call PutLog("PutFileLogDisk.でエラーがありました.", False, True, True)
            Call PutLog("PutFileLogDisk.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            If objStreamS IsNot Nothing Then objStreamS.Dispose()
        End Try

        If rinfSetting.lngDeleteFileYMD = lngNowYMD Then
            bol日付更新 = True
        Else
            If lngNowYMD > rinfSetting.lngDeleteFileYMD Then
                bol日付更新 = True
            End If
        End If

        If bol日付更新 = False Then
            Exit Sub
        End If

        Call DelFileLogFolder(strPath, rinfSetting)

        Call pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_FILE_LOG)

    End Sub

    ''' <summary>
    ''' Writes one line per service row of this run. With no such rows it returns before touching
    ''' the file or strFileLogService, so that path stays Nothing and the share copy skips it.
    ''' </summary>
    Private Sub PutFileLogService(infPC As pinfRecPCData, ByRef rinfSetting As pinfSetting)

        Dim strPath As String = pAdd_PathFileNet(pGetAppPath, mPATH_LOG)
        Dim strfolder As String = ""
        Dim STR_FILE_NM As String = Now.ToString(mFORMAT_YMD_NUM) & "_logService_" & mComputerName & ".csv"

        Dim bolNewCreate As Boolean = False

        Dim objStreamS As System.IO.StreamWriter = Nothing
        Dim strSend As String = ""
        Dim i As Integer = 0

        If IsNothing(infPC.infService) Then
            Exit Sub
        End If

        strfolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        STR_FILE_NM = pAdd_PathFileNet(strfolder, STR_FILE_NM)

        '月別にして欲しいとのことで月別folderに

        pCreateFolder(strfolder)

        pRetVal = pChk_File(STR_FILE_NM)
        If pRetVal = eRetCode.failed Then
            bolNewCreate = True
        Else
            bolNewCreate = False
        End If

        rinfSetting.strFileLogService = STR_FILE_NM

        'ファイル書き込み

        Try
            objStreamS = New StreamWriter(STR_FILE_NM, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            If bolNewCreate = True Then

                '新規作成時にヘッダーを作成()
                strSend = "#Search_Date"

                strSend = strSend & vbTab & "Computer_name"
                strSend = strSend & vbTab & "service_name"

                strSend = strSend & vbTab & "stat_flg"
                strSend = strSend & vbTab & "install_service_flg"

                objStreamS.WriteLine(strSend)

            End If

            For i = 0 To infPC.infService.Length - 1
                With infPC.infService(i)
                    strSend = pIn2String(.datSearch, False, mFORMAT_YMDHMS, False)
                    strSend = strSend & vbTab & .strComputerName
                    strSend = strSend & vbTab & .strServiceName

                    strSend = strSend & vbTab & .intStatflg.ToString(mFORMAT_NUM0)
                    strSend = strSend & vbTab & .intInstallflg.ToString(mFORMAT_NUM0)

                    objStreamS.WriteLine(strSend)
                End With
            Next

            objStreamS.Close()

        Catch ex As Exception
            Call PutLog("PutFileLogService.でエラーがありました.", False, True, True)
            Call PutLog("PutFileLogService.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            If objStreamS IsNot Nothing Then objStreamS.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the yyyyMM subfolders of strPath whose name is numerically below the month int51
    ''' months ago. With 12, the folder for the month exactly a year back is kept and older ones are
    ''' deleted. Folder names that convert to 0 are left alone.
    ''' </summary>
    Private Sub DelFileLogFolder(strPath As String, infSetting As pinfSetting)
        Dim intDeleteMonth As Integer = infSetting.int51_LogDeleteMonth
        Dim lngDeleteYM As Long = 0
        Dim lngFolderYM As Long
        Dim strFolder() As String = Nothing
        Dim strFolderOnly As String

        Dim i As Integer = 0

        ' A month count of 0 or less falls back to 12.
        If intDeleteMonth > 0 Then
        Else
            intDeleteMonth = 12
        End If


        'この月より後
        lngDeleteYM = pIn2Number(Format(DateAdd(DateInterval.Month, -intDeleteMonth, Now), "yyyyMM"))
        Call PutLog("ログファイル削除 : " & lngDeleteYM.ToString & " より以前", False, True, False)

        Try

            '最初に対象フォルダのフォルダ名取得
            strFolder = IO.Directory.GetDirectories(strPath)
            ' With no subfolders there is nothing to delete.
            If strFolder.Length = 0 Then
                Exit Sub
            End If

            For i = 0 To strFolder.Length - 1

                strFolderOnly = pGetFilePathName2LastPathNameNet(strFolder(i))

                lngFolderYM = pIn2Number(strFolderOnly)

                If lngFolderYM = 0 Then
                    '名前が変
                    Continue For
                Else
                    '指定月より前であれば削除する
                    If lngFolderYM < lngDeleteYM Then
                        Call pFolderDelete(strFolder(i))
                    End If
                End If
            Next

        Catch ex As Exception
            Call PutLog("DelFileLogFolder.でエラーがありました.", False, True, True)
            Call PutLog("DelFileLogFolder.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try

    End Sub

    ''' <summary>
    ''' Writes a batch file into the temp folder with one COPY /Y for each CSV path recorded this
    ''' run, targeting &lt;share&gt;\yyyyMM taken from datSearch, then runs it with pExecuteFile. A
    ''' path still Nothing becomes a 'REM No File' line instead.
    ''' </summary>
    Private Sub CopyLogFileToShareFolder(infSetting As pinfSetting)

        Dim strFolder As String = pGetPath2Temp()
        Dim strFile As String = pGetAppExeName() & "_Copy.bat"
        Dim strFilePath As String = pAdd_PathFileNet(strFolder, strFile)

        Dim objStreamS As System.IO.StreamWriter = Nothing

        Dim STR_PATH_LOG_SHAER As String = infSetting.str22_ShareFolderSendLogFolder

        Dim STR_FILE_FROM_BASE As String = infSetting.strFileLogBase
        Dim STR_FILE_TO_BASE As String = ""
        Dim STR_FILE_FROM_DISK As String = infSetting.strFileLogDisk
        Dim STR_FILE_TO_DISK As String = ""
        Dim STR_FILE_FROM_SERVICE As String = infSetting.strFileLogService
        Dim STR_FILE_TO_SERVICE As String = ""

        Dim STR_FOLDER_MONTH As String = infSetting.datSearch.ToString("yyyyMM")

        ' This process creates the month folder on the share before the batch runs.
        STR_PATH_LOG_SHAER = pAdd_PathFileNet(STR_PATH_LOG_SHAER, STR_FOLDER_MONTH)

        pCreateFolder(STR_PATH_LOG_SHAER)


        If IsNothing(STR_FILE_FROM_BASE) Then
            STR_FILE_TO_BASE = ""
        Else
            ' Only the file name is kept, and the target is the share month folder plus that name.
            ' Each run therefore overwrites the share copy with the day's file as it stands so
            ' far.
            strFile = pGetFilePathName2FileNameNet(STR_FILE_FROM_BASE)
            STR_FILE_TO_BASE = pAdd_PathFileNet(STR_PATH_LOG_SHAER, strFile)
        End If
        If IsNothing(STR_FILE_FROM_DISK) Then
            STR_FILE_TO_DISK = ""
        Else
            strFile = pGetFilePathName2FileNameNet(STR_FILE_FROM_DISK)
            STR_FILE_TO_DISK = pAdd_PathFileNet(STR_PATH_LOG_SHAER, strFile)
        End If
        If IsNothing(STR_FILE_FROM_SERVICE) Then
            STR_FILE_TO_SERVICE = ""
        Else
            strFile = pGetFilePathName2FileNameNet(STR_FILE_FROM_SERVICE)
            STR_FILE_TO_SERVICE = pAdd_PathFileNet(STR_PATH_LOG_SHAER, strFile)
        End If

        Try

            ' The batch file is rewritten on each run, so the same name holds only the latest
            ' commands.
            objStreamS = New StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            objStreamS.WriteLine("")

            objStreamS.WriteLine("CLS")
            objStreamS.WriteLine("ECHO OFF ")

            objStreamS.WriteLine("")
            objStreamS.WriteLine("REM ----+----+----+----+----+----+----+----+----+----+")
            objStreamS.WriteLine("REM Appliaction : " & pGetAppExeName)
            objStreamS.WriteLine("REM File Create : " & pIn2String(Now, False, mFORMAT_YMDHMS, False))
            objStreamS.WriteLine("REM ----+----+----+----+----+----+----+----+----+----+")
            objStreamS.WriteLine("")

            objStreamS.WriteLine("REM Base")
            If STR_FILE_TO_BASE.Length = 0 Then
                objStreamS.WriteLine("REM No File")
            Else
                objStreamS.WriteLine("COPY """ & STR_FILE_FROM_BASE & """ """ & STR_FILE_TO_BASE & """ /Y ")
            End If

            objStreamS.WriteLine("")
            objStreamS.WriteLine("REM Disk")
            If STR_FILE_TO_DISK.Length = 0 Then
                objStreamS.WriteLine("REM No File")
            Else
                objStreamS.WriteLine("COPY """ & STR_FILE_FROM_DISK & """ """ & STR_FILE_TO_DISK & """ /Y ")
            End If

            objStreamS.WriteLine("")
            objStreamS.WriteLine("REM Service")
            If STR_FILE_TO_SERVICE.Length = 0 Then
                objStreamS.WriteLine("REM No File")
            Else
                objStreamS.WriteLine("COPY """ & STR_FILE_FROM_SERVICE & """ """ & STR_FILE_TO_SERVICE & """ /Y ")
            End If
            objStreamS.WriteLine("")
            objStreamS.WriteLine("exit 0")


            objStreamS.Close()

            ' pExecuteFile runs the batch. Its result is not checked, so copy errors are not seen
            ' here.
            Call pExecuteFile(strFilePath)

        Catch ex As Exception
            Call PutLog("CopyLogFileToShareFolder.でエラーがありました.", False, True, True)
            Call PutLog("CopyLogFileToShareFolder.MESSAGE : " & ex.Message.ToString, False, True, True)

        End Try
    End Sub

    ''' <summary>
    ''' Sends the warning through SmtpClient. It appends a footer with the machine name, send time,
    ''' application and version, applies the host, credentials, timeout and SSL setting, and sets
    ''' the port only when it is nonzero. Returns ok, or failed with the exception text in rMsg.
    ''' </summary>
    Public Function pSendMailSurveillance(infMail As pinfMail, ByRef rMsg As String, Optional intTimeOut As Integer = 120000) As Integer

        Dim rRet As eRetCode = eRetCode.ok

        Dim smc As New System.Net.Mail.SmtpClient  'SmtpClient
        ' The footer uses Environment.MachineName rather than pGetComputerName.
        Dim strComputerName As String = Environment.MachineName   'コンピュータ名取得

        Dim strBody As String = infMail.Body

        Call PutLog("SendMailSurveillance.メール送信中", False, True, False)

        strBody = strBody & vbCrLf
        strBody = strBody & vbCrLf & "--------------------------------------------------------"
        strBody = strBody & vbCrLf & "送信コンピュータ:" & strComputerName
        strBody = strBody & vbCrLf & "送信日時        :" & Format(Now, mFORMAT_YMDHMS)
        strBody = strBody & vbCrLf & "Application     :" & pGetAppExeName()
        strBody = strBody & vbCrLf & "Version         :" & pGetAppVersion(True)
        strBody = strBody & vbCrLf & "--------------------------------------------------------"
        strBody = strBody & vbCrLf

        Try

            smc.Host = infMail.Smtp
            smc.Credentials = New System.Net.NetworkCredential(infMail.SMTPUser, infMail.SMTPPass)
            smc.Timeout = intTimeOut
            smc.EnableSsl = infMail.bolSMTPSSL
            If infMail.SMTPPort <> 0 Then
                smc.Port = infMail.SMTPPort
            End If

            'メール送信
            Call smc.Send(infMail.Mailfrom, _
                                  infMail.Mailto, _
                                  infMail.Subject, _
                                  strBody)

        Catch ex As Exception
            ' On failure the message is also logged as an error, and the caller records SEND_NG
            ' from the return value.
            rMsg = "メール送信に失敗しました." & vbCrLf & ex.Message & vbCrLf & "のエラーがありました."
            rRet = eRetCode.failed

            Call PutLog("SendMailSurveillance.でエラーがありました.", False, True, True)
            Call PutLog("SendMailSurveillance.MESSAGE : " & ex.Message.ToString, False, True, True)


        End Try

        ' Dispose runs after the Try, on both success and failure.
        smc.Dispose()
        smc = Nothing

        pSendMailSurveillance = rRet
    End Function


End Module
