' Stand-in for the product master library clsSyohn of the back office, which is not part of this project:
' the product master SYOHN, its array update, the flash stock BSYOHN and the product change history SYOHNPR.
Imports Oracle.DataAccess.Client

Namespace clsSyohn

    Public Structure udtSYOHN
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mintSIIRE As Integer
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mintSIIRE1 As Integer
        Public mdecDKIN1 As Decimal
        Public mdecDKINS1 As Decimal
        Public mdecUKIN1 As Decimal
        Public mdecUKINS1 As Decimal
        Public mintSIIRE2 As Integer
        Public mdecDKIN2 As Decimal
        Public mdecDKINS2 As Decimal
        Public mdecUKIN2 As Decimal
        Public mdecUKINS2 As Decimal
        Public mintTNMTNO As Integer
        Public mstrPGMID As String
    End Structure

    Public Class mclsSyohn
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public mintSyohnTenpoLock As Integer
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mintTenpo_S As Integer
        Public mintTenpo_E As Integer
        Public mudtSYOHN(0) As udtSYOHN
        ''' <summary>The fields subSYOHN_UpDate_SQL writes.</summary>
        Public mbln有効(80) As Boolean

        Private Shared ReadOnly mstr項目() As String = {"32", "SIIRE", "33", "UKINS", "34", "UKIN", "35", "DKINS", "36", "DKIN",
            "41", "SIIRE1", "42", "DKIN1", "43", "DKINS1", "44", "UKIN1", "45", "UKINS1",
            "46", "SIIRE2", "47", "DKIN2", "48", "DKINS2", "49", "UKIN2", "50", "UKINS2"}

        Private Function fncMasterTenpo(ByVal intTenpo As Integer) As Integer
            Return If(mintSyohnTenpoLock = 1, 0, intTenpo)
        End Function

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New udtSYOHN
        End Sub

        ''' <summary>Reads the product (mintKAISYA, mintTENPO, mlngCD); store 0 under the store lock.</summary>
        Public Function fnc商品_get() As Boolean
            With mudtSYOHN(0)
                Dim r As DataRow = fncFind(mcnnMate, "SELECT * FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                                                "KAISYA", .mintKAISYA, "TENPO", fncMasterTenpo(.mintTENPO), "CD", .mlngCD)
                If r Is Nothing Then Return False
                .mintSIIRE = CInt(r("SIIRE")) : .mdecDKIN = CDec(r("DKIN")) : .mdecDKINS = CDec(r("DKINS")) : .mdecUKIN = CDec(r("UKIN")) : .mdecUKINS = CDec(r("UKINS"))
                .mintSIIRE1 = CInt(r("SIIRE1")) : .mdecDKIN1 = CDec(r("DKIN1")) : .mdecDKINS1 = CDec(r("DKINS1")) : .mdecUKIN1 = CDec(r("UKIN1")) : .mdecUKINS1 = CDec(r("UKINS1"))
                .mintSIIRE2 = CInt(r("SIIRE2")) : .mdecDKIN2 = CDec(r("DKIN2")) : .mdecDKINS2 = CDec(r("DKINS2")) : .mdecUKIN2 = CDec(r("UKIN2")) : .mdecUKINS2 = CDec(r("UKINS2"))
            End With
            Return True
        End Function

        ''' <summary>UPDATE of the fields marked in mbln有効, plus KOSDATE, KOSTIME, TNMTNO and PGMID.</summary>
        Public Sub subSYOHN_UpDate_SQL(ByRef strSQL As String)
            strSQL = "UPDATE SYOHN SET "
            For i As Integer = 0 To mstr項目.Length - 1 Step 2
                If mbln有効(CInt(mstr項目(i))) Then strSQL &= mstr項目(i + 1) & " = :" & mstr項目(i + 1) & ", "
            Next
            strSQL &= "KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
        End Sub

        ''' <summary>Runs strSQL with the current values of mudtSYOHN(0); False on error.</summary>
        Public Function FncSQL_write_Exec_No(ByVal strSQL As String) As Boolean
            With mudtSYOHN(0)
                Return fncExecOK(mcnnMate, strSQL, "KAISYA", .mintKAISYA, "TENPO", .mintTENPO, "CD", .mlngCD,
                    "SIIRE", .mintSIIRE, "DKIN", .mdecDKIN, "DKINS", .mdecDKINS, "UKIN", .mdecUKIN, "UKINS", .mdecUKINS,
                    "SIIRE1", .mintSIIRE1, "DKIN1", .mdecDKIN1, "DKINS1", .mdecDKINS1, "UKIN1", .mdecUKIN1, "UKINS1", .mdecUKINS1,
                    "SIIRE2", .mintSIIRE2, "DKIN2", .mdecDKIN2, "DKINS2", .mdecDKINS2, "UKIN2", .mdecUKIN2, "UKINS2", .mdecUKINS2,
                    "KOSDATE", fncToday(), "KOSTIME", fncTime(), "TNMTNO", .mintTNMTNO, "PGMID", .mstrPGMID)
            End With
        End Function

        ''' <summary>Queues the product for sending to the stores.</summary>
        Public Function Fnc送信商品ファイル処理(ByVal intKBN As Integer) As Boolean
            With mudtSYOHN(0)
                Return fncExecOK(mcnnMate, "INSERT INTO SYOHNSND (KAISYA, TENPO, CD, KBN, SNDDATE, SNDTIME, TNMTNO, PGMID) " &
                                 "VALUES (:KAISYA, :TENPO, :CD, :KBN, :SNDDATE, :SNDTIME, :TNMTNO, :PGMID)",
                                 "KAISYA", .mintKAISYA, "TENPO", .mintTENPO, "CD", .mlngCD, "KBN", intKBN,
                                 "SNDDATE", fncToday(), "SNDTIME", fncTime(), "TNMTNO", .mintTNMTNO, "PGMID", .mstrPGMID)
            End With
        End Function

        Private Function fnc店舗範囲(ByVal strSQL As String) As Boolean
            Return fncExecOK(mcnnMate, strSQL, "KAISYA", mintKaisya, "TENPO_S", mintTenpo_S, "TENPO_E", mintTenpo_E,
                             "KOSDATE", fncToday(), "KOSTIME", fncTime(), "TNMTNO", mudtSYOHN(0).mintTNMTNO, "PGMID", mudtSYOHN(0).mstrPGMID)
        End Function

        ''' <summary>Zeroes the stock of SYOHN and empties ZEROSYOHN for the stores mintTenpo_S..mintTenpo_E.</summary>
        Public Function Fnc商品在庫_初期化() As Boolean
            Return fnc店舗範囲("UPDATE SYOHN SET ZKOSU = 0, ZDKEI = 0, ZUKEI = 0, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID " &
                               "WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPO_S AND :TENPO_E") AndAlso
                   fnc店舗範囲("DELETE FROM ZEROSYOHN WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPO_S AND :TENPO_E")
        End Function

        Private Function fnc在庫書込(ByVal strSQL As String, ByVal dRow As DataRow) As Boolean
            Return fncExecOK(mcnnMate, strSQL, "KAISYA", mintKaisya, "TENPO", dRow("TENPO"), "CD", dRow("CD"),
                             "ZKOSU", dRow("ZKOSU"), "ZDKEI", dRow("ZDKEI"), "ZUKEI", dRow("ZUKEI"),
                             "KOSDATE", fncToday(), "KOSTIME", fncTime(), "TNMTNO", mudtSYOHN(0).mintTNMTNO, "PGMID", mudtSYOHN(0).mstrPGMID)
        End Function

        ''' <summary>Writes the stock of a product that is not in the master to ZEROSYOHN.</summary>
        Public Function Fnc商品在庫_設定(ByVal dRow As DataRow) As Boolean
            ' INSERT OR REPLACE is SQLite syntax: where a row with the same unique key already
            ' exists, SQLite deletes that row before inserting; Oracle does not accept this form
            ' and does the same with MERGE.
            Return fnc在庫書込("INSERT OR REPLACE INTO ZEROSYOHN (KAISYA, TENPO, CD, ZKOSU, ZDKEI, ZUKEI, KOSDATE, KOSTIME, TNMTNO, PGMID) " &
                               "VALUES (:KAISYA, :TENPO, :CD, :ZKOSU, :ZDKEI, :ZUKEI, :KOSDATE, :KOSTIME, :TNMTNO, :PGMID)", dRow)
        End Function

        ''' <summary>Writes the stock to SYOHN when the product is there at that store, else to ZEROSYOHN.</summary>
        Public Function Fnc店舗固定_処理(ByVal dRow As DataRow) As Boolean
            If fncFind(mcnnMate, "SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                       "KAISYA", mintKaisya, "TENPO", dRow("TENPO"), "CD", dRow("CD")) Is Nothing Then
                Return Fnc商品在庫_設定(dRow)
            End If
            Return fnc在庫書込("UPDATE SYOHN SET ZKOSU = :ZKOSU, ZDKEI = :ZDKEI, ZUKEI = :ZUKEI, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, " &
                               "TNMTNO = :TNMTNO, PGMID = :PGMID WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", dRow)
        End Function

        Public Function Fnc店舗固定_ZeroSyohn_Delete() As Boolean
            Return fncExecOK(mcnnMate, "DELETE FROM ZEROSYOHN WHERE KAISYA = :KAISYA AND ZKOSU = 0 AND ZDKEI = 0 AND ZUKEI = 0", "KAISYA", mintKaisya)
        End Function

        ''' <summary>True when (mintKaisya, mintTenpo, mlngCd) is in the master; store 0 under the store lock.</summary>
        Public Function fncSyohn_Check() As Boolean
            Return fncFind(mcnnMate, "SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                           "KAISYA", mintKaisya, "TENPO", fncMasterTenpo(mintTenpo), "CD", mlngCd) IsNot Nothing
        End Function
    End Class

    ''' <summary>Updates the stock fields (70 ZKOSU, 71 ZDKEI, 72 ZUKEI) of many products at once.</summary>
    Public Class mclsSyohnArray
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public mintSyohnTenpoLock As Integer
        Public gintKAISYA As Integer
        Public gintTNMTNO As Integer
        Public gstrPGMID As String
        Public gintMax As Integer
        Public mbln有効(80) As Boolean
        Public mintKAISYA() As Integer
        Public mintTENPO() As Integer
        Public mlngCD() As Long
        Public mdecZKOSU() As Decimal
        Public mdecZDKEI() As Decimal
        Public mdecZUKEI() As Decimal
        Public mintHENDATE() As Integer
        Public mintKOSDATE() As Integer
        Public mintKOSTIME() As Integer
        Public mintTNMTNO() As Integer
        Public mstrPGMID() As String

        Public Sub SubSyohn配列_Clear()
            gintMax = 0
            mintKAISYA = {} : mintTENPO = {} : mlngCD = {} : mdecZKOSU = {} : mdecZDKEI = {} : mdecZUKEI = {}
            mintHENDATE = {} : mintKOSDATE = {} : mintKOSTIME = {} : mintTNMTNO = {} : mstrPGMID = {}
        End Sub

        Public Function FncSyohn_UpDate配列() As Boolean
            Dim strSQL As String = "UPDATE SYOHN SET " &
                If(mbln有効(70), "ZKOSU = :ZKOSU, ", "") & If(mbln有効(71), "ZDKEI = :ZDKEI, ", "") & If(mbln有効(72), "ZUKEI = :ZUKEI, ", "") &
                "HENDATE = :HENDATE, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID " &
                "WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
            For i As Integer = 0 To gintMax - 1
                If Not fncExecOK(mcnnMate, strSQL, "KAISYA", mintKAISYA(i), "TENPO", mintTENPO(i), "CD", mlngCD(i),
                                 "ZKOSU", mdecZKOSU(i), "ZDKEI", mdecZDKEI(i), "ZUKEI", mdecZUKEI(i), "HENDATE", mintHENDATE(i),
                                 "KOSDATE", mintKOSDATE(i), "KOSTIME", mintKOSTIME(i), "TNMTNO", mintTNMTNO(i), "PGMID", mstrPGMID(i)) Then Return False
            Next
            Return True
        End Function
    End Class

    ''' <summary>Flash stock BSYOHN.</summary>
    Public Class mclsBSyohn
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mintTENPO_S As Integer
        Public mintTENPO_E As Integer
        Public mdecZKosu As Decimal
        Public mdecZDkei As Decimal
        Public mdecZUkei As Decimal
        Public mintTNMTNO As Integer
        Public mstrPGMID As String

        Public Function FncBSYOHN_Table_Check() As Boolean
            ' sqlite_master is SQLite's catalog of tables; Oracle has no such table and lists
            ' tables in views such as USER_TABLES or ALL_TABLES.
            Return fncFind(mcnnMate, "SELECT name FROM sqlite_master WHERE type = 'table' AND name = 'BSYOHN'") IsNot Nothing
        End Function

        Public Sub SubBSYOHN_UpDate_SQL_ZAIKO_Zero(ByRef strSQL As String)
            strSQL = "UPDATE BSYOHN SET ZKOSU = 0, ZDKEI = 0, ZUKEI = 0, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID " &
                     "WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPO_S AND :TENPO_E"
        End Sub

        Public Function FncBSYOHN_Check_Org() As Boolean
            Return fncFind(mcnnMate, "SELECT CD FROM BSYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                           "KAISYA", mintKAISYA, "TENPO", mintTENPO, "CD", mlngCD) IsNot Nothing
        End Function

        Public Sub SubBSYOHN_UpDate_SQL_ZAIKO(ByRef strSQL As String)
            strSQL = "UPDATE BSYOHN SET ZKOSU = :ZKOSU, ZDKEI = :ZDKEI, ZUKEI = :ZUKEI, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, " &
                     "TNMTNO = :TNMTNO, PGMID = :PGMID WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
        End Sub

        Public Sub SubBSYOHN_Insert_SQL_商品(ByRef strSQL As String)
            strSQL = "INSERT INTO BSYOHN (KAISYA, TENPO, CD, ZKOSU, ZDKEI, ZUKEI, KOSDATE, KOSTIME, TNMTNO, PGMID) " &
                     "VALUES (:KAISYA, :TENPO, :CD, :ZKOSU, :ZDKEI, :ZUKEI, :KOSDATE, :KOSTIME, :TNMTNO, :PGMID)"
        End Sub

        Public Function FncSQL_write_Exec_No(ByVal strSQL As String) As Boolean
            Return fncExecOK(mcnnMate, strSQL, "KAISYA", mintKAISYA, "TENPO", mintTENPO, "CD", mlngCD, "TENPO_S", mintTENPO_S, "TENPO_E", mintTENPO_E,
                             "ZKOSU", mdecZKosu, "ZDKEI", mdecZDkei, "ZUKEI", mdecZUkei,
                             "KOSDATE", fncToday(), "KOSTIME", fncTime(), "TNMTNO", mintTNMTNO, "PGMID", mstrPGMID)
        End Function
    End Class

    ''' <summary>Product change history SYOHNPR.</summary>
    Public Class mclsSyohnPR
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mintPR_MODE As Integer
        Public mintPR_DATE As Integer
        Public mintPR_TIME As Integer
        Public mintPR_TNMTNO As Integer
        Public mlngPR_TANTO As Long
        Public mstrPR_PGMID As String

        ''' <summary>Copies the SYOHN row into SYOHNPR with the PR_ values.</summary>
        Public Sub subSYOHN_To_SYOHNPR_SQL(ByRef strSQL As String)
            strSQL = "INSERT INTO SYOHNPR (KAISYA, TENPO, CD, SIIRE, DKIN, DKINS, UKIN, UKINS, PR_MODE, PR_DATE, PR_TIME, PR_TNMTNO, PR_TANTO, PR_PGMID) " &
                     "SELECT KAISYA, TENPO, CD, SIIRE, DKIN, DKINS, UKIN, UKINS, :PR_MODE, :PR_DATE, :PR_TIME, :PR_TNMTNO, :PR_TANTO, :PR_PGMID " &
                     "FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
        End Sub

        Public Function FncSQL_write_Exec_No(ByVal strSQL As String) As Boolean
            Return fncExecOK(mcnnMate, strSQL, "KAISYA", mintKAISYA, "TENPO", mintTENPO, "CD", mlngCD, "PR_MODE", mintPR_MODE, "PR_DATE", mintPR_DATE,
                             "PR_TIME", mintPR_TIME, "PR_TNMTNO", mintPR_TNMTNO, "PR_TANTO", mlngPR_TANTO, "PR_PGMID", mstrPR_PGMID)
        End Function
    End Class

End Namespace
