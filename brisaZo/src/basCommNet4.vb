''' <summary>
''' Helpers for a Windows Forms program: a wait that keeps the UI message loop running, and a URL
''' decode that falls back to its input.
''' </summary>
Module basCommNet4

    ' Sleepおよび終了待ちDoEvents
    ' 2019/01/16
    Public Sub pSleepDoEvents(mSec As Long)
        Dim i As Long

        ' Waits in 10 ms slices, so mSec 25 runs three passes (0, 10, 20), about 30 ms; zero or
        ' negative waits nothing.
        For i = 0 To mSec - 1 Step 10
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub


    Public Function pURLDecode(ByVal strIn As String) As String
        ' Preset so that if decoding throws, the input string is returned unchanged.
        pURLDecode = strIn

        Try
            pURLDecode = System.Net.WebUtility.UrlDecode(strIn)

        Catch ex As Exception

        End Try

    End Function

End Module
