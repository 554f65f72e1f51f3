Imports System.Windows.Forms

Public Module basCommForm

    ''' <summary>
    ''' Reads (eGet) or saves (eSave) the form's size (bolSize), window state (bolWindowState) and
    ''' position (bolLocation) in Setting/&lt;program&gt;_&lt;form&gt;_Window.ini. A position off every
    ''' screen is not restored.
    ''' </summary>
    Public Sub pGetSaveFormSetting(ByVal enumGetSave As basComm.eGetSave, ByVal frm As Form,
                                   ByVal bolSize As Boolean, ByVal bolWindowState As Boolean, ByVal bolLocation As Boolean,
                                   Optional ByVal bolReserve1 As Boolean = False, Optional ByVal bolReserve2 As Boolean = False,
                                   Optional ByVal bolReserve3 As Boolean = False, Optional ByVal bolReserve4 As Boolean = False)
        Dim strFile As String = basFile.pAdd_PathFileNet(basFile.pGetPath2NasubyAppSettingExeRoute(),
                                                         basFile.pGetApp2RouteExecuteName() & "_" & frm.Name & "_Window.ini")
        Try
            If enumGetSave = basComm.eGetSave.eSave Then
                Using sw As New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    Dim objBounds As Drawing.Rectangle = If(frm.WindowState = FormWindowState.Normal, frm.Bounds, frm.RestoreBounds)
                    If bolLocation Then sw.WriteLine("LEFT:" & objBounds.Left & vbCrLf & "TOP:" & objBounds.Top)
                    If bolSize Then sw.WriteLine("WIDTH:" & objBounds.Width & vbCrLf & "HEIGHT:" & objBounds.Height)
                    If bolWindowState Then sw.WriteLine("STATE:" & CInt(frm.WindowState))
                End Using
                Exit Sub
            End If

            If Not IO.File.Exists(strFile) Then Exit Sub
            Dim objValue As New Dictionary(Of String, Integer)
            For Each strLine As String In IO.File.ReadAllLines(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
                Dim intPos As Integer = strLine.IndexOf(":")
                If intPos > 0 Then objValue(strLine.Substring(0, intPos)) = CInt(basComm.pIn2Number(strLine.Substring(intPos + 1)))
            Next
            If bolLocation AndAlso objValue.ContainsKey("LEFT") AndAlso objValue.ContainsKey("TOP") Then
                Dim objPoint As New Drawing.Point(objValue("LEFT"), objValue("TOP"))
                For Each objScreen As Screen In Screen.AllScreens
                    If objScreen.WorkingArea.Contains(objPoint) Then
                        frm.StartPosition = FormStartPosition.Manual
                        frm.Location = objPoint
                    End If
                Next
            End If
            If bolSize AndAlso objValue.ContainsKey("WIDTH") AndAlso objValue.ContainsKey("HEIGHT") Then
                frm.Size = New Drawing.Size(objValue("WIDTH"), objValue("HEIGHT"))
            End If
            If bolWindowState AndAlso objValue.ContainsKey("STATE") Then
                frm.WindowState = CType(objValue("STATE"), FormWindowState)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows (bolShow) or hides the message label in the middle of the form, then lets the form
    ''' paint intDoEvents times.
    ''' </summary>
    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMsg As String, ByVal intDoEvents As Integer)
        lbl.Text = strMsg
        lbl.TextAlign = Drawing.ContentAlignment.MiddleCenter
        lbl.Left = (frm.ClientSize.Width - lbl.Width) \ 2
        lbl.Top = (frm.ClientSize.Height - lbl.Height) \ 2
        lbl.Visible = bolShow
        If bolShow Then lbl.BringToFront()
        For intNo As Integer = 1 To intDoEvents
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Enables or disables the form's command buttons (names starting "cmd"); the close button
    ''' only when bolWithClose. With bolCursor the wait cursor shows while they are disabled.
    ''' </summary>
    Public Sub pEnabledCommandBoutton(ByVal frm As Form, ByVal bolEnabled As Boolean, ByVal bolWithClose As Boolean, ByVal bolCursor As Boolean)
        SetCommandEnabled(frm, bolEnabled, bolWithClose)
        If bolCursor Then
            frm.Cursor = If(bolEnabled, Cursors.Default, Cursors.WaitCursor)
        End If
    End Sub

    Private Sub SetCommandEnabled(ByVal objParent As Control, ByVal bolEnabled As Boolean, ByVal bolWithClose As Boolean)
        For Each objCtrl As Control In objParent.Controls
            If TypeOf objCtrl Is Button AndAlso objCtrl.Name.ToLower.StartsWith("cmd") Then
                If bolWithClose OrElse objCtrl.Name.ToLower <> "cmdclose" Then objCtrl.Enabled = bolEnabled
            End If
            SetCommandEnabled(objCtrl, bolEnabled, bolWithClose)
        Next
    End Sub

    ''' <summary>
    ''' Adds an item to the end of the list box, selecting it when bolSelect, scrolling to it when
    ''' bolShowLast and repainting the list when bolRefresh.
    ''' </summary>
    Public Sub pAddListBoxItem(ByVal strItem As String, ByVal lst As ListBox, ByVal bolSelect As Boolean,
                               ByVal bolReserve1 As Boolean, ByVal bolShowLast As Boolean,
                               ByVal bolReserve2 As Boolean, ByVal bolReserve3 As Boolean, ByVal bolReserve4 As Boolean,
                               ByVal bolRefresh As Boolean)
        Dim intNo As Integer = lst.Items.Add(strItem)
        If bolSelect Then lst.SelectedIndex = intNo
        If bolShowLast Then lst.TopIndex = intNo
        If bolRefresh Then lst.Refresh()
    End Sub

End Module
