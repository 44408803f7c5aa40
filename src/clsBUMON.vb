Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : clsBUMON（部門マスター）
'***********************************************************************************
Public Class clsBUMON
    Inherits clsマスター

    ''' <summary>
    ''' The caller fills mintKAISYA and mintCD as the lookup key. fnc部門_get fills the other two
    ''' fields from the matching row.
    ''' </summary>
    Public Structure udtBUMON
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        ''' <summary>原価率（％）</summary>
        Dim mdecGENKARITU As Decimal
        ''' <summary>部門グループ</summary>
        Dim mintGRUP As Integer
    End Structure

    ''' <summary>
    ''' A one-element array: every method here reads and writes only index 0.
    ''' </summary>
    Public mudtBUMON(0) As udtBUMON
    Public mintKaisya As Integer

    Public Sub sub部門_Clear_All()
        ' Zeroes every field, including the key fields. Company and code must be set again before
        ' the next fnc部門_get.
        mudtBUMON(0) = New udtBUMON
    End Sub

    '***********************************************************************************
    '*　@機能      : fnc部門_get
    '*　@戻り値    : True:該当あり False:該当なし
    '***********************************************************************************
    Public Function fnc部門_get() As Boolean
        ' Company is bound as @p0 and department code as @p1, in that order. If several rows
        ' match, only the first is used.
        Dim dRow As DataRow = FncRow_Get("SELECT genkaritu, grup FROM bumon WHERE kaisya = @p0 AND cd = @p1", _
                                         mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
        ' With no match, the structure keeps the values it already had, so the return value
        ' decides whether the rate and group are current.
        If dRow Is Nothing Then Return False
        ' CDec and CInt throw on a DBNull column value instead of returning False.
        mudtBUMON(0).mdecGENKARITU = CDec(dRow("genkaritu"))
        mudtBUMON(0).mintGRUP = CInt(dRow("grup"))
        Return True
    End Function

    '***********************************************************************************
    '*　@機能      : FncBUMON_DT_Get_Print
    '*　@機能説明  : 会社の全店舗(A)×全部門(B)の TENPO, BUMON, BUNRI, NAME を dtb に入れる
    '*　            strTenpoWhere / strBumonWhere は A.CD / B.CD の条件（" AND …"）
    '***********************************************************************************
    Public Function FncBUMON_DT_Get_Print(ByVal dtb As DataTable, ByVal blnTenpo As Boolean, ByVal blnBumon As Boolean, _
                                          ByVal strTenpoWhere As String, ByVal strBumonWhere As String) As Boolean
        ' Pairs every store of the company with every department of the same company, so 3 stores
        ' and 5 departments give 15 rows, sorted by store and then department. The two where
        ' strings are joined into the SQL text as they are, so each must be empty or start with "
        ' AND ". blnTenpo and blnBumon are not read. Only mintKaisya is passed, and it serves both
        ' uses of @p0.
        Dim dtbGet As DataTable = FncTable_Get( _
            "SELECT A.CD AS ""TENPO"", B.CD AS ""BUMON"", B.GRUP AS ""BUNRI"", B.NAME AS ""NAME"" FROM TENPO A, BUMON B" & _
            " WHERE A.KAISYA = @p0 AND B.KAISYA = @p0" & strTenpoWhere & strBumonWhere & _
            " ORDER BY A.CD, B.CD", mintKaisya)
        ' Adds the fetched rows to the caller's table, adding any of the four columns it lacks.
        ' Rows already in dtb stay.
        dtb.Merge(dtbGet)
        ' True when at least one store-department pair was found, even if dtb already held rows.
        Return dtbGet.Rows.Count > 0
    End Function
End Class
