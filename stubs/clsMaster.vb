' Stand-in for the master table library clsMaster of the back office, which is not part of this project:
' other names (SNAME), system settings (SYSTM), staff (TANTO) and departments (BUMON).
Imports Oracle.DataAccess.Client

Namespace clsMaster

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
        Public mdecVALUE2 As Decimal
    End Structure

    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As udtSNAME

        ''' <summary>Reads VALUE1 and VALUE2 of (KAISYA, MAIN, SUB); True when found.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim r As DataRow = fncFind(mcnnMate, "SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                                                "KAISYA", .mintKAISYA, "MAIN", .mintMAIN, "SUB", .mlngSUB)
                If r Is Nothing Then Return False
                .mdecVALUE1 = CDec(r("VALUE1"))
                .mdecVALUE2 = CDec(r("VALUE2"))
            End With
            Return True
        End Function
    End Class

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
        Public mintMULTI_TAX As Integer
    End Structure

    Public Class mclsSystm
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        Public Function fncシステム_get() As Boolean
            With mudtSYSTM(0)
                Dim r As DataRow = fncFind(mcnnMate, "SELECT HAJIME, SIME, MULTI_TAX FROM SYSTM WHERE KAISYA = :KAISYA", "KAISYA", .mintKAISYA)
                If r Is Nothing Then Return False
                .mintHAJIME = CInt(r("HAJIME"))
                .mintSIME = CInt(r("SIME"))
                .mintMULTI_TAX = CInt(r("MULTI_TAX"))
            End With
            Return True
        End Function
    End Class

    Public Structure udtTANTO
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mintLEVELNO As Integer
    End Structure

    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mlngTANTO As Long
        Public mudtTANTO(0) As udtTANTO

        ''' <summary>True when (mintKAISYA, mlngCD) is a staff member.</summary>
        Public Function fncTANTO_Check() As Boolean
            Return fncFind(mcnnMate, "SELECT CD FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKAISYA, "CD", mlngCD) IsNot Nothing
        End Function

        ''' <summary>The staff of mintKAISYA ordered by CD; True only when rows came back.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            Try
                dtb.Merge(fncQuery(mcnnMate, "SELECT CD FROM TANTO WHERE KAISYA = :KAISYA ORDER BY CD", "KAISYA", mintKAISYA))
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
            Return dtb.Rows.Count > 0
        End Function

        Public Sub sub_Clear_All()
            mudtTANTO(0) = New udtTANTO
        End Sub

        Public Function fnc担当者_get() As Boolean
            With mudtTANTO(0)
                Dim r As DataRow = fncFind(mcnnMate, "SELECT LEVELNO FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", .mintKAISYA, "CD", .mlngCD)
                If r Is Nothing Then Return False
                .mintLEVELNO = CInt(r("LEVELNO"))
            End With
            Return True
        End Function
    End Class

    Public Structure udtBUMON
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mdecGENKARITU As Decimal
        Public mintTNMTNO As Integer
        Public mstrPGMID As String
    End Structure

    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public gintSBumon_Send As Integer
        Public mudtBUMON(0) As udtBUMON

        Public Sub sub部門_Clear_All()
            mudtBUMON(0) = New udtBUMON
        End Sub

        ''' <summary>Saves GENKARITU of the department, adding the department when it is not there.</summary>
        Public Function Fnc原価率セット() As Boolean
            With mudtBUMON(0)
                Dim aryPara() As Object = {"KAISYA", .mintKAISYA, "CD", .mintCD, "GENKARITU", .mdecGENKARITU,
                                           "TNMTNO", .mintTNMTNO, "PGMID", .mstrPGMID, "KOSDATE", fncToday(), "KOSTIME", fncTime()}
                Try
                    If fncExec(mcnnMate, "UPDATE BUMON SET GENKARITU = :GENKARITU, TNMTNO = :TNMTNO, PGMID = :PGMID, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME " &
                               "WHERE KAISYA = :KAISYA AND CD = :CD", aryPara) = 0 Then
                        fncExec(mcnnMate, "INSERT INTO BUMON (KAISYA, CD, GENKARITU, TNMTNO, PGMID, KOSDATE, KOSTIME) " &
                                "VALUES (:KAISYA, :CD, :GENKARITU, :TNMTNO, :PGMID, :KOSDATE, :KOSTIME)", aryPara)
                    End If
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                    Return False
                End Try
            End With
            Return True
        End Function
    End Class

End Namespace
