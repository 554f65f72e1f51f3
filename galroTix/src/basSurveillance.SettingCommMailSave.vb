' Loads and saves the monitoring settings as Shift-JIS text files of key-value lines, where each
' key constant is written directly before its value and the readers split each line at its first
' colon. pSaveSetting writes either the local or the shared file, choosing by bolComm, and only
' the local file receives the per-item flag lines. pGetSettingComm reads the shared file but
' copies a value into the settings only when the matching flag in the passed settings is already
' True, so those flags must be set before it is called. pGetSettingMail resets the mail and SMTP
' fields to defaults and then overlays whatever its file holds, with the password kept
' Base64-encoded between marker strings.
Option Strict Off
Option Explicit On

Imports System.IO
Imports galroTix.basFile
Imports galroTix.basComm


Partial Module basSurveillance



    '-------------------------------------------------------------------------------
    '	機能：　設定ファイルを読み込む
    '-------------------------------------------------------------------------------
    Public Function pGetSettingComm(ByRef rInfSetting As pinfSetting) As eRetCode

        ' Starts as failed, and only the last statement of the Try block sets ok, so any exception
        ' while reading leaves the result failed.
        pGetSettingComm = eRetCode.failed

        Dim strPathSetting As String

        strPathSetting = pGetPathSetting()

        Dim strFilePathSetting As String
        Dim strFilePathSettingTemp As String

        strFilePathSetting = pAdd_PathFileNet(strPathSetting, pFILE_SETTING_COMM)
        ' The temporary copy sits beside the settings file under the same name with ".temp"
        ' appended, and is used only by the recovery step below.
        strFilePathSettingTemp = strFilePathSetting & ".temp"

        Dim stRead As String
        Dim iPos As Integer = 0
        Dim strKey As String
        Dim strVal As String = ""
        Dim dblVal As Double = 0.0#
        Dim blVal As Boolean = False


        Dim sR As StreamReader = Nothing

        Try


            ' When the settings file is missing but the .temp copy exists, the copy is renamed to
            ' the settings file name so it can still be read. When neither exists nothing happens
            ' here. pRetVal is not declared in this function, so each check overwrites a value
            ' held outside it.
            pRetVal = pChk_File(strFilePathSetting)
            If pRetVal = eRetCode.failed Then

                pRetVal = pChk_File(strFilePathSettingTemp)
                If pRetVal = eRetCode.failed Then
                    ' なにもしない
                Else
                    pFileRename(strFilePathSettingTemp, strFilePathSetting, False)
                End If
            Else

            End If

            ' The file is checked again after the possible rename. If it is still missing, the
            ' problem is only logged, rInfSetting is left untouched, and the function still goes
            ' on to return ok.
            pRetVal = pChk_File(strFilePathSetting)
            If pRetVal = eRetCode.failed Then
                PutLog("GetSetting.でエラーがありました.", False, True, True)
                PutLog("GetSetting.指定ファイルが存在しない.", False, True, True)
                PutLog("GetSetting." & strFilePathSetting, False, True, True)
            Else

                ' Shift-JIS is the same encoding pSaveSetting writes with, so non-ASCII values
                ' such as folder paths read back unchanged.
                sR = New System.IO.StreamReader(strFilePathSetting, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do

                    ' ReadLine returns Nothing at end of file. VB string comparison treats Nothing
                    ' as equal to "", so that last pass takes the empty branch and the Loop Until
                    ' test then ends the loop.
                    stRead = sR.ReadLine

                    If stRead = "" Then
                    Else

                        ' Lines with no colon are skipped, and so are blank lines.
                        iPos = InStr(stRead, ":")
                        If iPos > 0 Then

                            ' The key keeps its colon. For example, the line "X:15" gives iPos 2,
                            ' strKey "X:" and strVal "15", so a key constant matches only if it
                            ' ends with the colon. Only the first colon splits the line, so a
                            ' value may itself contain colons, as a path can. Header lines
                            ' starting with "#" are split the same way and are used only if the
                            ' text before their colon equals a key.
                            strKey = Mid(stRead, 1, iPos)
                            strVal = Mid(stRead, iPos + 1)

                            If UCase(strVal) = "TRUE" Then
                                blVal = True
                            Else
                                blVal = False
                            End If
                            ' Every line is converted to a number whatever its key. The string
                            ' keys below use strVal and ignore dblVal.
                            dblVal = pIn2Number(strVal)

                            ' In each case below, the value is copied only when the matching flag
                            ' in rInfSetting is True. Otherwise the value already in rInfSetting
                            ' stays, so the flags decide which items the shared file overrides.
                            ' Keys not listed here are ignored.
                            Select Case strKey
                                Case KEY_00_TIME_INTERVAL_MINUTE
                                    If rInfSetting.bol00_COMM_TIME_INTERVAL_MINUTE Then
                                        rInfSetting.int00_TimeInterValMinute = dblVal
                                    End If

                                Case KEY_01_SEND_ERR_COUNT
                                    If rInfSetting.bol01_COMM_SEND_ERR_COUNT Then
                                        rInfSetting.int01_Send_Err_Count = dblVal
                                    End If

                                Case KEY_02_CPU_PAR
                                    If rInfSetting.bol02_COMM_CPU Then
                                        rInfSetting.int02_CPUPar = dblVal
                                    End If

                                Case KEY_03_MEMORY_PAR
                                    If rInfSetting.bol03_COMM_MEMORY Then
                                        rInfSetting.int03_MemoryPar = dblVal
                                    End If

                                Case KEY_04_NETWORK_SEND_PAR
                                    If rInfSetting.bol04_COMM_NETWORK_SEND Then
                                        rInfSetting.int04_Network_SendPar = dblVal
                                    End If

                                Case KEY_05_NETWORK_RECEIVE_PAR
                                    If rInfSetting.bol05_COMM_NETWORK_RECEIVED Then
                                        rInfSetting.int05_Network_ReceivedPar = dblVal
                                    End If

                                Case KEY_06_DISK_IO_PAR
                                    If rInfSetting.bol06_COMM_DISK_IO Then
                                        rInfSetting.int06_Disk_IOPar = dblVal
                                    End If

                                Case KEY_10_DISK_C_PAR
                                    If rInfSetting.bol10_COMM_DISK_C Then
                                        rInfSetting.int10_DiskCPar = dblVal
                                    End If

                                Case KEY_11_DISK_OTHER_PAR
                                    If rInfSetting.bol11_COMM_DISK_OTHER Then
                                        rInfSetting.int11_DiskOtherPar = dblVal
                                    End If

                                ' The drive C limit has no flag of its own and follows the drive C
                                ' flag, as the limit for other drives below follows the
                                ' other-drives flag.
                                Case KEY_12_DISK_C_LIMIT_GB
                                    If rInfSetting.bol10_COMM_DISK_C Then
                                        rInfSetting.int12_DiskC_LIMIT_GB = dblVal
                                    End If

                                Case KEY_13_DISK_OTHER_LIMIT_GB
                                    If rInfSetting.bol11_COMM_DISK_OTHER Then
                                        rInfSetting.int13_DiskOther_LIMIT_GB = dblVal
                                    End If

                                Case KEY_14_PAGING_FILE
                                    If rInfSetting.bol14_COMM_PAGING_FILE Then
                                        rInfSetting.int14_Paging_File = dblVal
                                    End If

                                Case KEY_15_LAN_SPEED_MAX_MB
                                    If rInfSetting.bol15_COMM_LAN_SPEED_MAX_MB Then
                                        rInfSetting.int15_LanSpeedMaxMB = dblVal
                                    End If

                                ' Both shared-folder strings are taken as the raw text after the
                                ' colon, and both are gated by the mail-setting flag rather than a
                                ' flag of their own.
                                Case KEY_21_SHAER_FOLDER
                                    If rInfSetting.bol20_COMM_MAIL_SETTING Then
                                        rInfSetting.str21_ShareFolderSetting = strVal
                                    End If

                                Case KEY_22_SEND_ON_LOG_FOLDER
                                    If rInfSetting.bol20_COMM_MAIL_SETTING Then
                                        rInfSetting.str22_ShareFolderSendLogFolder = strVal
                                    End If

                                ' Applied regardless of any flag, and clamped to the range 1–99.
                                ' For example, 0 or a negative value becomes 12, 150 becomes 99,
                                ' and 6 stays 6.
                                Case KEY_51_LOG_DELET_MONTH         'ログ削除期間 12(月)
                                    If dblVal <= 0 Then
                                        dblVal = 12 '月
                                    End If
                                    If dblVal > 99 Then
                                        dblVal = 99
                                    End If
                                    rInfSetting.int51_LogDeleteMonth = dblVal

                                ' Each hour value is gated by the same flag as the percentage for
                                ' the same item. The minute values further down follow the same
                                ' rule.
                                Case KEY_02_CPU_HOUR
                                    If rInfSetting.bol02_COMM_CPU Then
                                        rInfSetting.int02_CPUHour = dblVal
                                    End If

                                Case KEY_03_MEMORY_HOUR
                                    If rInfSetting.bol03_COMM_MEMORY Then
                                        rInfSetting.int03_MemoryHour = dblVal
                                    End If

                                Case KEY_04_NETWORK_SEND_HOUR
                                    If rInfSetting.bol04_COMM_NETWORK_SEND Then
                                        rInfSetting.int04_Network_SendHour = dblVal
                                    End If

                                Case KEY_05_NETWORK_RECEIVE_HOUR
                                    If rInfSetting.bol05_COMM_NETWORK_RECEIVED Then
                                        rInfSetting.int05_Network_ReceivedHour = dblVal
                                    End If

                                Case KEY_06_DISK_IO_HOUR
                                    If rInfSetting.bol06_COMM_DISK_IO Then
                                        rInfSetting.int06_Disk_IOHour = dblVal
                                    End If

                                Case KEY_10_DISK_C_HOUR
                                    If rInfSetting.bol10_COMM_DISK_C Then
                                        rInfSetting.int10_DiskCHour = dblVal
                                    End If

                                Case KEY_02_CPU_MINUTE
                                    If rInfSetting.bol02_COMM_CPU Then
                                        rInfSetting.int02_CPUMinute = dblVal
                                    End If

                                Case KEY_03_MEMORY_MINUTE
                                    If rInfSetting.bol03_COMM_MEMORY Then
                                        rInfSetting.int03_MemoryMinute = dblVal
                                    End If

                                Case KEY_04_NETWORK_SEND_MINUTE
                                    If rInfSetting.bol04_COMM_NETWORK_SEND Then
                                        rInfSetting.int04_Network_SendMinute = dblVal
                                    End If

                                Case KEY_05_NETWORK_RECEIVE_MINUTE
                                    If rInfSetting.bol05_COMM_NETWORK_RECEIVED Then
                                        rInfSetting.int05_Network_ReceivedMinute = dblVal
                                    End If

                                Case KEY_06_DISK_IO_MINUTE
                                    If rInfSetting.bol06_COMM_DISK_IO Then
                                        rInfSetting.int06_Disk_IOMinute = dblVal
                                    End If

                                Case KEY_10_DISK_C_MINUTE
                                    If rInfSetting.bol10_COMM_DISK_C Then
                                        rInfSetting.int10_DiskCMinute = dblVal
                                    End If

                            End Select

                        End If
                    End If
                Loop Until stRead Is Nothing

                ' Closed here on the normal path. The Catch block closes the reader if an
                ' exception occurs before this line.
                sR.Close()

            End If

            ' Reached both after a full read and when the file was missing.
            pGetSettingComm = eRetCode.ok
        Catch ex As Exception
            ' Any fields assigned before the exception keep their new values, while the function
            ' returns failed.
            PutLog("GetSetting.でエラーがありました.", False, True, True)
            PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)
            If sR IsNot Nothing Then sR.Close()
        End Try

    End Function


    '-------------------------------------------------------------------------------
    '	機能：　設定ファイルを読み込む
    '-------------------------------------------------------------------------------
    Public Sub pGetSettingMail(bolComm As Boolean, ByRef rinfSetting As pinfSetting)

        Dim strFileMailSetting As String
        ' GetSettingFile chooses the file from bolComm. There is no existence check here, so a
        ' missing file throws inside the Try block and is only logged.
        strFileMailSetting = GetSettingFile(bolComm)


        Dim stRead As String
        Dim iPos As Integer = 0
        Dim strKey As String
        Dim strVal As String = ""
        Dim dblVal As Double = 0.0#
        Dim blVal As Boolean = False

        Dim sR As StreamReader = Nothing

        ' The defaults are set before reading. A key absent from the file therefore ends up with
        ' these values, not with whatever rInfSetting held before. For example, a file with no
        ' port line leaves port 25.
        rinfSetting.bol60_SendMailFlg = False
        rinfSetting.bol61_SendMailTestStatus = False
        rinfSetting.str62_SubjectString = "※通知※"
        rinfSetting.str70_SMTP_SERVER = ""
        rinfSetting.str71_SMTP_USER = ""
        rinfSetting.str72_SMTP_PASSWORD = ""
        rinfSetting.bol73_SMTP_SSL = False
        rinfSetting.int74_SMTP_PORT = 25
        rinfSetting.str80_MAIL_TO = ""
        rinfSetting.str81_MAIL_FROM = ""


        Try



            sR = New System.IO.StreamReader(strFileMailSetting, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Do

                stRead = sR.ReadLine

                If stRead = "" Then
                Else

                    iPos = InStr(stRead, ":")
                    If iPos > 0 Then

                        strKey = Mid(stRead, 1, iPos)
                        strVal = Mid(stRead, iPos + 1)

                        ' The text is compared after upper-casing, so "True", as written by
                        ' Boolean.ToString in pSaveSetting, becomes "TRUE" and matches. Any other
                        ' text, including one with surrounding spaces, gives False.
                        If UCase(strVal) = "TRUE" Then
                            blVal = True
                        Else
                            blVal = False
                        End If
                        ' Only the port uses the number in this function; the other keys take
                        ' blVal or strVal.
                        dblVal = pIn2Number(strVal)

                        Select Case strKey
                            Case KEY_60_SEND_MAIL_FLG
                                rinfSetting.bol60_SendMailFlg = blVal

                            Case KEY_61_SEND_MAIL_TEST_SATUS
                                rinfSetting.bol61_SendMailTestStatus = blVal

                            Case KEY_62_SEND_SUBJECT
                                rinfSetting.str62_SubjectString = strVal

                            Case KEY_70_SMTP_SERVER
                                rinfSetting.str70_SMTP_SERVER = strVal

                            Case KEY_71_SMTP_USER
                                rinfSetting.str71_SMTP_USER = strVal

                            Case KEY_72_SMTP_PASSWORD
                                ' The stored value is Base64 of the UTF-8 password wrapped in
                                ' mCHAR_ADD on both sides. Decoding and then Replace undo that
                                ' wrapping; Replace removes every occurrence of mCHAR_ADD, not
                                ' just the two at the ends.
                                rinfSetting.str72_SMTP_PASSWORD = pBase64Decord(strVal, "UTF-8")
                                rinfSetting.str72_SMTP_PASSWORD = rinfSetting.str72_SMTP_PASSWORD.Replace(mCHAR_ADD, "")

                            Case KEY_73_SMTP_SSL
                                rinfSetting.bol73_SMTP_SSL = blVal

                            Case KEY_74_SMTP_PORT
                                rinfSetting.int74_SMTP_PORT = dblVal

                            Case KEY_80_MAIL_TO
                                rinfSetting.str80_MAIL_TO = strVal

                            Case KEY_81_MAIL_FROM
                                rinfSetting.str81_MAIL_FROM = strVal

                        End Select

                    End If
                End If
            Loop Until stRead Is Nothing

            ' Closed on the normal path; the Catch block closes the reader if an exception occurs
            ' first.
            sR.Close()


        Catch ex As Exception
            ' The Sub returns nothing, so callers cannot tell that reading failed. The fields keep
            ' their defaults or whatever values were read before the exception.
            PutLog("pGetSaveSettingMail.GET.でエラーがありました.", False, True, True)
            PutLog("pGetSaveSettingMail.GET.MESSAGE : " & ex.Message.ToString, False, True, True)
            If sR IsNot Nothing Then sR.Close()
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '	機能：　設定ファイル保存
    '-------------------------------------------------------------------------------
    Public Function pSaveSetting(infSetting As pinfSetting, bolComm As Boolean) As eRetCode

        ' Stays failed until every line has been written and the writer closed.
        pSaveSetting = eRetCode.failed

        Dim strPathSetting As String

        strPathSetting = pGetPathSetting()


        Dim strFilePathSetting As String = ""
        Dim sW As StreamWriter = Nothing

        ' With bolComm False the local file is written. With True the shared file is written,
        ' which is the one pGetSettingComm reads.
        If Not bolComm Then
            strFilePathSetting = pAdd_PathFileNet(strPathSetting, pFILE_SETTING_LOCAL)
        Else
            strFilePathSetting = pAdd_PathFileNet(strPathSetting, pFILE_SETTING_COMM)
        End If

        Try

            ' Append False replaces the whole file on every save, and Shift-JIS matches both
            ' readers.
            sW = New StreamWriter(strFilePathSetting, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' The header lines begin with "#" and contain colons. The readers split them like any
            ' other line, so they stay inert only while no key constant equals the text before
            ' their colon.
            sW.WriteLine("#----+----+----+----+----+----+----+----+----+----+")
            sW.WriteLine("# App      : " & pGetAppExeName())
            sW.WriteLine("# Version  : " & pGetAppVersion(True))
            sW.WriteLine("# FileSave : " & Now.ToString(mFORMAT_YMDHMS))
            sW.WriteLine("#----+----+----+----+----+----+----+----+----+----+")

            sW.WriteLine("")

            ' Key and value are joined with no separator, so each key constant must itself end
            ' with the colon that the readers split on, and the key they extract then matches it
            ' exactly.
            sW.WriteLine(KEY_00_TIME_INTERVAL_MINUTE & infSetting.int00_TimeInterValMinute.ToString)
            sW.WriteLine(KEY_01_SEND_ERR_COUNT & infSetting.int01_Send_Err_Count.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_02_CPU_PAR & infSetting.int02_CPUPar.ToString)
            sW.WriteLine(KEY_03_MEMORY_PAR & infSetting.int03_MemoryPar.ToString)
            sW.WriteLine(KEY_04_NETWORK_SEND_PAR & infSetting.int04_Network_SendPar.ToString)
            sW.WriteLine(KEY_05_NETWORK_RECEIVE_PAR & infSetting.int05_Network_ReceivedPar.ToString)
            sW.WriteLine(KEY_06_DISK_IO_PAR & infSetting.int06_Disk_IOPar.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_10_DISK_C_PAR & infSetting.int10_DiskCPar.ToString)
            sW.WriteLine(KEY_11_DISK_OTHER_PAR & infSetting.int11_DiskOtherPar.ToString)
            sW.WriteLine(KEY_12_DISK_C_LIMIT_GB & infSetting.int12_DiskC_LIMIT_GB.ToString)
            sW.WriteLine(KEY_13_DISK_OTHER_LIMIT_GB & infSetting.int13_DiskOther_LIMIT_GB.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_02_CPU_HOUR & infSetting.int02_CPUHour.ToString)
            sW.WriteLine(KEY_03_MEMORY_HOUR & infSetting.int03_MemoryHour.ToString)
            sW.WriteLine(KEY_04_NETWORK_SEND_HOUR & infSetting.int04_Network_SendHour.ToString)
            sW.WriteLine(KEY_05_NETWORK_RECEIVE_HOUR & infSetting.int05_Network_ReceivedHour.ToString)
            sW.WriteLine(KEY_06_DISK_IO_HOUR & infSetting.int06_Disk_IOHour.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_10_DISK_C_HOUR & infSetting.int10_DiskCHour.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_02_CPU_MINUTE & infSetting.int02_CPUMinute.ToString)
            sW.WriteLine(KEY_03_MEMORY_MINUTE & infSetting.int03_MemoryMinute.ToString)
            sW.WriteLine(KEY_04_NETWORK_SEND_MINUTE & infSetting.int04_Network_SendMinute.ToString)
            sW.WriteLine(KEY_05_NETWORK_RECEIVE_MINUTE & infSetting.int05_Network_ReceivedMinute.ToString)
            sW.WriteLine(KEY_06_DISK_IO_MINUTE & infSetting.int06_Disk_IOMinute.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_10_DISK_C_MINUTE & infSetting.int10_DiskCMinute.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_14_PAGING_FILE & infSetting.int14_Paging_File.ToString)
            sW.WriteLine(KEY_15_LAN_SPEED_MAX_MB & infSetting.int15_LanSpeedMaxMB.ToString)

            sW.WriteLine("")

            sW.WriteLine(KEY_21_SHAER_FOLDER & infSetting.str21_ShareFolderSetting)
            sW.WriteLine(KEY_22_SEND_ON_LOG_FOLDER & infSetting.str22_ShareFolderSendLogFolder)

            sW.WriteLine("")
            ' This line writes nothing. It wraps the password in mCHAR_ADD markers inside the
            ' infSetting parameter, and the line below that writes the SMTP password encodes the
            ' wrapped text; pGetSettingMail strips the markers again.
            infSetting.str72_SMTP_PASSWORD = mCHAR_ADD & infSetting.str72_SMTP_PASSWORD & mCHAR_ADD


            sW.WriteLine("")
            ' Written as held. The 1–99 clamp and the default of 12 are applied only when
            ' pGetSettingComm reads this key back.
            sW.WriteLine(KEY_51_LOG_DELET_MONTH & infSetting.int51_LogDeleteMonth.ToString)

            sW.WriteLine("")
            ' Boolean.ToString gives "True" or "False", which the readers' upper-cased comparison
            ' turns back into the same Boolean.
            sW.WriteLine(KEY_60_SEND_MAIL_FLG & infSetting.bol60_SendMailFlg.ToString())
            sW.WriteLine(KEY_61_SEND_MAIL_TEST_SATUS & infSetting.bol61_SendMailTestStatus.ToString())
            sW.WriteLine(KEY_62_SEND_SUBJECT & infSetting.str62_SubjectString.ToString())


            sW.WriteLine("")
            sW.WriteLine(KEY_70_SMTP_SERVER & infSetting.str70_SMTP_SERVER)
            sW.WriteLine(KEY_71_SMTP_USER & infSetting.str71_SMTP_USER)
            ' Base64 of the wrapped password as UTF-8, the same encoding name pGetSettingMail
            ' passes when decoding.
            sW.WriteLine(KEY_72_SMTP_PASSWORD & pBase64Encord(infSetting.str72_SMTP_PASSWORD, "UTF-8"))
            sW.WriteLine(KEY_73_SMTP_SSL & infSetting.bol73_SMTP_SSL.ToString)
            sW.WriteLine(KEY_74_SMTP_PORT & infSetting.int74_SMTP_PORT.ToString)

            sW.WriteLine("")
            sW.WriteLine(KEY_80_MAIL_TO & infSetting.str80_MAIL_TO)
            sW.WriteLine(KEY_81_MAIL_FROM & infSetting.str81_MAIL_FROM)

            ' The per-item flags are written only to the local file. The shared file carries
            ' values but no flags, and pGetSettingComm relies on flags already held in the
            ' settings it is given.
            If Not bolComm Then

                sW.WriteLine("")

                sW.WriteLine(KEY_COMM_00_TIME_INTERVAL_MINUTE & infSetting.bol00_COMM_TIME_INTERVAL_MINUTE.ToString)
                sW.WriteLine(KEY_COMM_01_SEND_ERR_COUNT & infSetting.bol01_COMM_SEND_ERR_COUNT.ToString)

                sW.WriteLine("")

                sW.WriteLine(KEY_COMM_02_CPU & infSetting.bol02_COMM_CPU.ToString)
                sW.WriteLine(KEY_COMM_03_MEMORY & infSetting.bol03_COMM_MEMORY.ToString)
                sW.WriteLine(KEY_COMM_04_NETWORK_SEND & infSetting.bol04_COMM_NETWORK_SEND.ToString)
                sW.WriteLine(KEY_COMM_05_NETWORK_RECEIVE & infSetting.bol05_COMM_NETWORK_RECEIVED.ToString)
                sW.WriteLine(KEY_COMM_06_DISK_IO & infSetting.bol06_COMM_DISK_IO.ToString)

                sW.WriteLine("")

                sW.WriteLine(KEY_COMM_10_DISK_C & infSetting.bol10_COMM_DISK_C.ToString)
                sW.WriteLine(KEY_COMM_11_DISK_OTHER & infSetting.bol11_COMM_DISK_OTHER.ToString)
                sW.WriteLine(KEY_COMM_14_PAGING_FILE & infSetting.bol14_COMM_PAGING_FILE.ToString)
                sW.WriteLine(KEY_COMM_15_LAN_SPEED_MAX_MB & infSetting.bol15_COMM_LAN_SPEED_MAX_MB.ToString)

                sW.WriteLine(KEY_COMM_20_COMM_MAIL_SETTING & infSetting.bol20_COMM_MAIL_SETTING.ToString)

            Else

            End If


            ' Closing flushes the buffered lines to disk, and ok is set only after that succeeds.
            sW.Close()

            pSaveSetting = eRetCode.ok

        Catch ex As Exception

            ' The failure is logged and the result stays failed. The file may then hold only part
            ' of the settings, because opening the writer had already replaced the previous
            ' contents.
            PutLog("GetSetting.でエラーがありました.", False, True, True)
            PutLog("GetSetting.MESSAGE : " & ex.Message.ToString, False, True, True)


        End Try

    End Function

End Module
