' Stand-in for the Oracle data provider (Oracle.DataAccess.Client), which is not part of this project.
' The Oracle server cannot be had here: every call is handed on to SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection

        Private mcnn As SqliteConnection

        ''' <summary>The database file, a path relative to the program folder.</summary>
        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        ''' <summary>Opens the database file, creating it from DB\schema.sql when it does not exist yet.</summary>
        Public Sub Open()
            Dim strBase As String = AppDomain.CurrentDomain.BaseDirectory
            Dim strFile As String = IO.Path.Combine(strBase, ConnectionString)
            Dim blnNew As Boolean = Not IO.File.Exists(strFile)
            mcnn = New SqliteConnection("Data Source=" & strFile)
            mcnn.Open()
            If blnNew Then
                Using cmd As SqliteCommand = mcnn.CreateCommand()
                    cmd.CommandText = IO.File.ReadAllText(IO.Path.Combine(strBase, "DB", "schema.sql"))
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function

        Public Function CreateCommand() As SqliteCommand
            Return mcnn.CreateCommand()
        End Function

    End Class

    Public Class OracleTransaction

        Private mtrn As SqliteTransaction

        Friend Sub New(ByVal trn As SqliteTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub

    End Class

End Namespace
