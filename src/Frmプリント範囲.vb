Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

'***********************************************************************************
'*　@機能      : Frmプリント範囲（プリント範囲入力画面）
'*　@機能説明  : 画面定義（gudt項目Data 1～23・チェック 1～2・ラジオ 1～3）から入力項目を並べ、
'*　             入力のチェックと F キーを受け持つ。処理そのものはイベントで呼出し元に渡す。
'*　             F1～F12 = 1～12、Shift+F1～F12 = 13～24。押せるキーはすべて Frmプリント範囲_Out(n)。
'*　             F3 中止（入力を初期値に戻す）と Shift+F1 担当者はこの画面でも処理する。
'***********************************************************************************
Partial Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

    '==================================================================
    ' イベント
    '==================================================================
    Public Event Frmプリント範囲_ShownGo()
    ''' <summary>
    ''' Raised only at the end of sub中止処理, after every From/To box holds its initial value again and
    ''' the message is cleared.
    ''' </summary>
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' e is the key number 1–24 passed on from CntFP. It is raised before this form's own F3 and
    ''' Shift+F1 handling, so a handler for 3 still sees the typed values.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' e is the item number (the box Tag, 1–23). TxtIn and then Got are raised together on entry,
    ''' except while focus is returning to a box with an error.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    ''' <summary>
    ''' Raised after the leave check, even when the check failed, so a handler can read mblnERR_On
    ''' as it now stands.
    ''' </summary>
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    ''' <summary>
    ''' e is the choice number 1–6, raised only for the radio button that became checked, not for
    ''' the one that was cleared.
    ''' </summary>
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    ''' <summary>
    ''' Raised for both checking and unchecking.
    ''' </summary>
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    '==================================================================
    ' 呼出し元が使う項目
    '==================================================================
    Public Fkey(24) As Boolean                                  'キーの使用可否（subFkey_Function で CntFP へ）
    ''' <summary>
    ''' F3 sets this. Typing in the focused box clears it again, so restored values pass without
    ''' checks until the user edits one. While it is True, leaving a box, the Enter key and F4–F12
    ''' all skip fncBox_Check.
    ''' </summary>
    Public mblnChk_Cancel As Boolean                            'True の間は項目を離れてもチェックしない
    ''' <summary>
    ''' Set and cleared by fncBox_Check and cleared by F3, so it shows the result of the most recent
    ''' check.
    ''' </summary>
    Public mblnERR_On As Boolean                                '入力エラー中
    ''' <summary>
    ''' Reloaded from the module in Load and replaced by Shift+F1 input, so callers read the current
    ''' operator number here.
    ''' </summary>
    Public glngIni担当者 As Long = modBK0713F.glngIni担当者     '担当者（Load で初期設定の値から始める）
    ''' <summary>
    ''' Indexed by item number 1–23, with index 0 unused. It must be filled before Load, because the
    ''' layout reads it there. Missing indices read as empty definitions, which leaves those items
    ''' hidden.
    ''' </summary>
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Groups 1–2 are read from this array and radio groups 1–3 from the next one, with the same
    ''' before-Load rule and the same empty fallback.
    ''' </summary>
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudtCommandData() As udtCommandData
    Public mstr画面定義_File As String = ""
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public gobjCommDB As cls共通処理

    ''' <summary>
    ''' Created together with this form and reused for each click of a selection button; fncSel_Form
    ''' maps item numbers to them.
    ''' </summary>
    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrm季節選択 As New Frm季節選択

    '==================================================================
    ' 内部項目
    '==================================================================
    Private Const mintItemMax As Integer = 23                   '入力項目 1～23
    ''' <summary>
    ''' Row height shared by boxes, headings and the "～" label, and used when computing mintBottom.
    ''' </summary>
    Private Const mintBoxHeight As Integer = 22
    ''' <summary>
    ''' Any other gintIni処理店舗 fixes item 1 to that store and disables its boxes.
    ''' </summary>
    Private Const mint処理店舗_全店 As Integer = 99999
    ''' <summary>
    ''' Minimum client width and height. The width also caps the width of the group boxes.
    ''' </summary>
    Private Const mintFormWidth As Integer = 800
    Private Const mintFormHeight As Integer = 580

    ''' <summary>
    ''' Sized 0..23 so that the item number can be used directly as the index; index 0 stays
    ''' Nothing.
    ''' </summary>
    Private mtxtFrom(mintItemMax) As NnsTextBox.NnsTextBox      '項目番号 → From
    Private mtxtTo(mintItemMax) As NnsTextBox.NnsTextBox        '項目番号 → To
    Private mlblItem(mintItemMax) As Label                      '見出し
    Private mlblKara(mintItemMax) As Label                      '「～」
    Private mbtnSel(mintItemMax) As Button                      '選択ボタン（Flag 10/11）
    ''' <summary>
    ''' Kept so that F3 can write back exactly what Load put in.
    ''' </summary>
    Private mstrInitFrom(mintItemMax) As String                 'From の初期値
    Private mstrInitTo(mintItemMax) As String                   'To の初期値

    ''' <summary>
    ''' Declared bounds run from 0, so index 0 in both dimensions is unused.
    ''' </summary>
    Private mchkBox(2, 6) As CheckBox                           'チェック グループ 1～2 × 選択肢 1～6
    Private mrbnBox(3, 6) As RadioButton                        'ラジオ グループ 1～3 × 選択肢 1～6

    ''' <summary>
    ''' True while F3 writes initial values, so TextChanged does not treat those writes as user
    ''' input.
    ''' </summary>
    Private mblnReset As Boolean                                '初期値に戻し中
    Private mblnClosing As Boolean                              '閉じるところ（チェックしない）
    ''' <summary>
    ''' While set, Enter and Leave on any other box are ignored. Focus passing through boxes on its
    ''' way back to this one therefore raises no events and runs no checks.
    ''' </summary>
    Private mtxtErr As NnsTextBox.NnsTextBox                    'エラーでフォーカスを戻す先
    ''' <summary>
    ''' Largest pixel bottom of shown rows and groups; subForm_Size sizes the form from it.
    ''' </summary>
    Private mintBottom As Integer                               '表示する項目の一番下

    '***********************************************************************************
    '*　@機能      : New
    '***********************************************************************************
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Set after InitializeComponent so the designer's font settings do not override it.
        Me.Font = fncFont(10.5!, FontStyle.Regular)
        Me.lbl処理区分.Font = fncFont(11.25!, FontStyle.Bold)
        ' Must follow InitializeComponent, because the table stores the designer-created boxes.
        subItem_Table()
    End Sub

    '***********************************************************************************
    '*　@機能      : subFkey_Function
    '*　@機能説明  : Fkey(1..24) を CntFP のキーの使用可否に写し、キーを描き直す
    '***********************************************************************************
    Public Sub subFkey_Function()
        Dim intI As Integer
        For intI = 1 To 24
            ' Fkey index 0 is not copied; only keys 1–24 reach CntFP.
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        ' Redraws the key bar. Changes to Fkey take effect only when this method is called again.
        CntFP.cntsubFP_Disp(1)
    End Sub

#Region "表示・配置"
    '***********************************************************************************
    '*　@機能      : Form_Load
    '*　@機能説明  : 画面定義から入力項目・チェック・ラジオを配置する
    '***********************************************************************************
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Read again here so that a value set in the module after construction is used.
        glngIni担当者 = modBK0713F.glngIni担当者
        lbl会社名称.Text = gstrIni名称
        lbl会社名称.Visible = True

        ' The order matters. Item layout creates the boxes and raises mintBottom, box layout adds
        ' the groups, tab order needs every control in place, and sizing comes last because it
        ' uses mintBottom.
        Me.SuspendLayout()
        subItem_Layout()
        subBox_Layout()
        subTab_Order()
        subForm_Size()
        Me.ResumeLayout(False)
    End Sub

    '***********************************************************************************
    '*　@機能      : Form_Shown
    '***********************************************************************************
    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Handlers run before the next line. If none of them moved focus into an item box, for
        ' example because the store boxes are disabled, focus goes to the first tab stop.
        RaiseEvent Frmプリント範囲_ShownGo()
        ' 呼出し元が入れなかった（店舗が入力不可など）ときは最初の項目へ
        If fncItem_No(Me.ActiveControl) = 0 Then subFirst_Focus()
    End Sub

    '***********************************************************************************
    '*　@機能      : Form_EnabledChanged
    '*　@機能説明  : Mono はモーダル画面（メッセージ等）の間この画面を使用不可にし、閉じた後キー入力が
    '*　             どこにも行かなくなることがある。使用可に戻ったら入力中の項目にフォーカスを戻す
    '***********************************************************************************
    Private Sub Frmプリント範囲_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.EnabledChanged
        ' BeginInvoke needs a window handle, and posting defers the refocus until the modal window
        ' has finished closing.
        If Me.Enabled AndAlso Me.Visible AndAlso Not mblnClosing AndAlso Me.IsHandleCreated Then
            Me.BeginInvoke(New MethodInvoker(AddressOf subActivate_Again))
        End If
    End Sub

    Private Sub subActivate_Again()
        Dim frm As Form
        ' The state is checked again because the form may have closed or been disabled between
        ' posting and running.
        If Me.IsDisposed OrElse Not Me.Visible OrElse Not Me.Enabled OrElse mblnClosing Then Exit Sub
        ' 他の画面（設定・パスワード・メッセージ等）がまだ開いているときは何もしない
        For Each frm In Application.OpenForms
            ' Any other visible modal form still owns input, so refocusing now would take focus
            ' away from it.
            If frm IsNot Me AndAlso frm.Visible AndAlso frm.Modal Then Exit Sub
        Next
        ' Returns to the control that was active before the interruption, or to the first tab stop
        ' if it can no longer take focus.
        If Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.CanFocus Then
            Me.ActiveControl.Focus()
        Else
            subFirst_Focus()
        End If
    End Sub

    Private Sub Frmプリント範囲_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' From here on, Leave checks and a pending error refocus do nothing, so closing is not
        ' blocked by an invalid entry.
        mblnClosing = True
        mtxtErr = Nothing
    End Sub

    '***********************************************************************************
    '*　@機能      : subItem_Table
    '*　@機能説明  : 項目番号（gudt項目Data の添字）と From / To の対応表
    '***********************************************************************************
    Private Sub subItem_Table()
        ' Row 0 is padding so that the row index equals the item number. The row order must match
        ' the gudt項目Data indices.
        Dim txtTable As NnsTextBox.NnsTextBox(,) = {
            {Nothing, Nothing},
            {txt店舗From, txt店舗To},               ' 1 店舗
            {txt年月From, txt年月To},               ' 2 年月
            {txt日付From, txt日付To},               ' 3 日付
            {txt大分類From, txt大分類To},           ' 4 大分類
            {txt分類From, txt分類To},               ' 5 分類
            {txt部門From, txt部門To},               ' 6 部門
            {txt仕入先From, txt仕入先To},           ' 7 仕入先
            {txtメーカーFrom, txtメーカーTo},       ' 8 メーカー
            {txt商品From, txt商品To},               ' 9 商品
            {txt得意先From, txt得意先To},           '10 得意先
            {txt担当者From, txt担当者To},           '11 担当者
            {txtクラスFrom, txtクラスTo},           '12 クラス
            {txt委託From, txt委託To},               '13 委託
            {txtレポートFrom, txtレポートTo},       '14 レポート
            {txtレジFrom, txtレジTo},               '15 レジ
            {txt品番From, txt品番to},               '16 品番（文字）
            {txtカラーFrom, txtカラーTo},           '17 カラー
            {txtサイズFrom, txtサイズTo},           '18 サイズ
            {txt季節From, txt季節To},               '19 季節
            {txt年月日From, txt年月日To},           '20 年月日
            {txt年月日２From, txt年月日２To},       '21 年月日２
            {txt年月日３From, txt年月日３To},       '22 年月日３
            {txt年月日４From, txt年月日４To}}       '23 年月日４
        Dim intI As Integer
        For intI = 1 To mintItemMax
            mtxtFrom(intI) = txtTable(intI, 0)
            mtxtTo(intI) = txtTable(intI, 1)
        Next
    End Sub

    '***********************************************************************************
    '*　@機能      : subItem_Layout
    '*　@機能説明  : 項目 1～23 を画面定義どおりに配置し、初期値を入れる
    '*　             Flag 1 … 見出し・From（ToTxtFlag 1 なら「～」と To）を (PosX, PosY) に
    '*　             Flag 10/11 … 見出しと選択ボタン（店舗・部門・仕入先・メーカー・季節）
    '*　             それ以外 … 非表示（値は初期値のまま持つ）
    '***********************************************************************************
    Private Sub subItem_Layout()
        Dim intI As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intWidth As Integer
        Dim intFlag As Integer
        Dim blnShow As Boolean
        Dim blnTo As Boolean
        Dim blnSel As Boolean

        For intI = 1 To mintItemMax
            ' fncItem returns an empty definition for indices the array lacks, giving Flag 0, so
            ' that item is hidden.
            intFlag = fncItem(intI).mintFlag
            intX = fncItem(intI).mintPosX
            intY = fncItem(intI).mintPosY
            ' A selection button is shown only for items 1, 6, 7, 8 and 19. Flag 10/11 on any
            ' other item hides it completely.
            blnSel = (intFlag = 10 OrElse intFlag = 11) AndAlso fncSel_Form(intI) IsNot Nothing
            blnShow = (intFlag = 1)
            blnTo = blnShow AndAlso fncItem(intI).mintToTxtFlag = 1

            ' Example: PosY 100 makes mintBottom at least 124 (100 + 22 + 2).
            If blnShow OrElse blnSel Then mintBottom = Math.Max(mintBottom, intY + mintBoxHeight + 2)

            '-------- 初期値 --------
            subInit_Value(intI)

            '-------- From / To --------
            intWidth = fncBox_Width(intI)
            ' Hidden boxes are still filled, so a hidden item keeps its initial value for the
            ' caller.
            subBox_Set(intI, mtxtFrom(intI), New Point(intX, intY), intWidth, mstrInitFrom(intI), blnShow)
            ' To sits 26 px after From: a 2 px gap, the 22 px "～" label, then another 2 px. With X
            ' 200 and width 104, "～" is at 306 and To at 330.
            subBox_Set(intI, mtxtTo(intI), New Point(intX + intWidth + 26, intY), intWidth, mstrInitTo(intI), blnTo)

            ' 処理店舗が決まっているときは店舗を入力させない
            If intI = 1 AndAlso gintIni処理店舗 <> mint処理店舗_全店 Then
                ' Values come from subInit_Value (the fixed store), and disabled boxes are skipped
                ' by tab and Enter moves.
                mtxtFrom(intI).Enabled = False
                mtxtTo(intI).Enabled = False
            End If

            '-------- 見出し（項目 2 は lbl年月） --------
            If intI = 2 Then
                ' Item 2 reuses the designer label lbl年月 instead of a new one.
                mlblItem(intI) = lbl年月
            Else
                mlblItem(intI) = New Label
                Me.Controls.Add(mlblItem(intI))
            End If
            With mlblItem(intI)
                .AutoSize = False
                ' The heading ends 6 px left of the box and is at most 170 px wide. X 200 gives
                ' left 24 and width 170. X 100 gives left 0 and width 94.
                .Location = New Point(Math.Max(0, intX - 176), intY)
                .Size = New Size(Math.Min(170, Math.Max(0, intX - 6)), mintBoxHeight)
                .TextAlign = ContentAlignment.MiddleRight
                .UseMnemonic = False
                .Text = fncItem_Name(intI)
                .Visible = blnShow OrElse blnSel
            End With

            '-------- 「～」 --------
            mlblKara(intI) = New Label
            With mlblKara(intI)
                .AutoSize = False
                .Location = New Point(intX + intWidth + 2, intY)
                .Size = New Size(22, mintBoxHeight)
                .TextAlign = ContentAlignment.MiddleCenter
                .Text = "～"
                .Visible = blnTo
            End With
            Me.Controls.Add(mlblKara(intI))

            '-------- 選択ボタン --------
            If blnSel Then
                mbtnSel(intI) = New Button
                With mbtnSel(intI)
                    .Location = New Point(intX, intY - 2)
                    .Size = New Size(80, mintBoxHeight + 4)
                    .Text = "選択"
                    ' The Tag holds the item number so that subSel_Click can find the matching
                    ' selection form.
                    .Tag = intI
                End With
                AddHandler mbtnSel(intI).Click, AddressOf subSel_Click
                Me.Controls.Add(mbtnSel(intI))
            End If
        Next
    End Sub

    '***********************************************************************************
    '*　@機能      : subBox_Set
    '*　@機能説明  : 入力項目 1 個の位置・桁・初期値・イベントを設定する
    '***********************************************************************************
    Private Sub subBox_Set(ByVal intI As Integer, ByVal txtBox As NnsTextBox.NnsTextBox, ByVal pos As Point,
                           ByVal intWidth As Integer, ByVal strInit As String, ByVal blnShow As Boolean)
        With txtBox
            .Location = pos
            .Size = New Size(intWidth, mintBoxHeight)
            ' fncMax_Byte gives 10 for dates, and the definition's byte count (at least 0) for
            ' other items.
            .NnsMaxByte = fncMax_Byte(intI)
            ' 0 means no byte limit, so the TextBox default of 32767 characters is kept.
            .MaxLength = If(.NnsMaxByte > 0, .NnsMaxByte, 32767)
            .Text = strInit
            .Tag = intI
            .Visible = blnShow
            ' Item 16 is free text and keeps the default IME mode; the other items take only
            ' digits or dates.
            If intI <> 16 Then .ImeMode = ImeMode.Disable
        End With
        Me.Controls.Add(txtBox)
        ' Handlers are added here once per box; this runs only from Load.
        AddHandler txtBox.Enter, AddressOf subTxt_Enter
        AddHandler txtBox.Leave, AddressOf subTxt_Leave
        AddHandler txtBox.TextChanged, AddressOf subTxt_TextChanged
    End Sub

    '***********************************************************************************
    '*　@機能      : subInit_Value
    '*　@機能説明  : 項目の初期値（品番 = 文字の範囲、日付 = 今日、処理店舗固定 = その店舗、他 = 数値の範囲）
    '***********************************************************************************
    Private Sub subInit_Value(ByVal intI As Integer)
        Dim udtItem As udt項目Data = fncItem(intI)
        ' Checked in order: item 16 first, then date items, then the fixed store, then numeric
        ' bounds. For example, gintIni処理店舗 = 3 puts "3" in both store boxes.
        If intI = 16 Then
            mstrInitFrom(intI) = If(udtItem.mstrInitFrom, "").Trim
            mstrInitTo(intI) = If(udtItem.mstrInitTo, "").Trim
        ElseIf udtItem.mintNoteFlag = 2 Then
            mstrInitFrom(intI) = fncToday()
            mstrInitTo(intI) = fncToday()
        ElseIf intI = 1 AndAlso gintIni処理店舗 <> mint処理店舗_全店 Then
            mstrInitFrom(intI) = CStr(gintIni処理店舗)
            mstrInitTo(intI) = CStr(gintIni処理店舗)
        Else
            ' The numeric bounds double as the initial range, so the full allowed range is shown.
            mstrInitFrom(intI) = CStr(udtItem.mlngInitFrom)
            mstrInitTo(intI) = CStr(udtItem.mlngInitTo)
        End If
    End Sub

    '***********************************************************************************
    '*　@機能      : subBox_Layout
    '*　@機能説明  : チェック グループ 1～2・ラジオ グループ 1～3 を画面定義どおりに配置する
    '***********************************************************************************
    Private Sub subBox_Layout()
        Dim intG As Integer
        Dim intN As Integer
        Dim gbxGroup As GroupBox
        Dim udtBox As udtボックス項目Data
        Dim ctlChoice As ButtonBase

        ' Groups 1–2 are check groups and 3–5 are radio groups 1–3, hence the intG - 2 index
        ' below.
        For intG = 1 To 5
            ' 1～2 = チェック、3～5 = ラジオ 1～3
            If intG <= 2 Then
                udtBox = fncBox_Data(gudtチェックボックス項目Data, intG)
            Else
                udtBox = fncBox_Data(gudtラジオボックス項目Data, intG - 2)
            End If

            gbxGroup = New GroupBox
            With gbxGroup
                .Location = New Point(udtBox.mintLocationX, udtBox.mintLocationY)
                ' 画面の幅を超える分は切り詰める
                .Size = New Size(Math.Max(10, Math.Min(udtBox.mintSizeWidth, mintFormWidth - udtBox.mintLocationX - 8)), udtBox.mintSizeHeight)
                .Text = If(udtBox.mstrGbxNm, "").Trim
                .Visible = (udtBox.mintFlag = 1)
                ' Only visible groups push the form height down.
                If udtBox.mintFlag = 1 Then mintBottom = Math.Max(mintBottom, .Bottom)
            End With
            Me.Controls.Add(gbxGroup)

            For intN = 1 To 6
                If intG <= 2 Then
                    ' Group 1 choices 1 and 2 reuse the designer controls chk1_1 and chk1_2; every
                    ' other choice gets a new control.
                    mchkBox(intG, intN) = If(intG = 1 AndAlso intN = 1, chk1_1, If(intG = 1 AndAlso intN = 2, chk1_2, New CheckBox))
                    ' Only choices 1 and 2 have an initial state in the definition, so choices 3–6
                    ' start unchecked.
                    mchkBox(intG, intN).Checked = fncChoice_Chk(udtBox, intN)
                    ctlChoice = mchkBox(intG, intN)
                Else
                    mrbnBox(intG - 2, intN) = If(intG = 3 AndAlso intN = 1, rbn1_1, If(intG = 3 AndAlso intN = 2, rbn1_2, New RadioButton))
                    ctlChoice = mrbnBox(intG - 2, intN)
                End If
                With ctlChoice
                    .AutoSize = True
                    .Location = fncChoice_Pos(udtBox, intN)
                    .Text = fncChoice_Name(udtBox, intN)
                    .UseMnemonic = False
                    ' The Tag holds the choice number 1–6 that the change handlers report.
                    .Tag = intN
                    .Visible = fncChoice_Flag(udtBox, intN)
                End With
                gbxGroup.Controls.Add(ctlChoice)
            Next

            ' ラジオは並べてから状態を入れる（同じグループの他の選択肢が外れるため）
            If intG >= 3 Then
                For intN = 1 To 6
                    If fncChoice_Chk(udtBox, intN) Then mrbnBox(intG - 2, intN).Checked = True
                Next
            End If

            ' 初期状態を入れてからイベントを付ける
            For intN = 1 To 6
                If intG <= 2 Then
                    AddHandler mchkBox(intG, intN).CheckedChanged, AddressOf subChk_Changed
                Else
                    AddHandler mrbnBox(intG - 2, intN).CheckedChanged, AddressOf subRbn_Changed
                End If
            Next
        Next
    End Sub

    '***********************************************************************************
    '*　@機能      : subTab_Order
    '*　@機能説明  : 表示している入力項目・選択ボタン・グループを上から（同じ高さは左から）の順にする
    '***********************************************************************************
    Private Sub subTab_Order()
        Dim lstCtl As New List(Of Control)
        Dim ctl As Control
        Dim intI As Integer
        ' Only top-level controls are ordered. Choices inside a group box keep their own order
        ' within it, and labels and other controls drop out of tab movement.
        For Each ctl In Me.Controls
            If TypeOf ctl Is NnsTextBox.NnsTextBox OrElse TypeOf ctl Is GroupBox OrElse TypeOf ctl Is Button Then
                lstCtl.Add(ctl)
            Else
                ctl.TabStop = False
            End If
        Next
        ' Controls are ordered by Top, then Left, so From comes before To on the same row. A
        ' selection button at PosY - 2 comes before other controls placed at that PosY.
        lstCtl.Sort(Function(a, b) If(a.Top <> b.Top, a.Top.CompareTo(b.Top), a.Left.CompareTo(b.Left)))
        For intI = 0 To lstCtl.Count - 1
            lstCtl(intI).TabIndex = intI
        Next
        ' The header and key bar come after every input, so tab order reaches them last.
        CntHP.TabIndex = lstCtl.Count
        CntFP.TabIndex = lstCtl.Count + 1
    End Sub

    '***********************************************************************************
    '*　@機能      : subForm_Size
    '*　@機能説明  : 配置した項目が入る高さにして、ファンクションキーを一番下に置く
    '***********************************************************************************
    Private Sub subForm_Size()
        ' Example: mintBottom 560 and a 40 px key bar give Max(580, 610) = 610.
        Me.ClientSize = New Size(mintFormWidth, Math.Max(mintFormHeight, mintBottom + 10 + CntFP.Height))
        ' The key bar is placed flush with the bottom of the resized client area.
        CntFP.Location = New Point(2, Me.ClientSize.Height - CntFP.Height)
    End Sub
#End Region

#Region "選択画面"
    ' 項目番号 → 選択画面（ないときは Nothing）
    Private Function fncSel_Form(ByVal intI As Integer) As Form
        ' Returns Nothing for any other item, which is why subItem_Layout shows no button for it.
        Select Case intI
            Case 1 : Return gFrm店舗選択
            Case 6 : Return gFrm部門選択
            Case 7 : Return gFrm仕入選択
            Case 8 : Return gFrmメーカー選択
            Case 19 : Return gFrm季節選択
        End Select
        Return Nothing
    End Function

    Private Sub subSel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intI As Integer = CInt(CType(sender, Control).Tag)
        ' Not Nothing here, because a button is created only for items that have a selection form.
        fncSel_Form(intI).ShowDialog(Me)
        ' Focus goes back to the button that opened the selection form.
        subDialog_After(CType(sender, Control))
    End Sub
#End Region

#Region "入力項目のイベント"
    '***********************************************************************************
    '*　@機能      : subTxt_Enter
    '*　@機能説明  : 項目に入った → TxtIn(項目番号)・Got(項目番号)
    '***********************************************************************************
    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtBox As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        If mtxtErr IsNot Nothing Then
            ' エラーの項目へ戻る途中に通っただけの項目では何もしない
            If mtxtErr IsNot txtBox Then Exit Sub
            ' Arriving at the error box ends the wait, and its entry events are then raised as
            ' usual.
            mtxtErr = Nothing
        End If
        RaiseEvent Frmプリント範囲_TxtIn(CInt(txtBox.Tag))
        RaiseEvent Frmプリント範囲_Got(CInt(txtBox.Tag))
        ' マウスで入ったときも全体を選んだ状態にする
        Me.BeginInvoke(New MethodInvoker(AddressOf txtBox.SelectAll))
    End Sub

    '***********************************************************************************
    '*　@機能      : subTxt_Leave
    '*　@機能説明  : 項目を離れた → チェック（中止中を除く）し、エラーなら案内を出してその項目へ戻す。
    '*　             その後 Lost(項目番号)
    '***********************************************************************************
    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtBox As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        ' While closing, neither the check nor Lost runs.
        If mblnClosing Then Exit Sub
        ' Leaving a box that focus only passed through is ignored entirely, so it does not report
        ' Lost either.
        If mtxtErr IsNot Nothing AndAlso mtxtErr IsNot txtBox Then Exit Sub
        If mblnChk_Cancel = False Then
            If fncBox_Check(txtBox) = False Then
                ' mtxtErr is set before the refocus is posted, so the Enter and Leave events
                ' caused by the focus move are suppressed.
                mtxtErr = txtBox
                Me.BeginInvoke(New MethodInvoker(AddressOf subErr_Focus))
            End If
        End If
        RaiseEvent Frmプリント範囲_Lost(CInt(txtBox.Tag))
    End Sub

    '***********************************************************************************
    '*　@機能      : subTxt_TextChanged → Txtchg(項目番号)
    '***********************************************************************************
    Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtBox As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        ' 中止の後で打ち直した値は、離れるときにチェックする
        If Not mblnReset AndAlso txtBox.Focused Then mblnChk_Cancel = False
        RaiseEvent Frmプリント範囲_Txtchg(CInt(txtBox.Tag))
    End Sub

    '***********************************************************************************
    '*　@機能      : subErr_Focus
    '*　@機能説明  : エラーの項目へフォーカスを戻す
    '***********************************************************************************
    Private Sub subErr_Focus()
        Dim txtBox As NnsTextBox.NnsTextBox = mtxtErr
        ' The wait was already ended by F3, by closing, or by arriving at the box.
        If txtBox Is Nothing Then Exit Sub
        ' If the box can no longer take focus, the wait is dropped; otherwise every other box
        ' would stay silent.
        If mblnClosing OrElse Me.IsDisposed OrElse Not Me.Visible OrElse Not txtBox.CanFocus Then
            mtxtErr = Nothing
            Exit Sub
        End If
        If Me.ActiveControl Is txtBox Then
            mtxtErr = Nothing
        Else
            ' Focus may be refused, for example when another window holds input. Clearing mtxtErr
            ' in that case keeps the other boxes working.
            txtBox.Focus()
            ' 戻れなかったときは待ちを解く
            If Me.ActiveControl IsNot txtBox Then mtxtErr = Nothing
        End If
        ' The whole entry is selected so the user can type over the wrong value.
        txtBox.SelectAll()
    End Sub

    '***********************************************************************************
    '*　@機能      : subChk_Changed / subRbn_Changed
    '*　@機能説明  : チェック → Chk1Chg / Chk2chg(選択肢番号)、ラジオ（選ばれた方）→ Rbn1Chg～Rbn3Chg(選択肢番号)
    '***********************************************************************************
    Private Sub subChk_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim intN As Integer = CInt(CType(sender, Control).Tag)
        Dim intG As Integer
        ' Groups are searched at the same choice index. A sender that matches neither group leaves
        ' intG at 3, and no event is raised.
        For intG = 1 To 2
            If mchkBox(intG, intN) Is sender Then Exit For
        Next
        Select Case intG
            Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(intN)
            Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(intN)
        End Select
    End Sub

    Private Sub subRbn_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim rbn As RadioButton = CType(sender, RadioButton)
        Dim intN As Integer = CInt(rbn.Tag)
        Dim intG As Integer
        ' CheckedChanged also fires on the button being cleared, which is skipped so that each
        ' selection is reported once.
        If rbn.Checked = False Then Exit Sub
        For intG = 1 To 3
            If mrbnBox(intG, intN) Is sender Then Exit For
        Next
        Select Case intG
            Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
            Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
            Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
        End Select
    End Sub
#End Region

#Region "入力チェック"
    '***********************************************************************************
    '*　@機能      : fncBox_Check
    '*　@戻り値    : True = 正しい値
    '*　@機能説明  : 項目 1 個をチェックして mblnERR_On を立てる／下ろす。
    '*　             エラーなら項目の Memo1（空ならメッセージ 17）を CntFP に出す。
    '***********************************************************************************
    Private Function fncBox_Check(ByVal txtBox As NnsTextBox.NnsTextBox) As Boolean
        Dim intI As Integer = CInt(txtBox.Tag)
        ' Which side is being checked is decided by object identity, not by the Tag, which holds
        ' the same item number on both boxes.
        Dim blnTo As Boolean = (txtBox Is mtxtTo(intI))
        Dim strMsg As String

        If fncItem_Check(intI, blnTo) Then
            ' 日付は yyyy/MM/dd にそろえる
            If fncItem(intI).mintNoteFlag = 2 AndAlso intI <> 16 Then
                Dim strDate As String = fncDate_Text(txtBox.Text)
                If strDate <> txtBox.Text Then txtBox.Text = strDate
            End If
            ' The message area is cleared only if an earlier error put text there, so other
            ' messages are left alone.
            If mblnERR_On Then
                ' 前のエラーの案内を消す
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
            mblnERR_On = False
            Return True
        End If

        mblnERR_On = True
        ' The item's own message comes first. Message 17 from gobjCommDB is used only when Memo1
        ' is empty.
        strMsg = If(fncItem(intI).mstrMemo1, "").Trim
        If strMsg.Length = 0 Then
            Try
                ' If gobjCommDB is Nothing or the read fails, strMsg stays empty, the empty
                ' message is shown, and the result is still False.
                If gobjCommDB IsNot Nothing AndAlso gobjCommDB.FncGET_MSG(17, 17) Then
                    strMsg = gobjCommDB.mstrMsg_1
                End If
            Catch ex As Exception
                ' メッセージが読めなくても入力エラーとして扱う
            End Try
        End If
        CntFP.mcntFPstrMsg = strMsg
        CntFP.cntsubFP_Disp(5)
        Return False
    End Function

    '***********************************************************************************
    '*　@機能      : fncItem_Check
    '*　@戻り値    : True = 正しい値
    '*　@機能説明  : 画面定義どおりに 1 項目の From（blnTo = False）または To をチェックする。
    '*　             品番（16）… 文字。From ≦ To だけ（空白も可）
    '*　             日付（NoteFlag 2）… yyyy/MM/dd か yyyymmdd の実在する日付
    '*　             その他 … 数字だけ。InitFrom～InitTo の内
    '*　             空白はエラー（品番を除く）。ToTxtFlag 1 なら From ≦ To
    '***********************************************************************************
    Private Function fncItem_Check(ByVal intI As Integer, ByVal blnTo As Boolean) As Boolean
        Dim udtItem As udt項目Data = fncItem(intI)
        Dim blnPair As Boolean = (udtItem.mintToTxtFlag = 1)
        Dim txtBox As NnsTextBox.NnsTextBox = If(blnTo, mtxtTo(intI), mtxtFrom(intI))
        Dim txtOther As NnsTextBox.NnsTextBox = If(blnTo, mtxtFrom(intI), mtxtTo(intI))
        Dim lngValue As Long
        Dim lngOther As Long

        '-------- 品番（文字） --------
        If intI = 16 Then
            ' Trimmed text is compared by ordinal (code unit) order, not culture order, so "A10"
            ' sorts before "A9". An empty From is always less than or equal to To. Both boxes are
            ' compared whichever one is being left.
            If blnPair AndAlso String.CompareOrdinal(mtxtFrom(intI).Text.Trim, mtxtTo(intI).Text.Trim) > 0 Then
                Return False
            End If
            Return True
        End If

        '-------- 値 --------
        If fncItem_Value(intI, txtBox.Text, lngValue) = False Then Return False

        '-------- 範囲 --------
        ' 日付の上下限は 8 桁の日付として書かれているときだけ使う（年月の 999999 などは使わない）
        If udtItem.mintNoteFlag <> 2 OrElse udtItem.mlngInitTo >= 10000101 Then
            If lngValue < udtItem.mlngInitFrom OrElse lngValue > udtItem.mlngInitTo Then Return False
        End If

        '-------- From ≦ To（相手が正しい値のときだけ比べる） --------
        If blnPair AndAlso fncItem_Value(intI, txtOther.Text, lngOther) Then
            If blnTo AndAlso lngOther > lngValue Then Return False
            If Not blnTo AndAlso lngValue > lngOther Then Return False
        End If
        Return True
    End Function

    '***********************************************************************************
    '*　@機能      : fncItem_Value
    '*　@戻り値    : True = 数値にできた（日付は yyyymmdd の数値）
    '***********************************************************************************
    Private Function fncItem_Value(ByVal intI As Integer, ByVal strText As String, ByRef lngValue As Long) As Boolean
        Dim dteDate As Date
        strText = If(strText, "").Trim
        lngValue = 0
        ' Blank text is invalid for every item except 16, which never reaches this method from
        ' fncItem_Check.
        If strText.Length = 0 Then Return False
        If fncItem(intI).mintNoteFlag = 2 Then
            If Not fncDate_Parse(strText, dteDate) Then Return False
            ' Dates become yyyyMMdd numbers, so they compare correctly with each other and with
            ' 8-digit bounds.
            lngValue = CLng(dteDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture))
            Return True
        End If
        ' NumberStyles.None accepts digits only, so signs, separators and embedded spaces fail
        ' ("-1" and "1,000" are rejected). Values beyond the range of Long also fail.
        Return Long.TryParse(strText, NumberStyles.None, CultureInfo.InvariantCulture, lngValue)
    End Function

    Private Shared Function fncDate_Parse(ByVal strText As String, ByRef dteDate As Date) As Boolean
        ' Only two exact layouts are accepted, both with two-digit month and day. The check is
        ' independent of the machine's date settings, and impossible calendar days are rejected.
        Return Date.TryParseExact(strText.Trim, New String() {"yyyy/MM/dd", "yyyyMMdd"},
                                  CultureInfo.InvariantCulture, DateTimeStyles.None, dteDate)
    End Function

    ' 正しい日付なら yyyy/MM/dd、そうでなければそのまま
    Private Shared Function fncDate_Text(ByVal strText As String) As String
        Dim dteDate As Date
        ' Invalid text is returned unchanged, so the user still sees what they typed.
        If fncDate_Parse(If(strText, ""), dteDate) Then Return dteDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        Return strText
    End Function
#End Region

#Region "キー"
    '***********************************************************************************
    '*　@機能      : Form_KeyDown
    '*　@機能説明  : F1～F12 = 1～12、Shift+F1～F12 = 13～24 を CntFP に渡す。Enter で次の項目へ
    '***********************************************************************************
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim intKey As Integer
        ' Alt and Ctrl combinations are not consumed and pass on to normal handling.
        If e.Alt OrElse e.Control Then Exit Sub
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            ' Keys.F1–F12 are consecutive values, so F5 gives 5 and Shift+F5 gives 17.
            intKey = CInt(e.KeyCode) - CInt(Keys.F1) + 1
            If e.Shift Then intKey += 12
            ' The key is consumed so that the focused control does not also act on it.
            e.Handled = True
            e.SuppressKeyPress = True
            CntFP.cntFkey_Down_Chk(intKey)
        ElseIf e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
            ' Enter is not intercepted on buttons, so it still clicks them.
            If TypeOf Me.ActiveControl Is TextBox OrElse TypeOf Me.ActiveControl Is CheckBox _
               OrElse TypeOf Me.ActiveControl Is RadioButton Then
                e.Handled = True
                e.SuppressKeyPress = True
                subNext_Focus()
            End If
        End If
    End Sub

    '***********************************************************************************
    '*　@機能      : subNext_Focus
    '*　@機能説明  : 入力中の項目が正しければ次の項目（タブ順）へ。エラーならその場に残す
    '***********************************************************************************
    Private Sub subNext_Focus()
        Dim txtBox As NnsTextBox.NnsTextBox = TryCast(Me.ActiveControl, NnsTextBox.NnsTextBox)
        ' Only item boxes are checked. Other text boxes, and boxes in cancel mode, move on without
        ' a check.
        If txtBox IsNot Nothing AndAlso fncItem_No(txtBox) > 0 AndAlso mblnChk_Cancel = False Then
            ' On failure, focus stays where it is, so no Leave runs and no refocus is needed.
            If fncBox_Check(txtBox) = False Then
                txtBox.SelectAll()
                Exit Sub
            End If
        End If
        ' The arguments are forward, tab stops only, nested controls, and wrap, so the last stop
        ' moves on to the first one.
        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
    End Sub

    '***********************************************************************************
    '*　@機能      : CntFP_cntFkey_Down
    '*　@機能説明  : 押せるキー → Frmプリント範囲_Out(n)。F3 中止・Shift+F1 担当者はここでも処理する。
    '*　             F4～F12 の前には入力中の項目をチェックしておく（mblnERR_On を今の値にする）
    '***********************************************************************************
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim txtBox As NnsTextBox.NnsTextBox
        ' The result is discarded; the call updates mblnERR_On and the message so that Out
        ' handlers for F4–F12 see the state of the current entry.
        If e >= 4 AndAlso e <= 12 AndAlso mblnChk_Cancel = False Then
            txtBox = TryCast(Me.ActiveControl, NnsTextBox.NnsTextBox)
            If txtBox IsNot Nothing AndAlso fncItem_No(txtBox) > 0 Then fncBox_Check(txtBox)
        End If

        ' Raised for every key CntFP reports, including 3 and 13, before this form's own handling.
        RaiseEvent Frmプリント範囲_Out(e)

        Select Case e
            Case 3
                sub中止処理()
            Case 13
                sub担当者入力()
        End Select
    End Sub

    '***********************************************************************************
    '*　@機能      : sub中止処理（F3）
    '*　@機能説明  : すべての項目を初期値に戻し、エラーを解いて Disp_New_Go
    '***********************************************************************************
    Private Sub sub中止処理()
        Dim intI As Integer
        ' Restored values are not checked when left, until the user types into a box.
        mblnChk_Cancel = True
        mtxtErr = Nothing
        ' Each Text assignment raises Txtchg. Finally clears the flag even if a handler throws.
        mblnReset = True
        Try
            For intI = 1 To mintItemMax
                mtxtFrom(intI).Text = mstrInitFrom(intI)
                mtxtTo(intI).Text = mstrInitTo(intI)
            Next
        Finally
            mblnReset = False
        End Try
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        ' Selects the restored text again, because it was replaced while the box had focus.
        If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then CType(Me.ActiveControl, TextBox).SelectAll()
    End Sub

    '***********************************************************************************
    '*　@機能      : sub担当者入力（Shift+F1）
    '*　@機能説明  : 担当者番号（0～99999）を聞き、正しければ glngIni担当者 とヘッダー欄 8 に入れる
    '***********************************************************************************
    Private Sub sub担当者入力()
        Dim lngTanto As Long
        ' Captured before the dialog takes focus, so it can be returned afterwards.
        Dim ctlActive As Control = Me.ActiveControl
        Using frm As New Frm担当者入力
            ' Shows the current number padded to five digits, for example 42 as "00042".
            frm.mstr担当者 = Format(glngIni担当者, "00000")
            Dim dlgResult As DialogResult = frm.ShowDialog(Me)
            ' Runs before the result test, so focus also comes back after Cancel.
            subDialog_After(ctlActive)
            If dlgResult <> DialogResult.OK Then Exit Sub
            ' Digits only after trimming, so " 123 " becomes 123 while an empty or signed entry
            ' goes to the error message.
            If Long.TryParse(frm.mstr担当者.Trim, NumberStyles.None, CultureInfo.InvariantCulture, lngTanto) _
               AndAlso lngTanto >= 0 AndAlso lngTanto <= 99999 Then
                glngIni担当者 = lngTanto
                ' Header slot 8 shows the number padded to five digits, for example "00123".
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            Else
                CntFP.mcntFPstrMsg = "担当者番号は ０～９９９９９ で入力してください。"
                CntFP.cntsubFP_Disp(5)
            End If
        End Using
    End Sub

    '***********************************************************************************
    '*　@機能      : Frm担当者入力
    '*　@機能説明  : 担当者番号を入れる小さな画面（OK・Enter / 中止・Esc）
    '***********************************************************************************
    Private Class Frm担当者入力
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Set by the caller before ShowDialog. It is overwritten with the box text only on OK and
        ''' is unchanged after Cancel.
        ''' </summary>
        Public mstr担当者 As String = ""

        Private lbl担当者 As New Label
        ''' <summary>
        ''' The five-byte limit caps the entry at five characters, matching the 0–99999 range
        ''' checked by the caller.
        ''' </summary>
        Private txt担当者 As New NnsTextBox.NnsTextBox
        Private WithEvents btnOK As New Button
        Private WithEvents btnCancel As New Button

        Public Sub New()
            MyBase.New()
            Me.SuspendLayout()
            Me.Font = fncFont(10.5!, FontStyle.Regular)
            With lbl担当者
                .AutoSize = False
                .Location = New Point(14, 16)
                .Size = New Size(180, 22)
                .TextAlign = ContentAlignment.MiddleLeft
                .Text = "担当者番号（0～99999）"
            End With
            With txt担当者
                .Location = New Point(198, 16)
                .Size = New Size(80, 22)
                .NnsMaxByte = 5
                .MaxLength = 5
                .ImeMode = ImeMode.Disable
            End With
            With btnOK
                .Location = New Point(108, 54)
                .Size = New Size(80, 28)
                .Text = "OK"
            End With
            With btnCancel
                .Location = New Point(198, 54)
                .Size = New Size(80, 28)
                .Text = "中止"
            End With
            Me.Controls.Add(lbl担当者)
            Me.Controls.Add(txt担当者)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.ClientSize = New Size(294, 96)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            ' Centers over the owner passed to ShowDialog(Me).
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "担当者"
            Me.ResumeLayout(False)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            ' Loaded here rather than in New, so the value the caller set after construction is
            ' shown.
            txt担当者.Text = mstr担当者
            txt担当者.Focus()
            txt担当者.SelectAll()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            mstr担当者 = txt担当者.Text
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            Me.DialogResult = DialogResult.Cancel
        End Sub
    End Class
#End Region

#Region "内部関数"
    ' 項目 intI の画面定義（範囲外は空）
    Private Function fncItem(ByVal intI As Integer) As udt項目Data
        ' Indices past the array's upper bound get a new empty definition. Example: an array
        ' declared (10) leaves items 11–23 with Flag 0, hidden.
        If gudt項目Data Is Nothing OrElse intI > gudt項目Data.GetUpperBound(0) Then Return New udt項目Data
        Return gudt項目Data(intI)
    End Function

    ' 見出し（前後の空白を除く）
    Private Function fncItem_Name(ByVal intI As Integer) As String
        Return If(fncItem(intI).mstrName, "").Trim
    End Function

    ' 入力できるバイト数（日付は yyyy/MM/dd の 10）
    Private Function fncMax_Byte(ByVal intI As Integer) As Integer
        ' A date needs 10 characters for the yyyy/MM/dd form. Item 16 uses its own byte count even
        ' when flagged as a date.
        If fncItem(intI).mintNoteFlag = 2 AndAlso intI <> 16 Then Return 10
        ' Negative counts are treated as 0, which means no limit.
        Return Math.Max(0, fncItem(intI).mintNnsMaxByte)
    End Function

    ' 入力欄の幅（バイト数から）
    Private Function fncBox_Width(ByVal intI As Integer) As Integer
        Dim intByte As Integer = fncMax_Byte(intI)
        If intByte <= 0 Then intByte = 10
        ' Width is bytes × 9 + 14 with a minimum of 48: 5 bytes give 59, 10 give 104, 3 give 48,
        ' and 0 is treated as 10.
        Return Math.Max(48, intByte * 9 + 14)
    End Function

    ' 今日（データベースの日付があればそれ）を yyyy/MM/dd で
    Private Shared Function fncToday() As String
        Dim dteDate As Date
        ' gintSTART_Date is read as an 8-digit yyyyMMdd number. If it is 0 or not a valid date,
        ' the system date is used.
        If gintSTART_Date > 0 AndAlso fncDate_Parse(CStr(gintSTART_Date), dteDate) Then
            Return dteDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        End If
        Return Date.Today.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
    End Function

    ' 入力項目なら項目番号、そうでなければ 0
    Private Function fncItem_No(ByVal ctl As Control) As Integer
        Dim intI As Integer
        If ctl Is Nothing Then Return 0
        For intI = 1 To mintItemMax
            ' A control matches as either the From or the To box, so both sides map to the same
            ' item.
            If mtxtFrom(intI) Is ctl OrElse mtxtTo(intI) Is ctl Then Return intI
        Next
        Return 0
    End Function

    ' 小さな画面を閉じた後、この画面とその項目に入力を戻す（Mono では戻らないことがある）
    Private Sub subDialog_After(ByVal ctlActive As Control)
        If Me.IsDisposed OrElse Not Me.Visible OrElse Not Me.Enabled Then Exit Sub
        ' Activate first so the form takes input back before focus is set inside it.
        Me.Activate()
        If ctlActive IsNot Nothing AndAlso ctlActive.CanFocus Then
            ctlActive.Focus()
        Else
            subFirst_Focus()
        End If
    End Sub

    ' タブ順で最初に入れる項目へ
    Private Sub subFirst_Focus()
        ' Passing Nothing starts the search from the beginning of the tab order.
        Me.SelectNextControl(Nothing, True, True, True, True)
    End Sub

    ' グループ intG の定義（範囲外は空）
    Private Shared Function fncBox_Data(ByVal udtData() As udtボックス項目Data, ByVal intG As Integer) As udtボックス項目Data
        ' Same fallback as fncItem: a missing group reads as empty, with Flag 0, so it is hidden.
        If udtData Is Nothing OrElse intG > udtData.GetUpperBound(0) Then Return New udtボックス項目Data
        Return udtData(intG)
    End Function

    ' 選択肢 intN の表示フラグ・位置・名称・初期状態
    Private Shared Function fncChoice_Flag(ByVal udtBox As udtボックス項目Data, ByVal intN As Integer) As Boolean
        With udtBox
            ' A choice number outside 1–6 falls through to False, so that choice is hidden.
            Select Case intN
                Case 1 : Return .mblnchkNm1Flag
                Case 2 : Return .mblnchkNm2Flag
                Case 3 : Return .mblnchkNm3Flag
                Case 4 : Return .mblnchkNm4Flag
                Case 5 : Return .mblnchkNm5Flag
                Case 6 : Return .mblnchkNm6Flag
            End Select
        End With
        Return False
    End Function

    Private Shared Function fncChoice_Pos(ByVal udtBox As udtボックス項目Data, ByVal intN As Integer) As Point
        With udtBox
            Select Case intN
                Case 1 : Return New Point(.mintchkNm1_X, .mintchkNm1_Y)
                Case 2 : Return New Point(.mintchkNm2_X, .mintchkNm2_Y)
                Case 3 : Return New Point(.mintchkNm3_X, .mintchkNm3_Y)
                Case 4 : Return New Point(.mintchkNm4_X, .mintchkNm4_Y)
                Case 5 : Return New Point(.mintchkNm5_X, .mintchkNm5_Y)
                Case 6 : Return New Point(.mintchkNm6_X, .mintchkNm6_Y)
            End Select
        End With
        ' A number outside 1–6 places the choice at the top-left of its group.
        Return Point.Empty
    End Function

    Private Shared Function fncChoice_Name(ByVal udtBox As udtボックス項目Data, ByVal intN As Integer) As String
        Dim strName As String = Nothing
        With udtBox
            Select Case intN
                Case 1 : strName = .mstrchkNm1
                Case 2 : strName = .mstrchkNm2
                Case 3 : strName = .mstrchkNm3
                Case 4 : strName = .mstrchkNm4
                Case 5 : strName = .mstrchkNm5
                Case 6 : strName = .mstrchkNm6
            End Select
        End With
        ' A missing name gives empty text rather than Nothing.
        Return If(strName, "").Trim
    End Function

    Private Shared Function fncChoice_Chk(ByVal udtBox As udtボックス項目Data, ByVal intN As Integer) As Boolean
        With udtBox
            ' The definition holds an initial state only for choices 1 and 2, so choices 3–6
            ' return False.
            Select Case intN
                Case 1 : Return .mblnchkNm1_Chk
                Case 2 : Return .mblnchkNm2_Chk
            End Select
        End With
        Return False
    End Function

#End Region

End Class
