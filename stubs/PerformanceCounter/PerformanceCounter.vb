' Stand-in for the Windows performance counters (not on Linux): the three counters galroTix reads,
' measured from /proc. Processor and LogicalDisk "% Idle Time" "_Total" give the idle share of the
' time since the previous NextValue (0 on the first call, as on Windows); System "System Up Time"
' gives the seconds since the machine started. galroTix compiles this file, so its lines bind
' here rather than to System.dll's class of the same name.
Namespace Global.System.Diagnostics

    Friend Class PerformanceCounter
        Inherits System.ComponentModel.Component

        Public Property CategoryName As String = ""
        Public Property CounterName As String = ""
        Public Property InstanceName As String = ""

        ' Busy and total time at the previous reading (-1: none yet), and the value last given.
        Private mdblLastBusy As Double = -1
        Private mdblLastTotal As Double = -1
        Private msgnValue As Single = 0

        Public Sub New()
        End Sub

        Public Sub New(ByVal strCategoryName As String, ByVal strCounterName As String)
            CategoryName = strCategoryName
            CounterName = strCounterName
        End Sub

        Public Function NextValue() As Single
            Dim dblBusy As Double = 0
            Dim dblTotal As Double = 0

            Select Case CategoryName & "\" & CounterName
                Case "System\System Up Time"
                    Return CSng(ReadNumbers("/proc/uptime")(0))
                Case "Processor\% Idle Time"
                    ' cpu user nice system idle iowait irq softirq steal: idle and iowait are idle time.
                    Dim dblTime() As Double = ReadNumbers("/proc/stat")
                    For intNo As Integer = 0 To 7
                        dblTotal += dblTime(intNo)
                    Next
                    dblBusy = dblTotal - dblTime(3) - dblTime(4)
                Case "LogicalDisk\% Idle Time"
                    ' Milliseconds each disk was busy (the 10th figure), against the time passed on every disk.
                    Dim intDisks As Integer = 0
                    For Each strLine As String In IO.File.ReadAllLines("/proc/diskstats")
                        Dim strField() As String = strLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        If IO.Directory.Exists("/sys/block/" & strField(2) & "/device") = False Then Continue For
                        dblBusy += Double.Parse(strField(12))
                        intDisks += 1
                    Next
                    dblTotal = DateTime.UtcNow.Ticks / TimeSpan.TicksPerMillisecond * Math.Max(intDisks, 1)
                Case Else
                    Throw New InvalidOperationException("Counter not found: " & CategoryName & "\" & CounterName)
            End Select

            ' A call that comes before any time was counted keeps the last value and the last reading.
            If mdblLastTotal < 0 OrElse dblTotal > mdblLastTotal Then
                If mdblLastTotal >= 0 Then
                    msgnValue = CSng(100 - (dblBusy - mdblLastBusy) / (dblTotal - mdblLastTotal) * 100)
                End If
                mdblLastBusy = dblBusy
                mdblLastTotal = dblTotal
            End If
            Return msgnValue
        End Function

        ' The numbers of a /proc file's first line, its leading name (as "cpu") left out.
        Private Function ReadNumbers(ByVal strFile As String) As Double()
            Dim lstRet As New List(Of Double)
            For Each strField As String In IO.File.ReadAllLines(strFile)(0).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim dblValue As Double
                If Double.TryParse(strField, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblValue) Then lstRet.Add(dblValue)
            Next
            Return lstRet.ToArray
        End Function

    End Class

End Namespace
