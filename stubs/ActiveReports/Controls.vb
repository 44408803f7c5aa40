' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Imports System.Globalization

Namespace DataDynamics.ActiveReports

    '====================================================================
    ' 集計の種類・範囲・文字揃え
    '====================================================================
    ''' <summary>集計の種類。SubTotal はグループごと、PageCount はページ数。</summary>
    Public Enum SummaryType
        ''' <summary>
        ''' The enum stops at SubTotal and PageCount. ActiveReports' own SummaryType also has
        ''' GrandTotal and PageTotal, which this stub does not define.
        ''' </summary>
        None = 0
        SubTotal = 1
        PageCount = 3
    End Enum

    ''' <summary>
    ''' 集計の範囲。None = そのグループ（無ければ帳票）全体の値、Group = グループ内の累計、All = 帳票全体の累計。
    ''' PageCount では None がグループの総ページ数、Group がグループ内のページ番号、All が通しページ番号になる。
    ''' </summary>
    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

    Public Enum TextAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum

    '====================================================================
    ' コントロール（位置と大きさはインチ、セクション左上から）
    '====================================================================
    Public MustInherit Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>Label と TextBox に共通の文字の項目。</summary>
    Public MustInherit Class TextControl
        Inherits ARControl
        Public Property Text As String = ""
        ''' <summary>Fields の名前。空なら Text はそのまま（見出し）。</summary>
        Public Property DataField As String = ""
        Public Property OutputFormat As String = ""
        Public Property Alignment As TextAlignment = TextAlignment.Left
        ''' <summary>空なら帳票の既定フォント。</summary>
        Public Property FontName As String = ""
        ''' <summary>0 なら帳票の既定サイズ（ポイント）。</summary>
        Public Property FontSize As Single
        Public Property FontBold As Boolean
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    Public Class TextBox
        Inherits TextControl
        Public Property SummaryType As SummaryType = SummaryType.None
        ''' <summary>集計を区切るグループヘッダーの名前。</summary>
        Public Property SummaryGroup As String = ""
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None

        ''' <summary>集計中の合計（Run が使う）。</summary>
        Friend mdecSum As Decimal
    End Class

    ''' <summary>線。端点はセクション左上からのインチ、太さはポイント。</summary>
    Public Class Line
        Inherits ARControl
        Public Property X1 As Single
        Public Property Y1 As Single
        Public Property X2 As Single
        Public Property Y2 As Single
        Public Property LineWeight As Single = 0.75!
    End Class

    ''' <summary>セクションのコントロール。レイアウトファイルの順に並ぶ。</summary>
    Public Class ControlCollection
        Inherits List(Of ARControl)
    End Class

    '====================================================================
    ' Fields（FetchData が 1 件ずつ値を入れる）
    '====================================================================
    Public Class Field
        Public Property Value As Object
    End Class

    Public Class Fields
        Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal strName As String)
            If Not mdic.ContainsKey(strName) Then
                mdic.Add(strName, New Field)
            End If
        End Sub

        ''' <summary>無い名前は追加してから返す。</summary>
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Add(strName)
                Return mdic(strName)
            End Get
        End Property

        ''' <summary>今の値の写し（グループの区切りでは前の行の値でフッターを作るため）。</summary>
        Friend Function Snapshot() As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each kv As KeyValuePair(Of String, Field) In mdic
                dic(kv.Key) = kv.Value.Value
            Next
            Return dic
        End Function
    End Class

    '====================================================================
    ' 値の書式と数値の読み取り
    '====================================================================
    Friend Module modARValue

        ''' <summary>項目の値を表示文字列にする。OutputFormat があれば数値・日付に当てる。</summary>
        Friend Function FncValueText(ByVal objValue As Object, ByVal strFormat As String) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            If strFormat <> "" Then
                If TypeOf objValue Is String Then
                    Dim dec As Decimal
                    If FncTryDecimal(CStr(objValue), dec) Then Return Strings.Format(dec, strFormat)
                    Return CStr(objValue)
                ElseIf TypeOf objValue Is Date OrElse IsNumeric(objValue) Then
                    Return Strings.Format(objValue, strFormat)
                End If
            End If
            Return CStr(objValue)
        End Function

        ''' <summary>集計のための数値。"1,234" や "-20" のような書式済みの文字列も読む。読めなければ 0。</summary>
        Friend Function FncDecimal(ByVal objValue As Object) As Decimal
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return 0D
            If TypeOf objValue Is String Then
                Dim dec As Decimal
                If FncTryDecimal(CStr(objValue), dec) Then Return dec
                Return 0D
            End If
            If IsNumeric(objValue) Then Return CDec(objValue)
            Return 0D
        End Function

        Private Function FncTryDecimal(ByVal strValue As String, ByRef decValue As Decimal) As Boolean
            Dim str As String = strValue.Trim()
            If str = "" Then Return False
            Const sty As NumberStyles = NumberStyles.Number Or NumberStyles.AllowCurrencySymbol
            If Decimal.TryParse(str, sty, CultureInfo.CurrentCulture, decValue) Then Return True
            Return Decimal.TryParse(str, sty, CultureInfo.InvariantCulture, decValue)
        End Function

    End Module

End Namespace
