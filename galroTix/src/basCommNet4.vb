''' <summary>
''' Gives a blocking wait built from 10 ms sleeps, and a URL decode that returns the input text if
''' decoding throws.
''' </summary>
Module basCommNet4
    '引数：待機する時間(ミリ秒)
    Public Sub pSleepDoEvents(ByVal mSec As Long)
        Dim elapsedTime As Long

        ' Rounds up to whole 10 ms steps: 25 gives three sleeps (30 ms), and zero or a negative
        ' value doesn't wait.
        For elapsedTime = 0 To mSec - 1 Step 10
            System.Threading.Thread.Sleep(10)
        Next

    End Sub
    'URLDecode(システム標準の特殊文字形式→文字)
    Public Function pURLDecode(ByVal strIn As String) As String
        ' Returned unchanged if the decode throws.
        Dim iRet As String = strIn
        Try
            iRet = System.Net.WebUtility.UrlDecode(strIn)
        Catch ex As Exception
            'NOP
        End Try
        Return iRet
    End Function
End Module
