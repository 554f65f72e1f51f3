Imports System.Data.OleDb

Public Module basAccessDB

    Private Const mPROVIDER As String = "Provider=Microsoft.Jet.OLEDB.4.0;"

    ''' <summary>
    ''' Opens the MDB file through the Jet 4.0 provider into rConn, exclusively when bolExclusive;
    ''' failed when the file is missing or cannot be opened.
    ''' </summary>
    Public Function pOLEDBConnectDB(ByVal strFile As String, ByRef rConn As OleDbConnection, ByVal strUser As String, ByVal strPassword As String, ByVal bolExclusive As Boolean) As basComm.eRetCode
        Dim strConn As String = mPROVIDER & "Data Source=" & strFile & ";"
        If strUser.Length <> 0 Then strConn &= "User ID=" & strUser & ";"
        If strPassword.Length <> 0 Then strConn &= "Jet OLEDB:Database Password=" & strPassword & ";"
        If bolExclusive Then strConn &= "Mode=Share Exclusive;"
        Try
            rConn = New OleDbConnection(strConn)
            rConn.Open()
            Return basComm.eRetCode.ok
        Catch ex As Exception
            rConn = Nothing
            Return basComm.eRetCode.failed
        End Try
    End Function

    Public Function pOLEDBDisConnectDB(ByRef rConn As OleDbConnection) As basComm.eRetCode
        Try
            If rConn IsNot Nothing Then rConn.Close()
            rConn = Nothing
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' Compacts the closed MDB file: JRO writes a compacted copy beside it, which then takes the
    ''' file's place. Errors are raised to the caller.
    ''' </summary>
    Public Sub pCompactDatabase40(ByVal strFile As String)
        Dim strWork As String = strFile & ".compact"
        Dim objJet As New JRO.JetEngine
        basFile.pFileDelete(strWork, "")
        objJet.CompactDatabase(mPROVIDER & "Data Source=" & strFile & ";", mPROVIDER & "Data Source=" & strWork & ";")
        IO.File.Delete(strFile)
        IO.File.Move(strWork, strFile)
    End Sub

End Module
