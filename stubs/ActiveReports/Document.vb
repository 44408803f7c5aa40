' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Windows.Forms

Namespace DataDynamics.ActiveReports.Document

    '====================================================================
    ' ページの描画記録（座標はインチ、用紙の左上から）
    '====================================================================
    Friend MustInherit Class PageOperation
        ''' <summary>用紙左上を (sngX0, sngY0)、1 インチを sngScale として g の単位で描く。</summary>
        Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal fnt As FontCache, ByVal sngX0 As Single, ByVal sngY0 As Single, ByVal sngScale As Single)
        ''' <summary>縦にずらした写し（ページごとに繰り返すヘッダー用）。</summary>
        Friend MustOverride Function Shifted(ByVal sngDy As Single) As PageOperation
    End Class

    Friend Class FillOperation
        Inherits PageOperation
        Friend Rect As RectangleF
        Friend FillColor As Color

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal fnt As FontCache, ByVal sngX0 As Single, ByVal sngY0 As Single, ByVal sngScale As Single)
            Using br As New SolidBrush(FillColor)
                g.FillRectangle(br, sngX0 + Rect.X * sngScale, sngY0 + Rect.Y * sngScale, Rect.Width * sngScale, Rect.Height * sngScale)
            End Using
        End Sub

        Friend Overrides Function Shifted(ByVal sngDy As Single) As PageOperation
            Dim op As FillOperation = CType(Me.MemberwiseClone(), FillOperation)
            op.Rect.Y += sngDy
            Return op
        End Function
    End Class

    Friend Class LineOperation
        Inherits PageOperation
        Friend X1, Y1, X2, Y2 As Single
        ''' <summary>ポイント。</summary>
        Friend Weight As Single

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal fnt As FontCache, ByVal sngX0 As Single, ByVal sngY0 As Single, ByVal sngScale As Single)
            Using pen As New Pen(Color.Black, Weight * sngScale / 72.0!)
                g.DrawLine(pen, sngX0 + X1 * sngScale, sngY0 + Y1 * sngScale, sngX0 + X2 * sngScale, sngY0 + Y2 * sngScale)
            End Using
        End Sub

        Friend Overrides Function Shifted(ByVal sngDy As Single) As PageOperation
            Dim op As LineOperation = CType(Me.MemberwiseClone(), LineOperation)
            op.Y1 += sngDy
            op.Y2 += sngDy
            Return op
        End Function
    End Class

    Friend Class TextOperation
        Inherits PageOperation
        Friend Rect As RectangleF
        Friend Text As String = ""
        Friend FontName As String = ""
        Friend FontSize As Single = 9
        Friend Bold As Boolean
        Friend Alignment As DataDynamics.ActiveReports.TextAlignment
        ''' <summary>ページ数の欄（Run の最後に Text が決まる）。</summary>
        Friend IsPageCount As Boolean
        Friend PageCountGroup As String = ""
        Friend PageCountRunning As DataDynamics.ActiveReports.SummaryRunning
        Friend OutputFormat As String = ""

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal fnt As FontCache, ByVal sngX0 As Single, ByVal sngY0 As Single, ByVal sngScale As Single)
            If Text = "" Then Exit Sub
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                Select Case Alignment
                    Case DataDynamics.ActiveReports.TextAlignment.Center
                        sf.Alignment = StringAlignment.Center
                    Case DataDynamics.ActiveReports.TextAlignment.Right
                        sf.Alignment = StringAlignment.Far
                    Case Else
                        sf.Alignment = StringAlignment.Near
                End Select
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.None
                ' 左右に 1 ポイントの余白
                Dim sngPad As Single = sngScale / 72.0!
                Dim rc As New RectangleF(sngX0 + Rect.X * sngScale + sngPad, sngY0 + Rect.Y * sngScale,
                                         Rect.Width * sngScale - sngPad * 2, Rect.Height * sngScale)
                g.DrawString(Text, fnt.GetFont(FontName, FontSize * sngScale / 72.0!, Bold), Brushes.Black, rc, sf)
            End Using
        End Sub

        Friend Overrides Function Shifted(ByVal sngDy As Single) As PageOperation
            Dim op As TextOperation = CType(Me.MemberwiseClone(), TextOperation)
            op.Rect.Y += sngDy
            Return op
        End Function
    End Class

    ''' <summary>
    ''' 描画中に使うフォントを名前・大きさ・太字ごとに使い回す。大きさは描く Graphics の単位（GraphicsUnit.World）。
    ''' </summary>
    Friend Class FontCache
        Implements IDisposable

        Private ReadOnly mdic As New Dictionary(Of String, Font)

        Friend Function GetFont(ByVal strName As String, ByVal sngSize As Single, ByVal blnBold As Boolean) As Font
            sngSize = Math.Max(0.5!, CSng(Math.Round(sngSize, 2)))
            Dim strKey As String = strName & "|" & sngSize.ToString(Globalization.CultureInfo.InvariantCulture) & "|" & blnBold.ToString()
            Dim fnt As Font = Nothing
            If Not mdic.TryGetValue(strKey, fnt) Then
                fnt = New Font(modFont.FncFamilyName(strName), sngSize, If(blnBold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.World)
                mdic.Add(strKey, fnt)
            End If
            Return fnt
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each fnt As Font In mdic.Values
                fnt.Dispose()
            Next
            mdic.Clear()
        End Sub
    End Class

    '====================================================================
    ' フォント名の置き換え（無いフォントは日本語の出る IPA ゴシックなどへ）
    '====================================================================
    Friend Module modFont

        Private ReadOnly mdicFamily As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private mlstInstalled As List(Of String)

        Private ReadOnly mstrFallback() As String = {"IPAGothic", "IPAゴシック", "IPAPGothic", "MS UI Gothic", "MS Gothic", "Noto Sans CJK JP", "VL Gothic", "TakaoGothic"}

        ''' <summary>入っているフォントならその名前、無ければ日本語の出るゴシックの名前。</summary>
        Friend Function FncFamilyName(ByVal strName As String) As String
            SyncLock mdicFamily
                Dim strFound As String = Nothing
                If strName Is Nothing Then strName = ""
                If mdicFamily.TryGetValue(strName, strFound) Then Return strFound

                If mlstInstalled Is Nothing Then
                    mlstInstalled = New List(Of String)
                    Using ifc As New InstalledFontCollection
                        For Each ff As FontFamily In ifc.Families
                            mlstInstalled.Add(ff.Name)
                        Next
                    End Using
                End If

                strFound = mlstInstalled.Find(Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase))
                If strFound Is Nothing Then
                    For Each strCand As String In mstrFallback
                        strFound = mlstInstalled.Find(Function(s) String.Equals(s, strCand, StringComparison.OrdinalIgnoreCase))
                        If strFound IsNot Nothing Then Exit For
                    Next
                End If
                If strFound Is Nothing Then strFound = FontFamily.GenericSansSerif.Name
                mdicFamily(strName) = strFound
                Return strFound
            End SyncLock
        End Function

        ''' <summary>同じ大きさ・形で、入っているフォントに置き換えたもの。</summary>
        Friend Function FncResolveFont(ByVal fnt As Font) As Font
            If fnt Is Nothing Then Return Nothing
            Dim strName As String = fnt.OriginalFontName
            If String.IsNullOrEmpty(strName) Then strName = fnt.Name
            Return New Font(FncFamilyName(strName), fnt.Size, fnt.Style, fnt.Unit, fnt.GdiCharSet)
        End Function

    End Module

    '====================================================================
    ' ページ
    '====================================================================
    ''' <summary>出来上がった 1 ページ（描画の記録）。Viewer・印刷・PDF が同じ記録から描く。</summary>
    Public Class Page
        ''' <summary>用紙の幅と高さ（インチ）。</summary>
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single

        Friend ReadOnly Operations As New List(Of PageOperation)
        ''' <summary>このページが属するグループの何番目か（グループヘッダー名ごと）。ページ数の計算に使う。</summary>
        Friend ReadOnly GroupInstance As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal sngWidth As Single, ByVal sngHeight As Single)
            Width = sngWidth
            Height = sngHeight
        End Sub

        ''' <summary>
        ''' g に描く。sngLeft / sngTop は用紙左上の位置、sngUnitsPerInch は 1 インチが g の単位でいくつか
        ''' （ビットマップや画面なら DpiX×倍率、PageUnit が Display の印刷なら 100）。g の変換と単位には触れない。
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngUnitsPerInch As Single)
            Dim smo As SmoothingMode = g.SmoothingMode
            Dim trh As TextRenderingHint = g.TextRenderingHint
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            Using fnt As New FontCache
                For Each op As PageOperation In Operations
                    op.Draw(g, fnt, sngLeft, sngTop, sngUnitsPerInch)
                Next
            End Using
            g.SmoothingMode = smo
            g.TextRenderingHint = trh
        End Sub

        ''' <summary>白地に描いたビットマップ（sngDpi ドット／インチ）。</summary>
        Public Function ToBitmap(ByVal sngDpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(Math.Round(Width * sngDpi)), CInt(Math.Round(Height * sngDpi)), Imaging.PixelFormat.Format24bppRgb)
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Draw(g, 0, 0, sngDpi)
            End Using
            Return bmp
        End Function
    End Class

    Public Class Pages
        Inherits List(Of Page)
    End Class

    '====================================================================
    ' 文書
    '====================================================================
    Public Class Document
        Public ReadOnly Property Pages As New Pages
        Public ReadOnly Property Printer As Printer

        ''' <summary>Run がページを作り終えたとき（Viewer が描き直す）。</summary>
        Friend Event PagesChanged As EventHandler

        Public Sub New()
            Printer = New Printer(Me)
        End Sub

        Friend Sub subClear()
            Pages.Clear()
        End Sub

        Friend Sub subRaisePagesChanged()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' ページを Printer で印刷する。blnShowDialog なら先に印刷ダイアログ（キャンセルなら何もしない）。
        ''' blnShowProgress なら印刷中の進み具合を出す。印刷は呼んだスレッドでそのまま行う。
        ''' </summary>
        Public Sub Print(ByVal blnShowDialog As Boolean, ByVal blnShowProgress As Boolean, ByVal blnUsePrintThread As Boolean)
            If Pages.Count = 0 Then Exit Sub

            If blnShowDialog Then
                Using dlg As New PrintDialog
                    dlg.Document = Printer
                    dlg.UseEXDialog = True
                    dlg.AllowSomePages = (Pages.Count > 1)
                    If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                End Using
            End If

            If blnShowProgress Then
                Printer.PrintController = New PrintControllerWithStatusDialog(New StandardPrintController)
            Else
                Printer.PrintController = New StandardPrintController
            End If
            ' The blnUsePrintThread argument is ignored, so printing always runs on the caller's
            ' thread. ActiveReports can instead print on a separate thread when that argument is
            ' True.
            Printer.Print()
        End Sub
    End Class

    '====================================================================
    ' 印刷
    '====================================================================
    ''' <summary>文書のページを印刷する PrintDocument。ページ指定（SomePages）に従う。</summary>
    Public Class Printer
        Inherits PrintDocument

        ''' <summary>印刷するページの画像の細かさ（ドット／インチ）。</summary>
        Private Const msngPrintDpi As Single = 200.0!

        Private ReadOnly mdoc As Document
        Private mintNext As Integer
        Private mintLast As Integer

        Friend Sub New(ByVal doc As Document)
            mdoc = doc
        End Sub

        Public Property PrinterName As String
            Get
                Return PrinterSettings.PrinterName
            End Get
            Set(ByVal value As String)
                PrinterSettings.PrinterName = value
            End Set
        End Property

        ''' <summary>
        ''' 用紙の向きと大きさを帳票に合わせる（A4 があれば A4）。
        ''' Mono の CUPS 印刷は横向き指定だと 2 ページ目から向きがずれるので、Mono では横長の用紙そのものを縦向きで指定する。
        ''' </summary>
        Private Sub subSetPaper(ByVal sngWidth As Single, ByVal sngHeight As Single)
            Try
                Dim blnLandscape As Boolean = (sngWidth > sngHeight)
                Dim intW As Integer = CInt(Math.Round(Math.Min(sngWidth, sngHeight) * 100))
                Dim intH As Integer = CInt(Math.Round(Math.Max(sngWidth, sngHeight) * 100))
                If blnLandscape AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                    DefaultPageSettings.Landscape = False
                    DefaultPageSettings.PaperSize = New PaperSize("Report", intH, intW)
                    Exit Sub
                End If
                DefaultPageSettings.Landscape = blnLandscape
                For Each ps As PaperSize In PrinterSettings.PaperSizes
                    If Math.Abs(ps.Width - intW) <= 2 AndAlso Math.Abs(ps.Height - intH) <= 2 Then
                        DefaultPageSettings.PaperSize = ps
                        Exit Sub
                    End If
                Next
                DefaultPageSettings.PaperSize = New PaperSize("Report", intW, intH)
            Catch ex As Exception
                ' プリンターが無い環境では既定のまま
            End Try
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            MyBase.OnBeginPrint(e)
            If mdoc.Pages.Count > 0 Then subSetPaper(mdoc.Pages(0).Width, mdoc.Pages(0).Height)
            mintNext = 0
            mintLast = mdoc.Pages.Count - 1
            If PrinterSettings.PrintRange = PrintRange.SomePages Then
                mintNext = Math.Max(0, PrinterSettings.FromPage - 1)
                mintLast = Math.Min(mdoc.Pages.Count - 1, PrinterSettings.ToPage - 1)
            End If
            If mintNext > mintLast Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If mintNext > mintLast Then
                e.HasMorePages = False
                Exit Sub
            End If
            ' 原点は印刷可能域の左上なので、その分戻して用紙の左上に合わせる（HardMargin は 1/100 インチ）。
            ' 印刷の Graphics では文字の枠の扱いが画面と違うことがあるので、ページはビットマップに描いてから置く。
            Dim g As Graphics = e.Graphics
            Dim sngUnits As Single = FncUnitsPerInch(g)
            Dim sngX As Single = -e.PageSettings.HardMarginX / 100.0! * sngUnits
            Dim sngY As Single = -e.PageSettings.HardMarginY / 100.0! * sngUnits
            Dim pg As Page = mdoc.Pages(mintNext)
            Using bmp As Bitmap = pg.ToBitmap(msngPrintDpi)
                g.DrawImage(bmp, New RectangleF(sngX, sngY, pg.Width * sngUnits, pg.Height * sngUnits))
            End Using
            mintNext += 1
            e.HasMorePages = (mintNext <= mintLast)
        End Sub

        ''' <summary>g の PageUnit で 1 インチがいくつか。</summary>
        Private Shared Function FncUnitsPerInch(ByVal g As Graphics) As Single
            Select Case g.PageUnit
                Case GraphicsUnit.Display : Return 100.0! / g.PageScale
                Case GraphicsUnit.Document : Return 300.0! / g.PageScale
                Case GraphicsUnit.Inch : Return 1.0! / g.PageScale
                Case GraphicsUnit.Millimeter : Return 25.4! / g.PageScale
                Case GraphicsUnit.Point : Return 72.0! / g.PageScale
                Case Else : Return g.DpiX / g.PageScale
            End Select
        End Function
    End Class

End Namespace
