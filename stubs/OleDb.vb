' Stand-in for System.Data.OleDb with the Jet/ACE OLE DB provider (the Access database engine),
' which this machine cannot have; Mono's own System.Data.OleDb is not implemented. Compiled into
' the program, these types take the place of the framework's. Only the members that the program
' calls are here. The SQL is handed as it is to SQLite (Mono.Data.Sqlite), on the file named by the
' connection string's Data Source; parameters bind by position, as OLE DB binds them.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Public Property ConnectionString As String = ""
        Friend mConnection As SqliteConnection

        Public Sub Open()
            Dim objBuilder As New System.Data.Common.DbConnectionStringBuilder()
            objBuilder.ConnectionString = ConnectionString
            Dim objSqlite As New SqliteConnectionStringBuilder()
            objSqlite.DataSource = CStr(objBuilder("Data Source"))
            objSqlite.FailIfMissing = True
            mConnection = New SqliteConnection(objSqlite.ConnectionString)
            mConnection.Open()
        End Sub

        Public Sub Close()
            If mConnection IsNot Nothing Then mConnection.Close()
        End Sub

    End Class

    Public Class OleDbParameterCollection

        Friend mValues As New List(Of Object)

        ''' <summary>
        ''' The name is not used: each value fills the next ? of the SQL.
        ''' </summary>
        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mValues.Add(objValue)
        End Sub

    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection
        Private mCommand As SqliteCommand
        Private mReader As OleDbDataReader

        Private Function NewCommand() As SqliteCommand
            Dim objCommand As New SqliteCommand(CommandText, Connection.mConnection)
            For Each objValue As Object In Parameters.mValues
                objCommand.Parameters.Add(New SqliteParameter() With {.Value = objValue})
            Next
            Return objCommand
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            mCommand = NewCommand()
            mReader = New OleDbDataReader(mCommand.ExecuteReader())
            Return mReader
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using objCommand As SqliteCommand = NewCommand()
                Return objCommand.ExecuteNonQuery()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mReader IsNot Nothing Then mReader.mReader.Close()
            If mCommand IsNot Nothing Then mCommand.Dispose()
        End Sub

    End Class

    Public Class OleDbDataReader

        Friend mReader As SqliteDataReader

        Friend Sub New(ByVal objReader As SqliteDataReader)
            mReader = objReader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return mReader(strName)
            End Get
        End Property

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        Public Sub Close()
            mReader.Close()
        End Sub

    End Class

End Namespace
