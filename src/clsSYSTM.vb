Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : clsSYSTM（システムマスター）
'***********************************************************************************
Public Class clsSYSTM
    Inherits clsマスター

    ''' <summary>
    ''' mintKAISYA is the lookup key set by the caller. mintHAJIME and mintSIME come from the row.
    ''' </summary>
    Public Structure udtSYSTM
        Dim mintKAISYA As Integer
        ''' <summary>期首月（年度の最初の月）</summary>
        Dim mintHAJIME As Integer
        ''' <summary>締日（31 = 月末）</summary>
        Dim mintSIME As Integer
    End Structure

    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' Also zeroes mintKAISYA, so the company must be set again before fncシステム_get.
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    '***********************************************************************************
    '*　@機能      : fncシステム_get
    '*　@戻り値    : True:該当あり False:該当なし
    '***********************************************************************************
    Public Function fncシステム_get() As Boolean
        ' The lookup is by company alone. If several rows match, the first one is taken.
        Dim dRow As DataRow = FncRow_Get("SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
        ' With no match, hajime and sime keep their previous values.
        If dRow Is Nothing Then Return False
        mudtSYSTM(0).mintHAJIME = CInt(dRow("hajime"))
        mudtSYSTM(0).mintSIME = CInt(dRow("sime"))
        Return True
    End Function
End Class
