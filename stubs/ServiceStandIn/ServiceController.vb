' Stand-in for the Windows service manager (not on Linux): System.ServiceProcess's
' ServiceController lists this machine's services through Debian's "service --status-all", one
' per init script. "[ + ]" is Running, anything else Stopped; the script's name is the display name.
Imports System.Text.RegularExpressions

Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        Running = 4
    End Enum

    Public Class ServiceController

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Status As ServiceControllerStatus

        Private Sub New(ByVal strName As String, ByVal eStatus As ServiceControllerStatus)
            DisplayName = strName
            Status = eStatus
        End Sub

        Public Shared Function GetServices() As ServiceController()
            Dim lstRet As New List(Of ServiceController)
            ' "[ ? ]" lines (no status known) go to stderr, so both streams are read as one.
            Dim objInfo As New ProcessStartInfo("sh", "-c ""service --status-all 2>&1""") With {
                .UseShellExecute = False, .RedirectStandardOutput = True}
            Using objProc As Process = Process.Start(objInfo)
                Dim strOut As String = objProc.StandardOutput.ReadToEnd()
                objProc.WaitForExit()
                For Each objMatch As Match In Regex.Matches(strOut, "^\s*\[ (.) \]\s+(\S+)\s*$", RegexOptions.Multiline)
                    lstRet.Add(New ServiceController(objMatch.Groups(2).Value,
                        If(objMatch.Groups(1).Value = "+", ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)))
                Next
            End Using
            Return lstRet.ToArray
        End Function

    End Class

End Namespace
