' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Namespace DataDynamics.ActiveReports.Toolbar

    Public Enum ButtonStyle
        Text = 0
        TextAndIcon = 1
    End Enum

    ''' <summary>Viewer のツールバーのボタン。ImageIndex は Viewer の絵（0 前頁, 1 印刷, 2 次頁, 3 拡大, 4 等倍, 5 縮小）。</summary>
    Public Class Button
        Public Property Caption As String = ""
        Public Property ToolTip As String = ""
        Public Property ImageIndex As Integer = -1
        Public Property ButtonStyle As ButtonStyle = ButtonStyle.Text
        ''' <summary>ToolClick で押されたボタンを見分ける番号。</summary>
        Public Property Id As Integer
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Tool As Button

        Public Sub New(ByVal btn As Button)
            Tool = btn
        End Sub
    End Class

    ''' <summary>ツールバーのボタンの並び。Insert の位置は 0～Count に収める（末尾より先なら末尾に足す）。</summary>
    Public Class ToolCollection
        Inherits List(Of Button)

        ''' <summary>並びが変わったとき（Viewer がツールバーを作り直す）。</summary>
        Friend Event Changed As EventHandler

        Public Shadows Sub Add(ByVal btn As Button)
            MyBase.Add(btn)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Shadows Sub Insert(ByVal intIndex As Integer, ByVal btn As Button)
            MyBase.Insert(Math.Max(0, Math.Min(intIndex, Count)), btn)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Shadows Sub RemoveAt(ByVal intIndex As Integer)
            MyBase.RemoveAt(intIndex)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
