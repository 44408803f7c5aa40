Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : cls4Out5in（端数処理）
'*　@機能説明  : mdecInData を mintInKETA 桁（小数点以下）に丸めて mdecOutData に入れる
'*　            mintInType 1:四捨五入（0 から遠い方へ） その他:切捨て
'***********************************************************************************
Public Class cls4Out5in
    Public mdecInData As Decimal
    Public mintInType As Integer
    Public mintInKETA As Integer
    Public mdecOutData As Decimal

    Public Sub sub4Out5In()
        If mintInType = 1 Then
            ' Midpoints round away from zero, so 2.345 at 2 digits gives 2.35 and -2.345 gives
            ' -2.35. Math.Round on Decimal accepts only 0 to 28 digits.
            mdecOutData = Math.Round(mdecInData, mintInKETA, MidpointRounding.AwayFromZero)
        Else
            ' The power is computed as Double and then converted, so 2 digits gives a scale of
            ' 100.
            Dim decScale As Decimal = CDec(10 ^ mintInKETA)
            ' Scales up, drops the fraction toward zero, then scales back. For 2.349 at 2 digits:
            ' 234.9 becomes 234, which gives 2.34. For -2.349 the result is -2.34, not -2.35.
            mdecOutData = Decimal.Truncate(mdecInData * decScale) / decScale
        End If
    End Sub
End Class
