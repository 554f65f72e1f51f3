' Stand-in for ADO, ADOX and JRO (Windows COM, not on this machine): the members the programs
' call, working on the same SQLite files as the OLE DB stand-in.
Imports System.Data.OleDb

Namespace ADODB

    Public Class Connection
        Friend mSqlite As SqliteConnection

        ''' <summary>
        ''' Unlike ADO, which hands the user name, password and options on to the provider, this
        ''' stub ignores those three arguments and opens the file named in the connection string.
        ''' </summary>
        Public Sub Open(ByVal strConnection As String, ByVal strUser As String, ByVal strPassword As String, ByVal intOptions As Integer)
            mSqlite = basJetDialect.pOpenSqlite(strConnection)
        End Sub

        Public Sub Close()
            mSqlite.Close()
        End Sub
    End Class

    ''' <summary>
    ''' This stub's Recordset has no members, unlike ADO's.
    ''' </summary>
    Public Class Recordset
    End Class

End Namespace

Namespace ADOX

    Public Enum DataTypeEnum
        adBigInt = 20
        adDouble = 5
        adDate = 7
        adVarWChar = 202
    End Enum

    Public Enum KeyTypeEnum
        adKeyPrimary = 1
    End Enum

    Public Class Column
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property DefinedSize As Integer
    End Class

    Public Class Columns
        Friend mList As New List(Of Column)

        Public Sub Append(ByVal strName As String, Optional ByVal enumType As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal intSize As Integer = 0)
            mList.Add(New Column With {.Name = strName, .Type = enumType, .DefinedSize = intSize})
        End Sub
    End Class

    Public Class Key
        Public Property Name As String
        Public ReadOnly Property Columns As New Columns
    End Class

    Public Class Keys
        Friend mPrimary As Key

        ''' <summary>
        ''' Unlike ADOX, which adds each key of the given type to the collection, this stub ignores
        ''' the key type and keeps only the last key appended, which Append on Tables always writes
        ''' as the PRIMARY KEY.
        ''' </summary>
        Public Sub Append(ByVal objKey As Key, ByVal enumType As KeyTypeEnum)
            mPrimary = objKey
        End Sub
    End Class

    Public Class Table
        Public Property Name As String
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Keys As New Keys
    End Class

    Public Class Tables
        Private mCatalog As Catalog

        Friend Sub New(ByVal objCatalog As Catalog)
            mCatalog = objCatalog
        End Sub

        ' A name that no table has raises an error, as ADOX does.
        Default Public ReadOnly Property Item(ByVal strName As String) As Table
            Get
                Using objCmd As SqliteCommand = mCatalog.pSqlite.CreateCommand()
                    objCmd.CommandText = "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = ?"
                    objCmd.Parameters.Add(New SqliteParameter With {.Value = strName})
                    If CLng(objCmd.ExecuteScalar()) = 0 Then
                        Throw New ArgumentException("Item cannot be found in the collection: " & strName)
                    End If
                End Using
                ' Unlike ADOX, which returns the table with its columns and keys, this stub
                ' returns a Table whose Columns and Keys are empty.
                Return New Table With {.Name = strName}
            End Get
        End Property

        Public Sub Append(ByVal objTable As Table)
            Dim strSQL As String = "CREATE TABLE [" & objTable.Name & "] ("
            Dim strSep As String = ""
            For Each objCol As Column In objTable.Columns.mList
                strSQL &= strSep & "[" & objCol.Name & "] " & SqlType(objCol)
                strSep = ", "
            Next
            If objTable.Keys.mPrimary IsNot Nothing Then
                strSQL &= ", PRIMARY KEY ("
                strSep = ""
                For Each objCol As Column In objTable.Keys.mPrimary.Columns.mList
                    strSQL &= strSep & "[" & objCol.Name & "]"
                    strSep = ", "
                Next
                strSQL &= ")"
            End If
            Using objCmd As SqliteCommand = mCatalog.pSqlite.CreateCommand()
                objCmd.CommandText = strSQL & ")"
                objCmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Function SqlType(ByVal objCol As Column) As String
            Select Case objCol.Type
                Case DataTypeEnum.adBigInt
                    Return "BIGINT"
                Case DataTypeEnum.adDouble
                    Return "DOUBLE"
                Case DataTypeEnum.adDate
                    Return "DATETIME"
                Case Else
                    Return "VARCHAR(" & objCol.DefinedSize.ToString & ")"
            End Select
        End Function
    End Class

    Public Class Catalog
        Public Property ActiveConnection As Object
        Public ReadOnly Property Tables As Tables

        Public Sub New()
            Tables = New Tables(Me)
        End Sub

        Friend ReadOnly Property pSqlite As SqliteConnection
            Get
                Return CType(ActiveConnection, ADODB.Connection).mSqlite
            End Get
        End Property
    End Class

End Namespace

Namespace JRO

    Public Class JetEngine

        ' Writes a compacted copy of the source database to the destination, which must not exist.
        Public Sub CompactDatabase(ByVal strSourceConnection As String, ByVal strDestConnection As String)
            Dim strDest As String = basJetDialect.pDataSource(strDestConnection)
            If IO.File.Exists(strDest) Then
                Throw New IO.IOException("Database already exists: " & strDest)
            End If
            Using objConn As SqliteConnection = basJetDialect.pOpenSqlite(strSourceConnection)
                Using objCmd As SqliteCommand = objConn.CreateCommand()
                    objCmd.CommandText = "VACUUM INTO ?"
                    objCmd.Parameters.Add(New SqliteParameter With {.Value = strDest})
                    objCmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
