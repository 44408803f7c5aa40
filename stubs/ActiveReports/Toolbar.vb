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
        Implements IEnumerable(Of Button)

        Private ReadOnly mlst As New List(Of Button)

        ''' <summary>並びが変わったとき（Viewer がツールバーを作り直す）。</summary>
        Friend Event Changed As EventHandler

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Button
            Get
                Return mlst(intIndex)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mlst.Count
            End Get
        End Property

        Public Sub Add(ByVal btn As Button)
            mlst.Add(btn)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Insert(ByVal intIndex As Integer, ByVal btn As Button)
            mlst.Insert(Math.Max(0, Math.Min(intIndex, mlst.Count)), btn)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub RemoveAt(ByVal intIndex As Integer)
            mlst.RemoveAt(intIndex)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Button) Implements IEnumerable(Of Button).GetEnumerator
            Return mlst.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mlst.GetEnumerator()
        End Function
    End Class

End Namespace
