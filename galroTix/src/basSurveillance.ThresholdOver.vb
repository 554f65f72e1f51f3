' Checks a computer's newest monitoring rows against an alert count and, when a category stays
' over its limit and enough time has passed since its last notice, mails an alert and records it.
' The base metrics table is read first, then each drive and each service seen in the same time
' window, with a running count of over-limit rows that restarts at every row under the limit. Each
' qualifying category is then gated by the minutes since its last send, held in the status record
' loaded by MDBGetKanshiInfo and written back by MDBUpdateKanshiInfo only after a successful mail.
' A row goes to 送信履歴 once the send is attempted, and the file logs and the optional share-folder
' copy run whether the Try block ends normally, jumps to ExitSub or fails.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Management

Partial Module basSurveillance


    ''' <summary>
    ''' Expects mMDBConn to be open before the call; if it is not, the first ExecuteReader throws
    ''' and the Catch only logs it. The setting object supplies the search time, the window length,
    ''' the alert count, the per-category minute gates and the mail settings; str62_SubjectString
    ''' may be rewritten to a default here.
    ''' </summary>
    Private Sub MDBChkThresholdOver(ByVal infSetting As pinfSetting)

        Dim strSQL As String = ""
        Dim cmd As New OleDb.OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        Dim strErrMsg As String = ""
        Dim i As Integer = 0

        ' infDataRec collects the running over-limit counts and the first description text per
        ' metric, while infDataRecInsert is the snapshot later passed to the three file-log
        ' writers.
        Dim infDataRec As New pinfDataRecPC
        Dim infDataRecInsert As New pinfDataRecPC
        Dim infKanshiSatus As New minfKanshiSatus
        ' Long because DateDiff in minutes from the default date can be very large; both values
        ' are reused by every category check below and are set fresh in each one.
        Dim intMinuteCalcLastTime As Long = 0
        Dim intMinuteCalcLastTimeBefore As Long = 0
        ' Minutes in one day; an elapsed time at or above this is shown in days, otherwise in
        ' hours.
        Dim intOneDayMinute As Integer = 1440

        Dim bolTargetData As Boolean = False
        Dim strTargetCalcTime As String = ""
        ' Start of the window: the search time minus int00_TimeInterValMinute minutes. For example
        ' a search at 12:00 with a 10-minute interval reads rows from 11:50 on.
        Dim dategetOldData As Date = DateAdd(DateInterval.Minute, infSetting.int00_TimeInterValMinute * -1, infSetting.datSearch)
        ' This one number is both the cap on rows read per query and the run length a category
        ' must reach, so N newest rows must all be over for an alert.
        Dim intThresholdOverNum As Integer = infSetting.int01_Send_Err_Count

        Dim intRecCount As Integer = 0
        ' Both start at -1 so the first ReDim Preserve makes index 0. They are never reset between
        ' drives or services, so the snapshot arrays collect entries for all of them.
        Dim intRecNo As Integer = -1
        Dim intRecNoService As Integer = -1
        ' Counts the categories that passed both the run-length test and the minute gate; zero at
        ' the end means no mail and no history row.
        Dim intThresholdOverNumOn As Integer = 0

        Dim strSubjectBase As String = ""
        Dim strBodyBase As String = ""
        Dim strDisk As String() = Nothing
        ' Staying at -1 when no drive row exists makes the later For 0 To -1 loop run zero times;
        ' the same holds for intRecNoServiceName.
        Dim intRecNoDisk As Integer = -1
        Dim strService As String() = Nothing
        Dim intRecNoServiceName As Integer = -1

        Dim intRecNoDiskGBCount As Integer = 0
        Dim intRecNoDiskParCount As Integer = 0

        Dim intRecNoDiskGBThresholdOver As Integer = 0
        Dim intRecNoDiskParThresholdOver As Integer = 0

        Dim intRecNoServiceCount As Integer = 0
        Dim intRecNoServiceThresholdOver As Integer = 0

        Dim strSubjectDiskGB As String = ""
        Dim strSubjectDiskPar As String = ""
        Dim strSubjectService As String = ""

        Dim strBodyDiskGB As String = ""
        Dim strBodyDiskPar As String = ""
        Dim strBodyService As String = ""

        Dim infMail As New pinfMail

        ' The search time as text, compared against each drive and service row's formatted date to
        ' pick the rows taken at exactly this search time.
        Dim strTargetDataDB As String = pIn2String(infSetting.datSearch, False, mFORMAT_YMDHMS, False)

        ' Counts start at zero and texts at "-"; a text of length 1 later means no over-limit row
        ' has filled it yet, and "-" is what reaches the history row when none does.
        infDataRec.int02ThresholdOverCPUNum = 0
        infDataRec.int03ThresholdOverMemoryNum = 0
        infDataRec.int04ThresholdOverNWSendNum = 0
        infDataRec.int05ThresholdOverNWReceivedNum = 0
        infDataRec.int06ThresholdOverDiskIONum = 0
        infDataRec.int12ThresholdOverDriveC_GBNum = 0
        infDataRec.int10ThresholdOverDriveC_ParNum = 0
        infDataRec.int13ThresholdOverDriveOther_GBNum = 0
        infDataRec.int11ThresholdOverDriveOther_ParNum = 0
        infDataRec.strCPU = "-"
        infDataRec.strMemory = "-"
        infDataRec.strNWSend = "-"
        infDataRec.strNWReceived = "-"
        infDataRec.strDiskIO = "-"
        infDataRec.strSerive = "-"

        ' Gives both arrays one slot so they are never Nothing; the first name read overwrites
        ' slot 0.
        ReDim strDisk(0)
        ReDim strService(0)

        'ステータスレコード取得
        pRetVal = MDBGetKanshiInfo(infKanshiSatus)

        ' The status record loaded just above supplies infSendDate (last send per category) and
        ' infSendDateBefore (the send before that), both read by the gate checks further down.
        Try

            ' One command object is reused for every query and the final insert, so its text and
            ' parameters are replaced before each use.
            cmd.Connection = mMDBConn

            strSQL = "Select "
            strSQL = strSQL & " * "
            strSQL = strSQL & " FROM 監視データ基本"
            strSQL = strSQL & " WHERE computer_name  = ? "
            ' The window start is embedded as an Access date literal, while the computer name goes
            ' in as the positional ? parameter.
            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            ' Sorting newest first is what makes the row cap keep the most recent rows.
            strSQL = strSQL & " ORDER BY search_date DESC"
            cmd.CommandText = strSQL
            cmd.Parameters.Clear()
            ' OleDb binds ? parameters by position, so the order of AddWithValue calls must match
            ' the order of ? marks; a null name is sent as an empty string.
            cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))

            dr = cmd.ExecuteReader
            ' With no rows all counts stay 0 and infDataRecInsert keeps the values it was created
            ' with.
            If dr.HasRows = False Then
                '対象レコードがない
            Else

                Do While dr.Read = True

                    intRecCount = intRecCount + 1
                    ' Stops after N rows: the next read would be the (N+1)th row, which is not
                    ' examined.
                    If intRecCount > intThresholdOverNum Then
                        Exit Do
                    End If

                    'CPUのしきい値超過件数
                    If pIn2Number(dr.Item("ThresholdOverCPUflg")) = mINT_UNDER Then
                        ' A row under the limit restarts the run. With N = 3 and rows newest first
                        ' over, over, under the count goes 1, 2, 0 and no alert follows; only when
                        ' all three rows read are over does it reach 3. With fewer than N rows in
                        ' the window the count can never reach N.
                        infDataRec.int02ThresholdOverCPUNum = 0
                    Else
                        infDataRec.int02ThresholdOverCPUNum = infDataRec.int02ThresholdOverCPUNum + 1
                        ' Filled only while still "-", so the text shows the values of the newest
                        ' over-limit row and is not cleared when a later row restarts the count.
                        If infDataRec.strCPU.Length = 1 Then
                            infDataRec.strCPU = "CPU(%) : " & pIn2String(dr.Item("cpu_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverCPUnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                        End If
                    End If
                    'MEMORYのしきい値超過件数
                    If pIn2Number(dr.Item("ThresholdOverMemoryflg")) = mINT_UNDER Then
                        infDataRec.int03ThresholdOverMemoryNum = 0
                    Else
                        infDataRec.int03ThresholdOverMemoryNum = infDataRec.int03ThresholdOverMemoryNum + 1
                        If infDataRec.strMemory.Length = 1 Then
                            infDataRec.strMemory = "MEMORY(%) : " & pIn2String(dr.Item("memory_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverMemorynum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            ' Memory text also carries the free and maximum memory of that row.
                            infDataRec.strMemory &= "  MEMORY FREE : " & pIn2String(dr.Item("memory_free"), False, mFORMAT_NUM0, False)
                            infDataRec.strMemory &= "  MEMORY MAX  : " & pIn2String(dr.Item("memory_max"), False, mFORMAT_NUM0, False)
                        End If
                    End If
                    'NW.Sendのしきい値超過件数
                    If pIn2Number(dr.Item("ThresholdOverNWSendflg")) = mINT_UNDER Then
                        infDataRec.int04ThresholdOverNWSendNum = 0
                    Else
                        infDataRec.int04ThresholdOverNWSendNum = infDataRec.int04ThresholdOverNWSendNum + 1
                        If infDataRec.strNWSend.Length = 1 Then
                            infDataRec.strNWSend = "NW Send(%) : " & pIn2String(dr.Item("network_send_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverNWSendnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            infDataRec.strNWSend &= "  NW Send(MB) : " & pIn2String(dr.Item("network_send_mb"), False, mFORMAT_NUM0, False)
                        End If

                    End If
                    'NW.Receivedのしきい値超過件数
                    If pIn2Number(dr.Item("ThresholdOverNWReceivedflg")) = mINT_UNDER Then
                        infDataRec.int05ThresholdOverNWReceivedNum = 0
                    Else
                        infDataRec.int05ThresholdOverNWReceivedNum = infDataRec.int05ThresholdOverNWReceivedNum + 1
                        If infDataRec.strNWReceived.Length = 1 Then
                            infDataRec.strNWReceived = "NW Received(%) : " & pIn2String(dr.Item("network_received_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverNWReceivednum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            infDataRec.strNWReceived &= "  NW Received(MB) : " & pIn2String(dr.Item("network_received_mb"), False, mFORMAT_NUM0, False)
                        End If

                    End If
                    'Disk I/Oのしきい値超過件数
                    If pIn2Number(dr.Item("ThresholdOverDiskIOflg")) = mINT_UNDER Then
                        infDataRec.int06ThresholdOverDiskIONum = 0
                    Else
                        infDataRec.int06ThresholdOverDiskIONum = infDataRec.int06ThresholdOverDiskIONum + 1
                        If infDataRec.strDiskIO.Length = 1 Then
                            infDataRec.strDiskIO = "Disk I/O(%) : " & pIn2String(dr.Item("disk_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverDiskIOnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                        End If

                    End If

                    ' Only the newest row feeds the snapshot's header values.
                    If intRecCount = 1 Then
                        '最新のレコードセットのみ
                        'ヘッダ部
                        infDataRecInsert = infDataRec
                        ' The snapshot is taken from infDataRec as it stands after the newest row,
                        ' and the name comes from pGetComputerName rather than from
                        ' infSetting.strComputerName.
                        infDataRecInsert.strComputerName = pGetComputerName()
                        ' The window start, not the row's own date, becomes the snapshot time;
                        ' every elapsed-minute calculation below measures against this value,
                        ' which is only set when the base query returned a row.
                        infDataRecInsert.datSearch = dategetOldData

                        infDataRecInsert.sgnMemoryMax = pIn2Number(dr.Item("memory_max"))
                        infDataRecInsert.sgnMemoryFree = pIn2Number(dr.Item("memory_free"))
                        infDataRecInsert.sgnMemoryPar = pIn2Number(dr.Item("memory_par"))
                        infDataRecInsert.sgnPagingFileMax = pIn2Number(dr.Item("pageing_size_max"))
                        infDataRecInsert.sgnPagingFileFree = pIn2Number(dr.Item("pageing_size_free"))
                        infDataRecInsert.sgnPagingFilePar = pIn2Number(dr.Item("pageing_size_par"))
                        infDataRecInsert.sgnCPUPar = pIn2Number(dr.Item("cpu_par"))
                        infDataRecInsert.sgnDiskIOPar = pIn2Number(dr.Item("disk_par"))
                        infDataRecInsert.sgnNWSendPar = pIn2Number(dr.Item("network_send_par"))
                        infDataRecInsert.sgnNWReceivedPar = pIn2Number(dr.Item("network_received_par"))
                        infDataRecInsert.sgnNWSendMB = pIn2Number(dr.Item("network_send_mb"))
                        infDataRecInsert.sgnNWReveivedMB = pIn2Number(dr.Item("network_received_mb"))
                        ' Flags are copied as read, separate from the run counts gathered in
                        ' infDataRec.
                        infDataRecInsert.int02ThresholdOverCPUflg = pIn2Number(dr.Item("ThresholdOverCPUflg"))
                        infDataRecInsert.int03ThresholdOverMemoryflg = pIn2Number(dr.Item("ThresholdOverMemoryflg"))
                        infDataRecInsert.int04ThresholdOverNWSendflg = pIn2Number(dr.Item("ThresholdOverNWSendflg"))
                        infDataRecInsert.int05ThresholdOverNWReceivedflg = pIn2Number(dr.Item("ThresholdOverNWReceivedflg"))
                        infDataRecInsert.int06ThresholdOverDiskIOflg = pIn2Number(dr.Item("ThresholdOverDiskIOflg"))
                        infDataRecInsert.int10ThresholdOverDriveC_Parflg = pIn2Number(dr.Item("ThresholdOverDriveC_Parflg"))
                        infDataRecInsert.int11ThresholdOverDriveOther_Parflg = pIn2Number(dr.Item("ThresholdOverDriveOther_Parflg"))
                        infDataRecInsert.int12ThresholdOverDriveC_GBflg = pIn2Number(dr.Item("ThresholdOverDriveC_GBflg"))
                        infDataRecInsert.int13ThresholdOverDriveOther_GBflg = pIn2Number(dr.Item("ThresholdOverDriveOther_GBflg"))

                        ' Stored on the status record but persisted only if MDBUpdateKanshiInfo
                        ' runs after a successful mail.
                        infKanshiSatus.datlatest = dategetOldData

                    End If

                Loop

            End If

            ' The reader has to be closed before the same command and connection run the next
            ' query.
            dr.Close()

            '=================================
            '監視データ　ディスク
            '=================================
            strSQL = "Select "
            strSQL = strSQL & " drive_name "
            strSQL = strSQL & " FROM 監視データディスク"
            strSQL = strSQL & " WHERE computer_name  = ? "
            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            ' GROUP BY yields each drive name once, so each drive gets its own query below.
            strSQL = strSQL & " GROUP BY drive_name"
            cmd.CommandText = strSQL
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))

            dr = cmd.ExecuteReader
            If dr.HasRows = False Then
                '対象レコードがない
            Else

                Do While dr.Read = True

                    intRecNoDisk = intRecNoDisk + 1
                    ' Grows the name list by one slot per drive, keeping the names already read.
                    ReDim Preserve strDisk(intRecNoDisk)

                    ' An empty name is passed as an empty format string to pIn2String and stored
                    ' as returned.
                    strDisk(intRecNoDisk) = pIn2String(dr.Item("drive_name"), False, "", False)


                Loop

            End If

            dr.Close()

            ' intRecCount, the over-limit counts and the subject texts restart for each drive, so
            ' the row limit, the counts and the newest-row text apply per drive.
            For i = 0 To intRecNoDisk

                intRecCount = 0
                intRecNoDiskGBCount = 0
                intRecNoDiskParCount = 0
                strSubjectDiskGB = ""
                strSubjectDiskPar = ""

                strSQL = "Select "
                strSQL = strSQL & " * "
                strSQL = strSQL & " FROM 監視データディスク"
                strSQL = strSQL & " WHERE computer_name  = ? "
                strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
                ' The drive name is the second ? and is bound second, keeping the positional
                ' order.
                strSQL = strSQL & " AND   drive_name     = ? "
                strSQL = strSQL & " order by search_date desc "
                cmd.CommandText = strSQL
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))
                cmd.Parameters.AddWithValue("@drive_name", If(strDisk(i), ""))

                dr = cmd.ExecuteReader
                If dr.HasRows = False Then
                    '対象レコードがない
                Else

                    Do While dr.Read = True

                        intRecCount = intRecCount + 1
                        If intRecCount > intThresholdOverNum Then
                            Exit Do
                        End If

                        ' Free-space flag in GB, using the same restart-on-under rule as the base
                        ' metrics.
                        If pIn2Number(dr.Item("ThresholdOverDriveGBflg")) = mINT_UNDER Then
                            intRecNoDiskGBCount = 0
                        Else
                            intRecNoDiskGBCount = intRecNoDiskGBCount + 1

                            ' The first over-limit row, which is the newest one, supplies the
                            ' drive's GB text.
                            If strSubjectDiskGB.Length = 0 Then
                                strSubjectDiskGB = "Drive( " & strDisk(i) & " ) GB : " & pIn2String(dr.Item("disk_free"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverDriveGBnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                            End If

                        End If

                        ' Percentage flag is counted independently of the GB flag, so one drive
                        ' can qualify on either, both or neither.
                        If pIn2Number(dr.Item("ThresholdOverDriveParflg")) = mINT_UNDER Then
                            intRecNoDiskParCount = 0
                        Else
                            intRecNoDiskParCount = intRecNoDiskParCount + 1

                            If strSubjectDiskPar.Length = 0 Then
                                strSubjectDiskPar = "Drive( " & strDisk(i) & " ) %  : " & pIn2String(dr.Item("disk_par"), False, mFORMAT_NUM2, False) & " - " & pIn2String(dr.Item("ThresholdOverDriveParnum"), False, mFORMAT_NUM2, False) & "(閾値)"
                                strSubjectDiskPar &= "  DISK FREE(GB) " & pIn2String(dr.Item("disk_free"), False, mFORMAT_NUM2, False)
                                strSubjectDiskPar &= "  DISK MAX (GB) " & pIn2String(dr.Item("disk_max"), False, mFORMAT_NUM2, False)
                            End If

                        End If

                        ' Only a row taken at exactly the search time is copied into the snapshot,
                        ' and only if it lies within the first N rows read.
                        If pIn2String(dr.Item("search_date"), False, mFORMAT_YMDHMS, False) = strTargetDataDB Then


                            intRecNo = intRecNo + 1

                            ' The disk array grows across all drives because intRecNo keeps
                            ' counting from the previous drive.
                            ReDim Preserve infDataRecInsert.infDisk(intRecNo)

                            With infDataRecInsert.infDisk(intRecNo)
                                .strComputerName = pGetComputerName()
                                ' Like the header, each disk entry is stamped with the window
                                ' start rather than the row date.
                                .datSearch = dategetOldData
                                .strDriveNm = strDisk(i)

                                .sgnDriveMaxGB = pIn2Number(dr.Item("disk_max"))
                                .sgnDriveFreeGB = pIn2Number(dr.Item("disk_free"))
                                .sgnDrivePar = pIn2Number(dr.Item("disk_par"))
                                .intThresholdOverDriveGBflg = pIn2Number(dr.Item("ThresholdOverDriveGBflg"))
                                .intThresholdOverDriveParflg = pIn2Number(dr.Item("ThresholdOverDriveParflg"))
                            End With

                        End If

                    Loop

                End If

                dr.Close()

                ' Decided per drive: each drive whose run reached N adds 1 to the drive tally and
                ' passes its text to pAddString with strBodyDiskGB, which later feeds the mail
                ' body and the DISKGB history column.
                If intRecNoDiskGBCount >= intThresholdOverNum Then
                    'しきい値以上
                    intRecNoDiskGBThresholdOver = intRecNoDiskGBThresholdOver + 1
                    pAddString(strSubjectDiskGB, strBodyDiskGB, False, True)
                End If

                ' Same per-drive test for the percentage flag, feeding strBodyDiskPar.
                If intRecNoDiskParCount >= intThresholdOverNum Then
                    'しきい値以上
                    intRecNoDiskParThresholdOver = intRecNoDiskParThresholdOver + 1
                    pAddString(strSubjectDiskPar, strBodyDiskPar, False, True)
                End If

            Next

            '=================================
            '監視データ　サービス
            '=================================
            strSQL = "Select "
            strSQL = strSQL & " service_name "
            strSQL = strSQL & " FROM 監視データサービス"
            strSQL = strSQL & " WHERE computer_name  = ? "
            strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
            ' Each service name appears once, giving one query per service below.
            strSQL = strSQL & " GROUP BY service_name"
            cmd.CommandText = strSQL
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))

            dr = cmd.ExecuteReader
            If dr.HasRows = False Then
                '対象レコードがない
            Else

                Do While dr.Read = True

                    intRecNoServiceName = intRecNoServiceName + 1
                    ReDim Preserve strService(intRecNoServiceName)

                    strService(intRecNoServiceName) = pIn2String(dr.Item("service_name"), False, "", False)

                Loop

            End If

            dr.Close()

            ' Per-service loop; the row count, stop count and text restart for each service.
            For i = 0 To intRecNoServiceName

                intRecCount = 0
                intRecNoServiceCount = 0
                strSubjectService = ""

                strSQL = "Select "
                strSQL = strSQL & " * "
                strSQL = strSQL & " FROM 監視データサービス"
                strSQL = strSQL & " WHERE computer_name  = ? "
                strSQL = strSQL & " AND   search_date   >= #" & Format(dategetOldData, mFORMAT_YMDHMS) & "# "
                strSQL = strSQL & " AND   service_name   = ? "
                strSQL = strSQL & " order by search_date desc"
                cmd.CommandText = strSQL
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))
                ' Service name is the second ? and is bound second.
                cmd.Parameters.AddWithValue("@service_name", If(strService(i), ""))

                dr = cmd.ExecuteReader
                If dr.HasRows = False Then
                    '対象レコードがない
                Else

                    Do While dr.Read = True

                        intRecCount = intRecCount + 1
                        If intRecCount > intThresholdOverNum Then
                            Exit Do
                        End If


                        ' Any status other than mINT_RUNNING counts as stopped.
                        If pIn2Number(dr.Item("stat_flg")) = mINT_RUNNING Then
                            intRecNoServiceCount = 0
                        Else
                            intRecNoServiceCount = intRecNoServiceCount + 1
                            If strSubjectService.Length = 0 Then
                                ' The first stopped row, which is the newest one, supplies the
                                ' service's line.
                                strSubjectService = "Service Name STOP : " & strService(i)
                            End If

                        End If

                        ' Same exact-time rule as the disks: only the row at the search time goes
                        ' into the snapshot's service array.
                        If pIn2String(dr.Item("search_date"), False, mFORMAT_YMDHMS, False) = strTargetDataDB Then

                            intRecNoService = intRecNoService + 1

                            ' Grows across all services, since intRecNoService is not reset per
                            ' service.
                            ReDim Preserve infDataRecInsert.infService(intRecNoService)

                            With infDataRecInsert.infService(intRecNoService)

                                .strComputerName = pGetComputerName()
                                .datSearch = dategetOldData
                                .strServiceName = strService(i)

                                .intStatflg = pIn2Number(dr.Item("stat_flg"))
                                .intInstallflg = pIn2Number(dr.Item("install_service_flg"))

                            End With

                        End If

                    Loop

                End If

                ' Checked before the reader closes, which is harmless since the count is already
                ' final once the loop ends.
                If intRecNoServiceCount >= intThresholdOverNum Then
                    'しきい値以上
                    intRecNoServiceThresholdOver = intRecNoServiceThresholdOver + 1
                    pAddString(strSubjectService, strBodyService, False, True)
                End If

                dr.Close()

            Next

            ' CPU qualifies on its run count, then a second gate decides whether to report.
            ' Example: last send 10:00, previous send 08:00, snapshot time 13:00 gives elapsed 180
            ' and prior gap 120; with int02_CPUMinuteCalc at 120, 180 >= 120 so CPU is reported
            ' and its average becomes (180 + 120) / 2 = 150.
            If infDataRec.int02ThresholdOverCPUNum >= intThresholdOverNum Then
                '取得時間範囲内　かつ　しきい値以上

                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                ' A send date still at mdatDefault means this category has never been sent, so it
                ' is reported at once without the minute gate.
                If infKanshiSatus.infSendDate.d02_CPUDate = mdatDefault Then

                    bolTargetData = True

                    ' Minutes from the default date to the snapshot time; both values get the same
                    ' number, so the stored average equals it.
                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d02_CPUDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    ' Minutes since the last CPU send, measured to the snapshot time.
                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d02_CPUDate, infDataRecInsert.datSearch)

                    ' Minutes between the previous and the last send. A zero gap falls back to
                    ' the current elapsed time, and the average below then equals that elapsed
                    ' time.
                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d02_CPUDate, infKanshiSatus.infSendDate.d02_CPUDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    ' Below the configured minutes nothing is reported and the CPU send flag and
                    ' average are left untouched.
                    If intMinuteCalcLastTime >= infSetting.int02_CPUMinuteCalc Then

                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d02_CPUDate.ToString(mFORMAT_YMDHMS)

                        ' The / operator returns a Double, so 2880 minutes shows as 2 days and 90
                        ' minutes as 1.5 hours, each passed through the mFORMAT_NUM2 format.
                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If
                    End If

                End If

                ' Adds the label to the subject list and the CPU text plus the last-send note to
                ' the body.
                If bolTargetData = True Then

                    pAddStringSeparator("CPU(%)", " / ", strSubjectBase)
                    pAddString(infDataRec.strCPU & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    ' Marks CPU as sent on the status record; it only reaches the database through
                    ' MDBUpdateKanshiInfo after a successful mail.
                    infKanshiSatus.infSendDate.d02_CPUflg = True
                    infKanshiSatus.i02_CPUAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If

            ' Memory follows the CPU steps exactly, using the memory send dates and
            ' int03_MemoryMinuteCalc as its gate.
            If infDataRec.int03ThresholdOverMemoryNum >= intThresholdOverNum Then
                '取得時間範囲内　かつ　しきい値以上

                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d03_MemoryDate = mdatDefault Then

                    bolTargetData = True

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d03_MemoryDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d03_MemoryDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d03_MemoryDate, infKanshiSatus.infSendDate.d03_MemoryDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int03_MemoryMinuteCalc Then

                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d03_MemoryDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If

                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("MEMORY(%)", " / ", strSubjectBase)
                    pAddString(infDataRec.strMemory & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d03_Memoryflg = True
                    infKanshiSatus.i03_MemoryAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If
            End If

            ' Network send follows the same steps with its own send dates and
            ' int04_Network_SendMinuteCalc.
            If infDataRec.int04ThresholdOverNWSendNum >= intThresholdOverNum Then
                '取得時間範囲内　かつ　しきい値以上
                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d04_Network_SendDate = mdatDefault Then
                    bolTargetData = True
                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d04_Network_SendDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d04_Network_SendDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d04_Network_SendDate, infKanshiSatus.infSendDate.d04_Network_SendDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int04_Network_SendMinuteCalc Then
                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d04_Network_SendDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If

                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("NW.Send(%)", " / ", strSubjectBase)
                    pAddString(infDataRec.strNWSend & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d04_Network_Sendflg = True
                    infKanshiSatus.i04_Network_SendAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If
            ' Network receive follows the same steps with its own send dates and
            ' int05_Network_ReceivedMinuteCalc.
            If infDataRec.int05ThresholdOverNWReceivedNum >= intThresholdOverNum Then
                '取得時間範囲内　かつ　しきい値以上
                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d05_Network_ReceivedDate = mdatDefault Then

                    bolTargetData = True

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d05_Network_ReceivedDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d05_Network_ReceivedDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d05_Network_ReceivedDate, infKanshiSatus.infSendDate.d05_Network_ReceivedDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int05_Network_ReceivedMinuteCalc Then
                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d05_Network_ReceivedDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If

                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("NW.Receive(%)", " / ", strSubjectBase)
                    pAddString(infDataRec.strNWReceived & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d05_Network_Receivedflg = True
                    infKanshiSatus.i05_Network_ReceivedAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If

            ' Disk I/O follows the same steps with its own send dates and int06_Disk_IOMinuteCalc.
            If infDataRec.int06ThresholdOverDiskIONum >= intThresholdOverNum Then
                '取得時間範囲内　かつ　しきい値以上
                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d06_Disk_IODate = mdatDefault Then
                    bolTargetData = True
                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d06_Disk_IODate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d06_Disk_IODate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d06_Disk_IODate, infKanshiSatus.infSendDate.d06_Disk_IODate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int06_Disk_IOMinuteCalc Then
                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d06_Disk_IODate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If

                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("Disk I/O(%)", " / ", strSubjectBase)
                    pAddString(infDataRec.strDiskIO & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d06_Disk_IOflg = True
                    infKanshiSatus.i06_Disk_IOAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If

            ' Disk GB qualifies when at least one drive reached the run length; its gate uses
            ' d10_DiskDate, which the percentage check below shares.
            If intRecNoDiskGBThresholdOver > 0 Then

                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d10_DiskDate = mdatDefault Then

                    bolTargetData = True

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d10_DiskDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d10_DiskDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d10_DiskDate, infKanshiSatus.infSendDate.d10_DiskDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int10_DiskCMinuteCalc Then

                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d10_DiskDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If
                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("Disk(GB)", " / ", strSubjectBase)
                    ' The body gets the collected per-drive texts rather than a single metric
                    ' line.
                    pAddString(strBodyDiskGB & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d10_Diskflg = True
                    infKanshiSatus.i10_DiskAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If
            ' Uses the same dates and setting as the GB check, so when both fire they write the
            ' same d10_Diskflg and the same i10_DiskAvg value.
            If intRecNoDiskParThresholdOver > 0 Then

                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d10_DiskDate = mdatDefault Then

                    bolTargetData = True

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d10_DiskDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d10_DiskDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d10_DiskDate, infKanshiSatus.infSendDate.d10_DiskDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int10_DiskCMinuteCalc Then

                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d10_DiskDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If
                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("Disk(%)", " / ", strSubjectBase)
                    pAddString(strBodyDiskPar & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d10_Diskflg = True
                    infKanshiSatus.i10_DiskAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If


            ' Services qualify when at least one service stayed not running for N rows; their own
            ' d99 send dates drive the gate.
            If intRecNoServiceThresholdOver > 0 Then

                bolTargetData = False
                strTargetCalcTime = ""

                intMinuteCalcLastTimeBefore = 0
                If infKanshiSatus.infSendDate.d99_ServiceDate = mdatDefault Then

                    bolTargetData = True

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d99_ServiceDate, infDataRecInsert.datSearch)
                    intMinuteCalcLastTime = intMinuteCalcLastTimeBefore
                Else

                    intMinuteCalcLastTime = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDate.d99_ServiceDate, infDataRecInsert.datSearch)

                    intMinuteCalcLastTimeBefore = DateDiff(DateInterval.Minute, infKanshiSatus.infSendDateBefore.d99_ServiceDate, infKanshiSatus.infSendDate.d99_ServiceDate)
                    If intMinuteCalcLastTimeBefore = 0 Then
                        intMinuteCalcLastTimeBefore = intMinuteCalcLastTime
                    End If

                    If intMinuteCalcLastTime >= infSetting.int10_DiskCMinuteCalc Then

                        bolTargetData = True

                        strTargetCalcTime = vbCrLf & "　　前回送信 : " & infKanshiSatus.infSendDate.d99_ServiceDate.ToString(mFORMAT_YMDHMS)

                        If intMinuteCalcLastTime >= intOneDayMinute Then
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / intOneDayMinute).ToString(mFORMAT_NUM2) & " 日 経過"
                        Else
                            strTargetCalcTime &= " - " & (intMinuteCalcLastTime / 60).ToString(mFORMAT_NUM2) & " 時間 経過"
                        End If
                    End If

                End If

                If bolTargetData = True Then

                    pAddStringSeparator("ServiceStop", " / ", strSubjectBase)
                    pAddString(strBodyService & strTargetCalcTime, strBodyBase, False, True)

                    intThresholdOverNumOn = intThresholdOverNumOn + 1
                    infKanshiSatus.infSendDate.d99_Serviceflg = True
                    infKanshiSatus.i99_ServiceAvg = (intMinuteCalcLastTime + intMinuteCalcLastTimeBefore) / 2

                End If

            End If
            ' Nothing passed both gates, so mail, status update and history insert are skipped;
            ' leaving the Try still runs Finally, and the file logs after ExitSub are still
            ' written.
            If intThresholdOverNumOn = 0 Then
                GoTo ExitSub
            End If

            'メール通知
            pGetSettingMail(infSetting.bol20_COMM_MAIL_SETTING, infSetting)

            ' The greeting is put in front of the body only after all sections have been added to
            ' it.
            strBodyBase = "管理者様" & vbCrLf & vbCrLf & strBodyBase

            infMail.Smtp = infSetting.str70_SMTP_SERVER
            infMail.SMTPUser = infSetting.str71_SMTP_USER
            infMail.SMTPPass = infSetting.str72_SMTP_PASSWORD
            infMail.SMTPPort = infSetting.int74_SMTP_PORT
            infMail.bolSMTPSSL = infSetting.bol73_SMTP_SSL
            infMail.Mailfrom = infSetting.str81_MAIL_FROM
            infMail.Mailto = infSetting.str80_MAIL_TO

            ' An empty subject prefix is replaced with a default and written back into infSetting.
            If infSetting.str62_SubjectString.Length = 0 Then
                infSetting.str62_SubjectString = "※通知※"
            End If
            ' Subject is the prefix, the current time as MM/dd HH:mm, the local computer name in
            ' brackets and the reported labels joined with " / ".
            infMail.Subject = infSetting.str62_SubjectString & " : (" & Now.ToString("MM/dd HH:mm") & ").[" & pGetComputerName() & "] " & strSubjectBase

            infMail.Body = strBodyBase

            pRetVal = pSendMailSurveillance(infMail, strErrMsg, 120000)

            ' A failed send skips the status update, so the stored send dates stay as they were
            ' and the next run measures elapsed time from the same last send.
            If pRetVal = eRetCode.failed Then
                GoTo INSERT_NO_MAIL
            End If

            'ステータスレコードUpdate
            pRetVal = MDBUpdateKanshiInfo(infKanshiSatus)


            '------------------------------
            '送信履歴InsertAccess
            '------------------------------
INSERT_NO_MAIL:

            ' Parameters are cleared so the eight ? marks below bind in the order of the
            ' AddWithValue calls that follow them.
            cmd.Parameters.Clear()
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
            strSQL = strSQL & "  ?"
            cmd.Parameters.AddWithValue("@computer_name", If(infSetting.strComputerName, ""))
            ' send_date holds the search time as a quoted literal, not the time the mail went out.
            strSQL = strSQL & " ,'" & Format(infSetting.datSearch, mFORMAT_YMDHMS) & "'"
            strSQL = strSQL & " ,?"
            cmd.Parameters.AddWithValue("@subject", If(strSubjectBase, ""))
            ' Here pRetVal is the send result when the mail failed, otherwise the result of
            ' MDBUpdateKanshiInfo, and that picks the stored status text.
            If pRetVal = eRetCode.failed Then
                strSQL = strSQL & " ,'" & mMSG_SEND_NG & "'"
            Else
                strSQL = strSQL & " ,'" & mMSG_SEND_OK & "'"
            End If
            strSQL = strSQL & " ,?"
            ' Line breaks become "." so each text fits one column value; a metric with no
            ' over-limit row stores "-".
            cmd.Parameters.AddWithValue("@cpu", infDataRec.strCPU.Replace(vbCrLf, "."))
            strSQL = strSQL & " ,?"
            cmd.Parameters.AddWithValue("@memory", infDataRec.strMemory.Replace(vbCrLf, "."))
            strSQL = strSQL & " ,?"
            cmd.Parameters.AddWithValue("@nwsend", infDataRec.strNWSend.Replace(vbCrLf, "."))
            strSQL = strSQL & " ,?"
            cmd.Parameters.AddWithValue("@nwreceived", infDataRec.strNWReceived.Replace(vbCrLf, "."))
            ' Cap on the two disk columns; the other text columns are stored at full length.
            Dim intLimitLen As Integer = 200
            strSQL = strSQL & " ,?"
            ' Length is measured after the replacement, each CRLF pair becoming one ".", so a
            ' 250-character result is cut to its first 200 characters.
            If strBodyDiskGB.Replace(vbCrLf, ".").Length > intLimitLen Then
                cmd.Parameters.AddWithValue("@diskgb", strBodyDiskGB.Replace(vbCrLf, ".").Substring(0, intLimitLen))
            Else
                cmd.Parameters.AddWithValue("@diskgb", strBodyDiskGB.Replace(vbCrLf, "."))
            End If
            strSQL = strSQL & " ,?"
            If strBodyDiskPar.Replace(vbCrLf, ".").Length > intLimitLen Then
                cmd.Parameters.AddWithValue("@diskpar", strBodyDiskPar.Replace(vbCrLf, ".").Substring(0, intLimitLen))
            Else
                cmd.Parameters.AddWithValue("@diskpar", strBodyDiskPar.Replace(vbCrLf, "."))
            End If

            strSQL = strSQL & " ) "
            cmd.CommandText = strSQL
            ' Eight parameters fill the eight ? marks; send_date and the status are inline
            ' literals.
            cmd.ExecuteNonQuery()


        Catch ex As Exception
            ' After logging, control continues past End Try to ExitSub, so the file logs still run
            ' after a failure.
            PutLog("MDBCheckThresholdOver.でエラーがありました.", False, True, True)
            PutLog("MDBCheckThresholdOver.MESSAGE : " & ex.Message.ToString, False, True, True)

        Finally
            ' Runs on every exit from the Try, including the GoTo ExitSub jump.
            cmd.Dispose()
        End Try

ExitSub:

        ' All three writers receive the same snapshot, holding whatever was gathered before any
        ' early exit or failure.
        PutFileLogBase(infDataRecInsert, infSetting)
        PutFileLogDisk(infDataRecInsert, infSetting)
        PutFileLogService(infDataRecInsert, infSetting)


        ' An empty share-folder setting skips the copy; any other value hands the setting to
        ' CopyLogFileToShareFolder.
        If infSetting.str22_ShareFolderSendLogFolder.Length = 0 Then
            GoTo ExitLogCopy
        End If
        '------------------------------------
        '送信ログをログ送信フォルダにコピーする
        '------------------------------------
        CopyLogFileToShareFolder(infSetting)

ExitLogCopy:

    End Sub

End Module
