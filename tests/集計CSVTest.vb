Option Strict Off
Imports System.IO

'***********************************************************************************
'*　@機能      : 集計と F8 ＣＳＶのテスト（数字は 試験データ の行から手で計算したもの）
'*　@列        : 0 店舗 1 店舗名 2 コード 3 名称 | 数量 4 前回棚卸 5 仕入 6 移動 7 振替 8 売上 9 帳簿 10 棚卸 11 ロス
'*　            | 原価 12～19 同じ順 | 売価 20 前回棚卸 21 仕入 22 移動 23 振替 24 原価率 25 売上 26 帳簿 27 棚卸 28 ロス 29 粗利率
'***********************************************************************************
<Collection("画面")>
Public Class 集計CSVTest
    Inherits 試験データ

    ' 店舗 81 部門 810（率 0.6）: 81001 と 81002
    '  前回棚卸 10+5 / 6000+3000 / 10000+5000、仕入 (20-2) / (12600-1200-300) / (20000-2000)、移動 -3 / -3000×0.6 / -3000
    '  売上 15+0+2 / 売価 15000+500（値下げ）+2000、帳簿 = 前回+仕入+移動-売上 = 13 / 12500（原価 9500×0.6 + 3000×0.6 = 7500）
    '  棚卸 9+3 / 9000+3000（原価 ×0.6 = 7200）、売上原価 = 9000+11100-1800-7500 = 10800
    '  原価率 10800/17500 = 61.71、粗利率 6700/17500 = 38.29
    Private Const 行810 As String = "810,テスト婦人,15,18,-3,0,17,13,12,-1,9000,11100,-1800,0,10800,7500,7200,-300,15000,18000,-3000,0,61.71,17500,12500,12000,-500,38.29,"
    ' 部門 820（率 0.55）: 82001。振替 1 / 1000×0.55 = 550、帳簿 4+6+1-3 = 8 / 8000（×0.55 = 4400）
    '  売上原価 2200+3300+550-4400 = 1650、原価率 1650/3000 = 55.00、粗利率 45.00
    Private Const 行820 As String = "820,テスト紳士,4,6,0,1,3,8,7,-1,2200,3300,0,550,1650,4400,3850,-550,4000,6000,0,1000,55.00,3000,8000,7000,-1000,45.00,"

    <Fact>
    Public Sub F8_アイテム別_個別店舗と店舗合計()
        ' Nothing is changed on the screen, so the default conditions pick only store 81's data.
        Dim strLines() As String = CSV(Nothing)
        Assert.Equal("棚卸報告書Ｆ（更新前）(BK0713F)", strLines(0))
        Assert.StartsWith("店舗,店舗名称,部門,部門名称,前回棚卸在庫（数量) ,仕入（数量) ,", strLines(1))
        ' The store-total rows have an empty store column and, with only store 81 present, repeat
        ' its department rows exactly.
        Assert.Equal({"81,テスト本店," & 行810, "81,テスト本店," & 行820, ",店舗合計," & 行810, ",店舗合計," & 行820}, strLines.Skip(2))
        Assert.Equal("ＣＳＶファイルの書出しが終了しました。", mstrMsg)
        ' 書き出したフォルダは次の既定として初期設定に残る
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & 作業 & "</XmlCSV_WRITE_PATHLast>", File.ReadAllText(str初期設定, encSJIS))
    End Sub

    <Fact>
    Public Sub F8_メーカー別()
        Dim strLines() As String = CSV(Sub(f) f.rbn1_2.Checked = True)
        Assert.StartsWith("店舗,店舗名称,ﾒｰｶｰ,ﾒｰｶｰ名称,", strLines(1))
        ' 8100 = 81001（率 0.6）+ 82001（率 0.55）: 売上原価 9900 + 1650 = 11550、原価率 11550/18500 = 62.43
        ' 8200 = 81002: 売上原価 3000-300-1800 = 900、原価率 900/2000 = 45.00
        Assert.Equal({"81,テスト本店,8100,テストメーカーＡ,14,24,-3,1,18,18,16,-2,8200,14700,-1800,550,11550,10100,9250,-850,14000,24000,-3000,1000,62.43,18500,17500,16000,-1500,37.57,",
                      "81,テスト本店,8200,テストメーカーＢ,5,0,0,0,2,3,3,0,3000,-300,0,0,900,1800,1800,0,5000,0,0,0,45.00,2000,3000,3000,0,55.00,"},
                     strLines.Where(Function(s) s.StartsWith("81,")))
        ' Length minus 2 drops the title and header lines, leaving two maker rows for store 81 and
        ' two store-total rows.
        Assert.Equal(4, strLines.Length - 2)
    End Sub

    <Fact>
    Public Sub 処理タイプ0は報告日の棚卸_1は前回棚卸から動かした在庫()
        ' 6/20 の報告: 前回棚卸は 6/10（9+3 / 9000+3000）、その後 6/15 の売上 2 / 2000 → 帳簿 10 / 10000（原価 ×0.6 = 6000）
        Dim str0 As String = 明細(CSV(Sub(f) f.txt日付From.Text = "2024/06/20"), "81", "810")
        Dim str1 As String = 明細(CSV(Sub(f)
                                       f.txt日付From.Text = "2024/06/20"
                                       ' The processing type is a global variable, so setting it
                                       ' in the screen callback affects this run only because the
                                       ' next CSV call starts from the first run's value.
                                       gint処理タイプ = 1
                                   End Sub), "81", "810")
        ' 前回棚卸 12 / 5400+1800 / 12000、売上 2 / 2000、売上原価 = 7200 - 6000 = 1200（原価率 60.00）
        ' 0: 6/20 の棚卸がないので棚卸 0、ロスは帳簿のまま
        Assert.Equal("12,0,0,0,2,10,0,-10,7200,0,0,0,1200,6000,0,-6000,12000,0,0,0,60.00,2000,10000,0,-10000,40.00", 列(str0, Enumerable.Range(4, 26).ToArray()))
        ' 1: 棚卸 = 6/10 の棚卸 - 6/15 の売上 = 7+3 / 7000+3000
        Assert.Equal("10,10,0,6000,6000,0,10000,10000,0", 列(str1, 9, 10, 11, 17, 18, 19, 26, 27, 28))
    End Sub

    <Theory>
    <InlineData(0, 1, "12,-1,7260,-240,12100,-400")>
    <InlineData(0, 2, "12,-1,7170,-330,11950,-550")>
    <InlineData(1, 0, "8,-5,4800,-2700,8000,-4500")>
    Public Sub 棚卸補正と棚卸Type(ByVal int11 As Integer, ByVal int12 As Integer, ByVal strExpect As String)
        ' 補正 1: 81001 の売価 9000 + 内税 100 + 外税 50 - 値引 30 - 20 = 9100（原価 ×0.6 = 5460）
        ' 補正 2: 値引だけ 9000 - 30 - 20 = 8950（5370）。81002 は 3000（1800）。帳簿は 13 / 7500 / 12500
        ' Type 1: 新方式（type 1）の行だけ数える → 81001 の 8 / 8000（4800）
        行("tana(tenpo,syohn,hiduke,type,kosu,dkei,ukei)", {81, 81001, 20240610, 1, 8, 4800, 8000})
        その他名(11, int11)
        その他名(12, int12)
        ' Columns 10, 11, 18, 19, 27 and 28 are 棚卸 and ロス in each unit. For (0,1): quantity 12 -
        ' 13 = -1, cost 5460 + 1800 = 7260 and 7260 - 7500 = -240, price 9100 + 3000 = 12100 and
        ' 12100 - 12500 = -400. For (1,0), only the inserted type 1 row counts: 8 - 13 = -5, 4800
        ' - 7500 = -2700, 8000 - 12500 = -4500.
        Assert.Equal(strExpect, 列(明細(CSV(Nothing), "81", "810"), 10, 11, 18, 19, 27, 28))
    End Sub

    <Fact>
    Public Sub 雑区分_1は棚卸を帳簿に_2は帳簿と棚卸を0に()
        その他名(81, 1)
        ' zkubn 1 on department 810 makes 棚卸 equal 帳簿, so ロス is 0 (13 / 7500 / 12500).
        SQL("UPDATE bumon SET zkubn = @p1 WHERE kaisya = 1 AND cd = @p0", 810, 1)
        ' zkubn 2 on department 820 zeroes both 帳簿 and 棚卸, so all nine columns are 0.
        SQL("UPDATE bumon SET zkubn = @p1 WHERE kaisya = 1 AND cd = @p0", 820, 2)
        Dim strLines() As String = CSV(Nothing)
        Assert.Equal("13,13,0,7500,7500,0,12500,12500,0", 列(明細(strLines, "81", "810"), 9, 10, 11, 17, 18, 19, 26, 27, 28))
        Assert.Equal("0,0,0,0,0,0,0,0,0", 列(明細(strLines, "81", "820"), 9, 10, 11, 17, 18, 19, 26, 27, 28))
    End Sub

    <Fact>
    Public Sub 自由選択_店舗選択で選んだ店舗だけ()
        画面定義("(<Xml店舗>[^,]*,[^,]*,)0001", "${1}0010")
        ' 範囲画面の「選択」で店舗選択を開き、82 だけにチェックを付けて OK
        Dim strLines() As String = CSV(Nothing,
            範囲画面(Sub(f) f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "選択").PerformClick()),
            画面(Of Frm店舗選択)(Sub(s)
                                   Dim clb As CheckedListBox = s.Controls.OfType(Of CheckedListBox)().Single()
                                   ' Store items are listed with a five-digit zero-padded code, so
                                   ' 82 is found by the prefix "00082".
                                   clb.SetItemChecked(Enumerable.Range(0, clb.Items.Count).Single(Function(i) CStr(clb.Items(i)).StartsWith("00082")), True)
                                   s.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                               End Sub))
        Assert.Equal(2, strLines.Where(Function(s) s.StartsWith("82,")).Count())
        ' Every data row must belong to store 82 or be a store total, so store 81 is filtered out.
        Assert.DoesNotContain(strLines.Skip(2), Function(s) Not s.StartsWith("82,") AndAlso Not s.StartsWith(",店舗合計,"))
        ' 82/810: 81002 と移動で来た 81001（率 0.6）。売上原価 = 4800+2400+1800-7200 = 1800
        Assert.Equal("82,テスト支店,810,テスト婦人,8,4,3,0,3,12,12,0,4800,2400,1800,0,1800,7200,7200,0,8000,4000,3000,0,60.00,3000,12000,12000,0,40.00,", 明細(strLines, "82", "810"))
        ' From column 2 onward, the 82/830 row equals the 830 total, because store 82 is the only
        ' store selected.
        Assert.Equal(明細(strLines, "82", "830").Split(","c).Skip(2), 明細(strLines, "", "830").Split(","c).Skip(2))
    End Sub

    <Fact>
    Public Sub 表題Flag2_動きのない部門も全部出る()
        画面定義("(<Xmlタイトル>[^,]*,[^,]*,)0001", "${1}0002")
        Dim strLines() As String = CSV(Sub(f)
                                           f.txt店舗To.Text = "82"
                                           f.txt部門From.Text = "800"
                                           ' The range is widened to stores 81–82 and departments
                                           ' 800–899, so departments with no movement fall inside
                                           ' it.
                                           f.txt部門To.Text = "899"
                                       End Sub)
        ' 店舗 81・82 × 部門 810・820・830 の 6 行（81/830 と 82/820 は動きなし）と店舗合計の 3 行
        Assert.Equal({"81,810", "81,820", "81,830", "82,810", "82,820", "82,830", ",810", ",820", ",830"}, strLines.Skip(2).Select(Function(s) 列(s, 0, 2)))
        ' Columns 4 to 29 are 26 values, each written as "0,".
        Dim strZero As String = String.Concat(Enumerable.Repeat("0,", 26))
        Assert.Equal("81,テスト本店,830,テスト雑貨," & strZero, 明細(strLines, "81", "830"))
        Assert.Equal("82,テスト支店,820,テスト紳士," & strZero, 明細(strLines, "82", "820"))
        Assert.Equal("81,テスト本店," & 行810, 明細(strLines, "81", "810"))
    End Sub

    <Fact>
    Public Sub 店舗の印刷なしは17_データなしは15_保存の中止は21()
        Dim str15 As String = ""
        Dim str17 As String = ""
        起動(押す(Keys.F8, Sub(f)
                             f.chk1_1.Checked = False
                             f.chk1_2.Checked = False
                         End Sub),
             押す(Keys.F8, Sub(f)
                             ' The message from the first F8, with both print checks off, is read
                             ' from CntFP in the next callback.
                             str17 = f.CntFP.mcntFPstrMsg
                             ' Re-checking chk1_1 passes the input check, and the 2023 date is
                             ' chosen so the second F8 stops at "no data".
                             f.chk1_1.Checked = True
                             f.txt日付From.Text = "2023/06/10"
                         End Sub),
             メッセージ(Sub(s) str15 = s),
             押す(Keys.F8),
             ダイアログ("Cancel"),
             終了())
        Assert.Equal("入力条件に誤りがあります。", str17)
        Assert.Equal("該当するデータがありません。", str15)
        ' The last F8 is answered with Cancel at the dialog, which leaves the cancel message in
        ' mstrMsg.
        Assert.Equal("処理を中止しました。または指定されたフォルダは存在しません。", mstrMsg)
    End Sub
End Class
