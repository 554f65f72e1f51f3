' Stand-in for Windows' command interpreter (cmd.exe), which this machine lacks: "cmd /c <file>"
' carries out the file's COPY "from" "to" [/Y] lines; REM, ECHO, CLS, exit and blank lines are
' passed over. The exit code is 1 when a COPY failed or a line is not understood.
Imports System.Text.RegularExpressions

Module basCmd

    Public Function Main(ByVal strArgs() As String) As Integer
        Dim intRet As Integer = 0
        If strArgs.Length < 2 OrElse strArgs(0).ToUpper <> "/C" Then
            Console.Error.WriteLine("usage: cmd /c <batch file>")
            Return 1
        End If
        For Each strLine As String In IO.File.ReadAllLines(String.Join(" ", strArgs, 1, strArgs.Length - 1).Trim(""""c), System.Text.Encoding.GetEncoding("Shift-JIS"))
            Dim strWord As String = strLine.Trim.Split(" "c)(0).ToUpper
            Select Case strWord
                Case "", "REM", "ECHO", "CLS", "EXIT"
                Case "COPY"
                    Dim objMatch As Match = Regex.Match(strLine, "^\s*COPY\s+""([^""]+)""\s+""([^""]+)""\s*(/Y)?\s*$", RegexOptions.IgnoreCase)
                    Try
                        IO.File.Copy(objMatch.Groups(1).Value, objMatch.Groups(2).Value, objMatch.Groups(3).Success)
                        Console.WriteLine("        1 file(s) copied.")
                    Catch ex As Exception
                        Console.Error.WriteLine(ex.Message)
                        intRet = 1
                    End Try
                Case Else
                    Console.Error.WriteLine("not understood: " & strLine)
                    intRet = 1
            End Select
        Next
        Return intRet
    End Function

End Module
