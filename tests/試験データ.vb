Option Strict Off
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

'***********************************************************************************
'*　@機能      : 試験データ（集計・帳票のテストの土台）
'*　@機能説明  : 会社 1 に店舗 81・82 の行を Npgsql（パラメーター付き）で入れ、終われば消す。
'*　            初期設定・画面定義・その他名は元に戻し、書いたファイルは消す。
'*　            報告日 2024/06/10、年度の初め 2024/04/01（期首 4・締日 31）、前回棚卸 2024/03/31。
'*　            部門 810（グループ 1, 原価率 70）・820（1, 50）・830（2, 40）、メーカー 8100・8200、
'*　            商品 81001（810, 8100）・81002（810, 8200）・82001（820, 8100）・83001（830, 8200）。
'*　            売価還元の率（期首在庫＋仕入の原価 ÷ 売価＋値下げ）:
'*　            店舗 81 部門 810 = (9000 + 12600 - 1200 - 300) / (15000 + 20000 - 2000 + 500) = 0.6、
'*　            81/820 = (2200 + 3300) / (4000 + 6000) = 0.55、82/810 = 7200 / 12000 = 0.6、82/830 = 0.5
'***********************************************************************************
Public MustInherit Class 試験データ
    Implements IDisposable

    Protected Const 報告日 As String = "2024/06/10"
    ''' <summary>
    ''' Shift_JIS is used for the settings file, the screen definition and the CSV output.
    ''' </summary>
    Protected ReadOnly encSJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One fixed temp folder shared by all tests and deleted in Dispose.
    ''' </summary>
    Protected ReadOnly 作業 As String = Path.Combine(Path.GetTempPath(), "bk0713f-test")
    Protected ReadOnly str初期設定 As String = Path.Combine(実行フォルダ, "INI", "初期設定.xml")
    Private ReadOnly str画面定義 As String = Path.Combine(実行フォルダ, "INI", "BK0713F_棚卸報告書Ｆ.xml")
    ''' <summary>
    ''' Exact original bytes, so Dispose can restore the files unchanged.
    ''' </summary>
    Private ReadOnly byt初期設定() As Byte
    ''' <summary>
    ''' Nothing means the file did not exist, and Dispose then deletes it.
    ''' </summary>
    Private ReadOnly byt画面定義() As Byte
    ''' <summary>
    ''' Key is the sub number. The value is the original value1, or Nothing when the row was absent
    ''' or null. Only the value before the first change is kept.
    ''' </summary>
    Private ReadOnly dicその他名 As New Dictionary(Of Long, Object)
    ''' <summary>
    ''' Open from the constructor until Dispose, and used by every SQL call.
    ''' </summary>
    Private ReadOnly cnn As Npgsql.NpgsqlConnection
    ''' <summary>最後の実行の終わりに F キーの欄に出ていたメッセージ</summary>
    Protected mstrMsg As String = ""

    Protected Sub New()
        byt初期設定 = File.ReadAllBytes(str初期設定)
        If File.Exists(str画面定義) Then byt画面定義 = File.ReadAllBytes(str画面定義)
        Directory.CreateDirectory(作業)
        ' The connection string comes from the Xmlオラクル element of the settings file and is opened
        ' with Npgsql.
        cnn = New Npgsql.NpgsqlConnection(Regex.Match(encSJIS.GetString(byt初期設定), "<Xmlオラクル>(.*)</Xmlオラクル>").Groups(1).Value)
        cnn.Open()
        ' Removes rows left by a run that did not reach Dispose, so the inserts below do not meet
        ' existing keys.
        sub消す()
        行("tenpo(cd,name)", {81, "テスト本店"}, {82, "テスト支店"})
        行("bumon(cd,name,grup,genkaritu)", {810, "テスト婦人", 1, 70}, {820, "テスト紳士", 1, 50}, {830, "テスト雑貨", 2, 40})
        行("maker(cd,name)", {8100, "テストメーカーＡ"}, {8200, "テストメーカーＢ"})
        行("syohn(cd,name,bumon,maker)", {81001, "商品１", 810, 8100}, {81002, "商品２", 810, 8200}, {82001, "商品３", 820, 8100}, {83001, "商品４", 830, 8200})
        ' 棚卸（type 0）: 前回 3/31 と報告日 6/10。81 の 81001 には 6/10 の税額・値引額
        行("tana(tenpo,syohn,hiduke,kosu,dkei,ukei,utax,stax,unebik,snebik)",
          {81, 81001, 20240331, 10, 6000, 10000, 0, 0, 0, 0}, {81, 81002, 20240331, 5, 3000, 5000, 0, 0, 0, 0},
          {81, 82001, 20240331, 4, 2200, 4000, 0, 0, 0, 0}, {82, 81002, 20240331, 8, 4800, 8000, 0, 0, 0, 0},
          {82, 83001, 20240331, 10, 5000, 10000, 0, 0, 0, 0},
          {81, 81001, 20240610, 9, 5400, 9000, 100, 50, 30, 20}, {81, 81002, 20240610, 3, 1800, 3000, 0, 0, 0, 0},
          {81, 82001, 20240610, 7, 3850, 7000, 0, 0, 0, 0}, {82, 81001, 20240610, 3, 1800, 3000, 0, 0, 0, 0},
          {82, 81002, 20240610, 9, 5400, 9000, 0, 0, 0, 0}, {82, 83001, 20240610, 6, 3000, 6000, 0, 0, 0, 0})
        ' 仕入・返品・値引
        行("sitzm(tenpo,syohn,hiduke,kubun,kosu,dkei,ukei)",
          {81, 81001, 20240415, 0, 20, 12600, 20000}, {81, 81001, 20240420, 1, -2, -1200, -2000},
          {81, 81002, 20240425, 2, 0, -300, 0}, {81, 82001, 20240416, 0, 6, 3300, 6000}, {82, 81002, 20240410, 0, 4, 2400, 4000})
        ' 店間移動 81 → 82、振替
        行("idotz(tenpo,syohn,hiduke,kubun,kosu,ukei)",
          {81, 81001, 20240501, 1, -3, -3000}, {82, 81001, 20240501, 1, 3, 3000}, {81, 82001, 20240502, 2, 1, 1000})
        ' 売上と値下げ（kubun 1）。6/15 の売上は報告日より後
        行("urtzm(tenpo,syohn,hiduke,kubun,kosu,ukei,kyaku)",
          {81, 81001, 20240520, 0, 15, 15000, 12}, {81, 81001, 20240521, 1, 0, 500, 0}, {81, 81002, 20240522, 0, 2, 2000, 2},
          {81, 82001, 20240523, 0, 3, 3000, 3}, {82, 81002, 20240515, 0, 3, 3000, 3}, {82, 83001, 20240516, 0, 4, 4000, 4},
          {81, 81001, 20240615, 0, 2, 2000, 1})
    End Sub

    ''' <summary>
    ''' xUnit disposes each test instance after its test. Finally closes the connection and restores
    ''' the files even if an SQL statement fails.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            sub消す()
            For Each kv As KeyValuePair(Of Long, Object) In dicその他名
                ' Nothing means there was no value before the test, so the row is deleted.
                ' Otherwise the old value is written back.
                If kv.Value Is Nothing Then
                    SQL("DELETE FROM sname WHERE kaisya = 1 AND main = 999 AND sub = @p0", kv.Key)
                Else
                    SQL("UPDATE sname SET value1 = @p1 WHERE kaisya = 1 AND main = 999 AND sub = @p0", kv.Key, kv.Value)
                End If
            Next
        Finally
            cnn.Close()
            File.WriteAllBytes(str初期設定, byt初期設定)
            If byt画面定義 Is Nothing Then File.Delete(str画面定義) Else File.WriteAllBytes(str画面定義, byt画面定義)
            If Directory.Exists(作業) Then Directory.Delete(作業, True)
        End Try
    End Sub

    Private Sub sub消す()
        ' Transaction tables are cleared before the master tables.
        For Each strTable As String In {"tana", "sitzm", "idotz", "urtzm"}
            ' A Long array bound to one parameter and compared with PostgreSQL's = ANY covers
            ' every test code in one statement.
            SQL("DELETE FROM " & strTable & " WHERE kaisya = 1 AND tenpo = ANY(@p0)", New Long() {81, 82})
        Next
        SQL("DELETE FROM tenpo WHERE kaisya = 1 AND cd = ANY(@p0)", New Long() {81, 82})
        SQL("DELETE FROM bumon WHERE kaisya = 1 AND cd = ANY(@p0)", New Long() {810, 820, 830})
        SQL("DELETE FROM maker WHERE kaisya = 1 AND cd = ANY(@p0)", New Long() {8100, 8200})
        SQL("DELETE FROM syohn WHERE kaisya = 1 AND cd = ANY(@p0)", New Long() {81001, 81002, 82001, 83001})
    End Sub

    ''' <summary>SQL を @p0, @p1 … のパラメーター付きで実行し、最初の値を返す</summary>
    Protected Function SQL(ByVal strSQL As String, ByVal ParamArray objP() As Object) As Object
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            For i As Integer = 0 To objP.Length - 1
                ' Names p0, p1 … follow argument order, and AddWithValue infers each type from its
                ' .NET value.
                cmd.Parameters.AddWithValue("p" & i, objP(i))
            Next
            ' Returns the first column of the first row. Statements that return no rows give no
            ' value.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>会社 1 の行を入れる（"表(列,列…)" と列の値の並び）</summary>
    Protected Sub 行(ByVal strTable As String, ByVal ParamArray objRows()() As Object)
        ' Splits "table(col,…)" into the table name and the column list. The number of columns
        ' sets the number of placeholders. For example, "maker(cd,name)" becomes INSERT INTO
        ' maker(kaisya,cd,name) VALUES (1,@p0,@p1).
        Dim m As Match = Regex.Match(strTable, "^(\w+)\((.*)\)$")
        Dim intN As Integer = m.Groups(2).Value.Split(","c).Length
        Dim strSQL As String = "INSERT INTO " & m.Groups(1).Value & "(kaisya," & m.Groups(2).Value & ") VALUES (1," &
                               String.Join(",", Enumerable.Range(0, intN).Select(Function(i) "@p" & i)) & ")"
        ' Each row must supply exactly one value per listed column.
        For Each objRow As Object() In objRows
            SQL(strSQL, objRow)
        Next
    End Sub

    ''' <summary>その他名（会社 1, 999, sub）の値を決める。前の値は Dispose で戻す</summary>
    Protected Sub その他名(ByVal lngSub As Long, ByVal decValue As Decimal)
        ' The original value is saved only on the first change, so repeated calls still restore
        ' the value from before the test.
        If Not dicその他名.ContainsKey(lngSub) Then
            Dim obj As Object = SQL("SELECT value1 FROM sname WHERE kaisya = 1 AND main = 999 AND sub = @p0", lngSub)
            ' A database null is stored as Nothing, so Dispose deletes the row.
            dicその他名(lngSub) = If(IsDBNull(obj), Nothing, obj)
        End If
        ' Inserts or updates on (kaisya, main, sub), which needs a unique constraint on those
        ' columns.
        SQL("INSERT INTO sname (kaisya, main, sub, name, value1) VALUES (1, 999, @p0, 'テスト', @p1)" &
            " ON CONFLICT (kaisya, main, sub) DO UPDATE SET value1 = EXCLUDED.value1", lngSub, decValue)
    End Sub

    ''' <summary>画面定義を書き換える（なければプログラムに既定値で書かせてから）</summary>
    Protected Sub 画面定義(ByVal strPattern As String, ByVal strReplace As String)
        ' Runs the program once and exits with F1, which is expected to write the definition file
        ' with defaults.
        If Not File.Exists(str画面定義) Then 起動(範囲画面(Sub(f) キー(f, Keys.F1)))
        Dim strXml As String = File.ReadAllText(str画面定義, encSJIS)
        Dim strNew As String = Regex.Replace(strXml, strPattern, strReplace)
        ' Fails when the pattern matched nothing, so a mistyped pattern cannot leave the
        ' definition silently unchanged.
        Assert.NotEqual(strXml, strNew)
        File.WriteAllText(str画面定義, strNew, encSJIS)
    End Sub

    ''' <summary>範囲画面に報告日と店舗 81～81 を入れ、act で変えてからキーを押す手順</summary>
    Protected Function 押す(ByVal key As Keys, Optional ByVal act As Action(Of Frmプリント範囲) = Nothing) As 手順
        ' The date and the store range are set before act, so act can override them. The key is
        ' pressed last.
        Return 範囲画面(Sub(f)
                        f.txt日付From.Text = 報告日
                        f.txt店舗From.Text = "81"
                        f.txt店舗To.Text = "81"
                        If act IsNot Nothing Then act(f)
                        キー(f, key)
                    End Sub)
    End Function

    ''' <summary>範囲画面のメッセージを控えて F1 で終わる手順</summary>
    Protected Function 終了() As 手順
        Return 範囲画面(Sub(f)
                        ' Captured before F1, because F1 ends the run.
                        mstrMsg = f.CntFP.mcntFPstrMsg
                        キー(f, Keys.F1)
                    End Sub)
    End Function

    ''' <summary>F8 で書き出した CSV の空でない行（見出し・タイトル・明細）。前の手順があれば先に</summary>
    Protected Function CSV(ByVal act As Action(Of Frmプリント範囲), ByVal ParamArray 前() As 手順) As String()
        Dim strFile As String = Path.Combine(作業, "集計.csv")
        ' Deleting the old file first makes a save that never happened fail in ReadAllLines
        ' instead of reading stale data.
        File.Delete(strFile)
        Dim lst As New List(Of 手順)(前)
        ' Any steps passed in run before these three.
        lst.AddRange({押す(Keys.F8, act), ダイアログ("Save", strFile), 終了()})
        起動(lst.ToArray())
        ' Empty lines are dropped.
        Return File.ReadAllLines(strFile, encSJIS).Where(Function(s) s <> "").ToArray()
    End Function

    ''' <summary>CSV の明細行（店舗 "" は店舗合計）</summary>
    Protected Shared Function 明細(ByVal strLines() As String, ByVal str店舗 As String, ByVal strCD As String) As String
        ' Column 0 is the store and column 2 the code. Single throws unless exactly one line
        ' matches.
        Return strLines.Single(Function(s) s.Split(","c)(0) = str店舗 AndAlso s.Split(","c)(2) = strCD)
    End Function

    ''' <summary>行の指定の列（0 から）を "," でつないだもの</summary>
    Protected Shared Function 列(ByVal strRow As String, ByVal ParamArray intCol() As Integer) As String
        Dim strCol() As String = strRow.Split(","c)
        ' For example, columns 0 and 2 of "81,x,810" give "81,810".
        Return String.Join(",", intCol.Select(Function(i) strCol(i)))
    End Function
End Class
