Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : clsSNAME（その他名マスター）
'***********************************************************************************
Public Class clsSNAME
    Inherits clsマスター

    ''' <summary>
    ''' The caller sets mintKAISYA, mintMAIN and mlngSUB as the three-part key. mdecVALUE1 is the
    ''' only field the lookup fills.
    ''' </summary>
    Public Structure udtSNAME
        Dim mintKAISYA As Integer
        Dim mintMAIN As Integer
        Dim mlngSUB As Long
        Dim mdecVALUE1 As Decimal
    End Structure

    ''' <summary>
    ''' Only index 0 is ever used.
    ''' </summary>
    Public mudtSNAME(0) As udtSNAME

    '***********************************************************************************
    '*　@機能      : fncその他名_get
    '*　@戻り値    : True:該当あり（mudtSNAME(0).mdecVALUE1） False:該当なし
    '***********************************************************************************
    Public Function fncその他名_get() As Boolean
        ' The key parts are bound as @p0, @p1 and @p2, in that order. If several rows match, only
        ' the first is used.
        Dim dRow As DataRow = FncRow_Get("SELECT value1 FROM sname WHERE kaisya = @p0 AND main = @p1 AND sub = @p2", _
                                         mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
        ' With no match, mdecVALUE1 keeps its earlier value, and this class has no clear method to
        ' reset it.
        If dRow Is Nothing Then Return False
        ' A DBNull value1 makes CDec throw.
        mudtSNAME(0).mdecVALUE1 = CDec(dRow("value1"))
        Return True
    End Function
End Class
