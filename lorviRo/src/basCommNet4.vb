' Pauses while keeping the window responsive, and decodes URL-encoded text.
Imports System.Threading

Module basCommNet4

  Public Sub pSleepDoEvents(mSec As Long)

    Dim xCnt As Long
    ' Sleeps in 10 ms slices, rounding up: 25 gives three passes, and zero or less skips.
    For xCnt = 0 To mSec - 1 Step 10
      Call System.Threading.Thread.Sleep(10)
      Call System.Windows.Forms.Application.DoEvents()
    Next

  End Sub

  'Javascriptのエンコード文字を戻す
  Public Function pURLDecode(strIn As String) As String
    Dim rtn As String = strIn
    Try
      ' If decoding throws, the input is returned unchanged.
      rtn = System.Net.WebUtility.UrlDecode(strIn)
    Catch ex As Exception
    End Try
    Return rtn
  End Function

End Module
