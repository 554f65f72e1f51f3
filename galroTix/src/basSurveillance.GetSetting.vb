' Loads monitoring settings into the caller's pinfSetting from a text file of "key:value" lines.
' The caller chooses which file through bolComm. Every field below gets a default first, and then
' each line whose key matches a known constant overwrites one field. Because the structure is
' passed ByRef, the caller sees the defaults and any values read before a failure, even when the
' return value is failed.
Partial Module basSurveillance

    ''' <summary>
    ''' Returns eRetCode.ok when the file is missing, in which case only the defaults are filled,
    ''' and when the file was read to the end. Returns failed only when an exception escapes while
    ''' opening, reading or converting, for example when CInt overflows on a value outside the
    ''' Integer range.
    ''' </summary>
    Public Function pGetSetting( _
            ByVal bolComm As Boolean, _
            ByRef rInfSetting As pinfSetting _
        ) As eRetCode
        ' Stays failed until the Try block finishes, so any exception caught below leaves this
        ' result.
        pGetSetting = eRetCode.failed

        ' bolComm only selects which settings file GetSettingFile returns; the parsing below is
        ' the same for either file.
        Dim strSetFName As String = GetSettingFile(bolComm)

        Dim strBuff As String
        Dim intPos As Integer = 0
        Dim strKey As String
        Dim strSetVal As String = ""
        Dim dblSetVal As Double = 0
        Dim bolSetVal As Boolean = False

        Dim objFile As System.IO.StreamReader = Nothing

        ' Defaults apply to every key that is absent from the file or whose line does not match a
        ' key constant, so a partial file still gives a complete structure.
        With rInfSetting
            .int00_TimeInterValMinute = 30              'データ取得タイミング 分
            .int01_Send_Err_Count = 3                   '送信判定 エラー発生の時は通報
            .int02_CPUPar = 90
            .int03_MemoryPar = 90
            .int04_Network_SendPar = 90
            .int05_Network_ReceivedPar = 90
            .int06_Disk_IOPar = 70
            .int10_DiskCPar = 80
            .int11_DiskOtherPar = 80
            .int12_DiskC_LIMIT_GB = 40       'ディスクの空き容量　の下限GB
            .int13_DiskOther_LIMIT_GB = 40
            .int15_LanSpeedMaxMB = 100                  'LANの通信速度最大　MB

            .int02_CPUHour = 0
            .int03_MemoryHour = 0
            .int04_Network_SendHour = 0
            .int05_Network_ReceivedHour = 0
            .int06_Disk_IOHour = 0
            .int10_DiskCHour = 0

            .int02_CPUMinute = 0
            .int03_MemoryMinute = 0
            .int04_Network_SendMinute = 0
            .int05_Network_ReceivedMinute = 0
            .int06_Disk_IOMinute = 0
            .int10_DiskCMinute = 0

            .bol00_COMM_TIME_INTERVAL_MINUTE = False
            .bol01_COMM_SEND_ERR_COUNT = False

            .bol02_COMM_CPU = False
            .bol03_COMM_MEMORY = False
            .bol04_COMM_NETWORK_SEND = False      'NETWORK Send
            .bol05_COMM_NETWORK_RECEIVED = False  'NETWORK Received 
            .bol06_COMM_DISK_IO = False           'DISK IO
            .bol10_COMM_DISK_C = False
            .bol11_COMM_DISK_OTHER = False
            .bol14_COMM_PAGING_FILE = False
            .bol15_COMM_LAN_SPEED_MAX_MB = False
            .bol20_COMM_MAIL_SETTING = False

            .str21_ShareFolderSetting = ""
            .str22_ShareFolderSendLogFolder = ""

            .int51_LogDeleteMonth = 12

        End With

        Try
            ' A missing file is logged but not treated as an error; the function falls through to
            ' return ok with the defaults.
            pRetVal = pChk_File(strSetFName)
            If pRetVal = eRetCode.failed Then
                PutLog("GetSetting.でエラーがありました.", False, True, True)
                PutLog("GetSetting.指定ファイルが存在しない.", False, True, True)
                PutLog("GetSetting." & strSetFName, False, True, True)
            Else

                ' The file is decoded as Shift-JIS, so it must be saved in that encoding for any
                ' non-ASCII text in the folder values to read correctly.
                objFile = New System.IO.StreamReader(strSetFName,
                                    System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    ' ReadLine gives Nothing at end of file. In VB a Nothing string compares equal
                    ' to "", so the end-of-file pass takes the Nop branch and the loop condition
                    ' then stops the loop.
                    strBuff = objFile.ReadLine()
                    If strBuff = "" Then
                        'Nop
                    Else
                        ' InStr finds the first colon, 1-based, so values may themselves contain
                        ' colons. For example, "ABC:C:\log" gives intPos 4, key "ABC:" and value
                        ' "C:\log".
                        intPos = InStr(strBuff, ":")
                        If intPos > 0 Then
                            ' The key keeps its trailing colon, so a line only matches a constant
                            ' that includes the colon. Lines without a colon are skipped entirely.
                            strKey = Mid(strBuff, 1, intPos)           'キーまで
                            ' The value is not trimmed, so " TRUE" or "30 " are compared and
                            ' parsed with their spaces.
                            strSetVal = Mid(strBuff, intPos + 1)       '値
                            ' The value is read three ways, as Boolean, number and raw string, and
                            ' the matched key decides which form is stored. Only a
                            ' case-insensitive exact "TRUE" is True; any other text, including
                            ' "1", is False.
                            If UCase(strSetVal) = "TRUE" Then
                                bolSetVal = True
                            Else
                                bolSetVal = False
                            End If

                            ' Runs for every line, including the string and Boolean keys, so the
                            ' numeric conversion result here is computed even when it is unused.
                            dblSetVal = pIn2Number(strSetVal)

                            With rInfSetting
                                ' Keys not listed here are ignored. If a key appears twice, the
                                ' later line wins because each match simply overwrites the field.
                                Select Case strKey
                                    Case KEY_00_TIME_INTERVAL_MINUTE
                                        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5
                                        ' becomes 4. A value beyond the Integer range throws
                                        ' OverflowException, which ends the read with failed.
                                        .int00_TimeInterValMinute = CInt(dblSetVal)
                                    Case KEY_01_SEND_ERR_COUNT
                                        .int01_Send_Err_Count = CInt(dblSetVal)
                                    Case KEY_02_CPU_PAR
                                        .int02_CPUPar = CInt(dblSetVal)
                                    Case KEY_03_MEMORY_PAR
                                        .int03_MemoryPar = CInt(dblSetVal)
                                    Case KEY_04_NETWORK_SEND_PAR
                                        .int04_Network_SendPar = CInt(dblSetVal)
                                    Case KEY_05_NETWORK_RECEIVE_PAR
                                        .int05_Network_ReceivedPar = CInt(dblSetVal)
                                    Case KEY_06_DISK_IO_PAR
                                        .int06_Disk_IOPar = CInt(dblSetVal)
                                    Case KEY_10_DISK_C_PAR
                                        .int10_DiskCPar = CInt(dblSetVal)
                                    Case KEY_11_DISK_OTHER_PAR
                                        .int11_DiskOtherPar = CInt(dblSetVal)
                                    Case KEY_12_DISK_C_LIMIT_GB
                                        .int12_DiskC_LIMIT_GB = CInt(dblSetVal)
                                    Case KEY_13_DISK_OTHER_LIMIT_GB
                                        .int13_DiskOther_LIMIT_GB = CInt(dblSetVal)
                                    Case KEY_14_PAGING_FILE
                                        .int14_Paging_File = CInt(dblSetVal)
                                    Case KEY_15_LAN_SPEED_MAX_MB
                                        .int15_LanSpeedMaxMB = CInt(dblSetVal)

                                    Case KEY_02_CPU_HOUR
                                        .int02_CPUHour = CInt(dblSetVal)
                                    Case KEY_03_MEMORY_HOUR
                                        .int03_MemoryHour = CInt(dblSetVal)
                                    Case KEY_04_NETWORK_SEND_HOUR
                                        .int04_Network_SendHour = CInt(dblSetVal)
                                    Case KEY_05_NETWORK_RECEIVE_HOUR
                                        .int05_Network_ReceivedHour = CInt(dblSetVal)
                                    Case KEY_06_DISK_IO_HOUR
                                        .int06_Disk_IOHour = CInt(dblSetVal)
                                    Case KEY_10_DISK_C_HOUR
                                        .int10_DiskCHour = CInt(dblSetVal)

                                    Case KEY_02_CPU_MINUTE
                                        .int02_CPUMinute = CInt(dblSetVal)
                                    Case KEY_03_MEMORY_MINUTE
                                        .int03_MemoryMinute = CInt(dblSetVal)
                                    Case KEY_04_NETWORK_SEND_MINUTE
                                        .int04_Network_SendMinute = CInt(dblSetVal)
                                    Case KEY_05_NETWORK_RECEIVE_MINUTE
                                        .int05_Network_ReceivedMinute = CInt(dblSetVal)
                                    Case KEY_06_DISK_IO_MINUTE
                                        .int06_Disk_IOMinute = CInt(dblSetVal)
                                    Case KEY_10_DISK_C_MINUTE
                                        .int10_DiskCMinute = CInt(dblSetVal)

                                    Case KEY_21_SHAER_FOLDER
                                        ' Folder settings keep the raw text after the first colon,
                                        ' so a path such as C:\share survives intact.
                                        .str21_ShareFolderSetting = strSetVal
                                    Case KEY_22_SEND_ON_LOG_FOLDER
                                        .str22_ShareFolderSendLogFolder = strSetVal

                                    Case KEY_COMM_00_TIME_INTERVAL_MINUTE
                                        .bol00_COMM_TIME_INTERVAL_MINUTE = bolSetVal
                                    Case KEY_COMM_01_SEND_ERR_COUNT
                                        .bol01_COMM_SEND_ERR_COUNT = bolSetVal
                                    Case KEY_COMM_02_CPU
                                        .bol02_COMM_CPU = bolSetVal
                                    Case KEY_COMM_03_MEMORY
                                        .bol03_COMM_MEMORY = bolSetVal
                                    Case KEY_COMM_04_NETWORK_SEND
                                        .bol04_COMM_NETWORK_SEND = bolSetVal
                                    Case KEY_COMM_05_NETWORK_RECEIVE
                                        .bol05_COMM_NETWORK_RECEIVED = bolSetVal
                                    Case KEY_COMM_06_DISK_IO
                                        .bol06_COMM_DISK_IO = bolSetVal
                                    Case KEY_COMM_10_DISK_C
                                        .bol10_COMM_DISK_C = bolSetVal
                                    Case KEY_COMM_11_DISK_OTHER
                                        .bol11_COMM_DISK_OTHER = bolSetVal
                                    Case KEY_COMM_14_PAGING_FILE
                                        .bol14_COMM_PAGING_FILE = bolSetVal
                                    Case KEY_COMM_15_LAN_SPEED_MAX_MB
                                        .bol15_COMM_LAN_SPEED_MAX_MB = bolSetVal
                                    Case KEY_COMM_20_COMM_MAIL_SETTING
                                        .bol20_COMM_MAIL_SETTING = bolSetVal

                                End Select
                            End With

                        End If
                    End If
                Loop Until strBuff Is Nothing

                ' The file is closed only on the normal path; the Catch closes it when an
                ' exception interrupts the read.
                objFile.Close()
            End If

            pGetSetting = eRetCode.ok
        Catch ex As Exception
            PutLog("GetSetting.でエラーがありました.", False, True, True)
            PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)
            ' objFile is Nothing here if the exception came before or during the StreamReader
            ' constructor, so the check avoids calling Close on Nothing.
            If objFile IsNot Nothing Then objFile.Close()
        End Try

    End Function

End Module
