' Keeps per-computer monitoring state and sampled readings in an OleDb database reached through
' the shared connection mMDBConn. MDBGetKanshiInfo fills the caller's status structure from this
' computer's 監視情報 row, and inserts a row of default values when none exists. MDBUpdateKanshiInfo
' later writes back the run count and, for each category whose send flag is set, the new send
' time, the earlier send time and the average. The three MDBPut functions append readings: one row
' for the whole machine, one row per drive and one row per service. Each function starts from
' eRetCode.failed and reaches eRetCode.ok only after all its statements ran; an exception is
' logged and leaves failed.
Imports galroTix.basComm


Partial Module basSurveillance

#Region "評価ファイルに書込み"

    ''' <summary>
    ''' Loads the monitoring state for the local computer into rInfK, which is passed ByRef so the
    ''' caller sees every field set here. Defaults are assigned first, and then either overwritten
    ''' from the existing 監視情報 row or written out as a brand-new row.
    ''' </summary>
    Private Function MDBGetKanshiInfo(ByRef rInfK As minfKanshiSatus) As eRetCode

        ' Stays failed unless the Try block reaches its last statement.
        MDBGetKanshiInfo = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbDatReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim blnNew As Boolean = False

        ' These defaults are what a computer with no stored row starts with: monitoring begins now
        ' and the run count is 0.
        rInfK.strComputerName = pGetComputerName()
        rInfK.datStartKanshi = Now()
        rInfK.dblCount = 0

        ' On a new computer these mdatDefault values are what the insert below stores in every
        ' 送信日時 and 送信前回 column.
        rInfK.infSendDate.d02_CPUDate = mdatDefault
        rInfK.infSendDate.d03_MemoryDate = mdatDefault
        rInfK.infSendDate.d04_Network_SendDate = mdatDefault
        rInfK.infSendDate.d05_Network_ReceivedDate = mdatDefault
        rInfK.infSendDate.d06_Disk_IODate = mdatDefault
        rInfK.infSendDate.d10_DiskDate = mdatDefault
        rInfK.infSendDate.d99_ServiceDate = mdatDefault

        ' The read path below never touches these flags, so they are always False when this
        ' function returns; MDBUpdateKanshiInfo writes a category only when its flag is True.
        rInfK.infSendDate.d02_CPUflg = False
        rInfK.infSendDate.d03_Memoryflg = False
        rInfK.infSendDate.d04_Network_Sendflg = False
        rInfK.infSendDate.d05_Network_Receivedflg = False
        rInfK.infSendDate.d06_Disk_IOflg = False
        rInfK.infSendDate.d10_Diskflg = False
        rInfK.infSendDate.d99_Serviceflg = False

        ' The previous send dates start from the same defaults and flags as the last send dates.
        rInfK.infSendDateBefore = rInfK.infSendDate

        ' Averages start at 0 and are stored as 0 for a new row.
        rInfK.i02_CPUAvg = 0
        rInfK.i03_MemoryAvg = 0
        rInfK.i04_Network_SendAvg = 0
        rInfK.i05_Network_ReceivedAvg = 0
        rInfK.i06_Disk_IOAvg = 0
        rInfK.i10_DiskAvg = 0
        rInfK.i99_ServiceAvg = 0


        Try
            dbCmd.Connection = mMDBConn

            strSQL = "Select "
            strSQL = strSQL & " * "
            strSQL = strSQL & " FROM 監視情報 "
            ' The single ? is bound positionally to the parameter added next.
            strSQL = strSQL & " WHERE computer_name = ? "

            dbCmd.CommandText = strSQL
            ' A Nothing computer name is bound as an empty string instead.
            dbCmd.Parameters.AddWithValue("@computer_name", If(rInfK.strComputerName, ""))
            dbDatReader = dbCmd.ExecuteReader()

            ' No matching row means this computer has never been recorded, so the defaults above
            ' are kept and inserted.
            If dbDatReader.HasRows = False Then
                blnNew = True
            Else
                ' Only the first matching row is read; any further rows with the same
                ' computer_name are ignored.
                dbDatReader.Read()
                blnNew = False
                ' When a row exists, every default set above is replaced by its stored
                ' counterpart, column by column.
                rInfK.datStartKanshi = pIn2String(dbDatReader("監視開始日時"), False, mFORMAT_YMDHMS, False)
                rInfK.dblCount = pIn2Number(dbDatReader("処理回数"))

                rInfK.infSendDate.d02_CPUDate = pIn2String(dbDatReader("CPU送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d03_MemoryDate = pIn2String(dbDatReader("MEMORY送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d04_Network_SendDate = pIn2String(dbDatReader("NWSEND送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d05_Network_ReceivedDate = pIn2String(dbDatReader("NWRECEIVED送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d06_Disk_IODate = pIn2String(dbDatReader("DISKIO送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d10_DiskDate = pIn2String(dbDatReader("DISK送信日時"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDate.d99_ServiceDate = pIn2String(dbDatReader("SERVICE送信日時"), False, mFORMAT_YMDHMS, False)

                ' The 送信前回 columns go to infSendDateBefore, kept apart from the latest send dates
                ' in infSendDate.
                rInfK.infSendDateBefore.d02_CPUDate = pIn2String(dbDatReader("CPU送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d03_MemoryDate = pIn2String(dbDatReader("MEMORY送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d04_Network_SendDate = pIn2String(dbDatReader("NWSEND送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d05_Network_ReceivedDate = pIn2String(dbDatReader("NWRECEIVED送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d06_Disk_IODate = pIn2String(dbDatReader("DISKIO送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d10_DiskDate = pIn2String(dbDatReader("DISK送信前回"), False, mFORMAT_YMDHMS, False)
                rInfK.infSendDateBefore.d99_ServiceDate = pIn2String(dbDatReader("SERVICE送信前回"), False, mFORMAT_YMDHMS, False)

                rInfK.i02_CPUAvg = pIn2Number(dbDatReader("CPU通知平均"))
                rInfK.i03_MemoryAvg = pIn2Number(dbDatReader("MEMORY通知平均"))
                rInfK.i04_Network_SendAvg = pIn2Number(dbDatReader("NWSEND通知平均"))
                rInfK.i05_Network_ReceivedAvg = pIn2Number(dbDatReader("NWRECEIVED通知平均"))
                rInfK.i06_Disk_IOAvg = pIn2Number(dbDatReader("DISKIO通知平均"))
                rInfK.i10_DiskAvg = pIn2Number(dbDatReader("DISK通知平均"))
                rInfK.i99_ServiceAvg = pIn2Number(dbDatReader("SERVICE通知平均"))

            End If

            ' Closed before the same command object is reused for the insert below.
            dbDatReader.Close()

            ' The empty Then branch means an existing row is left untouched; only a new computer
            ' gets an insert.
            If blnNew = False Then
            Else

                ' The column list and the Values list below must stay in the same order, since
                ' values match columns by position.
                strSQL = " InSert Into 監視情報 ( "

                strSQL = strSQL & "  computer_name"
                strSQL = strSQL & " ,監視開始日時"
                strSQL = strSQL & " ,処理回数"
                strSQL = strSQL & " ,CPU送信日時"
                strSQL = strSQL & " ,MEMORY送信日時"
                strSQL = strSQL & " ,NWSEND送信日時"
                strSQL = strSQL & " ,NWRECEIVED送信日時"
                strSQL = strSQL & " ,DISKIO送信日時"
                strSQL = strSQL & " ,DISK送信日時"
                strSQL = strSQL & " ,SERVICE送信日時"
                strSQL = strSQL & " ,CPU送信前回"
                strSQL = strSQL & " ,MEMORY送信前回"
                strSQL = strSQL & " ,NWSEND送信前回"
                strSQL = strSQL & " ,NWRECEIVED送信前回"
                strSQL = strSQL & " ,DISKIO送信前回"
                strSQL = strSQL & " ,DISK送信前回"
                strSQL = strSQL & " ,SERVICE送信前回"
                strSQL = strSQL & " ,CPU通知平均"
                strSQL = strSQL & " ,MEMORY通知平均"
                strSQL = strSQL & " ,NWSEND通知平均"
                strSQL = strSQL & " ,NWRECEIVED通知平均"
                strSQL = strSQL & " ,DISKIO通知平均"
                strSQL = strSQL & " ,DISK通知平均"
                strSQL = strSQL & " ,SERVICE通知平均"

                strSQL = strSQL & " ) Values ("

                ' The leading ? is the computer name, bound at the parameter added after
                ' Parameters.Clear.
                strSQL = strSQL & "  ?"
                ' Dates are written as quoted text formatted with mFORMAT_YMDHMS; numbers are
                ' written unquoted.
                strSQL = strSQL & " ,'" & Format(rInfK.datStartKanshi, mFORMAT_YMDHMS) & "'"
                ' In this branch dblCount is still the default 0, so a new row starts with 処理回数 =
                ' 0.
                strSQL = strSQL & " , " & rInfK.dblCount.ToString()

                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d02_CPUDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d03_MemoryDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d04_Network_SendDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d05_Network_ReceivedDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d06_Disk_IODate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d10_DiskDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDate.d99_ServiceDate, mFORMAT_YMDHMS) & "'"

                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d02_CPUDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d03_MemoryDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d04_Network_SendDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d05_Network_ReceivedDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d06_Disk_IODate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d10_DiskDate, mFORMAT_YMDHMS) & "'"
                strSQL = strSQL & " ,'" & Format(rInfK.infSendDateBefore.d99_ServiceDate, mFORMAT_YMDHMS) & "'"

                strSQL = strSQL & " , " & rInfK.i02_CPUAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i03_MemoryAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i04_Network_SendAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i05_Network_ReceivedAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i06_Disk_IOAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i10_DiskAvg.ToString()
                strSQL = strSQL & " , " & rInfK.i99_ServiceAvg.ToString()

                strSQL = strSQL & " ) "

                dbCmd.CommandText = strSQL
                ' Clears the parameter left from the Select so exactly one value binds to the
                ' insert's single ?.
                dbCmd.Parameters.Clear()
                dbCmd.Parameters.AddWithValue("@computer_name", If(rInfK.strComputerName, ""))
                dbCmd.ExecuteNonQuery()

            End If

            ' Reached after the Select and, for a new computer, the insert both succeeded.
            MDBGetKanshiInfo = eRetCode.ok

        Catch ex As Exception
            PutLog("MDBGetKanshiInfo.でエラーがありました.", False, True, True)
            PutLog("MDBGetKanshiInfo.MESSAGE : " & ex.Message.ToString(), False, True, True)

        Finally
            ' Only the command is disposed; mMDBConn is shared and stays open for the other
            ' functions.
            dbCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes one monitoring run back to this computer's 監視情報 row. The run count always advances,
    ''' while each category's columns change only when its send flag is True.
    ''' </summary>
    Private Function MDBUpdateKanshiInfo(ByVal infK As minfKanshiSatus) As eRetCode

        MDBUpdateKanshiInfo = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand


        Try
            dbCmd.Connection = mMDBConn

            strSQL = " UpDate 監視情報"
            strSQL = strSQL & " Set "

            ' This clause has no leading comma, so each optional clause below can start with one.
            ' The stored count becomes one more than the value passed in, e.g. dblCount 4 is
            ' written as 5.
            strSQL = strSQL & "   処理回数 = " & (infK.dblCount + 1).ToString()

            ' For a flagged category the send time becomes datlatest and the date held in
            ' infSendDate moves into 送信前回. For example, a CPU date of 10:00 with datlatest 10:05
            ' stores CPU送信日時 = 10:05 and CPU送信前回 = 10:00. infSendDateBefore is not read here.
            If infK.infSendDate.d02_CPUflg = True Then
                strSQL = strSQL & " ,CPU送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,CPU送信前回 = '" & infK.infSendDate.d02_CPUDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,CPU通知平均 =  " & infK.i02_CPUAvg.ToString()
            End If
            If infK.infSendDate.d03_Memoryflg = True Then
                strSQL = strSQL & " ,MEMORY送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,MEMORY送信前回 = '" & infK.infSendDate.d03_MemoryDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,MEMORY通知平均 =  " & infK.i03_MemoryAvg.ToString()
            End If
            If infK.infSendDate.d04_Network_Sendflg = True Then
                strSQL = strSQL & " ,NWSEND送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,NWSEND送信前回 = '" & infK.infSendDate.d04_Network_SendDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,NWSEND通知平均 =  " & infK.i04_Network_SendAvg.ToString()
            End If
            If infK.infSendDate.d05_Network_Receivedflg = True Then
                strSQL = strSQL & " ,NWRECEIVED送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,NWRECEIVED送信前回 = '" & infK.infSendDate.d05_Network_ReceivedDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,NWRECEIVED通知平均 =  " & infK.i05_Network_ReceivedAvg.ToString()
            End If
            If infK.infSendDate.d06_Disk_IOflg = True Then
                strSQL = strSQL & " ,DISKIO送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,DISKIO送信前回 = '" & infK.infSendDate.d06_Disk_IODate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,DISKIO通知平均 =  " & infK.i06_Disk_IOAvg.ToString()

            End If
            If infK.infSendDate.d10_Diskflg = True Then
                strSQL = strSQL & " ,DISK送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,DISK送信前回 = '" & infK.infSendDate.d10_DiskDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,DISK通知平均 =  " & infK.i10_DiskAvg.ToString()
            End If
            If infK.infSendDate.d99_Serviceflg = True Then
                strSQL = strSQL & " ,SERVICE送信日時 = '" & infK.datlatest.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,SERVICE送信前回 = '" & infK.infSendDate.d99_ServiceDate.ToString(mFORMAT_YMDHMS) & "' "
                strSQL = strSQL & " ,SERVICE通知平均 =  " & infK.i99_ServiceAvg.ToString()
            End If


            ' The only ? in the statement, bound to the computer name below.
            strSQL = strSQL & " Where computer_name = ? "

            dbCmd.CommandText = strSQL
            dbCmd.Parameters.AddWithValue("@computer_name", If(infK.strComputerName, ""))
            ' If no row has this computer_name, zero rows change and no exception is raised, so
            ' the function still returns ok; MDBGetKanshiInfo is what creates the row.
            dbCmd.ExecuteNonQuery()


            MDBUpdateKanshiInfo = eRetCode.ok

        Catch ex As Exception
            PutLog("MDBUpdateKanshiInfo.でエラーがありました.", False, True, True)
            PutLog("MDBUpdateKanshiInfo.MESSAGE : " & ex.Message.ToString(), False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

    End Function

#Region "58.データ送信"

    ''' <summary>
    ''' Appends one 監視データ基本 row holding a single machine-wide reading: memory, paging file, CPU,
    ''' disk I/O and network figures, followed by the threshold-over counts and flags.
    ''' </summary>
    Private Function MDBPutDataInfoPC(ByVal infPC As pinfDataRecPC) As eRetCode

        MDBPutDataInfoPC = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand


        Try
            dbCmd.Connection = mMDBConn

            ' Nothing is updated or deleted here, so every call adds a row even for an identical
            ' search_date.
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

            ' Only the computer name is a bound parameter; all other values are concatenated into
            ' the statement text.
            strSQL = strSQL & "  ?"
            strSQL = strSQL & " ,'" & Format(infPC.datSearch, mFORMAT_YMDHMS) & "'"
            strSQL = strSQL & " , " & infPC.sgnMemoryMax.ToString()
            strSQL = strSQL & " , " & infPC.sgnMemoryFree.ToString()
            strSQL = strSQL & " , " & infPC.sgnMemoryPar.ToString()
            strSQL = strSQL & " , " & infPC.sgnPagingFileMax.ToString()
            strSQL = strSQL & " , " & infPC.sgnPagingFileFree.ToString()
            strSQL = strSQL & " , " & infPC.sgnPagingFilePar.ToString()
            strSQL = strSQL & " , " & infPC.sgnCPUPar.ToString()
            strSQL = strSQL & " , " & infPC.sgnDiskIOPar.ToString()
            strSQL = strSQL & " , " & infPC.sgnNWSendPar.ToString()
            strSQL = strSQL & " , " & infPC.sgnNWReceivedPar.ToString()
            strSQL = strSQL & " , " & infPC.sgnNWSendMB.ToString()
            strSQL = strSQL & " , " & infPC.sgnNWReveivedMB.ToString()

            ' Values must follow the column list order. There, DriveC_GB comes before DriveC_Par,
            ' so int12 precedes int10 here, and Other_GB (int13) precedes Other_Par (int11).
            strSQL = strSQL & " , " & infPC.int02ThresholdOverCPUNum.ToString()
            strSQL = strSQL & " , " & infPC.int03ThresholdOverMemoryNum.ToString()
            strSQL = strSQL & " , " & infPC.int04ThresholdOverNWSendNum.ToString()
            strSQL = strSQL & " , " & infPC.int05ThresholdOverNWReceivedNum.ToString()
            strSQL = strSQL & " , " & infPC.int06ThresholdOverDiskIONum.ToString()
            strSQL = strSQL & " , " & infPC.int12ThresholdOverDriveC_GBNum.ToString()
            strSQL = strSQL & " , " & infPC.int10ThresholdOverDriveC_ParNum.ToString()
            strSQL = strSQL & " , " & infPC.int13ThresholdOverDriveOther_GBNum.ToString()
            strSQL = strSQL & " , " & infPC.int11ThresholdOverDriveOther_ParNum.ToString()

            ' The flag values follow the same positional order as the counts above.
            strSQL = strSQL & " , " & infPC.int02ThresholdOverCPUflg.ToString()
            strSQL = strSQL & " , " & infPC.int03ThresholdOverMemoryflg.ToString()
            strSQL = strSQL & " , " & infPC.int04ThresholdOverNWSendflg.ToString()
            strSQL = strSQL & " , " & infPC.int05ThresholdOverNWReceivedflg.ToString()
            strSQL = strSQL & " , " & infPC.int06ThresholdOverDiskIOflg.ToString()
            strSQL = strSQL & " , " & infPC.int12ThresholdOverDriveC_GBflg.ToString()
            strSQL = strSQL & " , " & infPC.int10ThresholdOverDriveC_Parflg.ToString()
            strSQL = strSQL & " , " & infPC.int13ThresholdOverDriveOther_GBflg.ToString()
            strSQL = strSQL & " , " & infPC.int11ThresholdOverDriveOther_Parflg.ToString()
            strSQL = strSQL & " ) "


            dbCmd.CommandText = strSQL
            dbCmd.Parameters.AddWithValue("@computer_name", If(infPC.strComputerName, ""))
            dbCmd.ExecuteNonQuery()


            MDBPutDataInfoPC = eRetCode.ok

        Catch ex As Exception
            PutLog("MDBPutDataInfoPC.でエラーがありました.", False, True, True)
            PutLog("MDBPutDataInfoPC.MESSAGE : " & ex.Message.ToString(), False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Appends one 監視データディスク row per array element, using the shared command for every insert.
    ''' </summary>
    Private Function MDBPutDataInfoDisk(infDisk() As minfDataRecDisk) As eRetCode

        MDBPutDataInfoDisk = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0

        Try
            dbCmd.Connection = mMDBConn

            ' An empty array runs no inserts and still returns ok. A Nothing array throws on
            ' Length, which lands in the Catch and returns failed.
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

                strSQL = strSQL & "  ?"
                strSQL = strSQL & " ,'" & Format(infDisk(i).datSearch, mFORMAT_YMDHMS) & "'"
                ' A second positional placeholder, for the drive name; OleDb binds the ? marks in
                ' the order parameters are added.
                strSQL = strSQL & " ,?"
                strSQL = strSQL & " , " & infDisk(i).sgnDriveMaxGB.ToString()
                strSQL = strSQL & " , " & infDisk(i).sgnDriveFreeGB.ToString()
                strSQL = strSQL & " , " & infDisk(i).sgnDrivePar.ToString()

                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveGBNum.ToString()
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveParNum.ToString()
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveGBflg.ToString()
                strSQL = strSQL & " , " & infDisk(i).intThresholdOverDriveParflg.ToString()

                strSQL = strSQL & " ) "


                dbCmd.CommandText = strSQL
                ' Cleared on every pass so each insert carries exactly two parameters, the
                ' computer name then the drive name, matching the two ? marks.
                dbCmd.Parameters.Clear()
                dbCmd.Parameters.AddWithValue("@computer_name", If(infDisk(i).strComputerName, ""))
                ' The stored drive name is the given name plus one space, e.g. C: is stored as "C:
                ' ".
                dbCmd.Parameters.AddWithValue("@drive_name", infDisk(i).strDriveNm & " ")
                ' No transaction surrounds the loop, so if an insert fails, the rows already
                ' inserted in earlier passes remain and the rest are skipped.
                dbCmd.ExecuteNonQuery()
            Next i

            MDBPutDataInfoDisk = eRetCode.ok

        Catch ex As Exception
            PutLog("MDBPutDataInfoDisk.でエラーがありました.", False, True, True)
            PutLog("MDBPutDataInfoDisk.MESSAGE : " & ex.Message.ToString(), False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Appends one 監視データサービス row per service, with the same parameter handling as the disk inserts.
    ''' </summary>
    Private Function MDBPutDataInfoService(infService() As minfRecService) As eRetCode

        MDBPutDataInfoService = eRetCode.failed
        Dim strSQL As String = ""
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim intCount As Integer = 0

        ' A Nothing array is treated as zero services.
        If IsNothing(infService) = True Then
            intCount = 0
        Else
            intCount = infService.Length
        End If
        ' With no services the function returns failed at once, with no database access and no log
        ' entry; an empty disk array, by contrast, returns ok.
        If intCount = 0 Then
            Exit Function
        End If

        Try
            dbCmd.Connection = mMDBConn

            For i = 0 To intCount - 1
                strSQL = " InSert Into 監視データサービス ( "

                strSQL = strSQL & "  computer_name"
                strSQL = strSQL & " ,search_date"
                strSQL = strSQL & " ,service_name"
                strSQL = strSQL & " ,stat_flg"
                strSQL = strSQL & " ,install_service_flg"
                strSQL = strSQL & " ) Values ("

                strSQL = strSQL & "  ?"
                strSQL = strSQL & " ,'" & Format(infService(i).datSearch, mFORMAT_YMDHMS) & "'"
                ' Second placeholder, for the service name, bound after the computer name.
                strSQL = strSQL & " ,?"
                strSQL = strSQL & " , " & infService(i).intStatflg.ToString()
                strSQL = strSQL & " , " & infService(i).intInstallflg.ToString()

                strSQL = strSQL & " ) "


                dbCmd.CommandText = strSQL
                ' Cleared on each pass so the two parameters added below line up with the two ?
                ' marks.
                dbCmd.Parameters.Clear()
                dbCmd.Parameters.AddWithValue("@computer_name", If(infService(i).strComputerName, ""))
                ' The service name is stored with one trailing space appended, e.g. a name of
                ' Spooler becomes "Spooler ".
                dbCmd.Parameters.AddWithValue("@service_name", infService(i).strServiceName & " ")
                dbCmd.ExecuteNonQuery()
            Next i

            ' Reached only after every service row was inserted.
            MDBPutDataInfoService = eRetCode.ok

        Catch ex As Exception
            PutLog("MDBPutDataInfoService.でエラーがありました.", False, True, True)
            PutLog("MDBPutDataInfoService.MESSAGE : " & ex.Message.ToString(), False, True, True)

        Finally
            dbCmd.Dispose()
        End Try

    End Function

#End Region

#End Region
End Module
