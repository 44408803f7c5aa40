' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Xml
Imports ARDoc = DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' 帳票。LoadLayout で埋め込みのレイアウト（独自の XML）を読み、Run で DataInitialize、
    ''' FetchData を EOF まで繰り返してページ（描画の記録）を Document に作る。
    ''' </summary>
    Public Class ActiveReport

        '====================================================================
        ' 公開の型・イベント・プロパティ
        '====================================================================
        Public Class FetchEventArgs
            Inherits EventArgs
            ''' <summary>True でデータの終わり。FetchData の前に True にしておく。</summary>
            Public Property EOF As Boolean = True
        End Class

        Public Event DataInitialize As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New Sections
        Public ReadOnly Property Fields As New Fields
        Public ReadOnly Property Document As New ARDoc.Document

        ' 用紙（インチ）と既定のフォント。レイアウトの Report 要素から読む。
        Private msngPaperWidth As Single = 11.69!
        Private msngPaperHeight As Single = 8.27!
        Private msngMarginLeft As Single = 0.3!
        Private msngMarginRight As Single = 0.3!
        Private msngMarginTop As Single = 0.3!
        Private msngMarginBottom As Single = 0.3!
        Private mstrFontName As String = "MS UI Gothic"
        Private msngFontSize As Single = 9.0!

        '====================================================================
        ' レイアウトの読み込み
        '====================================================================
        ''' <summary>typ のアセンブリに埋め込まれたレイアウト strResource を読み、セクションとコントロールを作る。</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim xdoc As New XmlDocument
            Using stm As IO.Stream = typ.Assembly.GetManifestResourceStream(strResource)
                If stm Is Nothing Then
                    Throw New ArgumentException("帳票レイアウト " & strResource & " が " & typ.Assembly.GetName().Name & " に埋め込まれていません。")
                End If
                xdoc.Load(stm)
            End Using

            Dim xelRoot As XmlElement = xdoc.DocumentElement
            msngPaperWidth = FncAttSng(xelRoot, "PaperWidth", msngPaperWidth)
            msngPaperHeight = FncAttSng(xelRoot, "PaperHeight", msngPaperHeight)
            msngMarginLeft = FncAttSng(xelRoot, "MarginLeft", msngMarginLeft)
            msngMarginRight = FncAttSng(xelRoot, "MarginRight", msngMarginRight)
            msngMarginTop = FncAttSng(xelRoot, "MarginTop", msngMarginTop)
            msngMarginBottom = FncAttSng(xelRoot, "MarginBottom", msngMarginBottom)
            mstrFontName = FncAtt(xelRoot, "FontName", mstrFontName)
            msngFontSize = FncAttSng(xelRoot, "FontSize", msngFontSize)

            Sections.Clear()
            For Each xelSec As XmlElement In xelRoot.SelectNodes("Section")
                Dim sec As Section
                Select Case FncAtt(xelSec, "Type", "")
                    Case "PageHeader" : sec = New PageHeader
                    Case "PageFooter" : sec = New PageFooter
                    Case "GroupHeader"
                        Dim hdr As New GroupHeader
                        hdr.DataField = FncAtt(xelSec, "DataField", "")
                        ' Only the value Before makes a group start on a new page in this stub.
                        ' The library's NewPage also accepts After and BeforeAfter, which this
                        ' stub reads as no page break.
                        hdr.NewPage = (FncAtt(xelSec, "NewPage", "None") = "Before")
                        ' Only OnPage repeats the header here; the library's other repeat styles,
                        ' such as All and OnPageIncludeNoDetail, are treated as no repeat.
                        hdr.RepeatOnPage = (FncAtt(xelSec, "Repeat", "None") = "OnPage")
                        sec = hdr
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "Detail" : sec = New Detail
                    Case Else
                        Throw New FormatException("帳票レイアウトのセクションの種類が不正です: " & FncAtt(xelSec, "Type", ""))
                End Select
                sec.Name = FncAtt(xelSec, "Name", "")
                sec.Height = FncAttSng(xelSec, "Height", 0)
                sec.Visible = FncAttBln(xelSec, "Visible", True)

                For Each xelCtl As XmlElement In xelSec.ChildNodes.OfType(Of XmlElement)()
                    sec.Controls.Add(FncLoadControl(xelCtl))
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Function FncLoadControl(ByVal xel As XmlElement) As ARControl
            Dim ctl As ARControl
            Select Case xel.Name
                Case "Label" : ctl = New Label
                Case "TextBox"
                    Dim txt As New TextBox
                    txt.SummaryType = CType([Enum].Parse(GetType(SummaryType), FncAtt(xel, "SummaryType", "None")), SummaryType)
                    txt.SummaryGroup = FncAtt(xel, "SummaryGroup", "")
                    txt.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), FncAtt(xel, "SummaryRunning", "None")), SummaryRunning)
                    ctl = txt
                Case "Line"
                    Dim lin As New Line
                    lin.X1 = FncAttSng(xel, "X1", 0)
                    lin.Y1 = FncAttSng(xel, "Y1", 0)
                    lin.X2 = FncAttSng(xel, "X2", 0)
                    lin.Y2 = FncAttSng(xel, "Y2", 0)
                    lin.LineWeight = FncAttSng(xel, "LineWeight", lin.LineWeight)
                    ctl = lin
                Case Else
                    Throw New FormatException("帳票レイアウトのコントロールの種類が不正です: " & xel.Name)
            End Select

            ctl.Name = FncAtt(xel, "Name", "")
            ctl.Left = FncAttSng(xel, "Left", 0)
            ctl.Top = FncAttSng(xel, "Top", 0)
            ctl.Width = FncAttSng(xel, "Width", 0)
            ctl.Height = FncAttSng(xel, "Height", 0)
            ctl.Visible = FncAttBln(xel, "Visible", True)

            If TypeOf ctl Is TextControl Then
                Dim tc As TextControl = CType(ctl, TextControl)
                tc.Text = FncAtt(xel, "Text", "")
                tc.DataField = FncAtt(xel, "DataField", "")
                tc.OutputFormat = FncAtt(xel, "OutputFormat", "")
                tc.Alignment = CType([Enum].Parse(GetType(TextAlignment), FncAtt(xel, "Alignment", "Left")), TextAlignment)
                tc.FontName = FncAtt(xel, "FontName", "")
                tc.FontSize = FncAttSng(xel, "FontSize", 0)
                tc.FontBold = FncAttBln(xel, "Bold", False)
            End If
            Return ctl
        End Function

        Private Shared Function FncAtt(ByVal xel As XmlElement, ByVal strName As String, ByVal strDefault As String) As String
            If xel.HasAttribute(strName) Then Return xel.GetAttribute(strName)
            Return strDefault
        End Function

        Private Shared Function FncAttSng(ByVal xel As XmlElement, ByVal strName As String, ByVal sngDefault As Single) As Single
            If Not xel.HasAttribute(strName) Then Return sngDefault
            Return Single.Parse(xel.GetAttribute(strName), CultureInfo.InvariantCulture)
        End Function

        Private Shared Function FncAttBln(ByVal xel As XmlElement, ByVal strName As String, ByVal blnDefault As Boolean) As Boolean
            If Not xel.HasAttribute(strName) Then Return blnDefault
            Return String.Equals(xel.GetAttribute(strName), "True", StringComparison.OrdinalIgnoreCase)
        End Function

        '====================================================================
        ' 実行
        '====================================================================
        ' 実行中の状態
        Private mpg As ARDoc.Page                 ' 描いているページ
        Private msngY As Single                   ' 次に描く位置（用紙上端からのインチ）
        Private mblnBody As Boolean               ' このページに本文（ページヘッダーと繰り返しヘッダー以外）があるか
        Private mlstHeaders As List(Of GroupHeader)     ' 外側から
        Private mlstFooters As List(Of GroupFooter)     ' mlstFooters(k) が mlstHeaders(k) の対
        Private mstrKeys() As String              ' 各グループの今の値
        Private mintInstance() As Integer         ' 各グループの何番目か
        Private mlstRepeat() As List(Of ARDoc.PageOperation)   ' ページごとに繰り返すヘッダーの描画（Y=0 基準）
        Private mlstSums As List(Of TextBox)      ' 集計欄
        Private mdicSumGroup As Dictionary(Of TextBox, String) ' 集計欄の区切りグループ

        Public Sub Run()
            Run(False)
        End Sub

        ''' <summary>帳票を作る。引数はどちらでも同じ（ページはすべて作り終えてから Document に通知する）。</summary>
        Public Sub Run(ByVal blnSyncDocument As Boolean)
            Document.subClear()
            subPrepare()

            RaiseEvent DataInitialize(Me, EventArgs.Empty)

            Dim dicPrev As Dictionary(Of String, Object) = Nothing
            Dim dicCur As Dictionary(Of String, Object) = Nothing
            Dim intCount As Integer = mlstHeaders.Count
            Dim detail As Detail = Sections.OfType(Of Detail)().FirstOrDefault()

            Do
                Dim ea As New FetchEventArgs
                RaiseEvent FetchData(Me, ea)
                If ea.EOF Then Exit Do

                dicCur = Fields.Snapshot()

                ' どのグループから切り替わるか（外側が変われば内側もすべて切り替わる）
                Dim intBreak As Integer = intCount
                For k As Integer = 0 To intCount - 1
                    If dicPrev Is Nothing OrElse FncKey(mlstHeaders(k), dicCur) <> mstrKeys(k) Then
                        intBreak = k
                        Exit For
                    End If
                Next

                ' 終わるグループのフッター（内側から、前の行の値で）
                If dicPrev IsNot Nothing Then
                    For k As Integer = intCount - 1 To intBreak Step -1
                        subCloseGroup(k, dicPrev)
                    Next
                End If
                ' 始まるグループのヘッダー（外側から）
                For k As Integer = intBreak To intCount - 1
                    mstrKeys(k) = FncKey(mlstHeaders(k), dicCur)
                    subOpenGroup(k, dicCur)
                Next

                ' 集計に足してから明細
                For Each txt As TextBox In mlstSums
                    ' Every SubTotal field is a plain running sum here. The library can also
                    ' compute averages, counts, minimums and maximums through its summary function
                    ' setting, which this stub never reads.
                    txt.mdecSum += FncDecimal(FncFieldValue(dicCur, txt.DataField))
                Next
                If detail IsNot Nothing Then subPrintSection(detail, dicCur)

                dicPrev = dicCur
            Loop

            If dicPrev IsNot Nothing Then
                For k As Integer = intCount - 1 To 0 Step -1
                    subCloseGroup(k, dicPrev)
                Next
            Else
                dicPrev = Fields.Snapshot()
            End If
            If mpg Is Nothing Then subNewPage(dicPrev)
            subFinishPage(dicPrev)

            subFillPageCounts()
            mpg = Nothing
            Document.subRaisePagesChanged()
        End Sub

        ''' <summary>グループの対応、集計欄の一覧を作り、集計を 0 に戻す。</summary>
        Private Sub subPrepare()
            mlstHeaders = New List(Of GroupHeader)
            mlstFooters = New List(Of GroupFooter)
            Dim lstFoot As New List(Of GroupFooter)
            For Each sec As Section In Sections
                If TypeOf sec Is GroupHeader Then mlstHeaders.Add(CType(sec, GroupHeader))
                If TypeOf sec Is GroupFooter Then lstFoot.Add(CType(sec, GroupFooter))
            Next
            ' フッターは内側から並んでいるので、外側から並べ替える
            lstFoot.Reverse()
            For k As Integer = 0 To mlstHeaders.Count - 1
                mlstFooters.Add(If(k < lstFoot.Count, lstFoot(k), Nothing))
            Next

            ReDim mstrKeys(mlstHeaders.Count - 1)
            ReDim mintInstance(mlstHeaders.Count - 1)
            ReDim mlstRepeat(mlstHeaders.Count - 1)

            mlstSums = New List(Of TextBox)
            mdicSumGroup = New Dictionary(Of TextBox, String)
            For Each sec As Section In Sections
                For Each ctl As ARControl In sec.Controls
                    Dim txt As TextBox = TryCast(ctl, TextBox)
                    If txt Is Nothing Then Continue For
                    ' Fields whose summary type is not SubTotal never join this list, so nothing
                    ' accumulates for them and subBind prints whatever mdecSum holds. The library
                    ' accumulates grand and page totals as well.
                    If txt.SummaryType <> SummaryType.SubTotal Then Continue For
                    txt.mdecSum = 0D
                    mlstSums.Add(txt)
                    ' 区切りのグループ：指定が無ければ、グループフッターに置いた欄はその対のヘッダー
                    Dim strGroup As String = txt.SummaryGroup
                    If strGroup = "" AndAlso TypeOf sec Is GroupFooter Then
                        Dim k As Integer = mlstFooters.IndexOf(CType(sec, GroupFooter))
                        If k >= 0 Then strGroup = mlstHeaders(k).Name
                    End If
                    mdicSumGroup(txt) = strGroup
                Next
            Next

            mpg = Nothing
            msngY = 0
            mblnBody = False
        End Sub

        Private Function FncKey(ByVal hdr As GroupHeader, ByVal dic As Dictionary(Of String, Object)) As String
            If hdr.DataField = "" Then Return ""
            Dim obj As Object = FncFieldValue(dic, hdr.DataField)
            If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
            Return CStr(obj)
        End Function

        Private Shared Function FncFieldValue(ByVal dic As Dictionary(Of String, Object), ByVal strName As String) As Object
            Dim obj As Object = Nothing
            If strName <> "" AndAlso dic IsNot Nothing Then dic.TryGetValue(strName, obj)
            Return obj
        End Function

        ''' <summary>グループ k を始める：集計を 0 に戻し、必要なら改ページして、ヘッダーを描く。</summary>
        Private Sub subOpenGroup(ByVal k As Integer, ByVal dicValues As Dictionary(Of String, Object))
            Dim hdr As GroupHeader = mlstHeaders(k)
            mintInstance(k) += 1

            For Each txt As TextBox In mlstSums
                If txt.SummaryType = SummaryType.SubTotal AndAlso txt.SummaryRunning <> SummaryRunning.All _
                   AndAlso String.Equals(mdicSumGroup(txt), hdr.Name, StringComparison.OrdinalIgnoreCase) Then
                    txt.mdecSum = 0D
                End If
            Next

            If hdr.NewPage AndAlso mpg IsNot Nothing AndAlso mblnBody Then subNewPage(dicValues)
            If mpg Is Nothing Then subNewPage(dicValues)
            ' 本文がまだ無いページは新しいグループのページとして数える
            If Not mblnBody Then mpg.GroupInstance(hdr.Name) = mintInstance(k)

            Dim lstOps As List(Of ARDoc.PageOperation) = subPrintSection(hdr, dicValues)
            If hdr.RepeatOnPage AndAlso lstOps IsNot Nothing Then
                Dim sngTop As Single = msngY - hdr.Height
                mlstRepeat(k) = lstOps.Select(Function(op) op.Shifted(-sngTop)).ToList()
            Else
                mlstRepeat(k) = Nothing
            End If
        End Sub

        ''' <summary>グループ k を終える：フッターを描き、繰り返しをやめる。</summary>
        Private Sub subCloseGroup(ByVal k As Integer, ByVal dicValues As Dictionary(Of String, Object))
            If mlstFooters(k) IsNot Nothing Then subPrintSection(mlstFooters(k), dicValues)
            mlstRepeat(k) = Nothing
        End Sub

        ''' <summary>値を入れ、Format を起こし、見えていれば今のページに描く（入らなければ改ページ）。</summary>
        Private Function subPrintSection(ByVal sec As Section, ByVal dicValues As Dictionary(Of String, Object)) As List(Of ARDoc.PageOperation)
            subBind(sec, dicValues)
            sec.subRaiseFormat()
            If Not sec.Visible Then Return Nothing

            If mpg Is Nothing Then subNewPage(dicValues)
            If msngY + sec.Height > FncBodyBottom() + 0.001! AndAlso mblnBody Then subNewPage(dicValues)

            Dim lstOps As List(Of ARDoc.PageOperation) = FncRender(sec, msngY)
            mpg.Operations.AddRange(lstOps)
            msngY += sec.Height
            mblnBody = True
            Return lstOps
        End Function

        ''' <summary>DataField のある欄に値を、集計欄に合計を入れる。</summary>
        Private Sub subBind(ByVal sec As Section, ByVal dicValues As Dictionary(Of String, Object))
            For Each ctl As ARControl In sec.Controls
                Dim tc As TextControl = TryCast(ctl, TextControl)
                If tc Is Nothing Then Continue For
                Dim txt As TextBox = TryCast(tc, TextBox)
                If txt IsNot Nothing AndAlso txt.SummaryType <> SummaryType.None Then
                    If txt.SummaryType <> SummaryType.PageCount Then
                        txt.Text = FncValueText(txt.mdecSum, txt.OutputFormat)
                    End If
                ElseIf tc.DataField <> "" Then
                    tc.Text = FncValueText(FncFieldValue(dicValues, tc.DataField), tc.OutputFormat)
                End If
            Next
        End Sub

        Private Function FncBodyBottom() As Single
            Dim ftr As PageFooter = Sections.OfType(Of PageFooter)().FirstOrDefault()
            Dim sngFooter As Single = If(ftr IsNot Nothing AndAlso ftr.Visible, ftr.Height, 0!)
            Return msngPaperHeight - msngMarginBottom - sngFooter
        End Function

        ''' <summary>今のページを閉じ、新しいページにページヘッダーと続きのグループヘッダーを描く。</summary>
        Private Sub subNewPage(ByVal dicValues As Dictionary(Of String, Object))
            If mpg IsNot Nothing Then subFinishPage(dicValues)

            mpg = New ARDoc.Page(msngPaperWidth, msngPaperHeight)
            Document.Pages.Add(mpg)
            For k As Integer = 0 To mlstHeaders.Count - 1
                mpg.GroupInstance(mlstHeaders(k).Name) = mintInstance(k)
            Next
            msngY = msngMarginTop
            mblnBody = False

            Dim hdr As PageHeader = Sections.OfType(Of PageHeader)().FirstOrDefault()
            If hdr IsNot Nothing Then
                subBind(hdr, dicValues)
                hdr.subRaiseFormat()
                If hdr.Visible Then
                    mpg.Operations.AddRange(FncRender(hdr, msngY))
                    msngY += hdr.Height
                End If
            End If

            For k As Integer = 0 To mlstHeaders.Count - 1
                If mlstRepeat(k) IsNot Nothing Then
                    Dim sngTop As Single = msngY
                    mpg.Operations.AddRange(mlstRepeat(k).Select(Function(op) op.Shifted(sngTop)))
                    msngY += mlstHeaders(k).Height
                End If
            Next
        End Sub

        ''' <summary>ページフッターを本文の下に描く。</summary>
        Private Sub subFinishPage(ByVal dicValues As Dictionary(Of String, Object))
            Dim ftr As PageFooter = Sections.OfType(Of PageFooter)().FirstOrDefault()
            If ftr Is Nothing Then Exit Sub
            subBind(ftr, dicValues)
            ftr.subRaiseFormat()
            If ftr.Visible Then mpg.Operations.AddRange(FncRender(ftr, FncBodyBottom()))
        End Sub

        ''' <summary>セクションを sngTop の高さに描いた記録。セクションの高さに収まらないコントロールは描かない。</summary>
        Private Function FncRender(ByVal sec As Section, ByVal sngTop As Single) As List(Of ARDoc.PageOperation)
            Dim lst As New List(Of ARDoc.PageOperation)
            Dim sngLeft As Single = msngMarginLeft
            Const sngTol As Single = 0.005!

            If sec.BackColor.A > 0 AndAlso sec.Height > 0 Then
                Dim opFill As New ARDoc.FillOperation
                opFill.Rect = New RectangleF(sngLeft, sngTop, msngPaperWidth - msngMarginLeft - msngMarginRight, sec.Height)
                opFill.FillColor = sec.BackColor
                lst.Add(opFill)
            End If

            For Each ctl As ARControl In sec.Controls
                If Not ctl.Visible Then Continue For

                If TypeOf ctl Is Line Then
                    Dim lin As Line = CType(ctl, Line)
                    If Math.Max(lin.Y1, lin.Y2) > sec.Height + sngTol Then Continue For
                    Dim opLine As New ARDoc.LineOperation
                    opLine.X1 = sngLeft + lin.X1
                    opLine.Y1 = sngTop + lin.Y1
                    opLine.X2 = sngLeft + lin.X2
                    opLine.Y2 = sngTop + lin.Y2
                    opLine.Weight = lin.LineWeight
                    lst.Add(opLine)

                ElseIf TypeOf ctl Is TextControl Then
                    Dim tc As TextControl = CType(ctl, TextControl)
                    If tc.Top + tc.Height > sec.Height + sngTol Then Continue For
                    Dim opText As New ARDoc.TextOperation
                    ' The rectangle always keeps the height from the layout. Unlike the library,
                    ' where a text box or section with CanGrow set expands to fit its text,
                    ' nothing here grows.
                    opText.Rect = New RectangleF(sngLeft + tc.Left, sngTop + tc.Top, tc.Width, tc.Height)
                    opText.Text = If(tc.Text, "")
                    opText.FontName = If(tc.FontName <> "", tc.FontName, mstrFontName)
                    opText.FontSize = If(tc.FontSize > 0, tc.FontSize, msngFontSize)
                    opText.Bold = tc.FontBold
                    opText.Alignment = tc.Alignment
                    Dim txt As TextBox = TryCast(tc, TextBox)
                    If txt IsNot Nothing AndAlso txt.SummaryType = SummaryType.PageCount Then
                        opText.IsPageCount = True
                        opText.PageCountGroup = txt.SummaryGroup
                        opText.PageCountRunning = txt.SummaryRunning
                        opText.OutputFormat = txt.OutputFormat
                        opText.Text = ""
                    End If
                    lst.Add(opText)
                End If
            Next
            Return lst
        End Function

        ''' <summary>
        ''' ページ数の欄を埋める。All = 通しのページ番号、Group = グループ内のページ番号、
        ''' None = グループ（指定が無ければ帳票）の総ページ数。
        ''' </summary>
        Private Sub subFillPageCounts()
            Dim intTotal As Integer = Document.Pages.Count
            For p As Integer = 0 To intTotal - 1
                Dim pg As ARDoc.Page = Document.Pages(p)
                For Each op As ARDoc.PageOperation In pg.Operations
                    Dim opText As ARDoc.TextOperation = TryCast(op, ARDoc.TextOperation)
                    If opText Is Nothing OrElse Not opText.IsPageCount Then Continue For

                    Dim intValue As Integer
                    Dim strGroup As String = opText.PageCountGroup
                    Dim intMine As Integer = 0
                    Dim blnGroup As Boolean = (strGroup <> "" AndAlso pg.GroupInstance.TryGetValue(strGroup, intMine))
                    Select Case opText.PageCountRunning
                        Case SummaryRunning.All
                            intValue = p + 1
                        Case SummaryRunning.Group
                            If blnGroup Then
                                intValue = Enumerable.Range(0, p + 1).Count(Function(q) FncInstance(Document.Pages(q), strGroup) = intMine)
                            Else
                                intValue = p + 1
                            End If
                        Case Else
                            If blnGroup Then
                                intValue = Enumerable.Count(Document.Pages, Function(q) FncInstance(q, strGroup) = intMine)
                            Else
                                intValue = intTotal
                            End If
                    End Select
                    opText.Text = FncValueText(intValue, opText.OutputFormat)
                Next
            Next
        End Sub

        Private Shared Function FncInstance(ByVal pg As ARDoc.Page, ByVal strGroup As String) As Integer
            Dim int As Integer = -1
            pg.GroupInstance.TryGetValue(strGroup, int)
            Return int
        End Function

    End Class

End Namespace
