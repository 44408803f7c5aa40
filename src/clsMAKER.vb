Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : clsMAKER（メーカーマスター）
'***********************************************************************************
Public Class clsMAKER
    Inherits clsマスター

    Public mintKaisya As Integer

    '***********************************************************************************
    '*　@機能      : FncMAKER_DT_Get_Print
    '*　@機能説明  : 会社の全店舗(A)×全メーカー(B)の TENPO, MAKER, NAME を dtb に入れる
    '*　            strTenpoWhere / strMakerWhere は A.CD / B.CD の条件（" AND …"）
    '***********************************************************************************
    Public Function FncMAKER_DT_Get_Print(ByVal dtb As DataTable, ByVal blnTenpo As Boolean, ByVal blnMaker As Boolean, _
                                          ByVal strTenpoWhere As String, ByVal strMakerWhere As String) As Boolean
        ' Pairs every store with every maker of the same company, so 2 stores and 4 makers give 8
        ' rows, sorted by store and then maker. The where strings are joined as raw SQL and must
        ' be empty or begin with " AND ". blnTenpo and blnMaker are not read.
        Dim dtbGet As DataTable = FncTable_Get( _
            "SELECT A.CD AS ""TENPO"", B.CD AS ""MAKER"", B.NAME AS ""NAME"" FROM TENPO A, MAKER B" & _
            " WHERE A.KAISYA = @p0 AND B.KAISYA = @p0" & strTenpoWhere & strMakerWhere & _
            " ORDER BY A.CD, B.CD", mintKaisya)
        ' Merge appends into the caller's table and creates missing columns.
        dtb.Merge(dtbGet)
        ' The result reflects only this query, not rows that were already in dtb.
        Return dtbGet.Rows.Count > 0
    End Function
End Class
