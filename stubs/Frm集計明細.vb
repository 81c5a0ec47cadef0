' Stand-in for the common aggregation dialog Frm集計明細 of the back office, which is not part of this project:
' when shown it totals the daily figures TRN as its parameters ask and closes itself.
Imports Oracle.DataAccess.Client

Namespace Frm集計明細

    Public Structure udtPara基本
        Public lngFrom As Long
        Public lngTo As Long
        Public blnWhereFlag As Boolean
        Public intGroup As Integer
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public Class Frm集計明細
        Inherits Form

        Public gcnnMate As OracleConnection
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gintSyohnTenpoLock As Integer
        Public gblnExistsSyohn As Boolean
        Public gblnCancel As Boolean
        Public gPara基本(10) As udtPara基本
        Public gPara取得(50) As udtPara取得
        Public gPara明細(10) As udtPara明細
        Public gParaヒント(10) As udtParaヒント
        Public gudtOutTable_1 As New DataTable

        Public Sub New()
            Text = "集計中"
            ClientSize = New Size(240, 40)
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        ''' <summary>Resets every parameter: no item asked, no grouping, every value in range.</summary>
        Public Sub subPara_new()
            For i As Integer = 0 To 10
                gPara基本(i) = New udtPara基本 With {.lngFrom = 0, .lngTo = 99999999999999}
                gPara明細(i) = New udtPara明細
                gParaヒント(i) = New udtParaヒント With {.strHinto = ""}
            Next
            For i As Integer = 0 To 50
                gPara取得(i) = New udtPara取得
            Next
        End Sub

        ''' <summary>Aggregates each time the dialog is shown (Shown is raised only the first time).</summary>
        Private Sub Frm集計明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub集計))
        End Sub

        Private Sub sub集計()
            gblnCancel = Not fnc集計()
            Close()
        End Sub

        ''' <summary>
        ''' Groups TRN by store, product and department (as gPara明細 1-3 ask); TOT1 is the sum of the asked
        ''' items weighted by intTotal41, SIR the purchases (item 14).
        ''' </summary>
        Private Function fnc集計() As Boolean
            Dim strTOT As String = ""
            Dim strKBN As String = ""
            Dim lstPara As New List(Of Object) From {"DDATE_S", gPara基本(1).lngFrom, "DDATE_E", gPara基本(1).lngTo,
                "TENPO_S", gPara基本(3).lngFrom, "TENPO_E", gPara基本(3).lngTo, "JAN_S", gPara基本(10).lngFrom, "JAN_E", gPara基本(10).lngTo}
            For k As Integer = 1 To 50
                If Not gPara取得(k).blnGetFlag Then Continue For
                strTOT &= String.Format(" WHEN :K{0} THEN :W{0}", k)
                strKBN &= String.Format(", :K{0}", k)
                lstPara.AddRange({"K" & CStr(k), k, "W" & CStr(k), gPara取得(k).intTotal41})
            Next
            strTOT = If(strTOT = "", "0", "CASE T.KBN" & strTOT & " ELSE 0 END")
            Dim strSIR As String = If(gPara取得(14).blnGetFlag, "CASE T.KBN WHEN 14 THEN 1 ELSE 0 END", "0")
            Dim strGroup() As String = {If(gPara明細(1).blnGetFlag, "T.TENPO", "0"), If(gPara明細(2).blnGetFlag, "T.JAN", "0"), If(gPara明細(3).blnGetFlag, "T.BUMON", "0")}
            Dim strHint As String = ""
            For i As Integer = 0 To 10
                strHint &= gParaヒント(i).strHinto
            Next
            Dim strExists As String = "0"
            If gblnExistsSyohn Then
                strExists = "CASE WHEN EXISTS (SELECT 1 FROM SYOHN S WHERE S.TENPO = " & If(gintSyohnTenpoLock = 1, "0", "T.TENPO") & " AND S.CD = T.JAN) THEN 1 ELSE 0 END"
            End If
            Dim strSQL As String = "SELECT " & strHint & strGroup(0) & " AS GTENPO, " & strGroup(1) & " AS GSYOHN, " & strGroup(2) & " AS GBUMON, " &
                "SUM((" & strTOT & ") * T.KOSU) AS TOT1_KOSU, SUM((" & strTOT & ") * T.DKEI) AS TOT1_DKEI, SUM((" & strTOT & ") * T.UKEI) AS TOT1_UKEI, " &
                "SUM((" & strSIR & ") * T.KOSU) AS SIR_KOSU, SUM((" & strSIR & ") * T.DKEI) AS SIR_DKEI, SUM((" & strSIR & ") * T.UKEI) AS SIR_UKEI, " &
                "MAX(" & strExists & ") AS ExistsSyohn FROM TRN T " &
                "WHERE T.KBN IN (" & Mid(strKBN, 3) & ") AND T.DDATE " & If(gPara基本(1).blnWhereFlag, "BETWEEN :DDATE_S AND :DDATE_E", "<= :DDATE_E") &
                " AND T.TENPO BETWEEN :TENPO_S AND :TENPO_E AND T.JAN BETWEEN :JAN_S AND :JAN_E " &
                "GROUP BY " & String.Join(", ", strGroup) & " ORDER BY " & String.Join(", ", strGroup)
            Try
                gudtOutTable_1 = fncQuery(gcnnMate, strSQL, lstPara.ToArray())
                Return True
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return False
            End Try
        End Function

    End Class

End Namespace
