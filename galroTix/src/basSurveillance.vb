' Runs one monitoring pass from Main. It finds the Access MDB in the Setting folder beside the
' executable, moving it there from the executable's folder if needed. It makes sure the 監視情報 table
' exists through ADOX, then opens an OleDb connection held in mMDBConn. With that connection open,
' Main fills one pinfSetting through pGetSetting and pGetSettingComm, may refresh the common
' settings file from a share folder, and calls AnalyzeAll, MDBChkThresholdOver and MDBDeleteData
' in that order. The connection is then closed before MDBCompress runs, and the log writer is
' closed last.
Option Strict Off
Option Explicit On

Imports ADODB
Imports ADOX    ' プロジェクト/参照で COM「Microsoft ADO Ext」をチェック
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO

Partial Module basSurveillance

    'MDB接続インスタンス
    Private mMDBConn As OleDbConnection

    'パス[設定]
    Private Const mPATH_SETTING As String = "Setting"
    ''' <summary>
    ''' Both folder names are joined to the executable's folder by pGetPathSetting and pGetPathLog.
    ''' </summary>
    Private Const mPATH_LOG As String = "Log"

    Private Const mCHAR_ADD As String = "_@|@|@|@_"

    Private Const mINT_UNDER As Integer = 0
    Private Const mINT_OVER As Integer = 1

    Private Const mSPACE2 As String = "  "

    ''' <summary>
    ''' These are .NET custom numeric formats. With 1234.5 in a culture that groups with commas,
    ''' "#,0" gives "1,235", "#,0.00" gives "1,234.50" and "#,0.0000" gives "1,234.5000".
    ''' </summary>
    Private Const mFORMAT_NUM0 As String = "#,0"
    Private Const mFORMAT_NUM2 As String = "#,0.00"
    Private Const mFORMAT_NUM4 As String = "#,0.0000"

    'yyyy/MM/dd HH:mm:ss
    Private Const mFORMAT_YMDHMS As String = "yyyy/MM/dd HH:mm:ss"
    'yyyyMMdd
    Private Const mFORMAT_YMD_NUM As String = "yyyyMMdd"

    ''' <summary>
    ''' Each KEY_ label below ends with this same colon character.
    ''' </summary>
    Public Const KEY_KUGI As String = ":"

    Public Const KEY_00_TIME_INTERVAL_MINUTE As String = "TIME_INTERVAL_MINUTE:"
    Public Const KEY_01_SEND_ERR_COUNT As String = "SEND_ERR_COUNT:"
    Public Const KEY_02_CPU_PAR As String = "CPU_PAR:"
    Public Const KEY_03_MEMORY_PAR As String = "MEMORY_PAR:"
    Public Const KEY_04_NETWORK_SEND_PAR As String = "NETWORK_SEND_PAR:"
    Public Const KEY_05_NETWORK_RECEIVE_PAR As String = "NETWORK_RECEIVE_PAR:"
    Public Const KEY_06_DISK_IO_PAR As String = "DISK_IO_PAR:"
    Public Const KEY_10_DISK_C_PAR As String = "DISK_C_PAR:"
    Public Const KEY_11_DISK_OTHER_PAR As String = "DISK_OTHER_PAR:"
    Public Const KEY_12_DISK_C_LIMIT_GB As String = "DISK_C_LIMIT_GB:"
    Public Const KEY_13_DISK_OTHER_LIMIT_GB As String = "DISK_OTHER_LIMIT_GB:"
    Public Const KEY_14_PAGING_FILE As String = "PAGING_FILE:"
    Public Const KEY_15_LAN_SPEED_MAX_MB As String = "LAN_SPEED_MAX_MB:"
    Public Const KEY_02_CPU_HOUR As String = "CPU_HOUR:"
    Public Const KEY_03_MEMORY_HOUR As String = "MEMORY_HOUR:"
    Public Const KEY_04_NETWORK_SEND_HOUR As String = "NETWORK_SEND_HOUR:"
    Public Const KEY_05_NETWORK_RECEIVE_HOUR As String = "NETWORK_RECEIVE_HOUR:"
    Public Const KEY_06_DISK_IO_HOUR As String = "DISK_IO_HOUR:"
    Public Const KEY_10_DISK_C_HOUR As String = "DISK_C_HOUR:"
    Public Const KEY_02_CPU_MINUTE As String = "CPU_MINUTE:"
    Public Const KEY_03_MEMORY_MINUTE As String = "MEMORY_MINUTE:"
    Public Const KEY_04_NETWORK_SEND_MINUTE As String = "NETWORK_SEND_MINUTE:"
    Public Const KEY_05_NETWORK_RECEIVE_MINUTE As String = "NETWORK_RECEIVE_MINUTE:"
    Public Const KEY_06_DISK_IO_MINUTE As String = "DISK_IO_MINUTE:"
    Public Const KEY_10_DISK_C_MINUTE As String = "DISK_C_MINUTE:"
    Public Const KEY_21_SHAER_FOLDER As String = "SHAER_FOLDER:"
    Public Const KEY_22_SEND_ON_LOG_FOLDER As String = "SEND_ON_LOG_FOLDER:"

    Public Const KEY_COMM_00_TIME_INTERVAL_MINUTE As String = "COMM_TIME_INTERVAL_MINUTE:"
    Public Const KEY_COMM_01_SEND_ERR_COUNT As String = "COMM_SEND_ERR_COUNT:"
    Public Const KEY_COMM_02_CPU As String = "COMM_CPU:"
    Public Const KEY_COMM_03_MEMORY As String = "COMM_MEMORY:"
    Public Const KEY_COMM_04_NETWORK_SEND As String = "COMM_NETWORK_SEND:"
    Public Const KEY_COMM_05_NETWORK_RECEIVE As String = "COMM_NETWORK_RECEIVE:"
    Public Const KEY_COMM_06_DISK_IO As String = "COMM_DISK_IO:"
    Public Const KEY_COMM_10_DISK_C As String = "COMM_DISK_C:"
    Public Const KEY_COMM_11_DISK_OTHER As String = "COMM_DISK_OTHER:"
    Public Const KEY_COMM_14_PAGING_FILE As String = "COMM_PAGING_FILE:"
    Public Const KEY_COMM_15_LAN_SPEED_MAX_MB As String = "COMM_LAN_SPEED_MAX_MB:"


    Public Const KEY_COMM_20_COMM_MAIL_SETTING As String = "COMM_MAIL_SETTING:"
    Public Const KEY_51_LOG_DELET_MONTH As String = "LOG_DELET_MONTH:"
    Public Const KEY_60_SEND_MAIL_FLG As String = "SEND_MAIL_FLG:"
    Public Const KEY_61_SEND_MAIL_TEST_SATUS As String = "SEND_MAIL_TEST_SATUS:"
    Public Const KEY_62_SEND_SUBJECT As String = "SEND_SUBJECT:"

    Public Const KEY_70_SMTP_SERVER As String = "SMTP_SERVER:"
    Public Const KEY_71_SMTP_USER As String = "SMTP_USER:"
    Public Const KEY_72_SMTP_PASSWORD As String = "SMTP_PASSWORD:"
    Public Const KEY_73_SMTP_SSL As String = "SMTP_SSL:"
    Public Const KEY_74_SMTP_PORT As String = "SMTP_PORT:"
    Public Const KEY_80_MAIL_TO As String = "MAIL_TO:"
    Public Const KEY_81_MAIL_FROM As String = "MAIL_FROM:"


    ''' <summary>
    ''' Holds a bare file name; MDBConnect resolves it against both the executable folder and the
    ''' Setting folder, and MDBChkTableField resolves it against the Setting folder only.
    ''' </summary>
    Private mFILE_MDB As String = "datGalroTix.MDB"

    Private mComputerName As String = ""
    Private mMSG_SEND_OK As String = "SEND_OK"
    Private mMSG_SEND_NG As String = "SEND_NG"

    ''' <summary>
    ''' Under Option Strict Off the string literal is converted to a Date when the module is
    ''' initialized, so the conversion goes through the current culture's date parsing.
    ''' </summary>
    Private mdatDefault As Date = "2000/01/01"

    Public pFILE_SETTING_LOCAL As String = "iniSettinglo.txt"
    Public pFILE_SETTING_LOCAL_MAIL As String = "iniSettingloMail.txt"

    Public pFILE_SETTING_COMM As String = "iniSettingComm.txt"
    Public pFILE_SETTING_COMM_MAIL As String = "iniSettingCommMail.txt"

    'DB圧縮時のファイル
    Private mFILE_YMD_DEL_FILE_LOG As String = "iniLogDeleteLogFile.txt"
    Private mFILE_YMD_DEL_MDB_DATA As String = "iniLogDeleteMDBdata.txt"
    Private mFILE_YMD_COMPRESS_MDB As String = "iniLogCompressMDB.txt"
    ''' <summary>
    ''' Direction flags for pGetSaveDeleteYMD: Main passes mFILE_GET (True) together with
    ''' infSetting.lngDeleteFileYMD and the mFILE_YMD_DEL_FILE_LOG name.
    ''' </summary>
    Private mFILE_GET As Boolean = True
    Private mFILE_SAVE As Boolean = False


    ''' <summary>
    ''' Main closes mLogSw only when this flag is True, so any code that opens the writer must also
    ''' set the flag or the writer is never closed here.
    ''' </summary>
    Private mbolOpenLogFile As Boolean = False
    Private mLogSw As StreamWriter = Nothing

    Private mbolinfCpu As Boolean = False
    Private mbolinfDisk As Boolean = False
    Private minfCPU As PerformanceCounter = Nothing
    Private minfDisk As PerformanceCounter = Nothing
    Private mINT_STOP As Integer = 0
    Private mINT_RUNNING As Integer = 1
    Private mINT_NO_SERVICE As Integer = 0
    Private mINT_OK_SERVICE As Integer = 1

    ''' <summary>
    ''' Runs the entry thread in a single-threaded apartment, which the COM ADODB and ADOX objects
    ''' created later in this module run under.
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        PutLog("開始", False, False, False)

        Dim infSetting As New pinfSetting

        ' Stored in the module field before any database work, so every later step in the pass
        ' sees the same name.
        mComputerName = pGetComputerName()

        'DB開く
        pRetVal = MDBConnect()
        ' When the database cannot be reached, everything from settings to compression is skipped
        ' and only the start and end log lines are written.
        If pRetVal <> eRetCode.failed Then

            'Add監視情報対応
            '20180201
            '------------------------------------------------------------------------------------------->
            pRetVal = pGetSetting(False, infSetting)
            ' When the local settings fail, the analysis steps are skipped, but the connection is
            ' still closed and MDBCompress still runs.
            If pRetVal <> eRetCode.failed Then
                pGetSettingComm(infSetting)
                pGetSaveDeleteYMD(mFILE_GET, infSetting.lngDeleteFileYMD, mFILE_YMD_DEL_FILE_LOG)

                ' The share-folder copy runs only when a folder is configured, and it runs after
                ' pGetSettingComm has already been called in this pass. Its result lands in
                ' pRetVal without being examined, so the analysis steps run either way.
                If infSetting.str21_ShareFolderSetting.Length <> 0 Then
                    pRetVal = CopySettingFile(infSetting)
                End If

                '解析・監視
                AnalyzeAll(infSetting)
                ' Called in this fixed order while mMDBConn is still open.
                MDBChkThresholdOver(infSetting)
                MDBDeleteData(infSetting)
            End If

            'ＤＢ切断
            basAccessDB.pOLEDBDisConnectDB(mMDBConn)
            ' Compression is called only after the OleDb connection above has been closed.
            MDBCompress() 'DB圧縮
        End If

        PutLog("終了", False, False, False)

        ' A failure to close the log writer is reported on the console instead, stamped with a
        ' time taken before the Close attempt.
        If mbolOpenLogFile = True Then
            Dim strDateTimeErr As String = Now.ToString(mFORMAT_YMDHMS)
            Try
                mLogSw.Close()
            Catch ex As Exception
                Console.WriteLine(strDateTimeErr & " : ログファイル出力に失敗しました.")
                Console.WriteLine(strDateTimeErr & " : " & ex.Message)
            End Try
        End If
    End Sub


    'パス　取得[設定]
    Public Function pGetPathSetting() As String
        ' The folder is created on every call, so callers can write into it without checking;
        ' MDBConnect and CopySettingFile call this repeatedly.
        Dim strFolder As String = pAdd_PathFileNet(pGetPath2Exe(), mPATH_SETTING)
        pCreateFolder(strFolder)
        pGetPathSetting = strFolder
    End Function

    'パス　取得[Log]
    Public Function pGetPathLog() As String
        Dim strFolder As String = pAdd_PathFileNet(pGetPath2Exe(), mPATH_LOG)
        pCreateFolder(strFolder)
        pGetPathLog = strFolder
    End Function

    '
    'MDBデータベースコネクト
    '
    Private Function MDBConnect() As eRetCode

        ' enumRet stays failed unless the connection succeeds. The Finally block assigns it as the
        ' result, so an exception swallowed by the empty Catch also ends as failed.
        Dim enumRet As eRetCode = eRetCode.failed
        Dim strPath_EXE As String = pGetPath2Exe()
        Dim strPath_Setting As String = pGetPathSetting()
        Dim strFileMDB_EXE As String = pAdd_PathFileNet(strPath_EXE, mFILE_MDB)
        Dim strFileMDB_Setting As String = pAdd_PathFileNet(strPath_Setting, mFILE_MDB)
        Dim strMsg As String = ""

        Dim bolRet As Boolean = False

        pCreateFolder(strPath_Setting)

        Try
            'MDBファイルがなければ、EXEのところから移動
            pRetVal = pChk_File(strFileMDB_Setting)
            If pRetVal = eRetCode.failed Then
                pFileMove(strFileMDB_EXE, strFileMDB_Setting)

                pRetVal = pChk_File(strFileMDB_Setting)
                If pRetVal = eRetCode.failed Then
                    PutLog("MDBファイルの複写に失敗しました.", True, True, True)
                Else
                    bolRet = True
                End If

            Else
                bolRet = True
            End If

            If bolRet = False Then
                Return eRetCode.failed
            End If

            '確認するテーブルが無ければ追加する
            MDBChkTableField()

            ' The two empty strings are passed as the user and password for the connection.
            pRetVal = pOLEDBConnectDB(strFileMDB_Setting, mMDBConn, "", "", False)
            If pRetVal = eRetCode.failed Then
                strMsg = "データベースに接続できませんでした."
                strMsg = strMsg & vbNewLine & "管理者に連絡してください."
                PutLog(strMsg, True, True, True)
                Return eRetCode.failed
            End If
            PutLog("データベースに接続成功", False, True, False)
            enumRet = eRetCode.ok
        Catch ex As Exception
        Finally
            MDBConnect = enumRet
        End Try

    End Function

    'Add監視情報対応
    '20180201
    '------------------------------------------------------------------------------------------->
    Private Function CopySettingFile(ByVal infSetting As pinfSetting) As eRetCode
        CopySettingFile = eRetCode.failed

        Dim strFileFrom As String = pAdd_PathFileNet(infSetting.str21_ShareFolderSetting, pFILE_SETTING_COMM)
        Dim strFileTo As String = pAdd_PathFileNet(pGetPathSetting(), pFILE_SETTING_COMM)
        Dim strFileTo_Temp As String = pAdd_PathFileNet(pGetPathSetting(), pFILE_SETTING_COMM & ".temp")
        '2018-02-06
        Dim infFileTo_OLD As pinfFile = New pinfFile
        Dim infFileTo_NEW As pinfFile = New pinfFile
        Try
            ' When the common file is missing from the share folder, the failure is logged and the
            ' local file is left untouched.
            pRetVal = pChk_File(strFileFrom)
            If pRetVal = eRetCode.failed Then
                PutLog("CopySettingFile.でエラーがありました.", False, True, False)
                PutLog("CopySettingFile.MESSAGE : 共通ファイルが存在しません.", False, True, False)
                PutLog("CopySettingFile.FileFrom : " & strFileFrom, False, True, False)
                Exit Function
            End If

            '2018-02-06
            infFileTo_OLD = pGetFileInfo(strFileTo, False, True)
            '古い設定ファイルを削除
            pFileDelete(strFileTo, "")

            ' The file is copied to a .temp name first and renamed afterwards. Just before the
            ' rename, the target is deleted a second time, with a 500 ms pSleepDoEvents pause on
            ' each side.
            pRetVal = pFileCopy(strFileFrom, strFileTo_Temp, True)
            If pRetVal = eRetCode.failed Then
                PutLog("CopySettingFile.でエラーがありました.", False, True, True)
                PutLog("CopySettingFile.MESSAGE : 複写に失敗しました.", False, True, True)
                Exit Function
            End If

            pSleepDoEvents(500)
            pFileDelete(strFileTo, "")
            pSleepDoEvents(500)
            pFileRename(strFileTo_Temp, strFileTo, False)

            '2018-02-06
            infFileTo_NEW = pGetFileInfo(strFileTo, False, True)
            ' If the old file was written at 10:00 and the copied one at 10:05, the change is
            ' logged; with equal times nothing is logged.
            If infFileTo_NEW.DateWrite > infFileTo_OLD.DateWrite Then
                PutLog("CopySettingFile.変更があったようです.", False, True, False)
            End If

        Catch ex As Exception
            PutLog("CopySettingFile.でエラーがありました.", False, True, True)
            PutLog("CopySettingFile.MESSAGE : " & ex.Message.ToString(), False, True, True)
        End Try

    End Function

    '
    'テーブルが無ければ、追加
    '   add 2017/10/17
    '
    Private Function MDBChkTableField() As eRetCode

        Dim enumRet As eRetCode = eRetCode.failed

        Dim strSQL As String = ""
        Dim strPathFile As String = ""
        Dim strPath As String = pGetPathSetting()

        Dim objDBADO As ADODB.Connection = New ADODB.Connection
        Dim objCat As ADOX.Catalog = New ADOX.Catalog

        strPathFile = pAdd_PathFileNet(strPath, mFILE_MDB)
        ' Jet 4.0 OLE DB provider string for the MDB in the Setting folder. The ADOX Catalog takes
        ' an ADODB connection as its ActiveConnection rather than the OleDb one.
        strSQL = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & strPathFile & ";"

        Try
            objDBADO.Open(strSQL, "", "", -1)
            objCat.ActiveConnection = objDBADO

            pRetVal = MDBAdd監視情報(objDBADO, objCat)

            ' The catalog reference is released before the connection it uses is closed.
            objCat = Nothing
            objDBADO.Close()

        Catch ex As Exception
            PutLog("MDBChkTableField.でエラーがありました.", False, True, True)
            PutLog("MDBChkTableField.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try

        objDBADO = Nothing
        Return enumRet

    End Function
    '
    '監視情報テーブルの作成
    '
    Private Function MDBAdd監視情報(ByVal objDBADO As ADODB.Connection, ByVal objCat As ADOX.Catalog) As eRetCode

        Dim enumRet As eRetCode = eRetCode.failed

        Dim tbl As Table = Nothing 'ADOXテーブルオブジェクト
        Dim key As Key = Nothing 'キーオブジェクト
        Dim bolTableExist As Boolean = False
        Dim strErr As String = ""

        ' This is an existence probe: indexing Tables by a missing name throws, which marks the
        ' table absent. Any other exception raised here is also treated as absent.
        Try
            tbl = New ADOX.Table
            tbl = objCat.Tables("監視情報")
            bolTableExist = True
        Catch ex As Exception
            bolTableExist = False
        Finally
            tbl = Nothing
        End Try

        ' An existing table is left as it is. No columns are added to it, so a table with an older
        ' column set stays unchanged.
        If bolTableExist = False Then
            Try
                tbl = New ADOX.Table()
                tbl.Name = "監視情報"
                ' The layout starts with computer_name (up to 50 characters), the start time and a
                ' count. Then each of the seven groups CPU, MEMORY, NWSEND, NWRECEIVED, DISKIO,
                ' DISK and SERVICE gets a 送信日時 date, a 送信前回 date and a 通知平均 double, for 24 columns
                ' in all.
                tbl.Columns.Append("computer_name", ADOX.DataTypeEnum.adVarWChar, 50)
                tbl.Columns.Append("監視開始日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("処理回数", ADOX.DataTypeEnum.adDouble)

                tbl.Columns.Append("CPU送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("MEMORY送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("NWSEND送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("NWRECEIVED送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("DISKIO送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("DISK送信日時", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("SERVICE送信日時", ADOX.DataTypeEnum.adDate)

                tbl.Columns.Append("CPU送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("MEMORY送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("NWSEND送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("NWRECEIVED送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("DISKIO送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("DISK送信前回", ADOX.DataTypeEnum.adDate)
                tbl.Columns.Append("SERVICE送信前回", ADOX.DataTypeEnum.adDate)

                tbl.Columns.Append("CPU通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("MEMORY通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("NWSEND通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("NWRECEIVED通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("DISKIO通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("DISK通知平均", ADOX.DataTypeEnum.adDouble)
                tbl.Columns.Append("SERVICE通知平均", ADOX.DataTypeEnum.adDouble)

                key = New ADOX.Key

                With key
                    .Name = "PrimaryKey"
                    .Columns.Append("computer_name")
                End With

                ' The primary key on computer_name allows at most one row per computer name.
                tbl.Keys.Append(key, ADOX.KeyTypeEnum.adKeyPrimary)

                objCat.Tables.Append(tbl)

            Catch ex As Exception
                ' Creation errors are only logged, so the caller cannot tell from an exception
                ' whether the table now exists.
                strErr = "Add監視情報.でエラーがありました."
                strErr = strErr & vbNewLine & " " & ex.Message
                PutLog(strErr, False, True, True)
            End Try
        End If

        Return enumRet

    End Function

    ''' <summary>
    ''' The array starts with ten slots, but ReDim Preserve rInf(i) trims it to i+1 entries. With i
    ''' = 0 after the single block, the caller gets a one-element array holding file_id.
    ''' </summary>
    Private Sub SetTFILECOMMNET_EXTColumns(ByRef rInf() As minfTableColumns)

        Dim i As Integer = -1

        ReDim rInf(9)

        'file_id
        i = i + 1
        ReDim Preserve rInf(i)
        With rInf(i)
            .strColumName = "file_id"
            .enumType = ADOX.DataTypeEnum.adBigInt
        End With

    End Sub

    ''' <summary>
    ''' Returns the full path of the local settings file when bolComm is False, or of the common
    ''' settings file when it is True, both inside the Setting folder.
    ''' </summary>
    Private Function GetSettingFile(ByVal bolComm As Boolean) As String

        Dim strPathSetting As String = pGetPathSetting()
        Dim strPathFileSetting As String = ""

        If bolComm = False Then
            strPathFileSetting = pAdd_PathFileNet(strPathSetting, pFILE_SETTING_LOCAL)
        Else
            strPathFileSetting = pAdd_PathFileNet(strPathSetting, pFILE_SETTING_COMM)
        End If

        GetSettingFile = strPathFileSetting

    End Function

End Module
