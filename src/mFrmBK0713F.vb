' Runs as a tiny, disabled, borderless launcher form whose only job is to prepare shared state and
' then show the print-range dialog modally. On Load it starts the common DB object, opens or
' reuses the connection, and hands that connection and the common object to the global helper
' objects. It then copies settings from the initial-settings XML and from name-table records into
' globals, reads the screen-definition XML, loads system period values and builds the data tables.
' On Shown it wires the dialog's events, fills its header and function keys, and blocks in
' ShowDialog. When the dialog returns it closes itself, and FormClosed writes settings back, ends
' the common session and releases the globals.
Option Explicit On

Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Text
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Holds designer components; Dispose releases it only when disposing is True, and the base
    ''' Dispose is called in both cases.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its UI and common dialogs.
    ''' Application.Run keeps the message loop alive until this form closes.
    ''' </summary>
    <System.STAThread()>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New mFrmBK0713F)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'mFrmBK0713F
        '
        Me.SuspendLayout()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmBK0713F"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

#End Region

    ' 処理数
    Dim mdecRec_Cnt As Decimal
    Dim mdecRec_Cnt_M As Decimal
    Dim mdecRec_Cnt_T As Decimal

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed checks it so that a connection
    ''' which was already open, and merely shared here, is not closed.
    ''' </summary>
    Dim mblnDBOpen As Boolean

    ''' <summary>
    ''' Relative path that subXml_画面定義_Read appends to the startup folder. The leading backslash is
    ''' needed because Application.StartupPath has no trailing separator.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\BK0713F_棚卸報告書Ｆ.xml"                            'XML画面定義ファイル名
    Private mstrXml画面定義_File As String                                                          'XML画面定義ファイル名（フルパス）
    '
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")           'Xmlの読込/書込時の文字コードを定義
    ''' <summary>
    ''' Stays an empty XmlData when the definition file is missing or deserializes to Nothing. Shown
    ''' reads Xmlプリンター from it.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData                                                    'Xmlデータの構造体
    ''' <summary>
    ''' Built once per form and reused by subXml_画面定義_Read.
    ''' </summary>
    Dim serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))                           'XMLデータ読込のシリアライズクラス

    Private mTxtBox As NnsTextBox.NnsTextBox
    Dim mintTag As Integer
    Dim mstrCommand As String

    '***********************************************************************************
    '*　@機能      : Form_Load
    '*　@戻り値    : 
    '*　@機能説明  : 起動時処理
    '*　@備考      : 
    '***********************************************************************************
    Private Sub mFrmBK0713F_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '***********************************************************************************
        'バージョン情報取得
        'Ver 1.00   : 2007.02.17   : Start
        'Ver 1.14  : 2007.03.27   : Start
        'Ver 1.20   : 2007.04.12   : Start
        'Ver 1.30   : 2007.07.21   : Start
        'Ver 1.40   : 2007.08.10   : Start
        'Ver 1.51   : 2007.08.16   : End
        'Ver 1.60   : 2007.08.30   : End
        'Ver 2.00   : 2007.09.10   : End
        gstrVER = "Ver " & Me.ProductVersion
        ' The startup path is stored and passed to the common object before any call is made on
        ' it.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' On failure, End terminates the process at once, so FormClosed and its cleanup never run.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If the shared connection is closed, the common object opens its own, and that connection
        ' is copied back into mcnnMate so both names refer to one connection. If it is already
        ' open, it is handed to the common object instead.
        If (mcnnMate.State = ConnectionState.Closed) Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If

            mcnnMate = gobjCommDB.mcnnMate

            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' This runs after the branch so every helper receives the same connection whichever way it
        ' was obtained. gFrm集計明細 takes it through gcnnMate rather than mcnnMate.
        With gobjTenpo
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjDbnri
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjBunri
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjBumon
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjTanto
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjSiire
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjMaker
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjSyohn
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjKmf
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjClass
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjSname
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjRegmf
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gobjSystm
            .mcnnMate = gobjCommDB.mcnnMate
        End With

        With gFrmMs_Get
            .mcnnMate = gobjCommDB.mcnnMate
        End With
        With gFrm集計明細
            .gcnnMate = gobjCommDB.mcnnMate
        End With

        With gFrmプリント範囲
            .mcnnMate = gobjCommDB.mcnnMate
        End With

        '**********************
        'CommonDB構造体にデータセット｡
        '**********************
        With gobjTenpo
            ' Second pass gives the helpers the common object itself. gFrmMs_Get and gFrm集計明細 are
            ' not included in this pass.
            .mobjcommDB = gobjCommDB
        End With
        With gobjDbnri
            .mobjcommDB = gobjCommDB
        End With
        With gobjBunri
            .mobjcommDB = gobjCommDB
        End With
        With gobjBumon
            .mobjcommDB = gobjCommDB
        End With
        With gobjTanto
            .mobjcommDB = gobjCommDB
        End With
        With gobjSiire
            .mobjcommDB = gobjCommDB
        End With
        With gobjMaker
            .mobjcommDB = gobjCommDB
        End With
        With gobjRegmf
            .mobjcommDB = gobjCommDB
        End With
        With gobjSystm
            .mobjcommDB = gobjCommDB
        End With
        With gobjSyohn
            .mobjcommDB = gobjCommDB
        End With
        With gobjKmf
            .mobjcommDB = gobjCommDB
        End With
        With gobjClass
            .mobjcommDB = gobjCommDB
        End With
        With gobjSname
            .mobjcommDB = gobjCommDB
        End With
        With gFrmプリント範囲
            .gobjCommDB = gobjCommDB
        End With
        '
        gobjCommDB.pfcGetSysdate()
        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are recorded once as this
        ' run's start date and time.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定ファイルデータを取得｡
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Settings are copied from the common object's Xml初期設定 into globals, so later code reads
        ' them without going through the common object.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        '
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        '
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        '
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode

        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        '追加<== Start 2011/09/26
        'デフォルト設定
        gintIni棚卸Type = 0
        ' Both stocktaking settings default to 0 and keep that value when the lookup finds no
        ' record.
        gintIni棚卸補正 = 0
        ' サーバーから②H番号"999"⑤S番号（SUB）"11"の内容を取得
        With gobjSname
            ' Element 0 of mudtSNAME serves as both the lookup key and the result: company, main
            ' key 999 and sub key 11. When fncその他名_get returns True, mdecVALUE1 holds the value.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 11
            ' 該当レコードがある場合
            If .fncその他名_get() = True Then
                ' 新棚卸しタイプ
                gintIni棚卸Type = .mudtSNAME(0).mdecVALUE1
            End If
            ' Reuses the company and main keys set above and changes only the sub key, to 12.
            .mudtSNAME(0).mlngSUB = 12
            ' 該当レコードがある場合
            If .fncその他名_get() = True Then
                ' 新棚卸し時に在庫を補正pするか？
                gintIni棚卸補正 = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' Same lookup pattern with sub key 72. Each block sets all three keys again, so it does
        ' not depend on what the previous lookup left in element 0.
        gint粗利率タイプ = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 72
            ' 該当レコードがある場合
            If .fncその他名_get() = True Then
                gint粗利率タイプ = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        '追加==> End   2011/09/26

        gintBumonZkubn = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 81
            ' 該当レコードがある場合
            If .fncその他名_get() = True Then
                gintBumonZkubn = .mudtSNAME(0).mdecVALUE1
                ' Only the value 1 triggers SubBumonZkubn_Get. Any other value found is stored,
                ' but nothing more is done here.
                If gintBumonZkubn = 1 Then
                    SubBumonZkubn_Get()
                End If
            End If
        End With


        ' Command() returns the command-line text that follows the program name.
        mstrCommand = Command()

        '-------------------------------------------------
        ' 初期処理
        '-------------------------------------------------
        ' XML画面定義ファイルを読込
        Call subXml_画面定義_Read()

        ' The system record is cleared before the company key is set. The result of fncシステム_get is
        ' not checked, so 期首 and 締日 are read from element 0 whether or not a record was found.
        gobjSystm.subシステム_Clear_All()
        With gobjSystm
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME
        End With

        ' The data tables are built last, after the screen definition and the system period values
        ' are loaded.
        Call subMainDataTable_Set()
        'Ver 2.00   : 2007.09.10   : Start
        Call subWorkDataTable_Set()
        Call subBumonGDataTable_Set()

    End Sub


    '***********************************************************************************
    '*　@機能      : Form_Shown
    '*　@戻り値    : 
    '*　@機能説明  : 表示時処理
    '*　@備考      : 
    '***********************************************************************************
    Private Sub mFrmBK0713F_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        Dim intLoop As Integer

        '-------------------------------------------------
        ' 初期処理
        '-------------------------------------------------
        With gFrmプリント範囲
            ' Shown is raised only on the first display, so these handlers are added once for the
            ' dialog instance.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            .mstr画面定義_File = mstr画面定義_File
            ' The assignments make the dialog share these same array instances, so edits made in
            ' the dialog are visible here.
            .gudtCommandData = gudtCommandData
            '
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            '
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            '
            .gudt項目Data = gudt項目Data
            ' The header title is the first item's Memo1 with trailing whitespace trimmed. The
            ' dialog caption is the program ID followed by that title with full-width and
            ' half-width spaces removed, for example "棚卸 報告書" becomes "棚卸報告書".
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            '
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            ' Header slots 0 to 8 hold the title, name, version and labelled numbers. Slot 11 is
            ' set only when the screen definition names a non-blank printer. "####0" drops leading
            ' zeros, so a store number of 42 shows as "42".
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .lbl処理区分.Text = "[ 売価還元 ]"
            .CntHP.mcntHP_Disp()
            '
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red
            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
            'F1以外を押せないようにする
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black
            '
            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black
            '
            For intLoop = 1 To 24
                .Fkey(intLoop) = .CntFP.mcntFPintF_FUNC(intLoop)
            Next intLoop
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False
            ' The staff number is redisplayed as five digits, so 42 becomes "00042", replacing the
            ' "####0" text set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()
            '
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' The first radio option is selected by default. The second checkbox is checked only
            ' when the processing-store setting is 99999.
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            If gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If

            ' 処理タイプ is set before ShowDialog so the dialog sees it from its first event.
            Call subCommand_処理()
            '
            '
            .ShowDialog()
            '
            ' Mono ignores Close on a disabled form, so this form is enabled before it closes.
            Me.Enabled = True
            ' When ShowDialog has returned, closing this form ends Application.Run in Main and
            ' raises FormClosed.
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' An empty command string gives 0. Otherwise Val reads the leading number, so "2" gives 2,
    ''' "3abc" gives 3 and "abc" gives 0.
    ''' </summary>
    Private Sub subCommand_処理()
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If
    End Sub

    ''' <summary>
    ''' Staff number, staff level and last CSV write path are written into Xml初期設定 before psb共通終了
    ''' runs. The staff number is formatted to five digits, so 42 becomes "00042".
    ''' </summary>
    Private Sub mFrmBK0713F_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '初期設定ファイルデータを取得｡
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()
        ' Closes the connection only when this form opened it, as recorded by mblnDBOpen. The
        ' common object is released only after that close.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing

        '------------------------------------------
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
#Region " メンバー変数宣言 "
    ''' <summary>
    ''' InitializeComponent makes the form 104 by 19, disabled, without a control box and not shown
    ''' in the taskbar. White is both its foreground colour and its transparency key.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォームデザイナで必要です。
        InitializeComponent()
    End Sub
#End Region
    '***********************************************************************************
    '*　@機能      : subXml_画面定義_Read
    '*　@戻り値    : 
    '*　@機能説明  : XML画面定義ファイルを読込
    '*　@備考      : 
    '***********************************************************************************
    Private Sub subXml_画面定義_Read()
        '**************************************************
        'XML画面定義ファイルを読込（ファイルの存在チェックあり）
        '**************************************************
        '
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        '
        If File.Exists(mstrXml画面定義_File) = True Then
            '
            Dim objStreamReader As StreamReader
            '
            ' Create an instance of StreamReader to read from a file.
            '
            objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            ' Reads the file with Shift_JIS, so the file must be saved in that encoding. On
            ' success the reader is closed and the definition is mapped into the item data. Any
            ' exception, including one raised during that mapping, shows message 90/90 if it is
            ' found, closes the reader again and closes the form.
            Try
                Dim obj As Object
                obj = serializer.Deserialize(objStreamReader)
                ' A Nothing result is replaced with a fresh XmlData so later reads of mXml画面定義 do
                ' not hit a null object.
                mXml画面定義 = If(obj Is Nothing, New XmlData, CType(obj, XmlData))
                '
                Call objStreamReader.Close()
                '
                Call subXml_to_項目Data()
                '
            Catch ex As Exception
                '
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objStreamReader.Close()
                Me.Close()
            End Try
            '
        Else
            ' When the file is missing, subXML_NoFile runs first and the mapping still runs
            ' afterward, so the item data is always built.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub
End Class
