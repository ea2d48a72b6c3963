' Stand-in for the Access database provider (System.Data.OleDb), which Mono does not implement.
' It hands the work on to SQLite through Mono.Data.Sqlite: the connection string's Data Source
' names the SQLite file. Only the members that the dialogs call are here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly SqlCon As SqliteConnection
        ''' <summary>The transaction begun and not yet ended; each command must carry it.</summary>
        Friend Pending As OleDbTransaction

        Public Sub New(ByVal connectionString As String)
            Dim csb As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            SqlCon = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = csb("Data Source")}.ToString)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return SqlCon.State
            End Get
        End Property

        Public Sub Open()
            SqlCon.Open()
        End Sub

        Public Sub Close()
            SqlCon.Close()
        End Sub

        Public Sub Dispose()
            SqlCon.Dispose()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Pending = New OleDbTransaction(Me, SqlCon.BeginTransaction())
            Return Pending
        End Function
    End Class

    Public Class OleDbTransaction
        Private ReadOnly con As OleDbConnection
        Private ReadOnly sqlTrans As SqliteTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal trans As SqliteTransaction)
            con = connection
            sqlTrans = trans
        End Sub

        Public Sub Commit()
            sqlTrans.Commit()
            con.Pending = Nothing
        End Sub

        Public Sub Rollback()
            sqlTrans.Rollback()
            con.Pending = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Drops its text, connection, transaction and parameters on Dispose, as the real provider
    ''' does, so the forms set them again on a disposed command. As there, a command runs only
    ''' with its connection's pending transaction, if any. ? parameters bind in the order they are
    ''' added.
    ''' </summary>
    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function NewSqlCommand() As SqliteCommand
            If Transaction IsNot Connection.Pending Then Throw New InvalidOperationException("The command's transaction is not the connection's pending transaction.")
            Dim sqlCmd As New SqliteCommand(CommandText, Connection.SqlCon)
            For Each value In Parameters.Values
                sqlCmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return sqlCmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using sqlCmd = NewSqlCommand()
                Return sqlCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(NewSqlCommand())
        End Function

        Public Sub Dispose()
            CommandText = Nothing : Connection = Nothing : Transaction = Nothing : Parameters.Clear()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub Clear()
            Values.Clear()
        End Sub

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly sqlCmd As SqliteCommand
        Private ReadOnly sqlReader As SqliteDataReader

        Friend Sub New(ByVal command As SqliteCommand)
            sqlCmd = command
            sqlReader = command.ExecuteReader()
        End Sub

        Public Function Read() As Boolean
            Return sqlReader.Read()
        End Function

        Public Sub Close()
            sqlReader.Close()
            sqlCmd.Dispose()
        End Sub

        ''' <summary>
        ''' Access keeps dates as dates: a DATETIME column's text (16/Dec/2026, 16/12/2026) comes
        ''' back as a Date, read in the current culture.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim i As Integer = sqlReader.GetOrdinal(name)
                If sqlReader.IsDBNull(i) Then Return DBNull.Value
                If sqlReader.GetDataTypeName(i) = "DATETIME" Then Return CDate(sqlReader.GetString(i))
                Return sqlReader.GetValue(i)
            End Get
        End Property
    End Class

End Namespace
