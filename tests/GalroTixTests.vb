' galroTix.exe run on a copy of the output folder (jobs G1-G3, G6-G8) and the rules they rest on.
<TestFixture>
Public Class GalroTixTests

    Private mPath As String

    <SetUp>
    Public Sub SetUp()
        ' Runs before each test, so every test works in its own new copy of the output folder,
        ' with an empty Setting subfolder, and no run sees another test's database or logs.
        mPath = pNewRunFolder()
    End Sub

    <Test>
    Public Sub G1_DatabaseMovedIntoSettingAndStatusTableCreated()
        ' pRunGalroTix fails the test unless the run exits with code 0, and it returns the run's
        ' standard output for the message check.
        Dim strOut As String = pRunGalroTix(mPath)
        Assert.That(strOut, Does.Contain("データベースに接続成功"))
        ' The database beside the exe must be gone after the run, so it was moved into Setting and
        ' not copied there.
        Assert.That(File.Exists(Path.Combine(mPath, "datGalroTix.MDB")), [Is].False)
        Dim strDb As String = Path.Combine(mPath, "Setting", "datGalroTix.MDB")
        ' pScalar returns the count as invariant text, so one status row for this machine reads
        ' back as "1".
        Assert.That(pScalar(strDb, "SELECT COUNT(*) FROM 監視情報 WHERE computer_name = ?", Environment.MachineName), [Is].EqualTo("1"))
    End Sub

    <Test>
    Public Sub G2_LocalSettingsThenCommonFileFetchedFromShareFolder()
        Dim strShare As String = pNewFolder()
        ' The common file is placed in a separate share folder, not in Setting, so the run must
        ' fetch it from there.
        File.WriteAllLines(Path.Combine(strShare, "iniSettingComm.txt"), {"CPU_PAR:55", "MEMORY_PAR:66"}, pSJIS)
        ' The later "CPU_PAR:77" follows pQUIET's "CPU_PAR:100", and the assertions expect 77.
        ' COMM_MEMORY is on but no COMM_CPU is given, so only memory may be taken from the common
        ' file.
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"CPU_PAR:77", "COMM_MEMORY:True", "SHAER_FOLDER:" & strShare}).ToArray())
        pRunGalroTix(mPath)
        ' After the first run the fetched copy sits in Setting, where the second run reads it.
        Assert.That(File.Exists(Path.Combine(mPath, "Setting", "iniSettingComm.txt")), [Is].True)
        ' The run reads the common file before it fetches a new one, so the next run uses it.
        pRunGalroTix(mPath)
        ' Ordering by search_date puts the first run's sample at index 0 and the second run's at
        ' index 1.
        Dim lstRows As List(Of Object()) = pQuery(pDbFile(mPath), "SELECT ThresholdOverCPUnum, ThresholdOverMemorynum FROM 監視データ基本 ORDER BY search_date")
        ' First run: there is no common file in Setting yet, so memory keeps pQUIET's 100. Second
        ' run: memory becomes the common 66 through COMM_MEMORY. CPU stays 77 both times because
        ' the common file's 55 is never overlaid.
        Assert.That(lstRows(0), [Is].EqualTo({"77", "100"}))
        Assert.That(lstRows(1), [Is].EqualTo({"77", "66"}))
    End Sub

    <Test>
    Public Sub G3_SampleStoredAndFlaggedAgainstThresholds()
        ' MEMORY_PAR:0 puts any memory use over its threshold, while pQUIET's CPU_PAR:100 keeps
        ' the CPU flag at 0.
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"MEMORY_PAR:0"}).ToArray())
        pRunGalroTix(mPath)
        ' SQLite returns "memory_max > 0" as 1 or 0, which pQuery turns into the text "1" or "0".
        Dim lstRows As List(Of Object()) = pQuery(pDbFile(mPath), "SELECT computer_name, memory_max > 0, ThresholdOverMemoryflg, ThresholdOverCPUflg FROM 監視データ基本")
        Assert.That(lstRows.Count, [Is].EqualTo(1))
        Assert.That(lstRows(0), [Is].EqualTo({Environment.MachineName, "1", "1", "0"}))
        Assert.That(CInt(pScalar(pDbFile(mPath), "SELECT COUNT(*) FROM 監視データディスク")), [Is].GreaterThan(0))
        Dim strLog As String = DayLog("logBase")
        ' One run writes a header line and one data line, so the day's base log must hold exactly
        ' 2 lines.
        Assert.That(File.ReadAllLines(strLog, pSJIS).Length, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub G3_ListedServicesStoredAndLoggedWithTheirFlags()
        ' First throws if pServices reports no stopped service, so this test needs at least one
        ' init script that is not running.
        Dim strStopped As String = pServices().First(Function(s) Not s.Value).Key
        ' The list holds one installed but stopped service and one name that is not installed, so
        ' both flags are checked at 0 and 1.
        pWriteSetting(mPath, "listService.txt", strStopped, "noSuchService")
        ' The service step waits until the machine has been up 5 minutes.
        Dim dblUp As Double = Double.Parse(File.ReadAllText("/proc/uptime").Split(" "c)(0), Globalization.CultureInfo.InvariantCulture)
        ' Sleeps until 305 seconds of uptime, 5 seconds past the limit. For example, an uptime of
        ' 200 gives a sleep of (305 - 200) * 1000 = 105000 ms.
        If dblUp < 305 Then Threading.Thread.Sleep(CInt((305 - dblUp) * 1000))
        pRunGalroTix(mPath)
        ' Sorting by install_service_flg DESC puts the installed service first. RTRIM drops the
        ' stored trailing space, and the names are expected in lower case.
        Assert.That(pQuery(pDbFile(mPath), "SELECT RTRIM(service_name), stat_flg, install_service_flg FROM 監視データサービス ORDER BY install_service_flg DESC"),
                    [Is].EqualTo({New Object() {strStopped.ToLower, "0", "1"}, New Object() {"nosuchservice", "0", "0"}}))
        Dim strLog As String = DayLog("logService")
        ' The names are stored and logged with a trailing space.
        Assert.That(File.ReadAllText(strLog, pSJIS), Does.Contain(vbTab & strStopped.ToLower & " " & vbTab & "0" & vbTab & "1").And.Contain(vbTab & "nosuchservice " & vbTab & "0" & vbTab & "0"))
    End Sub

    ' The sample's flags reach the base log line under the headers that name them.
    <Test>
    Public Sub Rule_OtherDriveLimitFlagsTheDiskRowAndTheBaseLogLine()
        ' The very high other-drive limit makes every disk row expected to be flagged: MIN of the
        ' flag is "1" only when no row has 0. pQUIET's DISK_C_LIMIT_GB:0 keeps the C flags at 0.
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"DISK_OTHER_LIMIT_GB:100000"}).ToArray())
        pRunGalroTix(mPath)
        Assert.That(pScalar(pDbFile(mPath), "SELECT MIN(ThresholdOverDriveGBflg) FROM 監視データディスク"), [Is].EqualTo("1"))
        Dim strLines() As String = File.ReadAllLines(DayLog("logBase"), pSJIS)
        Dim strHead() As String = strLines(0).Split(vbTab(0))
        Dim strData() As String = strLines(1).Split(vbTab(0))
        ' Each flag is looked up by the position of its header, so the check does not depend on
        ' the column order of the log.
        Assert.That({"OverDriveC_GBflg", "OverDriveC_Parflg", "OverDriveOther_GBflg", "OverDriveOther_Parflg"}.Select(Function(s) strData(Array.IndexOf(strHead, s))),
                    [Is].EqualTo({"0", "0", "1", "0"}))
    End Sub

    ' Traffic at or over LAN_SPEED_MAX_MB is the whole line, 100 %. galroTix runs in a network
    ' namespace of its own, whose one adapter receives the test's datagrams while it measures.
    <Test>
    Public Sub Rule_TrafficAtTheLanMaximumIsAHundredPercent()
        ' A 1 MB line limit is easily filled by the sender, and 100 % is over
        ' NETWORK_RECEIVE_PAR:90, so the receive flag must be set.
        pWriteSetting(mPath, "iniSettinglo.txt", pQUIET.Concat({"NETWORK_RECEIVE_PAR:90", "LAN_SPEED_MAX_MB:1"}).ToArray())
        ' Shared with the sender thread; the Finally block clears it to end the send loop.
        Dim bolRun As Boolean = True
        Dim objSend As New Threading.Thread(Sub()
                                                Using objUdp As New Net.Sockets.UdpClient
                                                    Dim bytData(59999) As Byte
                                                    While bolRun
                                                        objUdp.Send(bytData, bytData.Length, "10.231.0.2", 9)
                                                        Threading.Thread.Sleep(5)
                                                    End While
                                                End Using
                                            End Sub)
        ' unshare makes new network and mount namespaces. Mounting sysfs there makes /sys show
        ' only that namespace's adapters. echo signals readiness, and sleep 300 keeps the
        ' namespaces alive.
        Using objNet As Process = Process.Start(New ProcessStartInfo("unshare", "-n -m sh -c ""mount -t sysfs sysfs /sys; echo; exec sleep 300""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Waits for the echo line, so the ip commands never run before the namespace exists.
            objNet.StandardOutput.ReadLine()
            Try
                pShell("ip link add gtxA type veth peer name gtxB netns " & objNet.Id & " && ip addr add 10.231.0.1/24 dev gtxA && ip link set gtxA up" &
                       " && nsenter -t " & objNet.Id & " -n sh -c 'ip addr add 10.231.0.2/24 dev gtxB && ip link set gtxB up'")
                objSend.Start()
                ' Passing the pid makes pRun start galroTix through nsenter, inside the namespace
                ' that receives the traffic.
                pRunGalroTix(mPath, objNet.Id)
            Finally
                ' Stops the sender and joins it, then kills the sleep so the namespace goes away
                ' even when the run fails.
                bolRun = False
                If objSend.IsAlive Then objSend.Join()
                objNet.Kill()
            End Try
        End Using
        Assert.That(pQuery(pDbFile(mPath), "SELECT network_received_par, ThresholdOverNWReceivedflg FROM 監視データ基本")(0), [Is].EqualTo({"100", "1"}))
    End Sub

    ' A common value replaces the local one only where the local COMM_ switch is on; the share
    ' folders follow the mail switch; the kept months are held to 1..99 (0 gives 12).
    <Test>
    Public Sub Rule_CommonFileOverlaysWhereTheLocalSwitchIsOn()
        ' This test calls galroTix's routines in-process; they read the files written under
        ' pPathBase, which pCleanBase empties first.
        pCleanBase()
        pWriteSetting(pPathBase, "iniSettinglo.txt", "COMM_CPU:True", "CPU_PAR:11", "MEMORY_PAR:12", "SHAER_FOLDER:/local")
        ' Traced: COMM_CPU is on, so CPU becomes the common 21. Memory keeps the local 12.
        ' LOG_DELET_MONTH 150 is held to 99. SHAER_FOLDER stays "/local" because the mail switch
        ' is off.
        pWriteSetting(pPathBase, "iniSettingComm.txt", "CPU_PAR:21", "MEMORY_PAR:22", "SHAER_FOLDER:/comm", "LOG_DELET_MONTH:150")
        Dim infSetting As New galroTix.basSurveillance.pinfSetting
        ' The local file is read first and the common file is laid over it; the overlay only works
        ' in that order.
        galroTix.basSurveillance.pGetSetting(False, infSetting)
        galroTix.basSurveillance.pGetSettingComm(infSetting)
        Assert.That({infSetting.int02_CPUPar, infSetting.int03_MemoryPar, infSetting.int51_LogDeleteMonth}, [Is].EqualTo({21, 12, 99}))
        Assert.That(infSetting.str21_ShareFolderSetting, [Is].EqualTo("/local"))
    End Sub

    ' Rows and log folders are kept from the first day (month) that lies the kept months back.
    <Test>
    Public Sub G6_RowsAndLogFoldersOlderThanTheKeptMonthsDeleted()
        ' Formats the date 12 months back as "yyyy/MM" and adds "/01", so CDate gives midnight on
        ' the first day of that month. No LOG_DELET_MONTH is written, so the test expects 12 kept
        ' months.
        Dim datCut As Date = CDate(DateAdd(DateInterval.Month, -12, Now).ToString("yyyy/MM") & "/01")
        ' Rows are seeded one second before the cut and exactly at it; log folders are made for
        ' the cut month and the month before.
        SeedOldData({datCut.AddSeconds(-1), datCut}, {datCut, datCut.AddMonths(-1)})
        pRunGalroTix(mPath)
        For Each strTable As String In {"監視データ基本", "監視データディスク", "監視データサービス"}
            ' A minimum equal to the cut means the row at the cut was kept and the earlier row
            ' deleted. pYMD gives the stored text form, and strTable labels the failing table.
            Assert.That(pScalar(pDbFile(mPath), "SELECT MIN(search_date) FROM " & strTable), [Is].EqualTo(pYMD(datCut)), strTable)
        Next
        Assert.That(Directory.Exists(Path.Combine(mPath, "Log", datCut.ToString("yyyyMM"))), [Is].True)
        Assert.That(Directory.Exists(Path.Combine(mPath, "Log", datCut.AddMonths(-1).ToString("yyyyMM"))), [Is].False)
    End Sub

    ' The common file's LOG_DELET_MONTH is kept at 6 months or more for the database, not for the folders.
    <Test>
    Public Sub Rule_KeptMonthsAtLeastSixForTheDatabase()
        ' Only the common file is written here. Its 3 months applies to the folders, but the
        ' database is held to 6, so the rows from four months back must survive.
        pWriteSetting(mPath, "iniSettingComm.txt", "LOG_DELET_MONTH:3")
        Dim datFour As Date = Now.AddMonths(-4)
        SeedOldData({datFour}, {datFour, Now.AddMonths(-3)})
        pRunGalroTix(mPath)
        Assert.That(pScalar(pDbFile(mPath), "SELECT MIN(search_date) FROM 監視データ基本"), [Is].EqualTo(pYMD(datFour)))
        ' The folder four months back lies outside the 3 months and is removed; the one three
        ' months back is kept.
        Assert.That(Directory.Exists(Path.Combine(mPath, "Log", datFour.ToString("yyyyMM"))), [Is].False)
        Assert.That(Directory.Exists(Path.Combine(mPath, "Log", Now.AddMonths(-3).ToString("yyyyMM"))), [Is].True)
    End Sub

    <Test>
    Public Sub G7_DatabaseUnderLimitNotCompactedButMarked()
        ' A fresh database is under the size limit, so no compaction message may appear. The
        ' marker file must still end with today's date as yyyyMMdd, and the new sample row must
        ' remain.
        Dim strOut As String = pRunGalroTix(mPath)
        Assert.That(strOut, Does.Not.Contain("MDBファイルの圧縮"))
        Assert.That(pReadSetting(mPath, "iniLogCompressMDB.txt").Last, [Is].EqualTo(Now.ToString("yyyyMMdd")))
        Assert.That(pScalar(pDbFile(mPath), "SELECT COUNT(*) FROM 監視データ基本"), [Is].EqualTo("1"))
    End Sub

    <Test>
    Public Sub G8_ErrorMessagesWrittenToTheErrorLog()
        ' No iniSettinglo.txt is written, so the run must log the missing-file error. The error
        ' log sits directly in Log, not in a yyyyMM folder as DayLog's files do.
        pRunGalroTix(mPath)
        Dim strLog As String = Path.Combine(mPath, "Log", Now.ToString("yyyyMMdd") & "_logError_" & Environment.MachineName & ".csv")
        Assert.That(File.ReadAllText(strLog, pSJIS), Does.Contain("GetSetting.指定ファイルが存在しない.").And.Contain("iniSettinglo.txt"))
    End Sub

    ' The day's log file of one kind, in Log/yyyyMM.
    Private Function DayLog(ByVal strKind As String) As String
        ' Matches the names galroTix gives its day logs: the month folder, then date, kind and
        ' machine name.
        Return Path.Combine(mPath, "Log", Now.ToString("yyyyMM"), Now.ToString("yyyyMMdd") & "_" & strKind & "_" & Environment.MachineName & ".csv")
    End Function

    ' A row at each date in the three sample tables, and a log folder for each month.
    Private Sub SeedOldData(ByVal datRows() As Date, ByVal datFolders() As Date)
        For Each datRow As Date In datRows
            For Each strTable As String In {"監視データ基本", "監視データディスク", "監視データサービス"}
                ' Only computer_name and search_date are filled, so every other column takes its
                ' default. pQuery is used for its side effect, and its empty result is ignored.
                pQuery(pDbFile(mPath), "INSERT INTO " & strTable & " (computer_name, search_date) VALUES ('old', ?)", pYMD(datRow))
            Next
        Next
        For Each datFolder As Date In datFolders
            Directory.CreateDirectory(Path.Combine(mPath, "Log", datFolder.ToString("yyyyMM")))
        Next
    End Sub

End Class
