' Starts the settings window with this program's own command line (for example "COMM", as
' lorviRo's users give it), types each box=value that follows, presses the update button and
' closes the window; prints the message boxes and the error list.
Public Module basFormDriver

    Public Sub Main(ByVal strArgs() As String)
        Dim frm As New lorviRo.frmSetting
        AddHandler frm.Shown, Sub()
                                  For Each strArg As String In strArgs.Skip(1)
                                      Dim strPair() As String = strArg.Split("="c)
                                      Dim objCtrl As Control = frm.Controls.Find(strPair(0), True)(0)
                                      If TypeOf objCtrl Is CheckBox Then
                                          CType(objCtrl, CheckBox).Checked = CBool(strPair(1))
                                      Else
                                          pType(frm, strPair(0), strPair(1))
                                      End If
                                  Next
                                  For Each strMsg As String In pClick(frm, "cmdUpdate")
                                      Console.WriteLine("MSG " & strMsg)
                                  Next
                                  For Each objItem As Object In pCtrl(Of ListBox)(frm, "lstErr").Items
                                      Console.WriteLine("ERR " & objItem.ToString)
                                  Next
                                  frm.Close()
                              End Sub
        Application.Run(frm)
    End Sub

End Module
