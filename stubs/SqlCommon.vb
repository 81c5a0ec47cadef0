' Part of the stand-ins in stubs/ (see README): runs the stand-ins' own SQL on the SQLite database
' behind the Oracle.DataAccess.Client stand-in, with values bound as :NAME parameters.
Imports Mono.Data.Sqlite
Imports Oracle.DataAccess.Client

Friend Module SqlCommon

    ''' <summary>aryPara alternates a parameter name (without the colon) and its value.</summary>
    Private Function fncCommand(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal aryPara() As Object) As SqliteCommand
        Dim cmd As SqliteCommand = cnn.CreateCommand()
        cmd.CommandText = strSQL
        For i As Integer = 0 To UBound(aryPara) - 1 Step 2
            If Text.RegularExpressions.Regex.IsMatch(strSQL, ":" & CStr(aryPara(i)) & "\b") Then
                cmd.Parameters.Add(New SqliteParameter(":" & CStr(aryPara(i)), aryPara(i + 1)))
            End If
        Next
        Return cmd
    End Function

    Friend Function fncExec(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray aryPara() As Object) As Integer
        Using cmd As SqliteCommand = fncCommand(cnn, strSQL, aryPara)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Friend Function fncQuery(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray aryPara() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd As SqliteCommand = fncCommand(cnn, strSQL, aryPara)
            Using rdr As SqliteDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
        End Using
        Return dtb
    End Function

    ''' <summary>The first row the query returns; Nothing when there is none or the query fails.</summary>
    Friend Function fncFind(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray aryPara() As Object) As DataRow
        Try
            Dim dtb As DataTable = fncQuery(cnn, strSQL, aryPara)
            If dtb.Rows.Count > 0 Then Return dtb.Rows(0)
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>Runs a statement, writing the error to standard error and returning False when it fails.</summary>
    Friend Function fncExecOK(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray aryPara() As Object) As Boolean
        Try
            fncExec(cnn, strSQL, aryPara)
            Return True
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Runs the statements in one transaction with the same parameters; on an error rolls back and returns False.</summary>
    Friend Function fncExecAll(ByVal cnn As OracleConnection, ByVal aryPara() As Object, ByVal ParamArray arySQL() As String) As Boolean
        Dim trn As OracleTransaction = cnn.BeginTransaction()
        Try
            For Each strSQL As String In arySQL
                fncExec(cnn, strSQL, aryPara)
            Next
            trn.Commit()
            Return True
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            trn.Rollback()
            Return False
        End Try
    End Function

    Friend Function fncToday() As Integer
        Return CInt(Now.ToString("yyyyMMdd"))
    End Function

    Friend Function fncTime() As Integer
        Return CInt(Now.ToString("HHmmss"))
    End Function

End Module
