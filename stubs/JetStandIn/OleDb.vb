' Stand-in for the Jet OLE DB provider (Windows COM, not on this machine): the members of
' System.Data.OleDb that the programs call, handing each statement to SQLite through
' Mono.Data.Sqlite after turning Jet's dialect into SQLite's.
Imports System.Text.RegularExpressions

Namespace System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
    End Enum

    Friend Module basJetDialect

        Private Const mFORMAT_YMDHMS As String = "yyyy/MM/dd HH:mm:ss"

        ' "Provider=...; Data Source=C:\x.MDB; ..." gives the file; a missing file is an error, as in Jet.
        Public Function pDataSource(ByVal strConnection As String) As String
            Dim strFile As String = ""
            For Each strPart As String In strConnection.Split(";"c)
                Dim intPos As Integer = strPart.IndexOf("=")
                If intPos > 0 AndAlso strPart.Substring(0, intPos).Trim.ToUpper = "DATA SOURCE" Then
                    strFile = strPart.Substring(intPos + 1).Trim
                End If
            Next
            Return strFile
        End Function

        Public Function pOpenSqlite(ByVal strConnection As String) As SqliteConnection
            Dim objConn As New SqliteConnection("Data Source=" & pDataSource(strConnection) & ";FailIfMissing=True")
            objConn.Open()
            Return objConn
        End Function

        ' #yyyy/MM/dd HH:mm:ss# literals become text in the same form, which sorts in time order;
        ' "DELETE * FROM" loses its star.
        Public Function pToSqlite(ByVal strSQL As String) As String
            strSQL = Regex.Replace(strSQL, "#(\d{4}/\d{2}/\d{2}( \d{2}:\d{2}:\d{2})?)#", "'$1'")
            Return Regex.Replace(strSQL, "^\s*DELETE\s+\*\s+FROM", "DELETE FROM", RegexOptions.IgnoreCase)
        End Function

        Public Function pToSqliteValue(ByVal objValue As Object) As Object
            If TypeOf objValue Is Date Then
                Return CDate(objValue).ToString(mFORMAT_YMDHMS)
            End If
            Return objValue
        End Function

    End Module

    Public Class OleDbConnection
        Implements IDisposable

        Friend mSqlite As SqliteConnection
        Public Property ConnectionString As String = ""

        Public Sub New(ByVal strConnection As String)
            ConnectionString = strConnection
        End Sub

        Public Sub Open()
            ' Unlike OleDbConnection, which throws when Open is called on a connection that is
            ' already open, this stub just opens another SQLite connection in its place.
            mSqlite = pOpenSqlite(ConnectionString)
        End Sub

        Public Sub Close()
            If mSqlite IsNot Nothing Then mSqlite.Close()
            mSqlite = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Friend mList As New List(Of OleDbParameter)

        ' Jet binds by position: the name is not kept.
        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As OleDbParameter
            Dim objParam As New OleDbParameter With {.Value = objValue}
            mList.Add(objParam)
            Return objParam
        End Function

        ''' <summary>
        ''' The OleDbType argument is dropped here, while the real collection sets it on the new
        ''' parameter; only pToSqliteValue decides how a Date value is written.
        ''' </summary>
        Public Function Add(ByVal strName As String, ByVal enumType As OleDbType) As OleDbParameter
            Return AddWithValue(strName, Nothing)
        End Function

        Public Sub Clear()
            mList.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function CreateSqlite() As SqliteCommand
            Dim objCmd As SqliteCommand = Connection.mSqlite.CreateCommand()
            objCmd.CommandText = pToSqlite(CommandText)
            For Each objParam As OleDbParameter In Parameters.mList
                ' Unnamed parameters fill the ? marks in order.
                objCmd.Parameters.Add(New SqliteParameter With {.Value = pToSqliteValue(objParam.Value)})
            Next
            Return objCmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using objCmd As SqliteCommand = CreateSqlite()
                Return objCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim objCmd As SqliteCommand = CreateSqlite()
            Return New OleDbDataReader(objCmd, objCmd.ExecuteReader())
        End Function

        ''' <summary>
        ''' This Dispose does nothing, while OleDbCommand's releases the command.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class OleDbDataReader
        Private mCmd As SqliteCommand
        Private mReader As SqliteDataReader

        Friend Sub New(ByVal objCmd As SqliteCommand, ByVal objReader As SqliteDataReader)
            mCmd = objCmd
            mReader = objReader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        ' Columns declared as dates hold 'yyyy/MM/dd HH:mm:ss' text and read back as Date.
        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Dim intNo As Integer = mReader.GetOrdinal(strName)
                If mReader.IsDBNull(intNo) Then Return DBNull.Value
                If mReader.GetFieldType(intNo) Is GetType(Date) Then
                    Return Date.Parse(mReader.GetString(intNo), Globalization.CultureInfo.InvariantCulture)
                End If
                Return mReader.GetValue(intNo)
            End Get
        End Property

        Public Sub Close()
            mReader.Close()
            mCmd.Dispose()
        End Sub

    End Class

End Namespace
