Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : cls日付管理
'*　@機能説明  : 締日・期首から営業月と年度の範囲を求める（日付は yyyymmdd の整数）
'***********************************************************************************
Public Class cls日付管理
    Public mint週開始 As Integer
    ''' <summary>期首月</summary>
    Public mint期首 As Integer
    ''' <summary>締日（31 は月末締め）</summary>
    Public mint締日 As Integer
    ''' <summary>
    ''' Input to Fnc日付範囲取得 as a yyyymmdd integer.
    ''' </summary>
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    ''' <summary>年度の初日</summary>
    Public mintStart年日付 As Integer

    ' mintStartDate を含む営業月（締日の属する年月）
    Private mint営業年 As Integer
    ''' <summary>
    ''' Set by Fnc日付範囲取得 and read by Fnc年月範囲取得, so the two must be called in that order.
    ''' </summary>
    Private mint営業月 As Integer

    '***********************************************************************************
    '*　@機能      : Fnc日付範囲取得
    '*　@機能説明  : mintStartDate を含む営業月を求める。締日より後の日は翌月分になる
    '***********************************************************************************
    Public Function Fnc日付範囲取得() As Boolean
        Dim dteDate As Date = FncDate(mintStartDate)
        ' With closing day 20, day 25 belongs to the next business month. For December that is
        ' January, and AddMonths also moves the year. Month-end closing never shifts.
        If Fnc月末締め() = False AndAlso dteDate.Day > mint締日 Then
            dteDate = dteDate.AddMonths(1)
        End If
        mint営業年 = dteDate.Year
        mint営業月 = dteDate.Month
        Return True
    End Function

    '***********************************************************************************
    '*　@機能      : Fnc年月範囲取得
    '*　@機能説明  : 営業月から年度（期首月から）を求め、その初日を mintStart年日付 に入れる
    '***********************************************************************************
    Public Function Fnc年月範囲取得() As Boolean
        Dim int年度 As Integer = mint営業年
        ' The business year is named after the year in which it starts. With start month 4,
        ' business month 2 belongs to the year before.
        If mint営業月 < mint期首 Then int年度 -= 1
        Dim dte期首 As Date = DateSerial(int年度, mint期首, 1)
        If Fnc月末締め() = False Then
            ' With closing day 20 and start month 4, the year begins on day 21 of month 3. When
            ' the start month is 1, month 0 becomes December of the previous year through
            ' DateSerial.
            dte期首 = DateSerial(int年度, mint期首 - 1, mint締日 + 1)
        End If
        mintStart年日付 = CInt(Format(dte期首, "yyyyMMdd"))
        Return True
    End Function

    Private Function Fnc月末締め() As Boolean
        ' Any closing day of 0 or less, or 31 or more, counts as month-end closing.
        Return mint締日 <= 0 Or mint締日 >= 31
    End Function

    Private Function FncDate(ByVal intDate As Integer) As Date
        ' Splits yyyymmdd by integer division: the last two digits are the day, the middle two the
        ' month, and the rest the year.
        Return DateSerial(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
    End Function
End Class
