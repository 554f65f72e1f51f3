' Takes one monitoring snapshot of the local machine and passes it to the MDBPut routines.
' AnalyzeAll drives the whole run: CPU and disk busy percentages, memory, one network adapter,
' fixed-drive space and the state of services named in a settings file are gathered, compared with
' thresholds from pinfSetting, and stored as PC, disk and service records. The CPU and disk
' PerformanceCounters are created on first use and kept in module fields behind flags, so later
' runs reuse them. The settings text files are Shift-JIS with a '#' header block. PutLog sends
' every message to the console and keeps a single error-log writer open in module state.
Imports System.IO

Partial Module basSurveillance

    'エラー発生可能性あり(ステータス確認の必要あり)
    Public Sub pGetSaveServiceList(bolGet As Boolean _
                                   , ByRef rServiceName() As String _
                                   )
        Dim strPath As String
        Dim strFile As String
        Dim strFileNet As String
        Dim strRead As String
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter

        Dim lngCount As Integer
        Dim intRet As Integer
        Dim i As Integer

        strPath = pGetPathSetting()
        strFile = "listService.txt"
        ' The list file sits in the folder returned by pGetPathSetting, under the fixed name
        ' listService.txt.
        strFileNet = pAdd_PathFileNet(strPath, strFile)

        strRead = ""
        ' Starts at -1 so that the first accepted line is stored at index 0.
        lngCount = -1
        i = 0
        intRet = 0

        If bolGet Then
            '取得
            ReDim rServiceName(0)
            ' Callers read a single empty element 0 as "no services". This slot survives when the
            ' file is missing, unreadable or holds only comment lines. The first accepted line
            ' overwrites it.
            rServiceName(0) = ""

            Try
                sr = New System.IO.StreamReader(strFileNet, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    ' At end of file ReadLine returns Nothing, which VB treats as equal to "".
                    ' Continue Do therefore jumps straight to the Until test, and that test ends
                    ' the loop. Blank lines are skipped the same way.
                    strRead = sr.ReadLine
                    If strRead = "" Then Continue Do

                    ' InStr gives a 1-based position, or 0 when the text is absent. A '#' anywhere
                    ' in the line, not only at its start, marks the line as a comment, so no
                    ' service name containing '#' can be listed.
                    intRet = InStr(strRead, "#")
                    If intRet > 0 Then Continue Do

                    lngCount = lngCount + 1
                    ' The array grows by one slot per accepted line. For example, three names end
                    ' up at indices 0 to 2.
                    ReDim Preserve rServiceName(lngCount)
                    rServiceName(lngCount) = strRead
                Loop _
                    Until strRead Is Nothing

                '閉じる
                sr.Close()

            Catch ex As Exception
                ' Errors are logged and not rethrown, so the caller only sees whatever
                ' rServiceName held when the error occurred.
                PutLog("GetSetting.Get.でエラーがありました.", False, True, True)
                PutLog("GetSetting.Get.MESSAGE : " & ex.Message.ToString, False, True, True)
            End Try
        Else
            '書き込み
            Try
                'StreamWriterオブジェクトの作成
                sw = New System.IO.StreamWriter(strFileNet, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                ' Every header line contains '#', and the line after it is blank, so the Get
                ' branch skips the whole header when the file is read back.
                sw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                sw.WriteLine("# App      : " & pGetAppExeName())
                sw.WriteLine("# Version  : " & pGetAppVersion(True))
                sw.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                sw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                sw.WriteLine("")

                ' Each element is written on its own line in order. An empty element becomes a
                ' blank line, which the Get branch ignores.
                For i = 0 To rServiceName.Length - 1
                    sw.WriteLine(rServiceName(i))
                Next
                'StreamWriterを閉じる
                sw.Close()
            Catch ex As Exception
                PutLog("GetSetting.Save.でエラーがありました.", False, True, True)
                PutLog("GetSetting.Save.MESSAGE : " & ex.Message.ToString, False, True, True)
            End Try
        End If

    End Sub

    'エラー発生可能性あり(ステータス確認の必要あり)
    Public Sub pGetSaveDeleteYMD(bolGet As Boolean _
                               , ByRef rYMD As Long _
                               , strFileNm As String
                               )
        Dim strProcessNm As String

        Dim strPath As String
        Dim strFileNet As String
        Dim strRead As String
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter

        Dim intRet As Integer

        '案件
        strProcessNm = "pGetSaveDeleteYMD_" & strFileNm

        'ファイルパス確認
        strPath = pGetPathSetting()
        strFileNet = pAdd_PathFileNet(strPath, strFileNm)

        strRead = ""
        intRet = 0

        If bolGet Then
            '取得
            rYMD = pIn2Number(pIn2String(Now, False, mFORMAT_YMD_NUM, False))
            Try
                sr = New System.IO.StreamReader(strFileNet, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    strRead = sr.ReadLine
                    If strRead = "" Then Continue Do

                    intRet = InStr(strRead, "#")
                    If intRet > 0 Then Continue Do
                    ' Every non-comment line overwrites rYMD, so the last data line in the file
                    ' wins.
                    rYMD = pIn2Number(strRead)

                Loop _
                    Until strRead Is Nothing

                '閉じる
                sr.Close()

            Catch ex As Exception
                PutLog(strProcessNm & ".Get.でエラーがありました.", False, True, True)
                PutLog(strProcessNm & ".Get.MESSAGE : " & ex.Message.ToString, False, True, True)
            End Try
        Else
            '書き込み
            Try
                'StreamWriterオブジェクトの作成
                sw = New System.IO.StreamWriter(strFileNet, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                sw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                sw.WriteLine("# App      : " & pGetAppExeName())
                sw.WriteLine("# Version  : " & pGetAppVersion(True))
                sw.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                sw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                sw.WriteLine("")
                ' The Save branch ignores the incoming rYMD and always records the current date in
                ' the same numeric format the Get branch parses.
                sw.WriteLine(pIn2String(Now, False, mFORMAT_YMD_NUM, False))
                'StreamWriterを閉じる
                sw.Close()
            Catch ex As Exception
                PutLog(strProcessNm & ".Save.でエラーがありました.", False, True, True)
                PutLog(strProcessNm & ".Save.MESSAGE : " & ex.Message.ToString, False, True, True)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Every message goes to the console, prefixed with a timestamp and, when bolHeaderSpace is
    ''' set, with mSPACE2. Only calls with bolErr True also write to the error file.
    ''' </summary>
    Private Sub PutLog(strMsg As String _
                       , bolMailSend As Boolean _
                       , bolHeaderSpace As Boolean _
                       , bolErr As Boolean
                       )

        Dim strLogLine As String
        Dim strLogFile As String
        Dim strDateTime As String
        Dim strHead As String

        strDateTime = Now.ToString(mFORMAT_YMDHMS)
        strHead = ""

        If bolHeaderSpace = True Then
            strHead = mSPACE2
        End If

        strLogLine = strDateTime & " : " & strHead & strMsg

        Console.WriteLine(strLogLine)

        If bolErr = False Then Exit Sub

        Try
            '新規にログファイル作成
            If mbolOpenLogFile = False Then
                Dim strLogPath As String = pGetPathLog()
                strLogFile = pAdd_PathFileNet(strLogPath, Now.ToString(mFORMAT_YMD_NUM) & "_logError_" & mComputerName & ".csv")

                ' The writer opens in append mode, so a second run on the same day adds a new
                ' header block to the existing file.
                mLogSw = New System.IO.StreamWriter(strLogFile, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

                mLogSw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                mLogSw.WriteLine("# App      : " & pGetAppExeName())
                mLogSw.WriteLine("# Version  : " & pGetAppVersion(True))
                mLogSw.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
                mLogSw.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
                mLogSw.WriteLine("")
                mLogSw.WriteLine(pIn2String(Now, False, mFORMAT_YMD_NUM, False))
                mbolOpenLogFile = True
            End If

            mLogSw.WriteLine(strLogLine)

        Catch ex As Exception
            ' If opening fails, mbolOpenLogFile stays False, so the next error call tries to open
            ' the file again.
            Console.WriteLine(strDateTime & " : " & "ログファイル出力に失敗しました.")
            Console.WriteLine(strDateTime & " : " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' infSetting is passed ByRef, so the computer name, search time and *MinuteCalc fields set
    ''' here are visible to the caller afterwards. The steps run in this order: threshold minutes,
    ''' PC record setup, CPU, memory, network, disk I/O, drives, PC threshold check, folding of
    ''' drive flags, services, then the three database writes.
    ''' </summary>
    Private Sub AnalyzeAll(ByRef infSetting As pinfSetting)
        ' One timestamp is captured for the whole run, so the PC, disk and service records all
        ' share the same datSearch.
        Dim datSearch As DateTime = Now
        Dim infDataRecPC As pinfDataRecPC
        infDataRecPC = New pinfDataRecPC
        Dim infDataRecDisk() As minfDataRecDisk = Nothing
        Dim infNetVolume As IList = New List(Of basNetwork.pinfNetworkVolume)
        Dim infNetVolumeDetail As New basNetwork.pinfNetworkVolume
        Dim infRecService() As minfRecService = Nothing
        Dim i As Integer = 0

        PutLog("AnalyzeAll", False, False, False)

        infSetting.strComputerName = mComputerName
        infSetting.datSearch = datSearch

        ' Hours and minutes are combined into minutes; for example, 1 hour 30 minutes gives 90.
        infSetting.int02_CPUMinuteCalc = infSetting.int02_CPUHour * 60 + infSetting.int02_CPUMinute
        infSetting.int03_MemoryMinuteCalc = infSetting.int03_MemoryHour * 60 + infSetting.int03_MemoryMinute
        infSetting.int04_Network_SendMinuteCalc = infSetting.int04_Network_SendHour * 60 + infSetting.int04_Network_SendMinute
        infSetting.int05_Network_ReceivedMinuteCalc = infSetting.int05_Network_ReceivedHour * 60 + infSetting.int05_Network_ReceivedMinute
        infSetting.int06_Disk_IOMinuteCalc = infSetting.int06_Disk_IOHour * 60 + infSetting.int06_Disk_IOMinute
        infSetting.int10_DiskCMinuteCalc = infSetting.int10_DiskCHour * 60 + infSetting.int10_DiskCMinute

        '変数初期設定--------------------------------------------------
        infDataRecPC.strComputerName = mComputerName
        infDataRecPC.datSearch = datSearch
        infDataRecPC.sgnMemoryMax = 0
        infDataRecPC.sgnMemoryFree = 0
        infDataRecPC.sgnMemoryPar = 0
        infDataRecPC.sgnPagingFileMax = 0
        infDataRecPC.sgnPagingFileFree = 0
        infDataRecPC.sgnCPUPar = 0
        infDataRecPC.sgnDiskIOPar = 0
        infDataRecPC.sgnNWSendPar = 0
        infDataRecPC.sgnNWReceivedPar = 0
        infDataRecPC.sgnNWSendMB = 0
        infDataRecPC.sgnNWReveivedMB = 0
        ' The limits are copied into the record, so each stored row carries the thresholds it was
        ' judged against.
        infDataRecPC.int02ThresholdOverCPUNum = infSetting.int02_CPUPar
        infDataRecPC.int03ThresholdOverMemoryNum = infSetting.int03_MemoryPar
        infDataRecPC.int04ThresholdOverNWSendNum = infSetting.int04_Network_SendPar
        infDataRecPC.int05ThresholdOverNWReceivedNum = infSetting.int05_Network_ReceivedPar
        infDataRecPC.int06ThresholdOverDiskIONum = infSetting.int06_Disk_IOPar
        infDataRecPC.int10ThresholdOverDriveC_ParNum = infSetting.int10_DiskCPar
        infDataRecPC.int11ThresholdOverDriveOther_ParNum = infSetting.int11_DiskOtherPar
        infDataRecPC.int12ThresholdOverDriveC_GBNum = infSetting.int12_DiskC_LIMIT_GB
        infDataRecPC.int13ThresholdOverDriveOther_GBNum = infSetting.int13_DiskOther_LIMIT_GB

        ' Every flag starts as mINT_UNDER. Later steps only ever raise a flag to mINT_OVER and
        ' never lower it.
        infDataRecPC.int02ThresholdOverCPUflg = mINT_UNDER
        infDataRecPC.int03ThresholdOverMemoryflg = mINT_UNDER
        infDataRecPC.int04ThresholdOverNWSendflg = mINT_UNDER
        infDataRecPC.int05ThresholdOverNWReceivedflg = mINT_UNDER
        infDataRecPC.int06ThresholdOverDiskIOflg = mINT_UNDER
        infDataRecPC.int12ThresholdOverDriveC_GBflg = mINT_UNDER
        infDataRecPC.int10ThresholdOverDriveC_Parflg = mINT_UNDER
        infDataRecPC.int13ThresholdOverDriveOther_GBflg = mINT_UNDER
        infDataRecPC.int11ThresholdOverDriveOther_Parflg = mINT_UNDER

        ReDim infDataRecDisk(0)

        'CPU該当情報取得-----------------------------------------------
        PutLog("CPU情報取得", False, True, False)
        ' The value stored is the busy percentage, that is, 100 minus the averaged idle time.
        infDataRecPC.sgnCPUPar = GetPerformance2CPUIdlePar()

        'Memory該当情報取得-------------------------------------------
        PutLog("メモリ情報取得", False, True, False)

        infDataRecPC.sgnMemoryMax = My.Computer.Info.TotalPhysicalMemory
        infDataRecPC.sgnMemoryFree = My.Computer.Info.AvailablePhysicalMemory
        ' Percent of physical memory in use. For example, 16 GB total with 4 GB free gives 100 -
        ' 25 = 75.
        infDataRecPC.sgnMemoryPar = _
                100 - _
                infDataRecPC.sgnMemoryFree / infDataRecPC.sgnMemoryMax * 100
        ' Bytes are divided by 1024^3 (1073741824) to give GiB. This constant still fits in an
        ' Integer.
        infDataRecPC.sgnPagingFileMax = My.Computer.Info.TotalVirtualMemory / (1024 * 1024 * 1024)
        infDataRecPC.sgnPagingFileFree = My.Computer.Info.AvailableVirtualMemory / (1024 * 1024 * 1024)

        '5.ネットワーク関連該当情報取得-----------------------------------------------
        PutLog("ネットワーク情報取得", False, True, False)

        ' The first result is discarded. Only the list from the call made after the roughly
        ' 1.1-second pause is used.
        infNetVolume = basNetwork.pGetNetDataVolume()
        basCommNet4.pSleepDoEvents(1100)
        infNetVolume = basNetwork.pGetNetDataVolume()
        For i = 0 To infNetVolume.Count - 1

            infNetVolumeDetail = CType(infNetVolume(i), basNetwork.pinfNetworkVolume)

            ' Adapters without a MAC address are skipped. If no adapter has one, the network
            ' values stay 0.
            If infNetVolumeDetail.strMAC.Length = 0 Then
                Continue For
            End If

            infDataRecPC.sgnNWSendMB = infNetVolumeDetail.dblSendMB
            infDataRecPC.sgnNWReveivedMB = infNetVolumeDetail.dblReceivedMB

            '/200Mbps＝ 200 / 1024	mGbps ＝ 0.1953125 Gbps  ＝ 0.1953125 / 1024 * 1000 * 1000 * 1000= 190,734 KBps (== 200 Mbps)
            If infSetting.int15_LanSpeedMaxMB = 0 Then
                infDataRecPC.sgnNWSendPar = infNetVolumeDetail.dblSendPercent
                infDataRecPC.sgnNWReceivedPar = infNetVolumeDetail.dblReceivedPercent
            Else
                ' A value at or above the configured maximum records 100.0, the full line.
                If infNetVolumeDetail.dblSendMB >= infSetting.int15_LanSpeedMaxMB Then
                    infDataRecPC.sgnNWSendPar = 100.0
                Else
                    ' For example, 50 MB sent against a configured 200 gives 50 / 200 * 100 =
                    ' 25.0.
                    infDataRecPC.sgnNWSendPar = infNetVolumeDetail.dblSendMB / infSetting.int15_LanSpeedMaxMB * 100.0
                End If

                If infNetVolumeDetail.dblReceivedMB >= infSetting.int15_LanSpeedMaxMB Then
                    infDataRecPC.sgnNWReceivedPar = 100.0
                Else
                    infDataRecPC.sgnNWReceivedPar = infNetVolumeDetail.dblReceivedMB / infSetting.int15_LanSpeedMaxMB * 100.0
                End If
            End If

            ' Only the first adapter with a MAC address is measured.
            Exit For

        Next i


        'Disk(I/O)該当情報取得-----------------------------------------
        PutLog("ディスク(I/O)情報取得", False, True, False)
        ' As with the CPU, the value stored is 100 minus the averaged idle time of all logical
        ' disks.
        infDataRecPC.sgnDiskIOPar = GetPerformance2DiskIdlePar()

        'Disk(Drive)該当情報取得--------------------------------------
        PutLog("ディスク(ドライブ)情報取得", False, True, False)
        GetDriveInfo(datSearch, infSetting, infDataRecDisk)

        'Service稼働状況---------------------------------------------
        PutLog("サービス稼働状況", False, True, False)
        If GetSyetemUpTimeMinute() > 5 Then
        End If

        'データ分析--------------------------------------------------
        CheckInfoPC(infSetting, infDataRecPC)

        ' Drive C's two flags are copied as they are. Every other drive can only raise the shared
        ' "other drive" flags to mINT_OVER, never clear them.
        For i = 0 To infDataRecDisk.Length - 1
            Select Case infDataRecDisk(i).strDriveNm
                Case "C"
                    infDataRecPC.int12ThresholdOverDriveC_GBflg = infDataRecDisk(i).intThresholdOverDriveGBflg
                    infDataRecPC.int10ThresholdOverDriveC_Parflg = infDataRecDisk(i).intThresholdOverDriveParflg
                Case Else
                    '１つでもNGのドライブがあればC以外をNGとする。
                    If infDataRecDisk(i).intThresholdOverDriveGBflg = mINT_OVER Then
                        infDataRecPC.int13ThresholdOverDriveOther_GBflg = infDataRecDisk(i).intThresholdOverDriveGBflg
                    End If

                    If infDataRecDisk(i).intThresholdOverDriveParflg = mINT_OVER Then
                        infDataRecPC.int11ThresholdOverDriveOther_Parflg = infDataRecDisk(i).intThresholdOverDriveParflg
                    End If
            End Select
        Next i

        'Service起動状況  ----------------------------------------
        GetServiceStat(infSetting, infRecService)
        'データ登録----------------------------------------------
        PutLog("データベースへ保存", False, False, False)

        ' The service array is still Nothing here when GetServiceStat returned early, for example
        ' within five minutes of start-up, with an empty list, or on an error.
        MDBPutDataInfoPC(infDataRecPC)
        MDBPutDataInfoDisk(infDataRecDisk)
        MDBPutDataInfoService(infRecService)

    End Sub

    ''' <summary>
    ''' Every comparison is strict. A value exactly equal to its threshold, such as CPU 80 against a
    ''' limit of 80, stays under. The drive flags are set elsewhere.
    ''' </summary>
    Private Sub CheckInfoPC(infSetting As pinfSetting, ByRef rinfPC As pinfDataRecPC)
        If rinfPC.sgnCPUPar > infSetting.int02_CPUPar Then
            rinfPC.int02ThresholdOverCPUflg = mINT_OVER
        End If

        If rinfPC.sgnMemoryPar > infSetting.int03_MemoryPar Then
            rinfPC.int03ThresholdOverMemoryflg = mINT_OVER
        End If

        If rinfPC.sgnNWSendPar > infSetting.int04_Network_SendPar Then
            rinfPC.int04ThresholdOverNWSendflg = mINT_OVER
        End If

        If rinfPC.sgnNWReceivedPar > infSetting.int05_Network_ReceivedPar Then
            rinfPC.int05ThresholdOverNWReceivedflg = mINT_OVER
        End If

        If rinfPC.sgnDiskIOPar > infSetting.int06_Disk_IOPar Then
            rinfPC.int06ThresholdOverDiskIOflg = mINT_OVER
        End If
    End Sub

    ''' <summary>
    ''' The first successful call creates the counter and calls NextValue once, because a rate
    ''' counter's first reading has no earlier sample to compare with. If creation fails, the
    ''' function returns 0 and the flag stays False, so the next call tries again.
    ''' </summary>
    Private Function GetPerformance2CPUIdlePar() As Double
        Dim dblRet As Double
        Dim sgnCPUPFC As Double = 0
        Dim intPFCRec As Integer = 0
        Dim sgnBuf As Double = 0
        Dim i As Integer = 0

        If mbolinfCpu = False Then
            Try
                minfCPU = New System.Diagnostics.PerformanceCounter
                minfCPU.CategoryName = "Processor"
                minfCPU.CounterName = "% Idle Time"
                minfCPU.InstanceName = "_Total"
                minfCPU.NextValue()
                mbolinfCpu = True

            Catch ex As Exception
                dblRet = 0
                Exit Function
            End Try
        End If

        If mbolinfCpu = True Then  '変更不可
            Try
                ' Ten samples, each taken after a 10 ms pause, are averaged. If sampling throws
                ' partway through, the average covers only the samples already taken.
                For i = 0 To 9
                    Call pSleepDoEvents(10)

                    sgnBuf += minfCPU.NextValue()
                    intPFCRec += 1
                Next i
            Catch ex As Exception

            End Try

            sgnCPUPFC = sgnBuf / intPFCRec
        End If

        ' Idle time is capped at 100 so that the busy result never goes below 0. For example, an
        ' average idle of 92.5 returns 7.5.
        If sgnCPUPFC > 100 Then sgnCPUPFC = 100

        dblRet = 100 - sgnCPUPFC

        Return (dblRet)
    End Function


    ''' <summary>
    ''' Works the same way as the CPU reader, but on the LogicalDisk "% Idle Time" _Total counter,
    ''' with its own flag and counter field.
    ''' </summary>
    Private Function GetPerformance2DiskIdlePar() As Double
        Dim dblRet As Double
        Dim sgnDiskPFC As Double = 0
        Dim i As Integer = 0
        Dim intPFCRec As Integer = 0

        If mbolinfDisk = False Then
            Try
                minfDisk = New System.Diagnostics.PerformanceCounter
                minfDisk.CategoryName = "LogicalDisk"
                minfDisk.CounterName = "% Idle Time"
                minfDisk.InstanceName = "_Total"
                minfDisk.NextValue()
                mbolinfDisk = True
            Catch ex As Exception
                dblRet = 0
                Exit Function
            End Try

        End If

        If mbolinfDisk = True Then  '変更不可
            Try
                For i = 0 To 9
                    Call pSleepDoEvents(10)
                    sgnDiskPFC += minfDisk.NextValue()
                    intPFCRec += 1
                Next i
            Catch ex As Exception

            End Try
            sgnDiskPFC = sgnDiskPFC / intPFCRec
        End If

        ' The same cap as for the CPU: the result stays between 0 and 100 once idle time is
        ' capped.
        If sgnDiskPFC > 100 Then sgnDiskPFC = 100

        dblRet = 100 - sgnDiskPFC

        Return dblRet
    End Function


    ''' <summary>
    ''' Only Fixed drives that pass pDriveExists produce records. Every other drive type falls
    ''' through its empty Case. Each record carries its own GB and percent flags for AnalyzeAll to
    ''' fold into the PC record.
    ''' </summary>
    Private Sub GetDriveInfo( _
                             datSearch As DateTime _
                            , infSetting As pinfSetting _
                            , ByRef rInf() As minfDataRecDisk _
                            )

        Dim DriveInfoObj() As System.IO.DriveInfo = System.IO.DriveInfo.GetDrives()
        Dim strDrive As String = ""
        Dim drvInfoObj As System.IO.DriveInfo

        Dim lngMaxByte As Long = 0
        Dim lngFreeByte As Long = 0
        Dim intLimitPar As Integer = 0
        Dim intLimitGB As Integer = 0
        Dim bolStatError As Boolean = False
        Dim idx As Integer = -1

        ' rInf is reset to one placeholder with an empty drive name. idx starts at -1, so the
        ' first recorded drive overwrites this slot. If no drive qualifies, the placeholder is
        ' what remains.
        ReDim rInf(0)
        rInf(0).strDriveNm = ""
        rInf(0).sgnDriveMaxGB = 0
        rInf(0).sgnDriveFreeGB = 0
        rInf(0).sgnDrivePar = 0

        Try
            For Each drvInfoObj In DriveInfoObj

                bolStatError = False
                ' The drive letter is the first character of the root name, uppercased; for
                ' example, "d:\" gives "D".
                strDrive = Mid(drvInfoObj.Name, 1, 1).ToUpper()
                pRetVal = pDriveExists(strDrive)
                If pRetVal = eRetCode.failed Then
                    Continue For
                End If

                Select Case drvInfoObj.DriveType
                    Case System.IO.DriveType.CDRom
                    Case System.IO.DriveType.Fixed
                        ' Drive C is read outside the inner Try. If reading it throws, the outer
                        ' Catch ends the whole loop, and drives not yet visited get no record.
                        If strDrive = "C" Then
                            lngMaxByte = drvInfoObj.TotalSize
                            lngFreeByte = drvInfoObj.AvailableFreeSpace
                            intLimitPar = infSetting.int10_DiskCPar
                            intLimitGB = infSetting.int12_DiskC_LIMIT_GB
                            bolStatError = True
                        Else
                            '/// aaaa:\ のようなドライブは取得エラーのため、try-catch,continue
                            Try
                                lngMaxByte = drvInfoObj.TotalSize
                                lngFreeByte = drvInfoObj.AvailableFreeSpace
                                intLimitPar = infSetting.int11_DiskOtherPar
                                intLimitGB = infSetting.int13_DiskOther_LIMIT_GB
                                bolStatError = True
                            Catch ex As Exception
                            End Try

                        End If
                        ' Non-C drives whose size could not be read are skipped.
                        If bolStatError = False Then
                            Continue For
                        End If


                        idx = idx + 1
                        ReDim Preserve rInf(idx)
                        rInf(idx).strComputerName = mComputerName
                        rInf(idx).datSearch = datSearch
                        rInf(idx).strDriveNm = strDrive
                        ' Bytes are converted to GiB. For example, 536870912000 bytes gives 500.
                        rInf(idx).sgnDriveMaxGB = lngMaxByte / (1024 * 1024 * 1024)
                        rInf(idx).sgnDriveFreeGB = lngFreeByte / (1024 * 1024 * 1024)
                        ' Percent of the drive in use. For example, 100 GB total with 20 GB free
                        ' gives 100 - 20 = 80.
                        rInf(idx).sgnDrivePar = 100 - (lngFreeByte / lngMaxByte) * 100
                        rInf(idx).intThresholdOverDriveGBNum = intLimitGB
                        rInf(idx).intThresholdOverDriveParNum = intLimitPar

                        ' The drive is flagged when free space falls below the GB limit; for
                        ' example, a limit of 10 with 8.3 GB free is over. New elements start with
                        ' default field values, and these checks only ever set mINT_OVER.
                        If rInf(idx).intThresholdOverDriveGBNum > rInf(idx).sgnDriveFreeGB Then
                            rInf(idx).intThresholdOverDriveGBflg = mINT_OVER
                        End If

                        ' The drive is flagged when the used percentage strictly exceeds the
                        ' percentage limit.
                        If rInf(idx).sgnDrivePar > rInf(idx).intThresholdOverDriveParNum Then
                            rInf(idx).intThresholdOverDriveParflg = mINT_OVER
                        End If

                        Exit Select

                    Case System.IO.DriveType.Network
                    Case System.IO.DriveType.NoRootDirectory
                    Case System.IO.DriveType.Ram
                    Case System.IO.DriveType.Removable
                    Case System.IO.DriveType.Unknown
                End Select

            Next drvInfoObj

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Service names from listService.txt are matched against installed services by display name,
    ''' ignoring case. Each listed name yields exactly one record: its running state if it was
    ''' found, or a not-installed record if it was not.
    ''' </summary>
    Private Sub GetServiceStat( _
                    infSetting As pinfSetting _
                    , ByRef rService() As minfRecService _
                    )
        Dim i As Integer = 0
        Dim bolOK As Boolean = False
        Dim strName As String = ""
        Dim lngRecCount As Integer = -1
        Dim lngListService As Integer = 0

        Dim strList_Service() As String = Nothing
        Dim bolCheck() As Boolean = Nothing

        'OS起動５分以内は処理しない
        Dim uptimeMinute As Long = GetSyetemUpTimeMinute()
        ' GetSyetemUpTimeMinute returns 0 when its counter fails, so a counter failure also skips
        ' the service check.
        If uptimeMinute < 5 Then
            PutLog("GetServiceStat.OS 起動 5分以内は処理しない.", False, False, False)
            Exit Sub
        End If

        pGetSaveServiceList(True, strList_Service)

        ' A single empty first element means the list file was missing or held no service names.
        If strList_Service(0).Length = 0 Then
            Exit Sub
        End If
        lngListService = strList_Service.Length


        ReDim bolCheck(lngListService)

        For i = 0 To lngListService - 1
            ' List entries are lowercased, and display names are lowercased below, so the
            ' comparison ignores case.
            strList_Service(i) = strList_Service(i).ToLower
            bolCheck(i) = False
        Next

        Try
            Dim controllers As ServiceProcess.ServiceController() = ServiceProcess.ServiceController.GetServices

            For Each controller As ServiceProcess.ServiceController In controllers
                bolOK = False
                ' The comparison uses DisplayName, not ServiceName, so the list must contain
                ' display names.
                strName = controller.DisplayName.ToLower()
                For i = 0 To lngListService - 1
                    ' Only the first matching list entry is marked. If a name appears twice in the
                    ' list, its second copy stays unmarked and is later written as not installed.
                    If strList_Service(i) = strName Then
                        bolCheck(i) = True
                        bolOK = True
                        Exit For
                    End If
                Next
                If bolOK = False Then Continue For

                lngRecCount = lngRecCount + 1
                ReDim Preserve rService(lngRecCount)
                With rService(lngRecCount)
                    .strComputerName = infSetting.strComputerName
                    .datSearch = infSetting.datSearch
                    .strServiceName = strName
                    ' Any status other than Running, including pending or paused states, is
                    ' recorded as mINT_STOP.
                    If controller.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        .intStatflg = mINT_RUNNING
                    Else
                        .intStatflg = mINT_STOP
                    End If
                    .intInstallflg = mINT_OK_SERVICE
                End With

            Next

            '無いものを書く
            For i = 0 To lngListService - 1
                ' Entries that matched no installed service are appended as stopped with
                ' mINT_NO_SERVICE.
                If bolCheck(i) = True Then Continue For

                lngRecCount = lngRecCount + 1
                ReDim Preserve rService(lngRecCount)
                With rService(lngRecCount)
                    .strComputerName = infSetting.strComputerName
                    .datSearch = infSetting.datSearch
                    .strServiceName = strList_Service(i)
                    .intStatflg = mINT_STOP
                    .intInstallflg = mINT_NO_SERVICE
                End With

            Next

        Catch ex As Exception
            ' The routine exits, keeping whatever records were already added to rService.
            PutLog("GetServiceStat.でエラーがありました.", False, True, True)
            PutLog("GetServiceStat.MESSAGE : " & ex.Message.ToString, False, True, True)
            Exit Sub
        End Try

    End Sub

    '// OS起動時刻からの経過時間
    Public Function GetSyetemUpTimeMinute() As Long
        ' The System Up Time counter gives seconds. The first NextValue primes it and the second
        ' gives the reading. Seconds are dropped; for example, 93784 s is 1 day 2 h 3 min, which
        ' gives 1440 + 120 + 3 = 1563. Any failure returns 0.
        Dim lngReturn As Long = 0
        Dim ci_UpTime As PerformanceCounter
        Dim uptime As TimeSpan

        Try
            ci_UpTime = New PerformanceCounter("System", "System Up Time")
            ci_UpTime.NextValue()
            uptime = TimeSpan.FromSeconds(ci_UpTime.NextValue())
            ci_UpTime.Dispose()
            lngReturn = uptime.Days * 24 * 60 + uptime.Hours * 60 + uptime.Minutes
        Catch ex As Exception
        End Try

        Return lngReturn
    End Function

End Module
