' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Namespace DataDynamics.ActiveReports

    '====================================================================
    ' セクション（高さはインチ）
    '====================================================================
    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property Visible As Boolean = True
        ''' <summary>Transparent なら塗らない。</summary>
        Public Property BackColor As Color = Color.Transparent
        Public ReadOnly Property Controls As New ControlCollection

        ''' <summary>値を入れた後、描く前に起きる。</summary>
        Public Event Format As EventHandler

        Friend Sub subRaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    ''' <summary>DataField の値が変わるとグループが切り替わる。</summary>
    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String = ""
        ''' <summary>True ならグループごとに新しいページから始める。</summary>
        Public Property NewPage As Boolean
        ''' <summary>True ならグループがページをまたぐとき、次のページの頭にも同じヘッダーを描く。</summary>
        Public Property RepeatOnPage As Boolean
    End Class

    ''' <summary>対になるヘッダーは入れ子の順（最後のヘッダーに最初のフッター）。</summary>
    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section

        ''' <summary>しおり（この代替は残さない）。</summary>
        Public Sub AddBookmark(ByVal strText As String)
        End Sub
    End Class

    Public Class Sections
        Inherits List(Of Section)

        ''' <summary>名前で引く。無ければ Nothing。</summary>
        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Me.FirstOrDefault(Function(sec) String.Equals(sec.Name, strName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

End Namespace
