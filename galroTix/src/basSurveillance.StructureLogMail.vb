' Handles the storage side of PC monitoring and defines the records that carry each sample.
' Per-machine readings, per-drive and per-service rows, settings and monitoring state are held in
' the structures at the top. A database is trimmed by deleting rows older than a retention period
' and compacting the file once it reaches 1.5 GB; each of these runs at most once per day, tracked
' by a saved day marker. Tab-separated daily log files are appended under monthly folders, and old
' monthly folders are pruned. Each log writer stores its file path in the ByRef settings, and
' CopyLogFileToShareFolder reads those paths later, so the writers must run before the copy. Mail
' goes out through SmtpClient.
Imports System.Net
Imports System.Net.Mail

Partial Module basSurveillance
#Region "Enum / 構造体"

    'Setting
    Public Structure pinfSetting
        ''' <summary>
        ''' Settings passed between the routines in this module. Of its fields, this code reads the
        ''' retention months, the share folder, datSearch and lngDeleteFileYMD, and it writes the
        ''' three log file paths.
        ''' </summary>
        Public strComputerName As String
        Public datSearch As DateTime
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
        ''' <summary>
        ''' Retention in months. MDBDeleteData clamps it to 6..36, so 0 becomes 6 and 48 becomes 36.
        ''' DelFileLogFolder only replaces a value of 0 or less with 12 and sets no upper bound, so
        ''' the two routines can keep different spans of data.
        ''' </summary>
        Public int51_LogDeleteMonth As Integer
        Public int02_CPUHour As Integer
        Public int03_MemoryHour As Integer
        Public int04_Network_SendHour As Integer
        Public int05_Network_ReceivedHour As Integer
        Public int06_Disk_IOHour As Integer
        Public int10_DiskCHour As Integer
        Public int02_CPUMinute As Integer
        Public int03_MemoryMinute As Integer
        Public int04_Network_SendMinute As Integer
        Public int05_Network_ReceivedMinute As Integer
        Public int06_Disk_IOMinute As Integer
        Public int10_DiskCMinute As Integer
        Public int02_CPUMinuteCalc As Integer
        Public int03_MemoryMinuteCalc As Integer
        Public int04_Network_SendMinuteCalc As Integer
        Public int05_Network_ReceivedMinuteCalc As Integer
        Public int06_Disk_IOMinuteCalc As Integer
        Public int10_DiskCMinuteCalc As Integer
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
        Public str62_SubjectString As String
        Public str70_SMTP_SERVER As String
        Public str71_SMTP_USER As String
        Public str72_SMTP_PASSWORD As String
        Public bol73_SMTP_SSL As Boolean
        Public int74_SMTP_PORT As Integer
        Public str80_MAIL_TO As String
        Public str81_MAIL_FROM As String
        ''' <summary>
        ''' PutFileLogBase and PutFileLogDisk compare this with today's number and prune whenever
        ''' today is equal or later. They save the marker through pGetSaveDeleteYMD but never change
        ''' this field, so pruning repeats on every call until the caller reloads it.
        ''' </summary>
        Public lngDeleteFileYMD As Long
        ''' <summary>
        ''' PutFileLogBase, PutFileLogDisk and PutFileLogService each set one of these three fields
        ''' to the full path of the file they just appended. When a field is still Nothing,
        ''' CopyLogFileToShareFolder writes "REM No File" for that log instead of a COPY line.
        ''' </summary>
        Public strFileLogBase As String
        Public strFileLogDisk As String
        Public strFileLogService As String
    End Structure

    'DataRecPC Base
    Public Structure pinfDataRecPC
        ''' <summary>
        ''' One sample for one computer at one search time. The ...Num counters and ...flg flags
        ''' exist in pairs, but only the flags and the measured values are written to the base log.
        ''' </summary>
        Public strComputerName As String '0  KEY
        Public datSearch As DateTime '0  KEY
        Public sgnMemoryMax As Single '1 
        Public sgnMemoryFree As Single '1 
        Public sgnMemoryPar As Single '1 
        Public sgnPagingFileMax As Single '1 
        Public sgnPagingFileFree As Single '1 
        Public sgnPagingFilePar As Single '1 
        Public sgnCPUPar As Single '1 
        Public sgnDiskIOPar As Single '1 
        Public sgnNWSendPar As Single '1 
        Public sgnNWReceivedPar As Single '1 
        Public sgnNWSendMB As Single '1 
        Public sgnNWReveivedMB As Single '1 
        Public int02ThresholdOverCPUNum As Integer '1   '基本
        Public int03ThresholdOverMemoryNum As Integer '1   '基本
        Public int04ThresholdOverNWSendNum As Integer '1   '基本
        Public int05ThresholdOverNWReceivedNum As Integer '1   '基本
        Public int06ThresholdOverDiskIONum As Integer '1   '基本
        Public int10ThresholdOverDriveC_ParNum As Integer '1   '基本
        Public int11ThresholdOverDriveOther_ParNum As Integer '1   '基本
        Public int12ThresholdOverDriveC_GBNum As Integer '1   '基本
        Public int13ThresholdOverDriveOther_GBNum As Integer '1   '基本
        Public int02ThresholdOverCPUflg As Integer '1  KEY
        Public int03ThresholdOverMemoryflg As Integer '1  KEY
        Public int04ThresholdOverNWSendflg As Integer '1  KEY
        Public int05ThresholdOverNWReceivedflg As Integer '1  KEY
        Public int06ThresholdOverDiskIOflg As Integer '1  KEY
        Public int10ThresholdOverDriveC_Parflg As Integer '1  KEY
        Public int11ThresholdOverDriveOther_Parflg As Integer '1  KEY
        Public int12ThresholdOverDriveC_GBflg As Integer '1  KEY
        Public int13ThresholdOverDriveOther_GBflg As Integer '1  KEY
        Public intServiceStopflg As Integer '1  KEY
        Public strCPU As String
        Public strMemory As String
        Public strNWSend As String
        Public strNWReceived As String
        Public strDiskIO As String
        Public strSerive As String
        'Disk RS
        Public infDisk As minfDataRecDisk()
        ''' <summary>
        ''' PutFileLogService returns at once when this is Nothing, so a sample with no service rows
        ''' produces no service log and leaves strFileLogService unchanged.
        ''' </summary>
        Public infService As minfRecService()
    End Structure

    ''' <summary>
    ''' One row per drive per sample, carrying its own key fields; each row becomes one line in the
    ''' disk log.
    ''' </summary>
    Public Structure minfDataRecDisk
        Public strComputerName As String '0  KEY
        Public datSearch As DateTime '0  KEY
        Public strDriveNm As String '0  KEY
        Public sgnDriveMaxGB As Single '1 
        Public sgnDriveFreeGB As Single '1 
        Public sgnDrivePar As Single '1 
        Public intThresholdOverDriveGBNum As Integer '1    'Disk
        Public intThresholdOverDriveParNum As Integer '1   'Disk
        Public intThresholdOverDriveGBflg As Integer '1    'Disk
        Public intThresholdOverDriveParflg As Integer '1   'Disk
    End Structure

    ''' <summary>
    ''' One row per service per sample; intStatflg and intInstallflg are written unchanged as
    ''' integers in the service log.
    ''' </summary>
    Public Structure minfRecService
        Public strComputerName As String '0  KEY
        Public datSearch As DateTime '0  KEY
        Public strServiceName As String '0  KEY
        Public intStatflg As Integer '1  
        Public intInstallflg As Integer '1
    End Structure

    'データテーブル列構造体
    Private Structure minfTableColumns
        ''' <summary>
        ''' Describes one table column for ADOX: key, not-null, name, ADOX data type and size.
        ''' </summary>
        Public bolFind As Boolean
        Public bolPKey As Boolean
        Public bolNotNull As Boolean
        Public strColumName As String
        Public enumType As ADOX.DataTypeEnum
        Public intSize As Integer
    End Structure

    ''' <summary>
    ''' Pairs a timestamp with a Boolean for each monitored category, numbered like the setting
    ''' fields: 02 CPU, 03 memory, 04/05 network, 06 disk I/O, 10 disk, 99 service.
    ''' </summary>
    Private Structure minfDate
        Public d02_CPUDate As DateTime '02    '基本
        Public d03_MemoryDate As DateTime '03    '基本
        Public d04_Network_SendDate As DateTime '04    '基本
        Public d05_Network_ReceivedDate As DateTime '05    '基本
        Public d06_Disk_IODate As DateTime '06    '基本
        Public d10_DiskDate As DateTime '10    'Disk
        Public d99_ServiceDate As DateTime '99    'Service

        Public d02_CPUflg As Boolean '02    '基本
        Public d03_Memoryflg As Boolean '03    '基本
        Public d04_Network_Sendflg As Boolean '04    '基本
        Public d05_Network_Receivedflg As Boolean '05    '基本
        Public d06_Disk_IOflg As Boolean '06    '基本
        Public d10_Diskflg As Boolean '10    'Disk
        Public d99_Serviceflg As Boolean '99 
    End Structure

    ''' <summary>
    ''' Per-computer monitoring state: start time, a count labelled as the averaging count, current
    ''' and previous minfDate snapshots, one average per category and the time the data was set.
    ''' </summary>
    Private Structure minfKanshiSatus
        Public strComputerName As String
        Public datStartKanshi As DateTime
        Public dblCount As Double       'Average Count
        Public infSendDate As minfDate
        Public infSendDateBefore As minfDate
        Public i02_CPUAvg As Double '02    '基本
        Public i03_MemoryAvg As Double '03    '基本
        Public i04_Network_SendAvg As Double '04    '基本
        Public i05_Network_ReceivedAvg As Double '05    '基本
        Public i06_Disk_IOAvg As Double '06    '基本
        Public i10_DiskAvg As Double '10    'Disk
        Public i99_ServiceAvg As Double '99 
        Public datlatest As DateTime    'データセット日時
    End Structure
#End Region

    ''' <summary>
    ''' Returns ok both when it skips and when compaction succeeds; it returns failed only when
    ''' compaction throws.
    ''' </summary>
    Private Function MDBCompress() As eRetCode
        MDBCompress = eRetCode.failed
        Dim lngMarkerYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))
        Dim strPath As String
        Dim strPathFileMDB As String

        strPath = pGetPathSetting()
        strPathFileMDB = pAdd_PathFileNet(strPath, mFILE_MDB)

        'Check File
        Dim infFile As pinfFile
        ' The size is read before the day-marker check, so the file is stat'ed even on calls that
        ' return early.
        infFile = pGetFileInfo(strPathFileMDB, False, True)

        '実行日時取得
        pGetSaveDeleteYMD(mFILE_GET, lngMarkerYMD, mFILE_YMD_COMPRESS_MDB)
        ' Both numbers come from the same clock and format, so they normally differ only when the
        ' lookup above has changed lngMarkerYMD. A match skips all work and still reports ok.
        If lngMarkerYMD = lngNowYMD Then
            Return eRetCode.ok
        End If

        ' The threshold is 1.5 × 1024³ = 1,610,612,736 bytes. A 1,600,000,000-byte file is
        ' skipped, while a 2,147,483,648-byte file is compacted and logged as 2048 MB.
        If infFile.Size < (1.5 * 1024 * 1024 * 1024) Then
            '1.5G未満なら実行しない
            pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_COMPRESS_MDB)
            Return eRetCode.ok
        End If
        PutLog("MDBファイルの圧縮 : " & (infFile.Size / 1024 / 1024).ToString(mFORMAT_NUM4) & " MB", False, True, False)

        Try
            ' If this throws, the marker is not saved and the result stays failed, so a later call
            ' on the same day tries again.
            pCompactDatabase40(strPathFileMDB)

            '実行をした日時保存
            pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_COMPRESS_MDB)
            MDBCompress = eRetCode.ok
        Catch ex As Exception
            PutLog("MDBCompress.でエラーがありました.", False, True, True)
            PutLog("MDBCompress.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try
    End Function

    'DBの古い情報を削除する()
    Private Function MDBDeleteData(infSetting As pinfSetting) As eRetCode
        ' Deletes rows older than the retention period from three tables, at most once per day.
        ' The result is ok only after all three deletes finish, or when today's marker shows the
        ' work was already done.
        MDBDeleteData = eRetCode.failed
        Dim intLogDeleteMonth As Integer = infSetting.int51_LogDeleteMonth
        Dim lngMarkerYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))
        Dim lngNowYMD As Long = pIn2Number(pIn2String(Now, False, "yyyyMMDD", False))

        Dim strSQL As String = ""
        Dim mySqlCmd As New OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim strWK As String = ""

        ' The retention months are clamped below, so the cutoff always lies between 6 and 36
        ' months back.
        Dim strDeleteDate As String = ""
        '最低6ヶ月
        If intLogDeleteMonth < 6 Then intLogDeleteMonth = 6
        '最大3年
        If intLogDeleteMonth > 36 Then intLogDeleteMonth = 36

        '実行日時取得
        pGetSaveDeleteYMD(mFILE_GET, lngMarkerYMD, mFILE_YMD_DEL_MDB_DATA)
        If lngMarkerYMD = lngNowYMD Then
            Return eRetCode.ok
        End If

        ' The cutoff is day 1 of the month N months ago. With 6 months, a run on the 20th of a
        ' month keeps everything from the 1st of the month six back. Because strDeleteDate is a
        ' String, the Date from CDate is turned into text here and parsed again at the parameter,
        ' and both conversions use the current culture.
        strDeleteDate = CDate(DateAdd(DateInterval.Month, (0 - intLogDeleteMonth), Now).ToString("yyyy/MM") & "/01")
        PutLog("MDBデータ削除 : " & strDeleteDate & " より以前", False, True, False)

        ' mMDBConn is used as it is; this method does not open or close it.
        Try
            'Execute Command
            mySqlCmd.Connection = mMDBConn
            'SQL

            For i = 0 To 10
                ' Order is service, then disk, then base. At i = 3 the Case Else ends the loop, so
                ' only these three tables are touched.
                Select Case i
                    Case 0
                        strWK = "監視データサービス"
                    Case 1
                        strWK = "監視データディスク"
                    Case 2
                        strWK = "監視データ基本"
                    Case Else
                        strWK = ""
                        Exit For
                End Select
                '処理しない
                If strWK.Length = 0 Then Continue For

                ' Table names are bracketed because they are Japanese identifiers. The ? is
                ' positional: OleDb binds parameters by order, and "@search_date" is only a label.
                strSQL = "DELETE * FROM [" & strWK & "] "
                strSQL = strSQL & " WHERE search_date < ? "

                mySqlCmd.CommandText = strSQL
                ' The command object is reused on each pass, so without Clear the second DELETE
                ' would carry two parameters.
                mySqlCmd.Parameters.Clear()
                mySqlCmd.Parameters.Add("@search_date", OleDb.OleDbType.Date).Value = CDate(strDeleteDate)
                ' Deletes are not wrapped in a transaction. If one table fails, the tables before
                ' it are already trimmed and the marker is not saved, so the next run repeats all
                ' three deletes.
                mySqlCmd.ExecuteNonQuery()
            Next

            '実行をした日時保存
            pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_MDB_DATA)
            MDBDeleteData = eRetCode.ok
        Catch ex As Exception
            PutLog("MDBDeleteData.でエラーがありました.", False, True, True)
            PutLog("MDBDeleteData.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try
    End Function

    ''' <summary>
    ''' Appends one line for the sample to today's base log in a yyyyMM subfolder of the log path,
    ''' adds a header when the file is new, records the path in rinfSetting, then may prune old
    ''' monthly folders.
    ''' </summary>
    Private Sub PutFileLogBase(infPC As pinfDataRecPC, ByRef rinfSetting As pinfSetting)
        Dim strPath As String = pGetPathLog()
        Dim strFolder As String = ""
        Dim strName As String = Now.ToString(mFORMAT_YMD_NUM) & "_logBase_" & mComputerName & ".csv"
        Dim bolHeader As Boolean = False
        Dim sw As System.IO.StreamWriter = Nothing

        Dim strWK As String = ""
        Dim bolDeleteLog As Boolean = False

        Dim lngNowYmd As Long = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))

        strFolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        strName = pAdd_PathFileNet(strFolder, strName)

        'ファイルがなかったら
        pCreateFolder(strFolder)
        ' pRetVal is shared module state; a failed check is read as "file missing", which triggers
        ' the header line.
        pRetVal = pChk_File(strName)
        If pRetVal = eRetCode.failed Then
            bolHeader = True
        Else
            bolHeader = False
        End If
        rinfSetting.strFileLogBase = strName

        Try
            ' Opened in append mode with Shift-JIS, so repeated calls on the same day add lines to
            ' one file.
            sw = New System.IO.StreamWriter(strName, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            'ログファイル再設定
            If bolHeader Then
                ' Columns are tab-separated despite the .csv name, and the header starts with # to
                ' mark it. The order must match the data line below column for column.
                strWK = "#Search_Date"                      '00    KEY
                strWK = strWK & vbTab & "Computer_name"     '00    KEY
                strWK = strWK & vbTab & "Memory_max"       '01 
                strWK = strWK & vbTab & "Memory_free"      '01 
                strWK = strWK & vbTab & "Memory_par"       '01 
                strWK = strWK & vbTab & "Pageing_size_max" '01 
                strWK = strWK & vbTab & "Pageing_size_free" '01 
                strWK = strWK & vbTab & "Pageing_size_par" '01 
                strWK = strWK & vbTab & "CPU_par"          '01 
                strWK = strWK & vbTab & "DISK_par"         '01 
                strWK = strWK & vbTab & "Network_send_par" '01 
                strWK = strWK & vbTab & "Network_received_par"  '01 
                strWK = strWK & vbTab & "Network_send_mb"   '01 
                strWK = strWK & vbTab & "Network_received_mb"    '01 
                strWK = strWK & vbTab & "OverCPUflg"   'KEY  '02    '基本
                strWK = strWK & vbTab & "OverMemoryflg"   'KEY  '03    '基本
                strWK = strWK & vbTab & "OverNWSendflg"   'KEY  '04    '基本
                strWK = strWK & vbTab & "OverNWReceivedflg"   'KEY  '05    '基本
                strWK = strWK & vbTab & "OverDiskIOflg"   'KEY  '06    '基本
                strWK = strWK & vbTab & "OverDriveC_GBflg"   'KEY  '10    'Disk
                strWK = strWK & vbTab & "OverDriveC_Parflg"   'KEY  '10    'Disk
                strWK = strWK & vbTab & "OverDriveOther_GBflg"   'KEY  '11    'Disk
                strWK = strWK & vbTab & "OverDriveOther_Parflg"  'KEY  '11    'Disk

                sw.WriteLine(strWK)
            End If

            'データ出力
            strWK = pIn2String(infPC.datSearch, False, mFORMAT_YMDHMS, False)
            strWK = strWK & vbTab & infPC.strComputerName
            strWK = strWK & vbTab & infPC.sgnMemoryMax.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.sgnMemoryFree.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.sgnMemoryPar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnPagingFileMax.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.sgnPagingFileFree.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.sgnPagingFilePar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnCPUPar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnDiskIOPar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnNWSendPar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnNWReceivedPar.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnNWSendMB.ToString(mFORMAT_NUM4)
            strWK = strWK & vbTab & infPC.sgnNWReveivedMB.ToString(mFORMAT_NUM4)
            ' Flags are written as whole numbers, while percentages and MB values use four-decimal
            ' formatting.
            strWK = strWK & vbTab & infPC.int02ThresholdOverCPUflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int03ThresholdOverMemoryflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int04ThresholdOverNWSendflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int05ThresholdOverNWReceivedflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int06ThresholdOverDiskIOflg.ToString(mFORMAT_NUM0)
            ' Drive C GB comes before drive C percent, and other GB before other percent, matching
            ' the header order rather than the field numbering.
            strWK = strWK & vbTab & infPC.int12ThresholdOverDriveC_GBflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int10ThresholdOverDriveC_Parflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int13ThresholdOverDriveOther_GBflg.ToString(mFORMAT_NUM0)
            strWK = strWK & vbTab & infPC.int11ThresholdOverDriveOther_Parflg.ToString(mFORMAT_NUM0)

            sw.WriteLine(strWK)
            ' Close releases the file on success; the Dispose in Finally covers the path where an
            ' exception skips Close.
            sw.Close()

        Catch ex As Exception
            PutLog("PutFileLogBase.でエラーがありました.", False, True, True)
            PutLog("PutFileLogBase.MESSAGE : " & ex.Message.ToString, False, True, True)
        Finally
            If sw Is Nothing Then
            Else
                sw.Dispose()
            End If
        End Try

        '保存期間をコントロールする
        If rinfSetting.lngDeleteFileYMD = lngNowYmd Then
            '同一なら経過処理
            bolDeleteLog = True
        ElseIf lngNowYmd > rinfSetting.lngDeleteFileYMD Then
            ' Together, these branches prune whenever today is on or after lngDeleteFileYMD; a
            ' marker in the future skips pruning.
            bolDeleteLog = True
        End If
        If bolDeleteLog = False Then Exit Sub

        ' Passing the log root rather than the month folder lets DelFileLogFolder see every yyyyMM
        ' folder.
        DelFileLogFolder(strPath, rinfSetting)
        pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_FILE_LOG)
    End Sub

    ''' <summary>
    ''' Same pattern as PutFileLogBase, but writes one line per drive row. If both methods run in
    ''' the same pass, pruning can run twice.
    ''' </summary>
    Private Sub PutFileLogDisk(infPC As pinfDataRecPC, ByRef rinfSetting As pinfSetting)
        Dim strPath As String = pGetPathLog()
        Dim strFolder As String = ""
        Dim strName As String = Now.ToString(mFORMAT_YMD_NUM) & "_logDisk_" & mComputerName & ".csv"
        Dim bolHeader As Boolean = False
        Dim sw As System.IO.StreamWriter = Nothing

        Dim strWK As String = ""
        Dim intNo As Integer = 0
        Dim bolDeleteLog As Boolean = False

        Dim lngNowYmd As Long = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))

        strFolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        strName = pAdd_PathFileNet(strFolder, strName)

        'ファイルがなかったら
        pCreateFolder(strFolder)
        pRetVal = pChk_File(strName)
        If pRetVal = eRetCode.failed Then
            bolHeader = True
        Else
            bolHeader = False
        End If
        rinfSetting.strFileLogDisk = strName


        Try
            sw = New System.IO.StreamWriter(strName, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            'ログファイル再設定
            If bolHeader Then
                strWK = "#Search_Date"                      '00    KEY
                strWK = strWK & vbTab & "Computer_name"     '00    KEY
                strWK = strWK & vbTab & "drive_name"     '00    KEY
                strWK = strWK & vbTab & "disk_max"      '01 
                strWK = strWK & vbTab & "disk_free"      '01 
                strWK = strWK & vbTab & "disk_par"       '01 
                strWK = strWK & vbTab & "OverDriveGBflg"   'KEY  '10    'Disk
                strWK = strWK & vbTab & "OverDriveParflg"   'KEY  '10    'Disk

                sw.WriteLine(strWK)
            End If

            'データ出力
            For intNo = 0 To infPC.infDisk.Length - 1
                ' Each drive line takes its time and computer name from the drive row itself, not
                ' from the parent sample.
                With infPC.infDisk(intNo)
                    strWK = pIn2String(.datSearch, False, mFORMAT_YMDHMS, False)
                    strWK = strWK & vbTab & .strComputerName
                    strWK = strWK & vbTab & .strDriveNm
                    ' Drive sizes and the percentage use four-decimal formatting; the two flags
                    ' are integers.
                    strWK = strWK & vbTab & .sgnDriveMaxGB.ToString(mFORMAT_NUM4)
                    strWK = strWK & vbTab & .sgnDriveFreeGB.ToString(mFORMAT_NUM4)
                    strWK = strWK & vbTab & .sgnDrivePar.ToString(mFORMAT_NUM4)
                    strWK = strWK & vbTab & .intThresholdOverDriveGBflg.ToString(mFORMAT_NUM0)
                    strWK = strWK & vbTab & .intThresholdOverDriveParflg.ToString(mFORMAT_NUM0)

                    sw.WriteLine(strWK)
                End With
            Next

            sw.Close()

        Catch ex As Exception
            PutLog("PutFileLogDisk.でエラーがありました.", False, True, True)
            PutLog("PutFileLogDisk.MESSAGE : " & ex.Message.ToString, False, True, True)
        Finally
            If sw Is Nothing Then
            Else
                sw.Dispose()
            End If
        End Try
        '保存期間をコントロールする
        If rinfSetting.lngDeleteFileYMD = lngNowYmd Then
            '同一なら経過処理
            bolDeleteLog = True
        ElseIf lngNowYmd > rinfSetting.lngDeleteFileYMD Then
            bolDeleteLog = True
        End If
        If bolDeleteLog = False Then Exit Sub

        DelFileLogFolder(strPath, rinfSetting)
        pGetSaveDeleteYMD(mFILE_SAVE, 0, mFILE_YMD_DEL_FILE_LOG)
    End Sub

    Private Sub PutFileLogService(infPC As pinfDataRecPC, ByRef rinfSetting As pinfSetting)
        Dim strPath As String = pGetPathLog()
        Dim strFolder As String = ""
        Dim strName As String = Now.ToString(mFORMAT_YMD_NUM) & "_logService_" & mComputerName & ".csv"
        Dim bolHeader As Boolean = False
        Dim sw As System.IO.StreamWriter = Nothing

        Dim strWK As String = ""
        Dim intNo As Integer = 0

        'データがなかったらReturn
        If IsNothing(infPC.infService) Then Exit Sub

        ' Unlike the base and disk writers, this method never prunes folders and never touches the
        ' delete marker.
        strFolder = pAdd_PathFileNet(strPath, Now.ToString("yyyyMM"))
        strName = pAdd_PathFileNet(strFolder, strName)

        'ファイルがなかったら
        pCreateFolder(strFolder)
        pRetVal = pChk_File(strName)
        If pRetVal = eRetCode.failed Then
            bolHeader = True
        Else
            bolHeader = False
        End If
        rinfSetting.strFileLogService = strName

        Try
            sw = New System.IO.StreamWriter(strName, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            'ログファイル再設定
            If bolHeader Then
                strWK = "#Search_Date"                      '00    KEY
                strWK = strWK & vbTab & "Computer_name"     '00    KEY
                strWK = strWK & vbTab & "service_name"      '01 
                strWK = strWK & vbTab & "stat_flg"          '01 
                strWK = strWK & vbTab & "install_service_flg"       '01 

                sw.WriteLine(strWK)
            End If

            'データ出力
            For intNo = 0 To infPC.infService.Length - 1
                With infPC.infService(intNo)
                    strWK = pIn2String(.datSearch, False, mFORMAT_YMDHMS, False)
                    strWK = strWK & vbTab & .strComputerName
                    strWK = strWK & vbTab & .strServiceName
                    strWK = strWK & vbTab & .intStatflg.ToString(mFORMAT_NUM0)
                    strWK = strWK & vbTab & .intInstallflg.ToString(mFORMAT_NUM0)

                    sw.WriteLine(strWK)
                End With
            Next

            sw.Close()

        Catch ex As Exception
            PutLog("PutFileLogService.でエラーがありました.", False, True, True)
            PutLog("PutFileLogService.MESSAGE : " & ex.Message.ToString, False, True, True)
        Finally
            If sw Is Nothing Then
            Else
                sw.Dispose()
            End If
        End Try
    End Sub

    '古いログを削除する
    Private Sub DelFileLogFolder(strPath As String, infSetting As pinfSetting)
        ' Deletes monthly subfolders whose numeric name is earlier than the cutoff month; any
        ' error is logged and stops the remaining deletions.
        Dim intLogDeleteMonth As Integer = infSetting.int51_LogDeleteMonth
        Dim lngDeleteYM As Long = 0
        Dim lngFolderYM As Long
        Dim strFolder() As String = Nothing
        Dim strFolderOnly As String
        Dim intNo As Integer = 0

        ' A setting of 0 or less means 12 months here; a positive value is used unchanged.
        If intLogDeleteMonth <= 0 Then intLogDeleteMonth = 12
        ' The cutoff is the yyyyMM number N months back. With 12 months, the folder for the same
        ' month one year earlier is kept and every earlier folder is removed.
        lngDeleteYM = pIn2Number(Format(DateAdd(DateInterval.Month, (0 - intLogDeleteMonth), Now), "yyyyMM"))

        PutLog("ログファイル削除 : " & lngDeleteYM.ToString & " より以前", False, True, False)

        Try
            '対象フォルダを一覧
            strFolder = System.IO.Directory.GetDirectories(strPath)
            ' No subfolders means there is nothing to compare.
            If strFolder.Length = 0 Then Exit Sub

            '削除日を超えてたら削除
            For intNo = 0 To strFolder.Length - 1
                strFolderOnly = pGetFilePathName2LastPathNameNet(strFolder(intNo))
                ' A folder whose name pIn2Number turns into 0 is skipped, so non-numeric folders
                ' stay in place.
                lngFolderYM = pIn2Number(strFolderOnly)
                If lngFolderYM = 0 Then Continue For

                ' The comparison is strict, so the cutoff month's own folder survives.
                If lngFolderYM < lngDeleteYM Then
                    pFolderDelete(strFolder(intNo))
                End If
            Next

        Catch ex As Exception
            PutLog("DelFileLogFolder.でエラーがありました.", False, True, True)
            PutLog("DelFileLogFolder.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try
    End Sub

    '各種ログファイルを連動ドライブへ転送する
    Private Sub CopyLogFileToShareFolder(infSetting As pinfSetting)
        ' Writes a batch file with a fixed name in the temp folder, overwriting the previous one,
        ' that copies up to three log files into a yyyyMM folder under the share path, then runs
        ' it through pExecuteFile.
        Dim strTempFolder As String = pGetPath2Temp()
        Dim strName As String = pGetAppExeName() & "_Copy.bat"
        Dim strPath As String = pAdd_PathFileNet(strTempFolder, strName)
        Dim sw As System.IO.StreamWriter = Nothing

        Dim strShareFolderBase As String = infSetting.str22_ShareFolderSendLogFolder
        Dim strLogBase As String = infSetting.strFileLogBase
        Dim strLogBaseTo As String = ""
        Dim strLogDisk As String = infSetting.strFileLogDisk
        Dim strLogDiskTo As String = ""
        Dim strLogService As String = infSetting.strFileLogService
        Dim strLogServiceTo As String = ""
        ' The month folder on the share comes from infSetting.datSearch, while the local folders
        ' use Now, so near a month boundary the two names can differ.
        Dim strMonthFolder As String = infSetting.datSearch.ToString("yyyyMM")

        strShareFolderBase = pAdd_PathFileNet(strShareFolderBase, strMonthFolder)
        ' This folder creation sits outside the Try, so an error here is not logged by this
        ' method.
        pCreateFolder(strShareFolderBase)
        ' A Nothing path leaves the destination empty, and the batch then writes "REM No File" for
        ' that log.
        If IsNothing(strLogBase) Then
            strLogBaseTo = ""
        Else
            strName = pGetFilePathName2FileNameNet(strLogBase)
            strLogBaseTo = pAdd_PathFileNet(strShareFolderBase, strName)
        End If

        If IsNothing(strLogDisk) Then
            strLogDiskTo = ""
        Else
            strName = pGetFilePathName2FileNameNet(strLogDisk)
            strLogDiskTo = pAdd_PathFileNet(strShareFolderBase, strName)
        End If

        If IsNothing(strLogService) Then
            strLogServiceTo = ""
        Else
            strName = pGetFilePathName2FileNameNet(strLogService)
            strLogServiceTo = pAdd_PathFileNet(strShareFolderBase, strName)
        End If

        Try
            'ShiftJIS
            sw = New System.IO.StreamWriter(strPath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            sw.WriteLine("")
            sw.WriteLine("CLS")
            sw.WriteLine("ECHO OFF ")
            sw.WriteLine("")
            sw.WriteLine("REM ----+----+----+----+----+----+----+----+----+----+")
            sw.WriteLine("REM Appliaction : " & pGetAppExeName())
            sw.WriteLine("REM File Create : " & pIn2String(Now, False, mFORMAT_YMDHMS, False))
            sw.WriteLine("REM ----+----+----+----+----+----+----+----+----+----+")
            sw.WriteLine("")
            sw.WriteLine("REM Base")
            If strLogBaseTo.Length = 0 Then
                sw.WriteLine("REM No File")
            Else
                ' Both paths are quoted so that spaces survive. /Y overwrites an existing copy
                ' without a prompt, and repeated runs replace the share file with the grown local
                ' file.
                sw.WriteLine("COPY """ & strLogBase & """ """ & strLogBaseTo & """ /Y ")
            End If
            sw.WriteLine("")
            sw.WriteLine("REM Disk")
            If strLogDiskTo.Length = 0 Then
                sw.WriteLine("REM No File")
            Else
                sw.WriteLine("COPY """ & strLogDisk & """ """ & strLogDiskTo & """ /Y ")
            End If
            sw.WriteLine("")
            sw.WriteLine("REM Service")
            If strLogServiceTo.Length = 0 Then
                sw.WriteLine("REM No File")
            Else
                sw.WriteLine("COPY """ & strLogService & """ """ & strLogServiceTo & """ /Y ")
            End If
            sw.WriteLine("")
            ' The batch ends with an explicit exit 0 regardless of whether the COPY lines
            ' succeeded.
            sw.WriteLine("exit 0")
            ' The writer is closed before execution so that the batch file is complete on disk.
            sw.Close()

            pExecuteFile(strPath)

        Catch ex As Exception
            PutLog("CopyLogFileToShareFolder.でエラーがありました.", False, True, True)
            PutLog("CopyLogFileToShareFolder.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mail送信処理
    ''' </summary>
    Public Function pSendMailSurveillance(infMail As pinfMail, ByRef rMsg As String, Optional intTimeOut As Integer = 120000) As Integer
        ' Returns an eRetCode value as Integer. rMsg is set only on failure and is left unchanged
        ' on success.
        Dim retVal As eRetCode = eRetCode.ok
        Dim smc As New SmtpClient
        Dim strComputerName As String
        Dim strBody As String

        ' The mail footer uses the machine name from Environment, not mComputerName, which appears
        ' in the log file names.
        strComputerName = System.Environment.MachineName

        PutLog("SendMailSurveillance.メール送信中", False, True, False)

        ' A footer block with computer, send time, exe name and version is appended below the
        ' caller's body.
        strBody = infMail.Body
        strBody = strBody & vbNewLine
        strBody = strBody & vbNewLine & "--------------------------------------------------------"
        strBody = strBody & vbNewLine & "送信コンピュータ:" & strComputerName
        strBody = strBody & vbNewLine & "送信日時        :" & Format(Now, mFORMAT_YMDHMS)
        strBody = strBody & vbNewLine & "Application     :" & pGetAppExeName()
        strBody = strBody & vbNewLine & "Version         :" & pGetAppVersion(True)
        strBody = strBody & vbNewLine & "--------------------------------------------------------"
        strBody = strBody & vbNewLine

        Try
            '送信
            smc.Host = infMail.Smtp
            smc.Credentials = New NetworkCredential(infMail.SMTPUser, infMail.SMTPPass)
            ' SmtpClient.Timeout is in milliseconds; the default 120000 is two minutes.
            smc.Timeout = intTimeOut
            smc.EnableSsl = infMail.bolSMTPSSL
            ' A port of 0 leaves SmtpClient on its default port.
            If infMail.SMTPPort <> 0 Then
                smc.Port = infMail.SMTPPort
            End If

            ' The string overload sends a plain-text message built from from, to, subject and
            ' body.
            smc.Send(infMail.Mailfrom, infMail.Mailto, infMail.Subject, strBody)

        Catch ex As Exception
            rMsg = "メール送信に失敗しました." & vbNewLine & _
                    ex.Message & vbNewLine & "のエラーがありました."
            retVal = eRetCode.failed

            PutLog("SendMailSurveillance.でエラーがありました.", False, True, True)
            PutLog("SendMailSurveillance.MESSAGE : " & ex.Message.ToString, False, True, True)
        End Try
        ' Dispose runs on both paths because every exception is caught above.
        smc.Dispose()
        smc = Nothing
        Return retVal
    End Function

End Module
