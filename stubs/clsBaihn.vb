' Stand-in for the price change library clsBaihn of the back office, which is not part of this project:
' reserved price changes (BAIHN) and price-change slips with their retail stock valuation (BHNZAIHYO).
Imports Oracle.DataAccess.Client

Namespace clsBaihn

    Public Class mclsBaihn
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer

        ''' <summary>The reserved price changes that apply on intDate, into the caller's table.</summary>
        Public Function Fnc売変適用取得(ByVal dtb As DataTable, ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer,
                                    ByVal intDate As Integer, ByVal intCD_S As Integer, ByVal intCD_E As Integer) As Boolean
            Dim dtbGet As DataTable = fncQuery(mcnnMate, "SELECT TENPO, CD, JAN, UKINS, UKIN, DKINS, DKIN FROM BAIHN " &
                                               "WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPO_S AND :TENPO_E AND TDATE = :TDATE " &
                                               "AND CD BETWEEN :CD_S AND :CD_E ORDER BY TENPO, CD, JAN",
                                               "KAISYA", mintKaisya, "TENPO_S", intTenpo_S, "TENPO_E", intTenpo_E, "TDATE", intDate,
                                               "CD_S", intCD_S, "CD_E", intCD_E)
            For Each r As DataRow In dtbGet.Rows
                dtb.Rows.Add(r.ItemArray)
            Next
            Return True
        End Function
    End Class

    Public Class mclsBHNZAIHYO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mblnAutoRun As Boolean
        Public mintKaisya As Integer
        Public mintKIJUNBI As Integer
        Public mintTENPO As Integer
        Public mintSTRDATE As Integer
        Public mintDENP As Integer
        Public mlngTANTO As Long
        Public mintTNMTNO As Integer
        Public mstrPGMID As String

        ''' <summary>The slips (TENPO, DENP) not yet applied that start on intDate.</summary>
        Public Function Fnc売変適用取得(ByVal dtb As DataTable, ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer, ByVal intDate As Integer) As Boolean
            dtb.Merge(fncQuery(mcnnMate, "SELECT DISTINCT TENPO, DENP FROM BHNZAIHYO WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPO_S AND :TENPO_E " &
                               "AND STRDATE = :STRDATE AND IFNULL(TEKIYO, 0) = 0 ORDER BY TENPO, DENP",
                               "KAISYA", mintKaisya, "TENPO_S", intTenpo_S, "TENPO_E", intTenpo_E, "STRDATE", intDate))
            Return True
        End Function

        ''' <summary>
        ''' Applies slip (mintTENPO, mintDENP): the new selling price goes to SYOHN and the difference times the
        ''' stock to BAIHENGAKU. False, with nothing applied, when a product of the slip is not in SYOHN.
        ''' </summary>
        Public Function FncBaihen_Tekiyo() As Boolean
            Dim aryPara() As Object = {"KAISYA", mintKaisya, "TENPO", mintTENPO, "DENP", mintDENP, "KIJUNBI", mintKIJUNBI, "TANTO", mlngTANTO,
                                       "TNMTNO", mintTNMTNO, "PGMID", mstrPGMID, "KOSDATE", fncToday(), "KOSTIME", fncTime()}
            Const C_明細 As String = "FROM BHNZAIHYO B WHERE B.KAISYA = :KAISYA AND B.TENPO = :TENPO AND B.DENP = :DENP"
            If fncFind(mcnnMate, "SELECT B.JAN " & C_明細 & " AND NOT EXISTS (SELECT 1 FROM SYOHN S " &
                       "WHERE S.KAISYA = B.KAISYA AND S.TENPO = B.TENPO AND S.CD = B.JAN)", aryPara) IsNot Nothing Then Return False
            Return fncExecAll(mcnnMate, aryPara,
                "UPDATE BHNZAIHYO SET BAIHENGAKU = (SELECT (BHNZAIHYO.UKIN - S.UKIN) * S.ZKOSU FROM SYOHN S " &
                "WHERE S.KAISYA = BHNZAIHYO.KAISYA AND S.TENPO = BHNZAIHYO.TENPO AND S.CD = BHNZAIHYO.JAN), " &
                "TEKIYO = 1, KIJUNBI = :KIJUNBI, TANTO = :TANTO, TNMTNO = :TNMTNO, PGMID = :PGMID " &
                "WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND DENP = :DENP",
                "UPDATE SYOHN SET UKIN = (SELECT B.UKIN " & C_明細 & " AND B.JAN = SYOHN.CD), " &
                "KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID " &
                "WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD IN (SELECT B.JAN " & C_明細 & ")")
        End Function

        ''' <summary>Replaces the price-change movements (TRN item 9) of mintKIJUNBI by the slips applied for that day.</summary>
        Public Function Fnc売変移動TRN洗替(ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer) As Boolean
            Dim aryPara() As Object = {"KAISYA", mintKaisya, "KIJUNBI", mintKIJUNBI, "TENPO_S", intTenpo_S, "TENPO_E", intTenpo_E}
            Return fncExecAll(mcnnMate, aryPara,
                "DELETE FROM TRN WHERE KAISYA = :KAISYA AND KBN = 9 AND DDATE = :KIJUNBI AND TENPO BETWEEN :TENPO_S AND :TENPO_E",
                "INSERT INTO TRN (KAISYA, TENPO, JAN, BUMON, DDATE, KBN, KOSU, DKEI, UKEI) " &
                "SELECT B.KAISYA, B.TENPO, B.JAN, IFNULL(S.BUMON, 0), :KIJUNBI, 9, 0, 0, SUM(B.BAIHENGAKU) FROM BHNZAIHYO B " &
                "LEFT JOIN SYOHN S ON S.KAISYA = B.KAISYA AND S.TENPO = B.TENPO AND S.CD = B.JAN " &
                "WHERE B.KAISYA = :KAISYA AND B.TEKIYO = 1 AND B.KIJUNBI = :KIJUNBI AND B.TENPO BETWEEN :TENPO_S AND :TENPO_E " &
                "GROUP BY B.KAISYA, B.TENPO, B.JAN, S.BUMON")
        End Function
    End Class

End Namespace
