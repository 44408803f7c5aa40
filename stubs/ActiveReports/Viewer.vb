' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ARDoc = DataDynamics.ActiveReports.Document
Imports TB = DataDynamics.ActiveReports.Toolbar

Namespace DataDynamics.ActiveReports.Viewer

    Public Enum ViewType
        Normal = 0
    End Enum

    '====================================================================
    ' Viewer の設定（ReportViewer / Toolbar / TableOfContents）
    '====================================================================
    ''' <summary>ページの表示。CurrentPage は 0 から、Zoom は 1 で実寸。</summary>
    Public Class ReportView
        Friend mvwr As Viewer
        Private msngZoom As Single = 1.0!
        Private mintPage As Integer

        Public Property Zoom As Single
            Get
                Return msngZoom
            End Get
            Set(ByVal value As Single)
                msngZoom = Math.Max(0.1!, Math.Min(8.0!, value))
                If mvwr IsNot Nothing Then mvwr.subRefreshView()
            End Set
        End Property

        Public Property CurrentPage As Integer
            Get
                Return mintPage
            End Get
            Set(ByVal value As Integer)
                mintPage = Math.Max(0, value)
                If mvwr IsNot Nothing Then mvwr.subRefreshView()
            End Set
        End Property

        ''' <summary>複数ページ表示の列数・行数（値は持つだけ。表示は ViewType.Normal の 1 ページずつ）。</summary>
        Public Property MultiplePageCols As Integer = 1
        Public Property MultiplePageRows As Integer = 1
        Public Property ViewType As ViewType = ViewType.Normal

        Friend Sub subSetPage(ByVal intPage As Integer)
            mintPage = intPage
        End Sub
    End Class

    Public Class ViewerToolbar
        Friend mvwr As Viewer
        Private mfnt As Font

        Public ReadOnly Property Tools As New TB.ToolCollection

        ''' <summary>ツールバーの文字。無いフォントは入っているゴシックに置き換える。</summary>
        Public Property Font As Font
            Get
                Return mfnt
            End Get
            Set(ByVal value As Font)
                mfnt = ARDoc.modFont.FncResolveFont(value)
                If mvwr IsNot Nothing AndAlso mfnt IsNot Nothing Then mvwr.mtsp.Font = mfnt
            End Set
        End Property
    End Class

    ''' <summary>目次の欄の設定（値は持つだけ）。</summary>
    Public Class TableOfContentsPane
        Public Property Text As String = ""
        Public Property Width As Integer = 200
    End Class

    '====================================================================
    ' ページを描く面
    '====================================================================
    Friend Class PageCanvas
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
            TabStop = True
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            MyBase.OnMouseDown(e)
        End Sub
    End Class

    '====================================================================
    ' Viewer
    '====================================================================
    ''' <summary>
    ''' 文書のページを 1 ページずつ見せるコントロール。上にツールバー（前頁・次頁・拡大・縮小など）。
    ''' 中の部品で押されたキーも Viewer の KeyDown として起こす。
    ''' </summary>
    Public Class Viewer
        Inherits UserControl

        ' 既定のボタンの Id
        Private Const TOOL_PREV As Integer = 1
        Private Const TOOL_NEXT As Integer = 2
        Private Const TOOL_ZOOMIN As Integer = 4
        Private Const TOOL_ZOOMOUT As Integer = 6
        ' ページの周りの余白（ピクセル）
        Private Const GAP As Integer = 8

        Public Event ToolClick(ByVal sender As Object, ByVal e As TB.ToolClickEventArgs)

        Public ReadOnly Property ReportViewer As New ReportView
        Public ReadOnly Property Toolbar As New ViewerToolbar
        Public ReadOnly Property TableOfContents As New TableOfContentsPane

        Friend ReadOnly mtsp As New ToolStrip
        Private ReadOnly mlblPage As New ToolStripLabel
        Private ReadOnly mpnl As New Panel
        Private ReadOnly mcvs As New PageCanvas
        Private mdoc As ARDoc.Document

        Public Sub New()
            ReportViewer.mvwr = Me
            Toolbar.mvwr = Me

            mtsp.Dock = DockStyle.Top
            mtsp.GripStyle = ToolStripGripStyle.Hidden
            mtsp.Font = ARDoc.modFont.FncResolveFont(mtsp.Font)

            mpnl.Dock = DockStyle.Fill
            mpnl.AutoScroll = True
            mpnl.BackColor = Color.DimGray
            mcvs.BackColor = Color.DimGray
            mpnl.Controls.Add(mcvs)

            Controls.Add(mpnl)
            Controls.Add(mtsp)

            AddHandler mcvs.Paint, AddressOf subCanvas_Paint
            AddHandler mpnl.Resize, Sub(s, e) subLayoutCanvas()
            ' 中の部品のキーを Viewer の KeyDown へ
            AddHandler mcvs.KeyDown, AddressOf subChild_KeyDown
            AddHandler mpnl.KeyDown, AddressOf subChild_KeyDown
            AddHandler mtsp.KeyDown, AddressOf subChild_KeyDown
            AddHandler mtsp.ItemClicked, AddressOf subToolStrip_ItemClicked

            With Toolbar.Tools
                .Add(New TB.Button With {.Caption = "前頁", .ToolTip = "前のページ", .ImageIndex = 0, .ButtonStyle = TB.ButtonStyle.TextAndIcon, .Id = TOOL_PREV})
                .Add(New TB.Button With {.Caption = "次頁", .ToolTip = "次のページ", .ImageIndex = 2, .ButtonStyle = TB.ButtonStyle.TextAndIcon, .Id = TOOL_NEXT})
                .Add(New TB.Button With {.Caption = "印刷", .ToolTip = "印刷", .ImageIndex = 1, .ButtonStyle = TB.ButtonStyle.TextAndIcon})
                .Add(New TB.Button With {.Caption = "拡大", .ToolTip = "拡大", .ImageIndex = 3, .ButtonStyle = TB.ButtonStyle.TextAndIcon, .Id = TOOL_ZOOMIN})
                .Add(New TB.Button With {.Caption = "等倍", .ToolTip = "実寸", .ImageIndex = 4, .ButtonStyle = TB.ButtonStyle.TextAndIcon})
                .Add(New TB.Button With {.Caption = "縮小", .ToolTip = "縮小", .ImageIndex = 5, .ButtonStyle = TB.ButtonStyle.TextAndIcon, .Id = TOOL_ZOOMOUT})
            End With
            AddHandler Toolbar.Tools.Changed, Sub(s, e) subBuildToolStrip()
            subBuildToolStrip()

            ' 親フォームの Load で別スレッドから Invoke されるので、ハンドルは先に作っておく
            CreateHandle()
        End Sub

        ''' <summary>見せる文書。Run でページができると描き直す。</summary>
        Public Property Document As ARDoc.Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As ARDoc.Document)
                If mdoc IsNot Nothing Then RemoveHandler mdoc.PagesChanged, AddressOf subDocument_PagesChanged
                mdoc = value
                If mdoc IsNot Nothing Then AddHandler mdoc.PagesChanged, AddressOf subDocument_PagesChanged
                ReportViewer.subSetPage(0)
                subRefreshView()
            End Set
        End Property

        Private Sub subDocument_PagesChanged(ByVal sender As Object, ByVal e As EventArgs)
            If IsHandleCreated AndAlso InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf subRefreshView))
            Else
                subRefreshView()
            End If
        End Sub

        Private ReadOnly Property PageCount As Integer
            Get
                If mdoc Is Nothing Then Return 0
                Return mdoc.Pages.Count
            End Get
        End Property

        ''' <summary>ページ番号を収め、描く面の大きさとページ表示を直して描き直す。</summary>
        Friend Sub subRefreshView()
            If IsDisposed OrElse mcvs.IsDisposed Then Exit Sub
            If ReportViewer.CurrentPage > PageCount - 1 Then ReportViewer.subSetPage(Math.Max(0, PageCount - 1))
            mlblPage.Text = If(PageCount = 0, "", CStr(ReportViewer.CurrentPage + 1) & " / " & CStr(PageCount))
            subLayoutCanvas()
            mcvs.Invalidate()
        End Sub

        Private Sub subLayoutCanvas()
            Dim sz As Size = New Size(GAP * 2, GAP * 2)
            If PageCount > 0 Then
                Dim pg As ARDoc.Page = mdoc.Pages(ReportViewer.CurrentPage)
                Using g As Graphics = mcvs.CreateGraphics()
                    sz = New Size(CInt(pg.Width * g.DpiX * ReportViewer.Zoom) + GAP * 2, CInt(pg.Height * g.DpiY * ReportViewer.Zoom) + GAP * 2)
                End Using
            End If
            mcvs.Size = sz
            Dim intX As Integer = Math.Max(0, (mpnl.ClientSize.Width - sz.Width) \ 2)
            mcvs.Location = New Point(intX + mpnl.AutoScrollPosition.X, mpnl.AutoScrollPosition.Y)
        End Sub

        Private Sub subCanvas_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            If PageCount = 0 Then Exit Sub
            Dim pg As ARDoc.Page = mdoc.Pages(ReportViewer.CurrentPage)
            Dim g As Graphics = e.Graphics
            Dim rc As New Rectangle(GAP, GAP, mcvs.Width - GAP * 2, mcvs.Height - GAP * 2)
            g.FillRectangle(Brushes.White, rc)
            g.DrawRectangle(Pens.Black, rc)
            pg.Draw(g, GAP, GAP, g.DpiX * ReportViewer.Zoom)
        End Sub

        Private Sub subChild_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        '====================================================================
        ' ツールバー
        '====================================================================
        Private Sub subBuildToolStrip()
            If IsDisposed OrElse mtsp.IsDisposed Then Exit Sub
            mtsp.SuspendLayout()
            mtsp.Items.Clear()
            For Each btn As TB.Button In Toolbar.Tools
                Dim tsb As New ToolStripButton(btn.Caption)
                tsb.ToolTipText = btn.ToolTip
                tsb.Tag = btn
                If btn.ButtonStyle = TB.ButtonStyle.TextAndIcon AndAlso btn.ImageIndex >= 0 Then
                    tsb.Image = FncIcon(btn.ImageIndex)
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                Else
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.Text
                End If
                mtsp.Items.Add(tsb)
            Next
            mtsp.Items.Add(New ToolStripSeparator)
            mtsp.Items.Add(mlblPage)
            mtsp.ResumeLayout()
        End Sub

        Private Sub subToolStrip_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
            Dim btn As TB.Button = TryCast(e.ClickedItem.Tag, TB.Button)
            If btn Is Nothing Then Exit Sub
            ' Only the previous, next, zoom-in and zoom-out buttons act here. The print button
            ' carries Id 0, so in this stub it only raises ToolClick and prints nothing, unlike
            ' the ActiveReports viewer, whose print button prints the shown document. The
            ' actual-size button also carries Id 0 and leaves Zoom unchanged.
            Select Case btn.Id
                Case TOOL_PREV
                    If ReportViewer.CurrentPage > 0 Then ReportViewer.CurrentPage -= 1
                Case TOOL_NEXT
                    If ReportViewer.CurrentPage < PageCount - 1 Then ReportViewer.CurrentPage += 1
                Case TOOL_ZOOMIN
                    ReportViewer.Zoom = ReportViewer.Zoom * 1.25!
                Case TOOL_ZOOMOUT
                    ReportViewer.Zoom = ReportViewer.Zoom / 1.25!
            End Select
            RaiseEvent ToolClick(Me, New TB.ToolClickEventArgs(btn))
        End Sub

        ''' <summary>ボタンの絵（16×16）：0 前頁, 1 印刷, 2 次頁, 3 拡大, 4 等倍, 5 縮小。</summary>
        Private Shared Function FncIcon(ByVal intIndex As Integer) As Bitmap
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Select Case intIndex
                    Case 0
                        g.FillPolygon(Brushes.SteelBlue, New Point() {New Point(11, 2), New Point(11, 14), New Point(3, 8)})
                    Case 2
                        g.FillPolygon(Brushes.SteelBlue, New Point() {New Point(5, 2), New Point(5, 14), New Point(13, 8)})
                    Case 1
                        g.FillRectangle(Brushes.White, 4, 1, 8, 5)
                        g.DrawRectangle(Pens.Black, 4, 1, 8, 5)
                        g.FillRectangle(Brushes.Gray, 1, 6, 14, 6)
                        g.DrawRectangle(Pens.Black, 1, 6, 14, 6)
                        g.FillRectangle(Brushes.White, 4, 10, 8, 5)
                        g.DrawRectangle(Pens.Black, 4, 10, 8, 5)
                    Case 3, 4, 5
                        Using pen As New Pen(Color.Black, 2)
                            g.DrawEllipse(pen, 1, 1, 9, 9)
                            g.DrawLine(pen, 9, 9, 14, 14)
                        End Using
                        If intIndex <> 4 Then g.DrawLine(Pens.Black, 3, 5, 8, 5)
                        If intIndex = 3 Then g.DrawLine(Pens.Black, 5, 3, 5, 8)
                End Select
            End Using
            Return bmp
        End Function

    End Class

End Namespace
