Option Strict Off
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports AR = DataDynamics.ActiveReports

'***********************************************************************************
'*　@機能      : 帳票のテスト（F5 表示・F6 即印字・F7 ＰＤＦ）
'*　@機能説明  : 帳票の文字は F5 のプレビュー中（プログラムが gdtbMain を作った後）に同じ帳票
'*　            RptBK0713F_Out をもう一つ作って Run し、各セクションの Format（帳票自身の処理の後）で
'*　            描かれる欄（見えていてセクションの高さに収まるもの）の文字を控えて調べる。
'*　            数字は 試験データ の行から手で計算したもの（集計CSVTest の明細と同じ）。
'***********************************************************************************
<Collection("画面")>
Public Class 帳票Test
    Inherits 試験データ

    ''' <summary>描かれたセクション 1 つ（店舗 = 直前の店舗ヘッダーの店舗コード、全店合計は ""）</summary>
    Private Class 区分
        Public 店舗 As String
        Public 名前 As String
        ''' <summary>
        ''' Maps each control name to its text, for every text control that was visible and fit
        ''' inside the section height when the section was formatted.
        ''' </summary>
        Public 文字 As New Dictionary(Of String, String)
    End Class

    ''' <summary>
    ''' xUnit makes a new instance for each test, so the list starts empty in each F5 test and is
    ''' filled by fnc帳票の文字.
    ''' </summary>
    Private ReadOnly mlst区分 As New List(Of 区分)

    ''' <summary>
    ''' 押す sets the store range to 81～81, and this raises the upper end to 82.
    ''' </summary>
    Private Shared Sub 店舗81から82(ByVal f As Frmプリント範囲)
        f.txt店舗To.Text = "82"
    End Sub

    ''' <summary>F5 のプレビューを開き、その文書のページ数を返す（帳票の文字は mlst区分 に）</summary>
    Private Function F5(ByVal act As Action(Of Frmプリント範囲)) As Integer
        ' Stays -1 if the preview step never runs. 起動 then fails anyway because not all steps
        ' completed.
        Dim intPages As Integer = -1
        起動(押す(Keys.F5, act),
             待つ(Function() Application.OpenForms.OfType(Of mFrmRptPrint)().Any(Function(p) p.Viewer1.Document IsNot Nothing AndAlso p.Viewer1.Document.Pages.Count > 0)),
             画面(Of mFrmRptPrint)(Sub(p)
                                      ' The copy built by fnc帳票の文字 must have as many pages as the
                                      ' preview. This shows that it read the same data the program
                                      ' prepared.
                                      intPages = p.Viewer1.Document.Pages.Count
                                      Assert.Equal(intPages, fnc帳票の文字())
                                      キー(p.Viewer1, Keys.F1)
                                  End Sub),
             終了())
        Return intPages
    End Function

    ''' <summary>
    ''' Must run while the preview is open, because the copy reads the program's prepared data.
    ''' Handlers are attached to every section before Run, and the copy's page count is returned.
    ''' </summary>
    Private Function fnc帳票の文字() As Integer
        Dim rpt As New RptBK0713F_Out
        Dim str店舗 As String = ""
        For Each s As AR.Section In rpt.Sections
            AddHandler s.Format, Sub()
                                     Dim obj As New 区分 With {.名前 = s.Name}
                                     For Each c As AR.TextControl In s.Controls.OfType(Of AR.TextControl)()
                                         ' The 0.005 allowance keeps controls whose bottom edge
                                         ' equals the section height despite float rounding.
                                         ' Hidden controls and controls below the section bottom
                                         ' are left out.
                                         If c.Visible AndAlso c.Top + c.Height <= s.Height + 0.005! Then obj.文字(c.Name) = c.Text
                                     Next
                                     ' A store header sets the running store code. The header
                                     ' itself and every later section carry that code until the
                                     ' next header.
                                     If s.Name = "GrpHTENPO" Then str店舗 = obj.文字("lblTENPOCD")
                                     obj.店舗 = str店舗
                                     ' Hidden sections still update the store code but are not
                                     ' recorded.
                                     If s.Visible Then mlst区分.Add(obj)
                                 End Sub
        Next
        rpt.Run()
        Return rpt.Document.Pages.Count
    End Function

    Private Function 区分の文字(ByVal str店舗 As String, ByVal str名前 As String) As List(Of Dictionary(Of String, String))
        ' Keeps format order, so index 0 is the first such section printed for that store.
        Return mlst区分.Where(Function(x) x.店舗 = str店舗 AndAlso x.名前 = str名前).Select(Function(x) x.文字).ToList()
    End Function

    Private Shared Function 値(ByVal dic As Dictionary(Of String, String), ByVal ParamArray strName() As String) As String()
        ' A missing control gives "(なし)", so a failed assertion shows which field was absent
        ' instead of throwing.
        Return strName.Select(Function(s) If(dic.ContainsKey(s), dic(s), "(なし)")).ToArray()
    End Function

    ''' <summary>
    ''' F7 saves through the save dialog into the work folder, which the base class deletes on
    ''' Dispose.
    ''' </summary>
    <Fact>
    Public Sub F7_PDFは店舗ごとと全店合計のページ()
        Dim strPdf As String = Path.Combine(作業, "帳票.pdf")
        起動(押す(Keys.F7, AddressOf 店舗81から82), ダイアログ("Save", strPdf), 終了())
        ' mstrMsg is the function-key message that 終了 captured just before F1.
        Assert.Equal("実行しました。", mstrMsg)
        ' 店舗 81・82 と全店合計（99999）で 3 ページ
        Assert.Equal(3, 頁数(strPdf))
    End Sub

    ''' <summary>PDF のページ数（ページの辞書 /Type /Page の数）</summary>
    Private Shared Function 頁数(ByVal strPdf As String) As Integer
        ' ISO-8859-1 maps every byte to one character, so the binary parts of a PDF read without
        ' decoding errors.
        Dim strText As String = File.ReadAllText(strPdf, Encoding.GetEncoding("ISO-8859-1"))
        Assert.StartsWith("%PDF-", strText)
        ' The lookahead stops "/Type /Pages", the page tree node, from being counted as a page.
        Return Regex.Matches(strText, "/Type\s*/Page(?![A-Za-z])").Count
    End Function

    <Fact>
    Public Sub F5_分類小計と店舗合計_粗利率と原価率_条件行()
        ' Three pages: stores 81 and 82 plus the all-store total.
        Assert.Equal(3, F5(AddressOf 店舗81から82))
        ' Field names follow the order of the expected arrays below: group number, units sold,
        ' cost, price, gross profit, profit rate, cost rate.
        Const strSUB As String = "lblSUB_TOTAL_CD,txtSUri_Kosu,lblURI_DKEI_SUB,lblURI_UKEI_SUB,txtSORI_SUB,lblSORIRITU_Sub,lblCOST_RATE_SUB"
        Const strTENPO As String = "TextBox28,TextBox3,lblZEN_TANA_UKEI_TENPO,TextBox18,lblURI_DKEI_TENPO,lblURI_UKEI_TENPO,txtSORI_TENPO,lblSORIRITU_Tenpo,lblCOST_RATE_TENPO"
        ' 明細 81/810: 売上 17 / 原価 10800 / 売価 17500 → 粗利 6700、38.29%、原価率 61.71%
        Dim dic810 As Dictionary(Of String, String) = 区分の文字("81", "Detail").Single(Function(d) d("lblCD") = "810")
        Assert.Equal({"17", "10,800", "17,500", "6,700", "38.29%", "61.71%"}, 値(dic810, "lblURI_KOSU", "lblURI_DKEI", "lblURI_UKEI", "lblSORI", "lblSoriRITU", "lblCOST_RATE"))
        ' 店舗 82 の分類小計: グループ 1 = 部門 810（売上 3 / 1800 / 3000）、グループ 2 = 部門 830（4 / 2000 / 4000）
        Dim lstSub As List(Of Dictionary(Of String, String)) = 区分の文字("82", "GrpFSUB")
        Assert.Equal(2, lstSub.Count)
        Assert.Equal({"1", "3", "1,800", "3,000", "1,200", "40.00%", "60.00%"}, 値(lstSub(0), strSUB.Split(","c)))
        Assert.Equal({"2", "4", "2,000", "4,000", "2,000", "50.00%", "50.00%"}, 値(lstSub(1), strSUB.Split(","c)))
        ' 店舗 82 の合計: 前回棚卸 8+10 / 4800+5000 / 8000+10000、売上 3+4 / 1800+2000 / 3000+4000
        '  粗利 3200 / 7000 = 45.71%、原価率 3800 / 7000 = 54.29%
        Assert.Equal({"18", "9,800", "18,000", "7", "3,800", "7,000", "3,200", "45.71%", "54.29%"}, 値(区分の文字("82", "GrpFTENPO").Single(), strTENPO.Split(","c)))
        ' 全店合計: 前回棚卸 19+18 / 11200+9800 / 19000+18000、売上 20+7 / 12450+3800 / 20500+7000
        '  粗利 11250 / 27500 = 40.91%、原価率 16250 / 27500 = 59.09%
        Assert.Equal({"37", "21,000", "37,000", "27", "16,250", "27,500", "11,250", "40.91%", "59.09%"}, 値(区分の文字("", "GrpFTENPO").Single(), strTENPO.Split(","c)))
        ' The all-store header carries its title, leading space included, in lblTENPONM.
        Assert.Equal(" 全店合計", 区分の文字("", "GrpHTENPO").Single()("lblTENPONM"))

        ' 店舗ヘッダーの条件行（画面の上からの順、「～」は範囲の項目だけ）と集計単位
        Dim dicH As Dictionary(Of String, String) = 区分の文字("82", "GrpHTENPO").Single()
        ' Condition rows are lbl1 to lbl10. A row appears only if its label was visible and fit,
        ' and its From control must then be present as well.
        Dim lst条件 As New List(Of String)
        For i As Integer = 1 To 10
            If dicH.ContainsKey("lbl" & i) Then
                ' For example, label "店舗コード:" with From 81 and To 82 becomes "店舗コード: 81 ～ 82".
                ' Single-value items such as the date have no To.
                lst条件.Add(dicH("lbl" & i).Trim() & " " & dicH("lbl" & i & "From") & If(dicH.ContainsKey("lbl" & i & "To"), " ～ " & dicH("lbl" & i & "To"), ""))
            End If
        Next
        Assert.Equal({"店舗コード: 81 ～ 82", "対象日付: 2024/06/10", "部門: 0 ～ 9999", "メーカー: 0 ～ 999999999"}, lst条件)
        ' Only the end of lbl12, the summary unit, is checked.
        Assert.EndsWith("  アイテム別", dicH("lbl12"))
        Assert.Equal({"テスト支店", "部門", "原価率", "粗利率"}, 値(dicH, "lblTENPONM", "lblH1", "lblH6", "lblH11"))
    End Sub

    ''' <summary>
    ''' With 下代表示 0 the cost rows show selling prices. Only store 81 and the total are printed, so
    ''' there are two pages.
    ''' </summary>
    <Fact>
    Public Sub F5_下代表示0は原価の行と率を隠し_売価を出す()
        ' The flag is set inside the step, after 起動 has reset the globals and before F5 is
        ' pressed, so the report reads it.
        Assert.Equal(2, F5(Sub(f) gintIni下代表示 = 0))
        ' 明細 81/810: 2 行目（原価の行）が「売価」になり、前回棚卸 15000・売上 17500・帳簿 12500・棚卸 12000、
        '  在庫計も売価で 15000 + 18000 - 3000 + 0 = 30000（原価の 18300 ではない）
        Dim dic810 As Dictionary(Of String, String) = 区分の文字("81", "Detail").Single(Function(d) d("lblCD") = "810")
        Assert.Equal({"売価", "15,000", "17,500", "12,500", "12,000", "30,000"}, 値(dic810, "lblTITLE_DKEI", "lblZEN_TANA_DKEI", "lblURI_DKEI", "lblKEISAN_DKEI", "lblZITU_DKEI", "lblSTOTAL_DKEI"))
        ' 店舗合計: 前回棚卸 15000+4000、売上 17500+3000
        Dim dicT As Dictionary(Of String, String) = 区分の文字("81", "GrpFTENPO").Single()
        Assert.Equal({"売価", "19,000", "20,500"}, 値(dicT, "lblTITLE_DKEI_TENPO", "TextBox3", "lblURI_DKEI_TENPO"))
        ' Each group lists price, rate and profit fields that must not be captured, that is, they
        ' were hidden or pushed outside their section.
        For Each kv In {New With {.d = dic810, .n = "lblTITLE_UKEI,lblZEN_TANA_UKEI,lblURI_UKEI,lblCOST_RATE,lblSoriRITU,lblSORI"},
                        New With {.d = dicT, .n = "lblTITLE_UKEI_TENPO,lblURI_UKEI_TENPO,lblCOST_RATE_TENPO,lblSORIRITU_Tenpo,txtSORI_TENPO"},
                        New With {.d = 区分の文字("81", "GrpHTENPO").Single(), .n = "lblH6,lblH11"}}
            Assert.Empty(kv.n.Split(","c).Where(Function(s) kv.d.ContainsKey(s)))
        Next
    End Sub

    ''' <summary>
    ''' The screen definition's printer element, empty or with text, is replaced by PDF before
    ''' launch. The base class restores the file afterward.
    ''' </summary>
    <Fact>
    Public Sub F6_画面定義のプリンターPDFに印字()
        画面定義("<Xmlプリンター\s*/>|<Xmlプリンター>[^<]*</Xmlプリンター>", "<Xmlプリンター>PDF</Xmlプリンター>")
        Dim strDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Files already in the PDF folder are listed so that the new output is the one file not in
        ' this list.
        Dim strBefore() As String = If(Directory.Exists(strDir), Directory.GetFiles(strDir), New String() {})
        起動(押す(Keys.F6), 終了())
        Assert.Equal("サンプル印刷が終了しました。", mstrMsg)
        ' cups-pdf が ~/PDF に書き終えるのを待つ（最大 30 秒）
        Dim strNew As String = Nothing
        Dim dteLimit As Date = Now.AddSeconds(30)
        Do
            Thread.Sleep(500)
            ' The loop ends when the new file ends with %%EOF, which means it is completely
            ' written, or after 30 seconds.
            strNew = If(Directory.Exists(strDir), Directory.GetFiles(strDir).Except(strBefore).FirstOrDefault(), Nothing)
        Loop Until (strNew IsNot Nothing AndAlso File.ReadAllText(strNew, Encoding.GetEncoding("ISO-8859-1")).TrimEnd().EndsWith("%%EOF")) OrElse Now > dteLimit
        Try
            ' 店舗 81 と全店合計の 2 ページ
            Assert.NotNull(strNew)
            Assert.Equal(2, 頁数(strNew))
        Finally
            ' Deleted even if an assertion fails, because the PDF folder lies outside the work
            ' folder the base class removes.
            If strNew IsNot Nothing Then File.Delete(strNew)
        End Try
    End Sub
End Class
