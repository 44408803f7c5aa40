Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : Frm集計明細（集計エンジン・集計中画面）
'*　@機能説明  : 表示されると gPara… の条件で棚卸・仕入・移動・売上を集計し、結果を
'*　             新しい DataTable として gudtOutTable_1 に入れて自分で閉じる。
'*　             正常終了で gblnCancel = False、失敗時は MsgBox を出して True。
'*　             同じインスタンスで何度でも ShowDialog できる。
'*　@集計の形  : d … 店舗ごとの棚卸日付 P（E より前の最終）と T（E 以前の最終）
'*　             m … 棚卸・仕入・移動・売上の各行を区分 k 付きの行に展開（UNION ALL）
'*　             商品マスターと結合して条件・グループ化し、区分ごとに合計する
'***********************************************************************************
Public Class Frm集計明細
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry per numbered condition: blnWhereFlag turns the filter on, lngFrom to lngTo is its
    ''' range, and intGroup ≥ 0 makes it a group column ordered by that value (-1 means not
    ''' grouped). Entry 1 is the period, and its lngTo is the end date E in every run.
    ''' </summary>
    Public Structure udtPara基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure
    ''' <summary>
    ''' When blnGetFlag is set and intTotal41 is nonzero, the item is added into the TOT1 columns,
    ''' multiplied by intTotal41.
    ''' </summary>
    Public Structure udtPara取得
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
    End Structure
    ''' <summary>
    ''' Flags whether a name column (store, department, group, maker) is added; see fnc名称列.
    ''' </summary>
    Public Structure udtPara明細
        Dim blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Dim strHinto As String
    End Structure

    ''' <summary>
    ''' sub集計実行 uses this as the command's connection, so it must be assigned before the form is
    ''' shown.
    ''' </summary>
    Public gcnnMate As Npgsql.NpgsqlConnection
    Public gintDataTableNo As Integer              '使用テーブル（受け取るのみ）
    Public gintBaraType As Integer                 '原単位区分（受け取るのみ）
    Public gintTanaDate As Integer                 '棚卸日付 0:T（店舗ごとの最終棚卸日）
    ''' <summary>
    ''' Each hint text is pasted straight after SELECT in its table's branch with no spacing added,
    ''' so it must carry its own leading and trailing spaces.
    ''' </summary>
    Public gParaヒント(10) As udtParaヒント        '4:urtzm 6:sitzm 8:idotz
    Public gPara基本(30) As udtPara基本
    Public gPara取得(70) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""
    ''' <summary>
    ''' Each list-and-count pair is read by fncFree_Get only while its Free flag is True and the
    ''' matching gPara基本 condition is on. The count is clamped to the array length.
    ''' </summary>
    Public mudtTENPO_SET() As Long
    Public mintTENPO_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Long
    Public mintBUMON_Free_MAX As Integer
    Public mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Long
    Public mintSIIRE_Free_MAX As Integer
    Public mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Long
    Public mintMAKER_Free_MAX As Integer
    Public mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Long
    Public mintKISETU_Free_MAX As Integer
    Public mblnKisetuFree As Boolean
    ''' <summary>
    ''' Set to True at the start of each run and to False only after a successful fill.
    ''' </summary>
    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    '==================================================================
    ' 条件・グループの定義（gPara基本 の番号 → 列）
    '==================================================================
    Private Const mintSrc明細 As Integer = 1       '明細行の列（全テーブル）
    Private Const mintSrc売上 As Integer = 2       '売上明細（urtzm）の列、他の明細は 0
    Private Const mintSrc商品 As Integer = 3       '商品マスター（syohn）の属性、マスターなしは 0

    Private Structure udt条件定義
        Dim intNo As Integer        'gPara基本 の番号
        Dim strCol As String        '列名（出力は "G" + 大文字）
        Dim intSrc As Integer
    End Structure

    '==================================================================
    ' 取得項目の定義（gPara取得 の番号 → 区分 k・値列・出力列）
    ' m.k : 1 棚卸P / 2 期末在庫（棚卸T＋T後の仕入・移動－売上）
    '       100+区分 仕入 / 200+区分 移動 / 300+区分 売上（期間 W）
    '       400+type 棚卸日付の棚卸 / 500～505 その税額・値引額
    '==================================================================
    Private Structure udt取得定義
        Dim intNo As Integer        'gPara取得 の番号
        Dim strK As String          'm.k の条件
        Dim strKOSU As String       '数量の値列（"" = なし）
        Dim strDKEI As String       '原価の値列
        Dim strUKEI As String       '売価の値列
        Dim strCol As String        '出力列（"" = TOT1 のみ、値列が一つなら接尾辞なし）
        Dim blnTana As Boolean      '棚卸日付の棚卸を読む
    End Structure

    ''' <summary>
    ''' Both lists are filled once in New. Their order fixes the order of the sales columns in the
    ''' UNION and of the output columns.
    ''' </summary>
    Private mudt条件定義 As New List(Of udt条件定義)
    Private mudt取得定義 As New List(Of udt取得定義)

    Private lbl集計中 As System.Windows.Forms.Label
    ''' <summary>
    ''' Stops a second VisibleChanged from posting another run before the posted one starts.
    ''' </summary>
    Private mbln集計予約 As Boolean              '表示後の集計を予約済み

    Public Sub New()
        MyBase.New()
        Me.lbl集計中 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        With Me.lbl集計中
            .Dock = System.Windows.Forms.DockStyle.Fill
            .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            .Text = "集計中…"
        End With
        Me.ClientSize = New System.Drawing.Size(240, 70)
        Me.Controls.Add(Me.lbl集計中)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "集計明細"
        Me.ResumeLayout(False)

        ' The numbers are indexes into gPara基本. Entry 1, the period, is handled separately in
        ' fnc集計SQL作成.
        Call sub条件定義_追加(3, "tenpo", mintSrc明細)
        Call sub条件定義_追加(4, "daibun", mintSrc商品)
        Call sub条件定義_追加(5, "bunrui", mintSrc商品)
        Call sub条件定義_追加(6, "bumon", mintSrc商品)
        Call sub条件定義_追加(7, "siire", mintSrc商品)
        Call sub条件定義_追加(8, "maker", mintSrc商品)
        Call sub条件定義_追加(9, "class", mintSrc商品)
        Call sub条件定義_追加(10, "syohn", mintSrc明細)
        Call sub条件定義_追加(11, "tanto", mintSrc売上)
        Call sub条件定義_追加(12, "tokui", mintSrc売上)
        Call sub条件定義_追加(15, "report", mintSrc売上)
        Call sub条件定義_追加(19, "itaku", mintSrc商品)
        Call sub条件定義_追加(20, "regi", mintSrc売上)
        Call sub条件定義_追加(26, "hinban", mintSrc商品)
        Call sub条件定義_追加(27, "color", mintSrc商品)
        Call sub条件定義_追加(28, "size", mintSrc商品)
        Call sub条件定義_追加(29, "kisetu", mintSrc商品)

        ' Column names are built in fnc取得列作成. SSIR, with three value columns, gives SSIR_KOSU,
        ' SSIR_DKEI and SSIR_UKEI, while KYAKU, with one, gives just KYAKU. Entries with an empty
        ' output column only feed TOT1.
        Call sub取得定義_追加(1, "m.k = 1", "kosu", "dkei", "ukei", "SZAI_TA")
        Call sub取得定義_追加(4, "m.k = 2", "kosu", "dkei", "ukei", "EZAI_TA")
        Call sub取得定義_追加(7, "m.k = 100", "kosu", "dkei", "ukei", "SSIR")
        Call sub取得定義_追加(8, "m.k = 101", "kosu", "dkei", "ukei", "SSIR_B")
        Call sub取得定義_追加(9, "m.k = 102", "kosu", "dkei", "ukei", "SSIR_N")
        Call sub取得定義_追加(53, "m.k BETWEEN 100 AND 199", "kosu", "dkei", "ukei", "SIRALL")
        Call sub取得定義_追加(59, "m.k = 201", "kosu", "", "ukei", "SIDO_IDO")
        Call sub取得定義_追加(60, "m.k = 202", "kosu", "", "ukei", "SIDO_FUR")
        Call sub取得定義_追加(11, "m.k = 300", "kosu", "", "ukei", "SURI")
        Call sub取得定義_追加(12, "m.k = 301", "kosu", "", "ukei", "SURI_N")
        Call sub取得定義_追加(51, "m.k = 301", "", "", "ukei", "URIALL_UNEBIK")
        Call sub取得定義_追加(41, "m.k BETWEEN 300 AND 399", "kyaku", "", "", "KYAKU")
        ' These entries read the tana on gintTanaDate, or on T when it is 0. Those rows are
        ' generated only when one of these entries feeds TOT1.
        Call sub取得定義_追加(31, "m.k = 400", "kosu", "dkei", "ukei", "", True)
        Call sub取得定義_追加(32, "m.k = 401", "kosu", "dkei", "ukei", "", True)
        Call sub取得定義_追加(33, "m.k = 500", "", "", "ukei", "", True)
        Call sub取得定義_追加(34, "m.k = 501", "", "", "ukei", "", True)
        Call sub取得定義_追加(61, "m.k = 502", "", "dkei", "", "", True)
        Call sub取得定義_追加(62, "m.k = 503", "", "dkei", "", "", True)
        Call sub取得定義_追加(36, "m.k = 504", "", "", "ukei", "", True)
        Call sub取得定義_追加(37, "m.k = 505", "", "", "ukei", "", True)

        ' Every instance starts from the defaults, and callers can call this again to clear
        ' settings between runs.
        Call subPara_new()
    End Sub

    Private Sub sub条件定義_追加(ByVal intNo As Integer, ByVal strCol As String, ByVal intSrc As Integer)
        Dim udt条件 As udt条件定義
        udt条件.intNo = intNo
        udt条件.strCol = strCol
        udt条件.intSrc = intSrc
        mudt条件定義.Add(udt条件)
    End Sub

    Private Sub sub取得定義_追加(ByVal intNo As Integer, ByVal strK As String, ByVal strKOSU As String, _
                               ByVal strDKEI As String, ByVal strUKEI As String, ByVal strCol As String, _
                               Optional ByVal blnTana As Boolean = False)
        Dim udt取得 As udt取得定義
        udt取得.intNo = intNo
        udt取得.strK = strK
        udt取得.strKOSU = strKOSU
        udt取得.strDKEI = strDKEI
        udt取得.strUKEI = strUKEI
        udt取得.strCol = strCol
        udt取得.blnTana = blnTana
        mudt取得定義.Add(udt取得)
    End Sub

    '=========================================================================
    ' 処 理 名 : パラメータ初期化
    ' 関 数 名 : subPara_new
    ' 処理説明 : 条件・取得項目・ヒント・自由選択リストをすべて既定値に戻す
    '=========================================================================
    Public Sub subPara_new()
        Dim intI As Integer

        gintTanaDate = 0
        For intI = 0 To gParaヒント.GetUpperBound(0)
            gParaヒント(intI).strHinto = ""
        Next
        For intI = 0 To gPara基本.GetUpperBound(0)
            With gPara基本(intI)
                .blnWhereFlag = False
                .lngFrom = 0
                .lngTo = 0
                ' -1 marks a condition as not grouped; fnc集計SQL作成 only groups entries with
                ' intGroup ≥ 0.
                .intGroup = -1
            End With
        Next
        For intI = 0 To gPara取得.GetUpperBound(0)
            With gPara取得(intI)
                .blnGetFlag = False
                .intTotal41 = 0
            End With
        Next
        For intI = 0 To gPara明細.GetUpperBound(0)
            gPara明細(intI).blnGetFlag = False
        Next
        gstrHINBANFrom = ""
        gstrHINBANTo = ""

        ' ReDim to -1 gives empty Long arrays rather than Nothing.
        ReDim mudtTENPO_SET(-1)
        mintTENPO_Free_MAX = 0
        mblnTenpoFree = False
        ReDim mudtBUMON_SET(-1)
        mintBUMON_Free_MAX = 0
        mblnBumonFree = False
        ReDim mudtSIIRE_SET(-1)
        mintSIIRE_Free_MAX = 0
        mblnSiireFree = False
        ReDim mudtMAKER_SET(-1)
        mintMAKER_Free_MAX = 0
        mblnMakerFree = False
        ReDim mudtKISETU_SET(-1)
        mintKISETU_Free_MAX = 0
        mblnKisetuFree = False
    End Sub

    '=========================================================================
    ' 処 理 名 : 表示時　集計実行
    ' 関 数 名 : Frm集計明細_VisibleChanged / sub集計実行
    ' 処理説明 : 表示されるたびに（ShowDialog ごとに）集計を一度だけ予約する。Shown は
    '            最初の表示にしか上がらないことがあるので、表示の変化で起動する。
    '            集計して gudtOutTable_1 に入れ、画面を閉じる
    '=========================================================================
    Private Sub Frm集計明細_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' The run is posted with BeginInvoke so the dialog can finish showing and paint its label
        ' before the blocking query starts.
        If Me.Visible And Not mbln集計予約 Then
            mbln集計予約 = True
            Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf sub集計実行))
        End If
    End Sub

    Private Sub sub集計実行()
        Dim dtbOut As DataTable

        ' Cleared first so the next ShowDialog on this instance can schedule a run again.
        mbln集計予約 = False
        ' Preset to failure and an empty table, so any exception below leaves the caller with
        ' gblnCancel = True and no rows from an earlier run.
        gblnCancel = True
        gudtOutTable_1 = New DataTable
        ' Paints the 集計中 label now, since the UI thread stays blocked until the fill ends.
        Me.Refresh()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            dtbOut = New DataTable
            Using cmdSQL As New Npgsql.NpgsqlCommand()
                cmdSQL.Connection = gcnnMate
                ' A timeout of 0 lets the query run without a time limit.
                cmdSQL.CommandTimeout = 0
                ' Building the SQL also adds its parameters to cmdSQL, so it must run on this same
                ' command before the fill.
                cmdSQL.CommandText = fnc集計SQL作成(cmdSQL)
                Using adpSQL As New Npgsql.NpgsqlDataAdapter(cmdSQL)
                    adpSQL.Fill(dtbOut)
                End Using
            End Using
            gudtOutTable_1 = dtbOut
            gblnCancel = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
        ' Closing ends ShowDialog whether or not the run succeeded; the caller then reads
        ' gblnCancel and gudtOutTable_1.
        Me.Close()
    End Sub

    '=========================================================================
    ' 処 理 名 : 集計ＳＱＬ作成
    ' 関 数 名 : fnc集計SQL作成
    ' 処理説明 : パラメータを cmdSQL に加え、集計の SELECT 文を返す
    '            d : 店舗ごとの P（E より前の最終棚卸日）と T（E 以前の最終棚卸日）
    '            m : 明細行（棚卸・仕入・移動・売上）を区分 k 付きで縦に並べたもの
    '            q : 商品マスターと結合し、条件・グループ化して区分ごとに合計したもの
    '=========================================================================
    Private Function fnc集計SQL作成(ByVal cmdSQL As Npgsql.NpgsqlCommand) As String
        Dim strW As String              '期間 W
        Dim strT As String              '棚卸 T より後、E まで
        Dim strTD As String             '棚卸日付（gintTanaDate、0 は T）
        Dim blnTD As Boolean            '棚卸日付の棚卸を読むか
        Dim str明細条件 As String = ""  '全明細の条件（z.）
        Dim str売上条件 As String = ""  '売上明細のみの条件（z.）
        Dim str商品条件 As String = ""  '商品マスターの条件（s.）
        Dim str売上列 As String = ""    '売上明細の列（z.tanto …）
        Dim str売上列0 As String = ""   '他の明細では 0
        Dim strGroup As String = ""     'グループ列
        Dim strGroupBy As String = ""
        Dim strOrderBy As String = ""
        Dim strSelect As String         '取得項目の列と TOT1
        Dim strNames As String = ""     '名称列
        Dim strJoin As String = ""      '名称の結合
        Dim strTana As String

        With cmdSQL.Parameters
            .AddWithValue("kaisya", gintIni会社)
            ' CInt throws OverflowException for a value outside Integer range; sub集計実行 catches it
            ' and shows it in a message box.
            .AddWithValue("e", CInt(gPara基本(1).lngTo))
            If gPara基本(1).blnWhereFlag Then
                .AddWithValue("wfrom", CInt(gPara基本(1).lngFrom))
                ' With a period set, W runs from wfrom to E. Otherwise W starts after each store's
                ' P, so the figures cover the span after the last tana before E.
                strW = "z.hiduke BETWEEN @wfrom AND @e"
            Else
                strW = "(d.p IS NULL OR z.hiduke > d.p) AND z.hiduke <= @e"
            End If
            ' T-based rows roll the closing stock forward. For a store with tana on days 100 and
            ' 200, E = 150 gives P = T = 100, so rows on days 101 to 150 add to k = 2. A store
            ' with no tana has null P and T, so every row up to E counts.
            strT = "(d.t IS NULL OR z.hiduke > d.t) AND z.hiduke <= @e"
            ' A nonzero gintTanaDate uses one fixed tana date for all stores; 0 uses each store's
            ' T.
            If gintTanaDate <> 0 Then
                .AddWithValue("td", gintTanaDate)
                strTD = "@td"
            Else
                strTD = "d.t"
            End If
        End With

        '----- 条件とグループ列（グループは intGroup の順）
        For Each udt条件 As udt条件定義 In mudt条件定義
            ' Both strings grow in the same order, so the urtzm branch's z.tanto… columns line up
            ' with the 0 AS tanto… columns of the other branches in the UNION ALL.
            If udt条件.intSrc = mintSrc売上 Then
                str売上列 = str売上列 & ", z." & udt条件.strCol
                str売上列0 = str売上列0 & ", 0 AS " & udt条件.strCol
            End If
            ' A condition is applied only when its blnWhereFlag is set; otherwise a free list for
            ' the same number is not read. Sales-only conditions filter the urtzm branch alone, so
            ' stock, purchase and move rows stay in.
            If gPara基本(udt条件.intNo).blnWhereFlag Then
                Select Case udt条件.intSrc
                    Case mintSrc明細 : str明細条件 = str明細条件 & fnc条件作成(cmdSQL, udt条件)
                    Case mintSrc売上 : str売上条件 = str売上条件 & fnc条件作成(cmdSQL, udt条件)
                    Case Else : str商品条件 = str商品条件 & fnc条件作成(cmdSQL, udt条件)
                End Select
            End If
        Next
        ' Entries with equal intGroup keep their definition order, because OrderBy is stable. For
        ' example, tenpo with intGroup 0 and bumon with 1 give "GTENPO" then "GBUMON", GROUP BY
        ' m.tenpo, COALESCE(s.bumon, 0), and ORDER BY in the same order.
        For Each udt条件 As udt条件定義 In mudt条件定義.Where(Function(x) gPara基本(x.intNo).intGroup >= 0) _
                                                     .OrderBy(Function(x) gPara基本(x.intNo).intGroup)
            strGroup = strGroup & fnc列式(udt条件, "m.") & " AS ""G" & udt条件.strCol.ToUpper & """, "
            strGroupBy = strGroupBy & IIf(strGroupBy = "", " GROUP BY ", ", ") & fnc列式(udt条件, "m.")
            strOrderBy = strOrderBy & IIf(strOrderBy = "", " ORDER BY ", ", ") & "q.""G" & udt条件.strCol.ToUpper & """"
        Next

        '----- 取得項目の列と TOT1
        strSelect = fnc取得列作成(cmdSQL, blnTD)

        '----- 名称（店舗名・部門名・部門グループ・メーカー名）
        strNames = strNames & fnc名称列(1, "GTENPO", "nt", "name", "TENPO_NM", "tenpo", strJoin)
        strNames = strNames & fnc名称列(2, "GBUMON", "nb", "name", "BUMON_NM", "bumon", strJoin)
        strNames = strNames & fnc名称列(3, "GBUMON", "nb", "grup", "GRUP", "bumon", strJoin)
        strNames = strNames & fnc名称列(11, "GMAKER", "nm", "name", "MAKER_NM", "maker", strJoin)

        '----- 棚卸の行：P・T、必要なら棚卸日付の数量・金額と税額・値引額
        strTana = "(1, z.kosu, z.dkei, z.ukei, 0, z.hiduke = d.p), (2, z.kosu, z.dkei, z.ukei, 0, z.hiduke = d.t)"
        If blnTD Then
            ' 400 + z.type splits the tana-date stock by type, and 500 to 505 carry its tax and
            ' discount amounts in the cost or retail slot.
            strTana = strTana & String.Format( _
                ", (400 + z.type, z.kosu, z.dkei, z.ukei, 0, {0}), (500, 0, 0, z.utax, 0, {0}), (501, 0, 0, z.stax, 0, {0})" & _
                ", (502, 0, z.dutax, 0, 0, {0}), (503, 0, z.dstax, 0, 0, {0}), (504, 0, 0, z.unebik, 0, {0}), (505, 0, 0, z.snebik, 0, {0})", _
                "z.hiduke = " & strTD)
        End If

        ' FILTER makes p the latest tana strictly before E, while t is the latest on or before E.
        ' A store with a tana on E gets T = E and P the one before it; otherwise P = T. Only tana
        ' rows on P, T or the tana date are read into m.
        Return "WITH d AS (SELECT tenpo, MAX(hiduke) FILTER (WHERE hiduke < @e) AS p, MAX(hiduke) AS t" & _
               " FROM tana WHERE kaisya = @kaisya AND hiduke <= @e GROUP BY tenpo)," & _
               " m AS (" & _
               fncSQL_明細("", "tana", str売上列0, strTana, _
                          " AND z.hiduke IN (d.p, d.t" & IIf(blnTD, ", " & strTD, "") & ")" & str明細条件) & _
               " UNION ALL " & _
               fncSQL_明細(gParaヒント(6).strHinto, "sitzm", str売上列0, _
                          "(100 + z.kubun, z.kosu, z.dkei, z.ukei, 0, " & strW & "), (2, z.kosu, z.dkei, z.ukei, 0, " & strT & ")", _
                          " AND z.hiduke <= @e" & str明細条件) & _
               " UNION ALL " & _
               fncSQL_明細(gParaヒント(8).strHinto, "idotz", str売上列0, _
                          "(200 + z.kubun, z.kosu, 0, z.ukei, 0, " & strW & "), (2, z.kosu, 0, z.ukei, 0, " & strT & ")", _
                          " AND z.hiduke <= @e" & str明細条件) & _
               " UNION ALL " & _
               fncSQL_明細(gParaヒント(4).strHinto, "urtzm", str売上列, _
                          "(300 + z.kubun, z.kosu, 0, z.ukei, z.kyaku, " & strW & "), (2, -z.kosu, 0, -z.ukei, 0, " & strT & ")", _
                          " AND z.hiduke <= @e" & str明細条件 & str売上条件) & _
               ")" & _
               " SELECT q.*" & strNames & " FROM (" & _
               "SELECT " & strGroup & strSelect & _
               " FROM m LEFT JOIN syohn s ON s.kaisya = @kaisya AND s.cd = m.syohn" & _
               " WHERE TRUE" & str商品条件 & strGroupBy & " HAVING COUNT(*) > 0" & _
               ") q" & strJoin & strOrderBy
    End Function

    '=========================================================================
    ' 一つの条件（範囲、自由選択はリスト、品番は文字の範囲）
    '=========================================================================
    Private Function fnc条件作成(ByVal cmdSQL As Npgsql.NpgsqlCommand, ByVal udt条件 As udt条件定義) As String
        ' For syohn attributes the prefix is ignored and the s. expression is used. This works
        ' because 商品 conditions go into the outer query, where s is joined.
        Dim strExpr As String = fnc列式(udt条件, "z.")
        ' Parameter names follow the entry number (f6, f6a, f6b), so each condition's parameters
        ' are distinct.
        Dim strP As String = "f" & udt条件.intNo
        Dim lngList() As Long = Nothing

        With cmdSQL.Parameters
            ' A free list replaces the range. An empty list gives = ANY of an empty array, which
            ' matches no row.
            If fncFree_Get(udt条件.intNo, lngList) Then
                .AddWithValue(strP, lngList)
                Return " AND " & strExpr & " = ANY(@" & strP & ")"
            End If
            ' Item 26 (hinban) compares text, so its bounds are strings; & "" turns Nothing into
            ' an empty string.
            If udt条件.intNo = 26 Then
                .AddWithValue(strP & "a", gstrHINBANFrom & "")
                .AddWithValue(strP & "b", gstrHINBANTo & "")
            Else
                .AddWithValue(strP & "a", gPara基本(udt条件.intNo).lngFrom)
                .AddWithValue(strP & "b", gPara基本(udt条件.intNo).lngTo)
            End If
            Return " AND " & strExpr & " BETWEEN @" & strP & "a AND @" & strP & "b"
        End With
    End Function

    '=========================================================================
    ' 列の式（明細の列は strPrefix 付き、商品マスターの属性はマスターなしを 0・""）
    '=========================================================================
    Private Function fnc列式(ByVal udt条件 As udt条件定義, ByVal strPrefix As String) As String
        ' Detail and sales columns come straight from the row. syohn attributes go through
        ' COALESCE, so a product missing from syohn counts as 0 or an empty hinban in ranges and
        ' groups.
        If udt条件.intSrc <> mintSrc商品 Then Return strPrefix & udt条件.strCol
        If udt条件.intNo = 26 Then Return "COALESCE(s.hinban, '')"
        Return "COALESCE(s." & udt条件.strCol & ", 0)"
    End Function

    '=========================================================================
    ' 取得項目の出力列と TOT1_KOSU/DKEI/UKEI（合計区分 × 項目の合計）
    ' blnTD : 棚卸日付の棚卸を読む項目が TOT1 に入るとき True
    '=========================================================================
    Private Function fnc取得列作成(ByVal cmdSQL As Npgsql.NpgsqlCommand, ByRef blnTD As Boolean) As String
        Dim strSelect As String = ""
        Dim strTOT(2) As String
        Dim strParts() As String
        Dim intCnt As Integer
        Dim intP As Integer

        ' Reset first because it is ByRef and is only ever set to True below.
        blnTD = False
        For Each udt取得 As udt取得定義 In mudt取得定義
            strParts = New String() {udt取得.strKOSU, udt取得.strDKEI, udt取得.strUKEI}
            ' intCnt decides the suffix: one value column gives the bare name, while two or three
            ' add _KOSU, _DKEI or _UKEI by slot.
            intCnt = strParts.Count(Function(x) x <> "")
            With gPara取得(udt取得.intNo)
                For intP = 0 To 2
                    If strParts(intP) = "" Then Continue For
                    ' The output column is emitted whatever blnGetFlag says; the flag and
                    ' multiplier only govern TOT1.
                    If udt取得.strCol <> "" Then
                        strSelect = strSelect & fncSUM(strParts(intP), udt取得.strK) & " AS """ & _
                                    udt取得.strCol & IIf(intCnt = 1, "", "_" & fncPart名(intP)) & """, "
                    End If
                    If .blnGetFlag And .intTotal41 <> 0 Then
                        ' Suppose item 7 has intTotal41 = 1 and item 11 has -1. Then TOT1_UKEI =
                        ' @t7 * SUM(ukei where k = 100) + @t11 * SUM(ukei where k = 300). KYAKU's
                        ' only value sits in slot 0, so it adds into TOT1_KOSU.
                        strTOT(intP) = strTOT(intP) & " + @t" & udt取得.intNo & " * " & fncSUM(strParts(intP), udt取得.strK)
                    End If
                Next
                If .blnGetFlag And .intTotal41 <> 0 Then
                    cmdSQL.Parameters.AddWithValue("t" & udt取得.intNo, .intTotal41)
                    If udt取得.blnTana Then blnTD = True
                End If
            End With
        Next
        For intP = 0 To 2
            ' Substring(3) strips the leading " + ", and an empty slot becomes " + 0" so the
            ' column reads (0).
            If strTOT(intP) = "" Then strTOT(intP) = " + 0"
            strSelect = strSelect & "(" & strTOT(intP).Substring(3) & ")::numeric AS ""TOT1_" & fncPart名(intP) & """" & _
                        IIf(intP < 2, ", ", "")
        Next
        Return strSelect
    End Function

    '=========================================================================
    ' 明細行の SELECT（行ごとに VALUES の (k, 数量, 原価, 売価, 客数, 対象) を展開）
    '=========================================================================
    Private Function fncSQL_明細(ByVal strHint As String, ByVal strTable As String, ByVal str売上列 As String, _
                                ByVal strValues As String, ByVal strWhere As String) As String
        ' The LATERAL VALUES list turns each detail row into one row per tuple whose ok flag is
        ' true. For example, a purchase of kubun 1 inside W and after T yields both k = 101 and k
        ' = 2. The LEFT JOIN keeps stores that have no tana.
        Return "SELECT" & IIf(strHint & "" = "", " ", strHint) & "z.tenpo, z.syohn" & str売上列 & _
               ", v.k, v.kosu, v.dkei, v.ukei, v.kyaku" & _
               " FROM " & strTable & " z LEFT JOIN d ON d.tenpo = z.tenpo" & _
               " CROSS JOIN LATERAL (VALUES " & strValues & ") AS v(k, kosu, dkei, ukei, kyaku, ok)" & _
               " WHERE z.kaisya = @kaisya AND v.ok" & strWhere
    End Function

    Private Function fncSUM(ByVal strVal As String, ByVal strK As String) As String
        ' COALESCE makes a sum with no matching rows 0 instead of null.
        Return "COALESCE(SUM(m." & strVal & ") FILTER (WHERE " & strK & "), 0)::numeric"
    End Function

    Private Function fncPart名(ByVal intP As Integer) As String
        ' Choose is 1-based, so slot 0 maps to KOSU.
        Return Choose(intP + 1, "KOSU", "DKEI", "UKEI")
    End Function

    '=========================================================================
    ' 名称列（gPara明細(n) が立っているとき）。グループ列がなければ空・0
    '=========================================================================
    Private Function fnc名称列(ByVal intNo As Integer, ByVal strGCol As String, ByVal strAlias As String, _
                             ByVal strMCol As String, ByVal strOut As String, ByVal strTable As String, _
                             ByRef strJoin As String) As String
        ' grup defaults to 0, and name columns default to an empty string.
        Dim strDefault As String = IIf(strMCol = "name", "''", "0")
        ' Adds nothing unless gPara明細(intNo) is set. Without the matching group column the name is
        ' a constant, since q has no code to join on.
        If Not gPara明細(intNo).blnGetFlag Then Return ""
        If Not fncGroup有(strGCol) Then
            Return ", " & strDefault & " AS """ & strOut & """"
        End If
        ' The join is added once per alias, so the department name and group share one join on
        ' GBUMON.
        If strJoin.IndexOf(" " & strAlias & " ON ") < 0 Then
            strJoin = strJoin & " LEFT JOIN " & strTable & " " & strAlias & " ON " & strAlias & ".kaisya = @kaisya AND " & _
                      strAlias & ".cd = q.""" & strGCol & """"
        End If
        Return ", COALESCE(" & strAlias & "." & strMCol & ", " & strDefault & ") AS """ & strOut & """"
    End Function

    Private Function fncGroup有(ByVal strGCol As String) As Boolean
        For Each udt条件 As udt条件定義 In mudt条件定義
            ' Matches the output name ("G" plus the upper-case column) against the entries grouped
            ' in this run.
            If "G" & udt条件.strCol.ToUpper = strGCol And gPara基本(udt条件.intNo).intGroup >= 0 Then Return True
        Next
        Return False
    End Function

    '=========================================================================
    ' 自由選択リスト（店舗・部門・仕入先・メーカー・季節）。選択中なら True
    '=========================================================================
    Private Function fncFree_Get(ByVal intNo As Integer, ByRef lngList() As Long) As Boolean
        Dim lngSET() As Long
        Dim intMax As Integer
        Dim intI As Integer

        ' Only tenpo, bumon, siire, maker and kisetu (3, 6, 7, 8, 29) have free lists; any other
        ' number keeps its range.
        Select Case intNo
            Case 3
                If Not mblnTenpoFree Then Return False
                lngSET = mudtTENPO_SET : intMax = mintTENPO_Free_MAX
            Case 6
                If Not mblnBumonFree Then Return False
                lngSET = mudtBUMON_SET : intMax = mintBUMON_Free_MAX
            Case 7
                If Not mblnSiireFree Then Return False
                lngSET = mudtSIIRE_SET : intMax = mintSIIRE_Free_MAX
            Case 8
                If Not mblnMakerFree Then Return False
                lngSET = mudtMAKER_SET : intMax = mintMAKER_Free_MAX
            Case 29
                If Not mblnKisetuFree Then Return False
                lngSET = mudtKISETU_SET : intMax = mintKISETU_Free_MAX
            Case Else
                Return False
        End Select

        ' The count is clamped to the range 0 to the array length, so a larger count or a Nothing
        ' array never reads past the end. ReDim to intMax - 1 gives an empty list for 0.
        If lngSET Is Nothing Then intMax = 0 Else intMax = Math.Max(0, Math.Min(intMax, lngSET.Length))
        ReDim lngList(intMax - 1)
        For intI = 0 To intMax - 1
            lngList(intI) = lngSET(intI)
        Next
        Return True
    End Function
End Class
