' Stand-in for the last purchase library clsLastSiire of the back office, which is not part of this project:
' reads and writes LASTSIIRE, the last purchase of each product at each store.
Imports Oracle.DataAccess.Client

Namespace clsLastSiire

    Public Class mclsLastSiire
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public gintSyohnTenpoLock As Integer
        Public mintKAISYA As Integer
        Public mintLDate_S As Integer
        Public mintLDate_E As Integer
        Public minttenpo_S As Integer
        Public mintTenpo_E As Integer
        Public mintTENPO As Integer
        Public mlngJAN As Long
        Public mintLDATE As Integer
        Public mintSIIRE As Integer
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mintKosDate As Integer
        Public mintKosTime As Integer
        Public mintTNMTNO As Integer
        Public mstrPGMID As String

        ''' <summary>The purchases of the stores and dates in range, oldest first (store 0 under the store lock).</summary>
        Public Function Fnc最終仕入読込(ByVal dtb As DataTable) As Boolean
            Try
                dtb.Merge(fncQuery(mcnnMate, "SELECT CASE WHEN :LOCK = 1 THEN 0 ELSE TENPO END AS TENPO, JAN, SIIRE, DKIN, DKINS, UKIN, UKINS " &
                                   "FROM LASTSIIRE WHERE KAISYA = :KAISYA AND LDATE BETWEEN :LDATE_S AND :LDATE_E AND TENPO BETWEEN :TENPO_S AND :TENPO_E " &
                                   "ORDER BY LDATE, KOSDATE, KOSTIME, rowid",
                                   "LOCK", gintSyohnTenpoLock, "KAISYA", mintKAISYA, "LDATE_S", mintLDate_S, "LDATE_E", mintLDate_E,
                                   "TENPO_S", minttenpo_S, "TENPO_E", mintTenpo_E))
                Return True
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return False
            End Try
        End Function

        Public Function Fnc最終仕入書込み() As Boolean
            Return fncExecOK(mcnnMate, "INSERT INTO LASTSIIRE (KAISYA, TENPO, JAN, LDATE, SIIRE, DKIN, DKINS, UKIN, UKINS, KOSDATE, KOSTIME, TNMTNO, PGMID) " &
                             "VALUES (:KAISYA, :TENPO, :JAN, :LDATE, :SIIRE, :DKIN, :DKINS, :UKIN, :UKINS, :KOSDATE, :KOSTIME, :TNMTNO, :PGMID)",
                             "KAISYA", mintKAISYA, "TENPO", mintTENPO, "JAN", mlngJAN, "LDATE", mintLDATE, "SIIRE", mintSIIRE,
                             "DKIN", mdecDKIN, "DKINS", mdecDKINS, "UKIN", mdecUKIN, "UKINS", mdecUKINS,
                             "KOSDATE", mintKosDate, "KOSTIME", mintKosTime, "TNMTNO", mintTNMTNO, "PGMID", mstrPGMID)
        End Function
    End Class

End Namespace
