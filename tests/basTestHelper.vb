' Helpers for the tests: run folders, program runs, settings files, database reads and the windows.
Public Module basTestHelper

    ''' <summary>
    ''' The build output two folders above the test binaries; each run folder copies its files.
    ''' </summary>
    Public ReadOnly pPathOut As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "out"))
    ''' <summary>
    ''' The trailing "/" is trimmed so Path.Combine and string joins give a single separator.
    ''' </summary>
    Public ReadOnly pPathBase As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public ReadOnly pSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")

    ' Settings under which no sample goes over a threshold.
    Public ReadOnly pQUIET As String() = {"CPU_PAR:100", "MEMORY_PAR:100", "NETWORK_SEND_PAR:100", "NETWORK_RECEIVE_PAR:100",
        "DISK_IO_PAR:100", "DISK_C_PAR:100", "DISK_OTHER_PAR:100", "DISK_C_LIMIT_GB:0", "DISK_OTHER_LIMIT_GB:0"}

    Public Function pNewFolder() As String
        ' A GUID in the name keeps each test's folder separate inside the shared temp path.
        Dim strPath As String = Path.Combine(Path.GetTempPath(), "galroTixTest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strPath)
        Return strPath
    End Function

    ' A copy of the output folder, where the programs run as their users run them.
    Public Function pNewRunFolder() As String
        Dim strPath As String = pNewFolder()
        ' Only top-level files are copied; Setting is then created empty.
        For Each strFile As String In Directory.GetFiles(pPathOut)
            File.Copy(strFile, Path.Combine(strPath, Path.GetFileName(strFile)))
        Next
        Directory.CreateDirectory(Path.Combine(strPath, "Setting"))
        Return strPath
    End Function

    ' With intNetPid, the program runs in the network and mount namespaces of that process.
    Public Function pRun(ByVal strPath As String, ByVal strExe As String, Optional ByVal strArgs As String = "", Optional ByVal intNetPid As Integer = 0) As String
        ' Without a pid this is "mono galroTix.exe". With pid 1234 it becomes "nsenter -t 1234 -n
        ' -m --wd=<folder> mono galroTix.exe", where --wd sets the working folder inside the
        ' entered mount namespace.
        Dim objInfo As New ProcessStartInfo(If(intNetPid = 0, "mono", "nsenter"), If(intNetPid = 0, "", "-t " & intNetPid & " -n -m --wd=" & strPath & " mono ") & strExe & " " & strArgs) With {
            .WorkingDirectory = strPath, .UseShellExecute = False, .RedirectStandardOutput = True,
            .StandardOutputEncoding = System.Text.Encoding.UTF8}
        Using objProc As Process = Process.Start(objInfo)
            ' Output is read to the end before waiting, so a full pipe cannot stall the child
            ' while the test waits for it to exit.
            Dim strOut As String = objProc.StandardOutput.ReadToEnd()
            ' Allows 120000 ms, that is 2 minutes, before failing.
            Assert.That(objProc.WaitForExit(120000), [Is].True, strExe & " did not end")
            ' The captured output becomes the failure message when the exit code is not 0.
            Assert.That(objProc.ExitCode, [Is].EqualTo(0), strOut)
            Return strOut
        End Using
    End Function

    Public Function pRunGalroTix(ByVal strPath As String, Optional ByVal intNetPid As Integer = 0) As String
        Return pRun(strPath, "galroTix.exe", "", intNetPid)
    End Function

    ' Runs a command line through sh, which must succeed.
    Public Sub pShell(ByVal strCmd As String)
        ' The command goes inside double quotes, so it may hold single quotes, as the veth setup
        ' does, but no double quotes.
        Using objProc As Process = Process.Start(New ProcessStartInfo("sh", "-c """ & strCmd & """") With {.UseShellExecute = False})
            ' This wait has no time limit, unlike pRun's.
            objProc.WaitForExit()
            Assert.That(objProc.ExitCode, [Is].EqualTo(0), strCmd)
        End Using
    End Sub

    Public Sub pWriteSetting(ByVal strPath As String, ByVal strFile As String, ParamArray strLines() As String)
        ' Creates Setting first, so writing also works under pPathBase after pCleanBase has
        ' removed it.
        Directory.CreateDirectory(Path.Combine(strPath, "Setting"))
        File.WriteAllLines(Path.Combine(strPath, "Setting", strFile), strLines, pSJIS)
    End Sub

    Public Function pReadSetting(ByVal strPath As String, ByVal strFile As String) As String()
        Return File.ReadAllLines(Path.Combine(strPath, "Setting", strFile), pSJIS)
    End Function

    ' The database in use: in Setting/ once galroTix has moved it there, beside the exe before.
    Public Function pDbFile(ByVal strPath As String, Optional ByVal strName As String = "datGalroTix.MDB") As String
        Dim strFile As String = Path.Combine(strPath, "Setting", strName)
        ' Setting/ is checked first; the file beside the exe is the fallback before galroTix has
        ' moved it.
        If File.Exists(strFile) Then Return strFile
        Return Path.Combine(strPath, strName)
    End Function

    Public Function pQuery(ByVal strDb As String, ByVal strSQL As String, ParamArray objArgs() As Object) As List(Of Object())
        Dim lstRet As New List(Of Object())
        ' FailIfMissing makes a wrong path raise an error instead of creating an empty database.
        Using objConn As New SqliteConnection("Data Source=" & strDb & ";FailIfMissing=True")
            objConn.Open()
            Using objCmd As SqliteCommand = objConn.CreateCommand()
                objCmd.CommandText = strSQL
                For Each objArg As Object In objArgs
                    ' Parameters are unnamed and bound in order to the "?" marks of the SQL.
                    objCmd.Parameters.Add(New SqliteParameter With {.Value = objArg})
                Next
                Using objReader As SqliteDataReader = objCmd.ExecuteReader()
                    While objReader.Read()
                        Dim objRow(objReader.FieldCount - 1) As Object
                        For intNo As Integer = 0 To objReader.FieldCount - 1
                            ' A NULL column stays Nothing in the row array.
                            If objReader.IsDBNull(intNo) Then
                            ElseIf objReader.GetFieldType(intNo) Is GetType(Date) Then
                                ' Date columns are read as their stored text, so they compare
                                ' directly with pYMD strings.
                                objRow(intNo) = objReader.GetString(intNo)
                            Else
                                ' Other values become invariant text, so numbers compare as "1" or
                                ' "100" whatever the machine's culture.
                                objRow(intNo) = Convert.ToString(objReader.GetValue(intNo), Globalization.CultureInfo.InvariantCulture)
                            End If
                        Next
                        lstRet.Add(objRow)
                    End While
                End Using
            End Using
        End Using
        Return lstRet
    End Function

    Public Function pScalar(ByVal strDb As String, ByVal strSQL As String, ParamArray objArgs() As Object) As String
        Dim lstRows As List(Of Object()) = pQuery(strDb, strSQL, objArgs)
        ' No rows gives Nothing; otherwise the first column of the first row is returned.
        If lstRows.Count = 0 Then Return Nothing
        Return CStr(lstRows(0)(0))
    End Function

    Public Function pYMD(ByVal datValue As Date) As String
        ' 24-hour text, the same form the tests insert and compare for search_date.
        Return datValue.ToString("yyyy/MM/dd HH:mm:ss")
    End Function

    ' Mail delivered to the SMTP server that build.sh starts, whose text holds strToken.
    Public Function pMails(ByVal strToken As String) As List(Of String)
        Dim lstRet As New List(Of String)
        ' Delivered mail lands in the maildir's "new" folder; if that folder is missing the result
        ' is empty.
        Dim strDir As String = Path.Combine(Environment.GetEnvironmentVariable("TEST_MAILDIR"), "new")
        If Directory.Exists(strDir) Then
            For Each strFile As String In Directory.GetFiles(strDir)
                Dim strText As String = File.ReadAllText(strFile)
                If strText.Contains(strToken) Then lstRet.Add(strText)
            Next
        End If
        Return lstRet
    End Function

    ' This machine's init scripts as "service --status-all" shows them, and whether each is running.
    Public Function pServices() As Dictionary(Of String, Boolean)
        Dim dicRet As New Dictionary(Of String, Boolean)
        ' 2>&1 merges error output into the text parsed below.
        Dim objInfo As New ProcessStartInfo("sh", "-c ""service --status-all 2>&1""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using objProc As Process = Process.Start(objInfo)
            For Each strLine As String In objProc.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                ' The first 8 characters, such as " [ + ]  ", are the status mark; the rest is the
                ' name. "[ + ]" means running, and a repeated name keeps its last value.
                dicRet(strLine.Substring(8).Trim) = strLine.Contains("[ + ]")
            Next
        End Using
        Return dicRet
    End Function

    Public ReadOnly Property pSmtpPort As String
        Get
            Return Environment.GetEnvironmentVariable("TEST_SMTP_PORT")
        End Get
    End Property

    '--- windows -------------------------------------------------------------------------------

    Public Function pCtrl(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        ' Searches child controls recursively; index 0 throws if no control has the name.
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    ' Types a value into a box as a user would: the box has the focus while its text changes.
    Public Sub pType(ByVal frm As Form, ByVal strName As String, ByVal strValue As String)
        Dim txt As TextBox = pCtrl(Of TextBox)(frm, strName)
        ' The box takes the focus before its text changes, so handlers that depend on focus behave
        ' as they do for a user.
        frm.ActiveControl = txt
        txt.Text = strValue
    End Sub

    ' Runs objAction; the message boxes it opens are answered with OK and their captions kept.
    Public Function pAnswerDialogs(ByVal objAction As Action) As List(Of String)
        Dim lstMsg As New List(Of String)
        ' This Timer ticks on the UI thread; it keeps firing while a message box runs its own
        ' message loop.
        Dim objTimer As New Timer With {.Interval = 200}
        AddHandler objTimer.Tick, Sub()
                                      ' Message boxes are modal; ToArray takes a snapshot before
                                      ' any of them closes. Setting DialogResult closes a modal
                                      ' form.
                                      For Each objForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                                          lstMsg.Add(objForm.Text)
                                          objForm.DialogResult = DialogResult.OK
                                      Next
                                  End Sub
        objTimer.Start()
        objAction()
        ' Stops answering once the action has returned.
        objTimer.Dispose()
        Return lstMsg
    End Function

    Public Function pClick(ByVal frm As Form, ByVal strName As String) As List(Of String)
        Return pAnswerDialogs(Sub() pCtrl(Of Button)(frm, strName).PerformClick())
    End Function

    ' Drops files or folders on a control, as a user dragging them there.
    Public Sub pDrop(ByVal objCtrl As Control, ParamArray strPaths() As String)
        Dim objArgs As New DragEventArgs(New DataObject(DataFormats.FileDrop, strPaths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        ' OnDragDrop is protected, so it is invoked through reflection, which raises the control's
        ' DragDrop handlers without a real drag.
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objCtrl, {objArgs})
    End Sub

    ' Shows a window and lets its Load and Shown handlers run.
    Public Sub pShow(ByVal frm As Form)
        frm.Show()
        ' Pumps messages 20 times with 10 ms sleeps, about 200 ms in all.
        For intNo As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ' Setting/ and Log/ beside the tests, where the windows opened here keep their files.
    Public Sub pCleanBase()
        For Each strDir As String In {"Setting", "Log"}
            If Directory.Exists(Path.Combine(pPathBase, strDir)) Then Directory.Delete(Path.Combine(pPathBase, strDir), True)
        Next
        For Each strFile As String In {"datGalroTix.MDB", "datGalroTixAll.MDB"}
            ' Overwrites the database copies so every test starts from the built files.
            File.Copy(Path.Combine(pPathOut, strFile), Path.Combine(pPathBase, strFile), True)
        Next
    End Sub

End Module
