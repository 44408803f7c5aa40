Option Strict Off
Option Explicit On
''' <summary>
''' The report takes its rows from the shared table gdtbMain through unbound FetchData, not from a
''' bound data source. The constructor loads the layout and binds the controls. DataInitialize then
''' sets the header texts, hides the 下代 columns when asked and declares the fields. FetchData copies
''' one row into those fields per call. The Format handlers of Detail, GrpFSUB and GrpFTENPO read
''' amounts back from their controls to print the margin and rates. Each handler reads globals such
''' as gintIni下代表示 and gintRbnFlag1 again, so these should hold the same values for the whole run.
''' </summary>
Public Class RptBK0713F_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Fetch cursor into gdtbMain. It is raised only after a row has been copied into Fields.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Shading counter for detail rows. It is raised in Detail_Format and reset in GrpFSUB_Format.
    ''' </summary>
    Private mintShadeCnt As Integer = 0


    ''' <summary>
    ''' The row count is read once, when the report object is built, so gdtbMain must already hold
    ''' every row by then. Rows added afterwards are never fetched, and the same count is used as
    ''' the progress bar maximum.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count

    ''' <summary>
    ''' Holds the row currently being copied in FetchData. It is replaced on every call, and no
    ''' other method here reads it.
    ''' </summary>
    Private RowM As DataRow

    ''' <summary>
    ''' The section fields are WithEvents, so the Handles clauses on Detail.Format, GrpFSUB.Format
    ''' and GrpFTENPO.Format attach when InitializeReport assigns them from the loaded layout.
    ''' PageHeader is Public, while the other sections are Private.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHSUB As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GrpFSUB As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    ''' <summary>
    ''' Every control field from here on is filled in InitializeReport by section and index. Its
    ''' declared type must match the control found at that index, or the CType there throws.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Its text and visibility are copied from the print range form in DataInitialize.
    ''' </summary>
    Private lbl会社名称 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblTENPOCD As DataDynamics.ActiveReports.Label
    Private lblTENPONM As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lbl1 to lbl10, with their From, Kara and To partners, are the ten condition slots filled by
    ''' Sub検索条件設定. lbl11 to lbl13 show the radio box choices.
    ''' </summary>
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    Private lblSIIRE_UKEI As DataDynamics.ActiveReports.Label
    Private lblTENPO As DataDynamics.ActiveReports.Label
    Private lblIDOFURI_UKEI As DataDynamics.ActiveReports.Label
    Private lblURI_UKEI As DataDynamics.ActiveReports.Label
    Private lblCOST_RATE As DataDynamics.ActiveReports.Label
    Private lblKEISAN_UKEI As DataDynamics.ActiveReports.Label
    Private lblZITU_UKEI As DataDynamics.ActiveReports.Label
    Private lblLOSUU_UKEI As DataDynamics.ActiveReports.Label
    Private lblCD As DataDynamics.ActiveReports.Label
    Private lblTITLE_UKEI As DataDynamics.ActiveReports.Label
    Private lblZEN_TANA_UKEI As DataDynamics.ActiveReports.Label
    Private lblTITLE_DKEI As DataDynamics.ActiveReports.Label
    Private lblTITLE_KOSU As DataDynamics.ActiveReports.Label
    Private lblSIIRE_DKEI As DataDynamics.ActiveReports.Label
    Private lblIDOFURI_DKEI As DataDynamics.ActiveReports.Label
    Private lblZEN_TANA_DKEI As DataDynamics.ActiveReports.Label
    Private lblSIIRE_KOSU As DataDynamics.ActiveReports.Label
    Private lblIDOFURI_KOSU As DataDynamics.ActiveReports.Label
    Private lblZEN_TANA_KOSU As DataDynamics.ActiveReports.Label
    Private lblKEISAN_DKEI As DataDynamics.ActiveReports.Label
    Private lblZITU_DKEI As DataDynamics.ActiveReports.Label
    Private lblLOSUU_DKEI As DataDynamics.ActiveReports.Label
    Private lblKEISAN_KOSU As DataDynamics.ActiveReports.Label
    Private lblZITU_KOSU As DataDynamics.ActiveReports.Label
    Private lblLOSUU_KOSU As DataDynamics.ActiveReports.Label
    Private lblURI_DKEI As DataDynamics.ActiveReports.Label
    Private lblURI_KOSU As DataDynamics.ActiveReports.Label
    Private lblSUB_CD As DataDynamics.ActiveReports.Label
    Private lblSoriRITU As DataDynamics.ActiveReports.Label
    Private lblSORI As DataDynamics.ActiveReports.Label
    Private lblFURI_UKEI As DataDynamics.ActiveReports.Label
    Private lblFURI_DKEI As DataDynamics.ActiveReports.Label
    Private lblFURI_KOSU As DataDynamics.ActiveReports.Label
    Private lblSTOTAL_DKEI As DataDynamics.ActiveReports.Label
    Private lblSTOTAL_UKEI As DataDynamics.ActiveReports.Label
    Private lblSUB_TOTAL As DataDynamics.ActiveReports.Label
    Private lblSUB_TOTAL_CD As DataDynamics.ActiveReports.Label
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private TextBox43 As DataDynamics.ActiveReports.TextBox
    Private TextBox42 As DataDynamics.ActiveReports.TextBox
    Private lblTITLE_KOSU_SUB As DataDynamics.ActiveReports.Label
    Private lblTITLE_DKEI_SUB As DataDynamics.ActiveReports.Label
    Private lblTITLE_UKEI_SUB As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Several footer fields with an lbl prefix, such as this one and the _TENPO ones further down,
    ''' are declared as TextBox because that is the control type at their index. The prefix does not
    ''' tell the type.
    ''' </summary>
    Private lblZEN_TANA_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private lblSIIRE_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox39 As DataDynamics.ActiveReports.TextBox
    Private TextBox38 As DataDynamics.ActiveReports.TextBox
    Private lblIDOFURI_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox36 As DataDynamics.ActiveReports.TextBox
    Private TextBox35 As DataDynamics.ActiveReports.TextBox
    Private txtSUri_Kosu As DataDynamics.ActiveReports.TextBox
    Private lblURI_DKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private lblURI_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox30 As DataDynamics.ActiveReports.TextBox
    Private lblKEISAN_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox13 As DataDynamics.ActiveReports.TextBox
    Private TextBox12 As DataDynamics.ActiveReports.TextBox
    Private lblZITU_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private lblLOSUU_UKEI_SUB As DataDynamics.ActiveReports.TextBox
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private lblSUB_TOTAL_NM As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line
    Private lblSORIRITU_Sub As DataDynamics.ActiveReports.Label
    Private txtSORI_SUB As DataDynamics.ActiveReports.TextBox
    Private lblCOST_RATE_SUB As DataDynamics.ActiveReports.TextBox
    Private txtFURI_UKEIS As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private txtSTOTAL_DKEIS As DataDynamics.ActiveReports.TextBox
    Private txtSTOTAL_UKEIS As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private TextBox28 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private lblTITLE_KOSU_TENPO As DataDynamics.ActiveReports.Label
    Private lblTITLE_DKEI_TENPO As DataDynamics.ActiveReports.Label
    Private lblTITLE_UKEI_TENPO As DataDynamics.ActiveReports.Label
    Private lblZEN_TANA_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private lblSIIRE_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox9 As DataDynamics.ActiveReports.TextBox
    Private lblIDOFURI_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox15 As DataDynamics.ActiveReports.TextBox
    Private TextBox16 As DataDynamics.ActiveReports.TextBox
    Private TextBox18 As DataDynamics.ActiveReports.TextBox
    Private lblURI_DKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private lblURI_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox22 As DataDynamics.ActiveReports.TextBox
    Private lblKEISAN_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox24 As DataDynamics.ActiveReports.TextBox
    Private TextBox25 As DataDynamics.ActiveReports.TextBox
    Private lblZITU_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox27 As DataDynamics.ActiveReports.TextBox
    Private lblLOSUU_UKEI_TENPO As DataDynamics.ActiveReports.TextBox
    Private TextBox21 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private lblSORIRITU_Tenpo As DataDynamics.ActiveReports.Label
    Private txtSORI_TENPO As DataDynamics.ActiveReports.TextBox
    Private lblCOST_RATE_TENPO As DataDynamics.ActiveReports.TextBox
    Private txtFURI_UKEIT As DataDynamics.ActiveReports.TextBox
    Private TextBox11 As DataDynamics.ActiveReports.TextBox
    Private TextBox14 As DataDynamics.ActiveReports.TextBox
    Private txtSTOTAL_DKEIT As DataDynamics.ActiveReports.TextBox
    Private txtSTOTAL_UKEIT As DataDynamics.ActiveReports.TextBox

    ''' <summary>
    ''' The sections are cleared and then re-bound from the loaded layout in InitializeReport.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' The section fields are set to Nothing before InitializeReport assigns the loaded
        ' sections to them. That later assignment is what attaches the Handles methods.
        PageHeader = Nothing
        GrpHTENPO = Nothing
        GrpHSUB = Nothing
        Detail = Nothing
        GrpFSUB = Nothing
        GrpFTENPO = Nothing
        PageFooter = Nothing
        ' This must run before the engine starts, because DataInitialize and every Format handler
        ' use the controls this call binds.
        Me.InitializeReport()
    End Sub

    ''' <summary>
    ''' Runs once before the first FetchData. Every field that FetchData writes by name must be
    ''' added here first.
    ''' </summary>
    Private Sub RptMt0713_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' Copies the company name and its visibility from the print range form, which must still
        ' be loaded.
        lbl会社名称.Visible = gFrmプリント範囲.lbl会社名称.Visible
        ' The value is copied once, at DataInitialize time, so later changes to the form label do
        ' not reach this report.
        lbl会社名称.Text = gFrmプリント範囲.lbl会社名称.Text

        ' These are made visible first so the 下代 check below is the only thing that hides them.
        lblH6.Visible = True
        lblCOST_RATE.Visible = True
        lblCOST_RATE_SUB.Visible = True
        lblCOST_RATE_TENPO.Visible = True


        ' In this mode only the running total page count prints. SummaryRunning.All makes the
        ' count run over the whole report. The page number and its label are hidden, and Label6 is
        ' moved to 9.66.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If


        ' This fills the condition slots, the radio box labels and the column headers lblH1 to
        ' lblH12. The 下代 block below may then hide lblH6 and lblH11 even though they already
        ' received header text.
        sub検索条件設定処理()

        ' The subtotal caption comes from header set 4, field 5, only when grouping uses flag 1.
        If gintRbnFlag1 = 1 Then
            ' Only the text changes here. With flag 2, or with neither flag, the caption keeps its
            ' layout text, and GrpFSUB's visibility is decided further down.
            lblSUB_TOTAL.Text = gudt帳票ヘッダー項目Data(4).mstrHeaderNm5
        End If

        ' 0 means 下代 figures are not shown. The _UKEI line, the cost rate, the margin and the rate
        ' columns are all hidden. Section heights are set for the layout without that line.
        If gintIni下代表示 = 0 Then

            ' Fixed heights for the section layout once the _UKEI line is hidden.
            Me.Detail.Height = 0.349
            ' Only these three section heights change. The page header and the store header keep
            ' their layout heights.
            Me.GrpFSUB.Height = 0.45
            Me.GrpFTENPO.Height = 0.45

            '粗利率
            lblH6.Visible = False
            ' The cost rate is hidden at detail, subgroup footer and store footer level alike.
            ' This matches the three Format handlers, which all skip the cost rate text under this
            ' same setting.
            lblCOST_RATE.Visible = False
            lblCOST_RATE_SUB.Visible = False
            lblCOST_RATE_TENPO.Visible = False

            '掛け率
            lblTITLE_UKEI.Visible = False
            ' At detail level, the title and seven amount controls are hidden (ZEN_TANA, SIIRE,
            ' IDOFURI, URI, KEISAN, ZITU, LOSUU). The two groups below hide the same eight at
            ' subgroup and store level.
            lblZEN_TANA_UKEI.Visible = False
            lblSIIRE_UKEI.Visible = False
            lblIDOFURI_UKEI.Visible = False
            lblURI_UKEI.Visible = False
            lblKEISAN_UKEI.Visible = False
            lblZITU_UKEI.Visible = False
            lblLOSUU_UKEI.Visible = False

            ' These are the subgroup footer counterparts. Whether GrpFSUB itself shows is decided
            ' separately by the flag test after this block.
            lblTITLE_UKEI_SUB.Visible = False
            lblZEN_TANA_UKEI_SUB.Visible = False
            lblSIIRE_UKEI_SUB.Visible = False
            lblIDOFURI_UKEI_SUB.Visible = False
            lblURI_UKEI_SUB.Visible = False
            lblKEISAN_UKEI_SUB.Visible = False
            lblZITU_UKEI_SUB.Visible = False
            lblLOSUU_UKEI_SUB.Visible = False

            ' These are the store footer counterparts. GrpFTENPO is always shown, so these are the
            ' ones that disappear from every store total.
            lblTITLE_UKEI_TENPO.Visible = False
            lblZEN_TANA_UKEI_TENPO.Visible = False
            lblSIIRE_UKEI_TENPO.Visible = False
            lblIDOFURI_UKEI_TENPO.Visible = False
            lblURI_UKEI_TENPO.Visible = False
            lblKEISAN_UKEI_TENPO.Visible = False
            lblZITU_UKEI_TENPO.Visible = False
            lblLOSUU_UKEI_TENPO.Visible = False

            '売価
            lblTITLE_DKEI.Text = "売価"
            ' All three levels get the same title, so the detail line and both footer lines carry
            ' the same caption when only one money line remains.
            lblTITLE_DKEI_SUB.Text = "売価"
            lblTITLE_DKEI_TENPO.Text = "売価"

            '粗利率
            lblH11.Visible = False
            ' lblH11 receives its text in sub検索条件設定処理 before this hides it.
            lblSoriRITU.Visible = False
            lblSORIRITU_Sub.Visible = False
            lblSORIRITU_Tenpo.Visible = False

            ' The margin amounts are hidden too. The Format handlers still compute and assign
            ' their text; it just does not print.
            lblSORI.Visible = False
            txtSORI_SUB.Visible = False
            txtSORI_TENPO.Visible = False

            '振込差金 
            lblFURI_UKEI.Visible = False
            ' FetchData still writes the FURI_UKEI field in this mode. Only these controls are
            ' hidden.
            txtFURI_UKEIS.Visible = False
            txtFURI_UKEIT.Visible = False


        End If

        ' Flag 1 shows the subgroup footer and flag 2 hides it. When neither flag is 1, the footer
        ' keeps the Visible value from the layout. Flag 1 is tested first, so it wins if both are
        ' 1.
        If gintRbnFlag1 = 1 Then
            Me.GrpFSUB.Visible = True
        ElseIf gintRbnFlag2 = 1 Then
            Me.GrpFSUB.Visible = False
        End If

        ' The store footer is shown in every mode, with the height set above when 下代 is hidden.
        Me.GrpFTENPO.Visible = True
        ' Fixed header fields are set once below. FetchData never overwrites them, so they repeat
        ' on every page.
        Fields.Add("PGMID")
        ' Each name appears once in this list. FetchData's Fields(name) lookups depend on this
        ' exact spelling, so a name changed here must be changed there too.
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("TENPO")
        Fields.Add("TENPOCD")
        Fields.Add("TENPONM")
        Fields.Add("SUB_CD")
        Fields.Add("CD")
        Fields.Add("NM")
        Fields.Add("ZEN_TANA_UKEI")
        Fields.Add("ZEN_TANA_DKEI")
        Fields.Add("ZEN_TANA_KOSU")
        Fields.Add("SIIRE_UKEI")
        Fields.Add("SIIRE_DKEI")
        Fields.Add("SIIRE_KOSU")
        Fields.Add("IDOFURI_UKEI")
        Fields.Add("IDOFURI_DKEI")
        Fields.Add("IDOFURI_KOSU")
        Fields.Add("FURI_UKEI")
        Fields.Add("FURI_DKEI")
        Fields.Add("FURI_KOSU")
        Fields.Add("STOTAL_UKEI")
        Fields.Add("STOTAL_DKEI")
        Fields.Add("COST_RATE")
        Fields.Add("URI_UKEI")
        Fields.Add("URI_DKEI")
        Fields.Add("URI_KOSU")
        Fields.Add("KEISAN_UKEI")
        Fields.Add("KEISAN_DKEI")
        Fields.Add("KEISAN_KOSU")
        Fields.Add("ZITU_UKEI")
        Fields.Add("ZITU_DKEI")
        Fields.Add("ZITU_KOSU")
        Fields.Add("LOSUU_UKEI")
        Fields.Add("LOSUU_DKEI")
        Fields.Add("LOSUU_KOSU")
        Fields.Add("SUB_TOTAL_CD")
        Fields.Add("SUB_TOTAL_NM")
        Fields.Add("SORI")

        ' PGMID and VER are read from globals once and stored as they are. Only SEQ and DATE are
        ' formatted.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' "#######0" has no grouping, so 12 prints as "12".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The Japanese characters in the pattern are not date codes, so they are copied around the
        ' date and time taken from Now at this moment. The ":" in the pattern is the culture's
        ' time separator, not a literal colon.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Fields("TITLE").Value = gHeaderTitle

        ' Index 0 is the bar maximum, and FetchData updates index 1 as rows are read.
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub

    '取り込み処理
    Private Sub RptMt0713_Out2_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData


        ' The fetch ends once the cursor passes the last row. With an empty gdtbMain, the first
        ' call ends the report with no detail rows.
        If mintI > mintDetailMax - 1 Then
            ' This is the only place the fetch ends. Every earlier call advances mintI and returns
            ' a record.
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are read by index in the table's own order, and nothing here sorts them. Any
        ' ordering the group sections rely on has to be in gdtbMain already.
        RowM = gdtbMain.Rows(mintI)

        ' TENPO is passed through as the raw column value. TENPOCD below holds the integer code,
        ' or a blank for the total row.
        Fields("TENPO").Value = RowM("TENPO")
        ' CStr throws on a DBNull GRUP.
        Fields("SUB_CD").Value = CStr(RowM("GRUP"))
        ' A TENPO of 99999 marks the all-store total row. It prints a blank store code and the
        ' name " 全店合計" instead of looking up a store name. CInt throws if TENPO is DBNull or not
        ' numeric.
        If CInt(RowM("TENPO")) = 99999 Then
            Fields("TENPOCD").Value = ""
            Fields("TENPONM").Value = " 全店合計"
        Else
            ' CInt turns the value into a plain number, so a code held as "0012" prints as 12,
            ' with no leading zeros.
            Fields("TENPOCD").Value = CInt(RowM("TENPO"))
            ' The store name is looked up once for every row, including repeated rows of the same
            ' store.
            Fields("TENPONM").Value = FncTenpo_Nm_Get(CInt(RowM("TENPO")))
        End If

        ' "###0" has no grouping, so 1234 prints as "1234" and 0 prints as "0".
        Fields("CD").Value = Format(CInt(RowM("CD")), "###0")
        ' Unlike CD, the name is stored as it is, with no formatting. A DBNull NAME stops the
        ' report with a cast error here.
        Fields("NM").Value = CStr(RowM("NAME"))
        ' When 下代 is not shown, every _DKEI field takes the _UKEI source columns. The one money
        ' line left visible then carries those amounts, which is why its title is changed to "売価".
        ' In this mode URI_DKEI equals URI_UKEI, so the margin computed in the Format handlers is
        ' always 0.
        If gintIni下代表示 = 0 Then
            ' Each amount goes through CDec and then Format, so a DBNull in any of these columns
            ' throws. The pattern groups thousands and prints a whole number: with a comma
            ' separator, 1234567 prints as 1,234,567 and -200 as -200.
            Fields("ZEN_TANA_DKEI").Value = Format(CDec(RowM("Z_UKEI")), "##,###,###,##0")
            Fields("SIIRE_DKEI").Value = Format(CDec(RowM("S_UKEI")), "##,###,###,##0")
            Fields("IDOFURI_DKEI").Value = Format(CDec(RowM("I_UKEI")), "##,###,###,##0")
            Fields("FURI_DKEI").Value = Format(CDec(RowM("F_UKEI")), "##,###,###,##0")
            Fields("URI_DKEI").Value = Format(CDec(RowM("U_UKEI")), "##,###,###,##0")
            Fields("KEISAN_DKEI").Value = Format(CDec(RowM("TY_UKEI")), "##,###,###,##0")
            Fields("ZITU_DKEI").Value = Format(CDec(RowM("TA_UKEI")), "##,###,###,##0")
            ' Loss is counted stock minus book stock. For example, TA 1,000 and TY 1,200 give
            ' -200, and Format prints the minus sign.
            Fields("LOSUU_DKEI").Value = Format(CDec(RowM("TA_UKEI")) - CDec(RowM("TY_UKEI")), "##,###,###,##0")
        Else
            ' With 下代 shown, each _DKEI field reads its own _DKEI source column, so gdtbMain needs
            ' both the _UKEI and the _DKEI sets of columns.
            Fields("ZEN_TANA_DKEI").Value = Format(CDec(RowM("Z_DKEI")), "##,###,###,##0")
            Fields("SIIRE_DKEI").Value = Format(CDec(RowM("S_DKEI")), "##,###,###,##0")
            Fields("IDOFURI_DKEI").Value = Format(CDec(RowM("I_DKEI")), "##,###,###,##0")
            Fields("FURI_DKEI").Value = Format(CDec(RowM("F_DKEI")), "##,###,###,##0")
            Fields("URI_DKEI").Value = Format(CDec(RowM("U_DKEI")), "##,###,###,##0")
            Fields("KEISAN_DKEI").Value = Format(CDec(RowM("TY_DKEI")), "##,###,###,##0")
            Fields("ZITU_DKEI").Value = Format(CDec(RowM("TA_DKEI")), "##,###,###,##0")
            ' The same loss rule applies to the _DKEI columns. For example, TA 700 and TY 750 give
            ' -50.
            Fields("LOSUU_DKEI").Value = Format(CDec(RowM("TA_DKEI")) - CDec(RowM("TY_DKEI")), "##,###,###,##0")
        End If

        ' The _UKEI and _KOSU fields below read the same source columns in both modes. Only the
        ' _DKEI fields switch.
        Fields("ZEN_TANA_UKEI").Value = Format(CDec(RowM("Z_UKEI")), "##,###,###,##0")
        ' Quantities use the same money pattern, so a fractional quantity prints rounded to a
        ' whole number.
        Fields("ZEN_TANA_KOSU").Value = Format(CDec(RowM("Z_KOSU")), "##,###,###,##0")
        Fields("SIIRE_UKEI").Value = Format(CDec(RowM("S_UKEI")), "##,###,###,##0")
        Fields("SIIRE_KOSU").Value = Format(CDec(RowM("S_KOSU")), "##,###,###,##0")
        Fields("IDOFURI_UKEI").Value = Format(CDec(RowM("I_UKEI")), "##,###,###,##0")
        Fields("IDOFURI_KOSU").Value = Format(CDec(RowM("I_KOSU")), "##,###,###,##0")
        ' These use "#,##0" instead of the long pattern. Both print grouped digits with no
        ' decimals.
        Fields("FURI_UKEI").Value = Format(CDec(RowM("F_UKEI")), "#,##0")
        Fields("FURI_KOSU").Value = Format(CDec(RowM("F_KOSU")), "#,##0")
        ' This total is opening stock plus purchases plus transfers plus the F columns. For
        ' example, 100 + 50 + -20 + 0 = 130. Like the other _DKEI fields, it reads the _UKEI
        ' source columns when 下代 is not shown.
        If gintIni下代表示 = 0 Then
            Fields("STOTAL_DKEI").Value = Format(CDec(RowM("Z_UKEI")) + CDec(RowM("S_UKEI")) + CDec(RowM("I_UKEI")) + CDec(RowM("F_UKEI")), "#,##0")
        Else
            ' For example, Z_DKEI 70, S_DKEI 35, I_DKEI -14 and F_DKEI 0 give 91.
            Fields("STOTAL_DKEI").Value = Format(CDec(RowM("Z_DKEI")) + CDec(RowM("S_DKEI")) + CDec(RowM("I_DKEI")) + CDec(RowM("F_DKEI")), "#,##0")
        End If
        ' This always uses the _UKEI columns, so when 下代 is hidden it holds the same value as
        ' STOTAL_DKEI.
        Fields("STOTAL_UKEI").Value = Format(CDec(RowM("Z_UKEI")) + CDec(RowM("S_UKEI")) + CDec(RowM("I_UKEI")) + CDec(RowM("F_UKEI")), "#,##0")
        Fields("URI_UKEI").Value = Format(CDec(RowM("U_UKEI")), "##,###,###,##0")
        Fields("URI_KOSU").Value = Format(CDec(RowM("U_KOSU")), "##,###,###,##0")
        Fields("KEISAN_UKEI").Value = Format(CDec(RowM("TY_UKEI")), "##,###,###,##0")
        Fields("KEISAN_KOSU").Value = Format(CDec(RowM("TY_KOSU")), "##,###,###,##0")
        Fields("ZITU_UKEI").Value = Format(CDec(RowM("TA_UKEI")), "##,###,###,##0")
        Fields("ZITU_KOSU").Value = Format(CDec(RowM("TA_KOSU")), "##,###,###,##0")
        Fields("LOSUU_UKEI").Value = Format(CDec(RowM("TA_UKEI")) - CDec(RowM("TY_UKEI")), "##,###,###,##0")
        ' Quantity loss uses the same counted-minus-book rule. For example, TA_KOSU 8 and TY_KOSU
        ' 10 give -2.
        Fields("LOSUU_KOSU").Value = Format(CDec(RowM("TA_KOSU")) - CDec(RowM("TY_KOSU")), "##,###,###,##0")

        ' The cursor and the progress value advance together, so the bar reaches mintDetailMax on
        ' the last row.
        mintI = mintI + 1
        ' Index 1 gets the number of rows read so far: 1 after row 0, and mintDetailMax after the
        ' last row.
        gcntFP.mcntFPintPbar(1) = mintI
        ' This is called after index 1 is updated, so it sees the count that includes this row.
        gcntFP.cntsubFP_Disp(6)

        ' Setting EOF to False tells the engine this call supplied a record.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' The sales figures are read back from the label text that FetchData formatted with thousands
    ''' separators. CDec parses that text under the current culture, and an empty or non-numeric
    ''' label throws here. Margin is _UKEI sales minus _DKEI sales. For example, 10,000 and 7,000
    ''' give a margin of 3,000, shown as 3,000 with a rate of "30.00%" and a cost rate of "70.00%".
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Sales minus 下代 sales gives the margin. When 下代 is hidden, both labels hold the same
        ' _UKEI amount, so the margin is 0 and the rate below stays blank.
        Dim curSori As Decimal = CDec(lblURI_UKEI.Text) - CDec(lblURI_DKEI.Text)
        Dim curURI_DKEI As Decimal = CDec(lblURI_DKEI.Text)
        Dim curURI_UKEI As Decimal = CDec(lblURI_UKEI.Text)

        ' A negative margin still prints, for example -500. Only the rate is blanked for it.
        lblSORI.Text = Format(curSori, "#,##0")
        ' A zero or negative margin, or zero or negative sales, leaves the rate blank. This also
        ' stops a division by zero. Or does not short-circuit, but neither test has side effects.
        If curSori <= 0 Or curURI_UKEI <= 0 Then
            lblSoriRITU.Text = ""
        Else
            ' The "%" in the pattern multiplies by 100, and "#0" keeps at least one integer digit.
            ' So 0.3 prints as "30.00%" and 0.004 as "0.40%".
            lblSoriRITU.Text = Format(curSori / curURI_UKEI, "#0.00%")
        End If

        ' The cost rate is filled only when 下代 is shown. Otherwise its label is hidden and keeps
        ' its layout text.
        If gintIni下代表示 <> 0 Then
            If curURI_DKEI <= 0 Or curURI_UKEI <= 0 Then
                lblCOST_RATE.Text = ""
            Else
                ' When 下代 sales exceed sales, the rate goes past 100%. For example, 12,000 over
                ' 10,000 prints "120.00%".
                lblCOST_RATE.Text = Format(curURI_DKEI / curURI_UKEI, "####0.00%")
            End If
        End If


        If gintRbnFlag1 = 1 Then
            ' A backslash separates bookmark levels, so the outline nests store, then group, then
            ' code. When neither flag is 1, no bookmark is added.
            Me.Detail.AddBookmark("(店舗：" & lblTENPO.Text & ")" & lblTENPONM.Text & "\" & "(分類：" & lblSUB_CD.Text & ")" & "\" & "(部門：" & lblCD.Text & ")" & lblNM.Text)
        ElseIf gintRbnFlag2 = 1 Then
            ' With flag 2 the path has two levels, store and then the CD and NM of the row, with
            ' no SUB_CD level.
            Me.Detail.AddBookmark("(店舗：" & lblTENPO.Text & ")" & lblTENPONM.Text & "\" & "(ﾒｰｶｰ：" & lblCD.Text & ")" & lblNM.Text)
        End If

        ' Rows alternate between white and WhiteSmoke. The counter is reset to 0 in the subgroup
        ' footer, so each subgroup starts on a white row.
        If mintShadeCnt Mod 2 = 0 Then
            ' The colour is set on the Detail section itself, so it covers the whole row band. It
            ' stays set until the next row changes it.
            Me.Detail.BackColor = System.Drawing.Color.White
        Else
            Me.Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If
        mintShadeCnt = mintShadeCnt + 1
    End Sub

    ''' <summary>
    ''' Same margin and rate rules as the detail row, applied to the subgroup footer text.
    ''' </summary>
    Private Sub GrpFSUB_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFSUB.Format
        ' Nothing in this handler adds up detail rows. The footer controls' text is used as it
        ' stands and parsed with CDec, the same way the detail labels are.
        Dim curSori As Decimal = CDec(lblURI_UKEI_SUB.Text) - CDec(lblURI_DKEI_SUB.Text)
        Dim curURI_DKEI As Decimal = CDec(lblURI_DKEI_SUB.Text)
        Dim curURI_UKEI As Decimal = CDec(lblURI_UKEI_SUB.Text)

        ' For example, subtotal sales of 50,000 and 下代 of 40,000 give a margin of 10,000, a rate
        ' of "20.00%" and a cost rate of "80.00%".
        txtSORI_SUB.Text = Format(curSori, "#,##0")
        If curSori <= 0 Or curURI_UKEI <= 0 Then
            lblSORIRITU_Sub.Text = ""
        Else
            lblSORIRITU_Sub.Text = Format(curSori / curURI_UKEI, "#0.00%")
        End If

        If gintIni下代表示 <> 0 Then
            If curURI_DKEI <= 0 Or curURI_UKEI <= 0 Then
                lblCOST_RATE_SUB.Text = ""
            Else
                lblCOST_RATE_SUB.Text = Format(curURI_DKEI / curURI_UKEI, "####0.00%")
            End If
        End If

        ' Resets the shading counter so the next subgroup's first detail row is white.
        mintShadeCnt = 0

    End Sub

    ''' <summary>
    ''' Same margin and rate rules, applied to the store footer text.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        ' The store footer uses the same computation, but it does not reset mintShadeCnt. Shading
        ' restarts only through GrpFSUB_Format.
        Dim curSori As Decimal = CDec(lblURI_UKEI_TENPO.Text) - CDec(lblURI_DKEI_TENPO.Text)
        Dim curURI_DKEI As Decimal = CDec(lblURI_DKEI_TENPO.Text)
        Dim curURI_UKEI As Decimal = CDec(lblURI_UKEI_TENPO.Text)

        ' For example, store sales of 8,000 and 下代 of 9,000 give a margin of -1,000, a blank rate
        ' and a cost rate of "112.50%".
        txtSORI_TENPO.Text = Format(curSori, "#,##0")
        If curSori <= 0 Or curURI_UKEI <= 0 Then
            lblSORIRITU_Tenpo.Text = ""
        Else
            lblSORIRITU_Tenpo.Text = Format(curSori / curURI_UKEI, "#0.00%")
        End If

        If gintIni下代表示 <> 0 Then
            If curURI_DKEI <= 0 Or curURI_UKEI <= 0 Then
                lblCOST_RATE_TENPO.Text = ""
            Else
                lblCOST_RATE_TENPO.Text = Format(curURI_DKEI / curURI_UKEI, "####0.00%")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Controls are bound by their index inside each section of the embedded layout, not by name.
    ''' Adding, removing or reordering controls in the designer shifts these indices, so a cast
    ''' fails or the wrong control is bound. The resource name must match the embedded .rpx file.
    ''' </summary>
    Public Sub InitializeReport()
        ' The type argument tells LoadLayout where to look for the named embedded resource. All
        ' bindings below read from the layout loaded here.
        Me.LoadLayout(Me.GetType, "BK0713F.RptBK0713F_Out.rpx")
        ' Sections are found by name, so renaming a section in the designer makes this lookup
        ' fail. Controls are found by index instead.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHSUB = CType(Me.Sections("GrpHSUB"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFSUB = CType(Me.Sections("GrpFSUB"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' The page header holds indices 0 to 12, in the order the controls are stored in the
        ' layout.
        Me.txtHead = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl会社名称 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Label)
        ' The store group header holds indices 0 to 59. The condition slot controls are not in
        ' slot order; for example, lbl4Kara is at 22, before lbl3Kara at 23.
        Me.lblH3 = CType(Me.GrpHTENPO.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHTENPO.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHTENPO.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHTENPO.Controls(3), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHTENPO.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblTENPOCD = CType(Me.GrpHTENPO.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblTENPONM = CType(Me.GrpHTENPO.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHTENPO.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GrpHTENPO.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHTENPO.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHTENPO.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHTENPO.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHTENPO.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHTENPO.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHTENPO.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHTENPO.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHTENPO.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHTENPO.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHTENPO.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHTENPO.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHTENPO.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHTENPO.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHTENPO.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHTENPO.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHTENPO.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHTENPO.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHTENPO.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHTENPO.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHTENPO.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHTENPO.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHTENPO.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHTENPO.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHTENPO.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHTENPO.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHTENPO.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHTENPO.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHTENPO.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHTENPO.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHTENPO.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHTENPO.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHTENPO.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHTENPO.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHTENPO.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHTENPO.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHTENPO.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHTENPO.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHTENPO.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHTENPO.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHTENPO.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHTENPO.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHTENPO.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHTENPO.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHTENPO.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHTENPO.Controls(53), DataDynamics.ActiveReports.Label)
        ' LineHead, lbl11 to lbl13, lblH11 and lblH12 come after the condition slots, at indices
        ' 54 to 59, even though lblH11 and lblH12 are column headers like lblH1 to lblH10.
        Me.LineHead = CType(Me.GrpHTENPO.Controls(54), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHTENPO.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHTENPO.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHTENPO.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHTENPO.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHTENPO.Controls(59), DataDynamics.ActiveReports.Label)
        ' The Detail section holds indices 0 to 35. lblTENPO at 2, lblCD at 9 and lblSUB_CD at 28
        ' sit among the amount controls and are used by the bookmark text.
        Me.lblNM = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblSIIRE_UKEI = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblTENPO = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblIDOFURI_UKEI = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblURI_UKEI = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblCOST_RATE = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblKEISAN_UKEI = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblZITU_UKEI = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblLOSUU_UKEI = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblCD = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_UKEI = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblZEN_TANA_UKEI = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_DKEI = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_KOSU = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblSIIRE_DKEI = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblIDOFURI_DKEI = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblZEN_TANA_DKEI = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblSIIRE_KOSU = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblIDOFURI_KOSU = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblZEN_TANA_KOSU = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblKEISAN_DKEI = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblZITU_DKEI = CType(Me.Detail.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblLOSUU_DKEI = CType(Me.Detail.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lblKEISAN_KOSU = CType(Me.Detail.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lblZITU_KOSU = CType(Me.Detail.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lblLOSUU_KOSU = CType(Me.Detail.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lblURI_DKEI = CType(Me.Detail.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lblURI_KOSU = CType(Me.Detail.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lblSUB_CD = CType(Me.Detail.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lblSoriRITU = CType(Me.Detail.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lblSORI = CType(Me.Detail.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lblFURI_UKEI = CType(Me.Detail.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lblFURI_DKEI = CType(Me.Detail.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lblFURI_KOSU = CType(Me.Detail.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblSTOTAL_DKEI = CType(Me.Detail.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lblSTOTAL_UKEI = CType(Me.Detail.Controls(35), DataDynamics.ActiveReports.Label)
        ' The subgroup footer holds indices 0 to 36. lblURI_DKEI_SUB at 16 and lblURI_UKEI_SUB at
        ' 17 are the two controls GrpFSUB_Format parses.
        Me.lblSUB_TOTAL = CType(Me.GrpFSUB.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblSUB_TOTAL_CD = CType(Me.GrpFSUB.Controls(1), DataDynamics.ActiveReports.Label)
        Me.TextBox8 = CType(Me.GrpFSUB.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox43 = CType(Me.GrpFSUB.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.TextBox42 = CType(Me.GrpFSUB.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.lblTITLE_KOSU_SUB = CType(Me.GrpFSUB.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_DKEI_SUB = CType(Me.GrpFSUB.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_UKEI_SUB = CType(Me.GrpFSUB.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblZEN_TANA_UKEI_SUB = CType(Me.GrpFSUB.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.lblSIIRE_UKEI_SUB = CType(Me.GrpFSUB.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.TextBox39 = CType(Me.GrpFSUB.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox38 = CType(Me.GrpFSUB.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.lblIDOFURI_UKEI_SUB = CType(Me.GrpFSUB.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.TextBox36 = CType(Me.GrpFSUB.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.TextBox35 = CType(Me.GrpFSUB.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtSUri_Kosu = CType(Me.GrpFSUB.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.lblURI_DKEI_SUB = CType(Me.GrpFSUB.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.lblURI_UKEI_SUB = CType(Me.GrpFSUB.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.TextBox30 = CType(Me.GrpFSUB.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.lblKEISAN_UKEI_SUB = CType(Me.GrpFSUB.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.TextBox13 = CType(Me.GrpFSUB.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.TextBox12 = CType(Me.GrpFSUB.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.lblZITU_UKEI_SUB = CType(Me.GrpFSUB.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.TextBox7 = CType(Me.GrpFSUB.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.lblLOSUU_UKEI_SUB = CType(Me.GrpFSUB.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.TextBox = CType(Me.GrpFSUB.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.lblSUB_TOTAL_NM = CType(Me.GrpFSUB.Controls(26), DataDynamics.ActiveReports.Label)
        Me.Line2 = CType(Me.GrpFSUB.Controls(27), DataDynamics.ActiveReports.Line)
        Me.lblSORIRITU_Sub = CType(Me.GrpFSUB.Controls(28), DataDynamics.ActiveReports.Label)
        Me.txtSORI_SUB = CType(Me.GrpFSUB.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.lblCOST_RATE_SUB = CType(Me.GrpFSUB.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txtFURI_UKEIS = CType(Me.GrpFSUB.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.GrpFSUB.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.TextBox5 = CType(Me.GrpFSUB.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtSTOTAL_DKEIS = CType(Me.GrpFSUB.Controls(34), DataDynamics.ActiveReports.TextBox)
        Me.txtSTOTAL_UKEIS = CType(Me.GrpFSUB.Controls(35), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GrpFSUB.Controls(36), DataDynamics.ActiveReports.TextBox)
        ' The store footer holds indices 0 to 34. lblURI_DKEI_TENPO at 13 and lblURI_UKEI_TENPO at
        ' 14 are the two controls GrpFTENPO_Format parses.
        Me.TextBox28 = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.lblTITLE_KOSU_TENPO = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_DKEI_TENPO = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblTITLE_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblZEN_TANA_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.lblSIIRE_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox9 = CType(Me.GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.lblIDOFURI_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.TextBox15 = CType(Me.GrpFTENPO.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox16 = CType(Me.GrpFTENPO.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.TextBox18 = CType(Me.GrpFTENPO.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.lblURI_DKEI_TENPO = CType(Me.GrpFTENPO.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.lblURI_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.TextBox22 = CType(Me.GrpFTENPO.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.lblKEISAN_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.TextBox24 = CType(Me.GrpFTENPO.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.TextBox25 = CType(Me.GrpFTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.lblZITU_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.TextBox27 = CType(Me.GrpFTENPO.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.lblLOSUU_UKEI_TENPO = CType(Me.GrpFTENPO.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.TextBox21 = CType(Me.GrpFTENPO.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Me.GrpFTENPO.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.Label2 = CType(Me.GrpFTENPO.Controls(24), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.GrpFTENPO.Controls(25), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.GrpFTENPO.Controls(26), DataDynamics.ActiveReports.Line)
        Me.lblSORIRITU_Tenpo = CType(Me.GrpFTENPO.Controls(27), DataDynamics.ActiveReports.Label)
        Me.txtSORI_TENPO = CType(Me.GrpFTENPO.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.lblCOST_RATE_TENPO = CType(Me.GrpFTENPO.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtFURI_UKEIT = CType(Me.GrpFTENPO.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.TextBox11 = CType(Me.GrpFTENPO.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.TextBox14 = CType(Me.GrpFTENPO.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txtSTOTAL_DKEIT = CType(Me.GrpFTENPO.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtSTOTAL_UKEIT = CType(Me.GrpFTENPO.Controls(34), DataDynamics.ActiveReports.TextBox)
    End Sub

    Private Sub sub検索条件設定処理()

        ' dtbTitle is filled, copied in POSY order and passed to Sub検索条件設定. intMax carries the
        ' last row index from the loader to that method.
        Dim dtbTitle As New DataTable
        Dim intMax As Integer
        Dim strSortOrder As String
        Dim dtb As DataTable   '//ADD 20030913
        Dim dtvTitle As DataView  '//ADD 20030913


        ' Ascending POSY, so conditions print in the on-screen order of their input fields.
        strSortOrder = " POSY "
        ' The table was just created with New, so its columns are added exactly once.
        Call subdtbTitle_New_Set(dtbTitle)
        ' Starts at -1 so that Sub検索条件格納 leaves it at the last row index.
        intMax = -1
        Call Sub検索条件格納(dtbTitle, intMax)


        '//ADD 20030913 START 順番がランダムで取得してくる為、ここに並び替え処理を追加
        dtvTitle = dtbTitle.DefaultView
        ' Clone copies only the columns. Rows are imported one by one in the view's POSY order so
        ' the new table holds them in that physical order. This matters because Sub検索条件設定 reads
        ' Rows(i) by index, and an index ignores DefaultView.Sort. Sorting the view alone would
        ' leave the header labels in the old order.
        dtb = dtbTitle.Clone
        dtvTitle.Sort = strSortOrder
      
        Dim drwvTitle As DataRowView
        ' Enumerating a DataView follows its Sort, so each DataRowView arrives in ascending POSY
        ' order. ImportRow then copies that row's values into dtb.
        For Each drwvTitle In dtvTitle
            dtb.ImportRow(drwvTitle.Row)
        Next
        ' The old table is cleared and replaced by the sorted copy. intMax still matches, because
        ' the row count is unchanged.
        dtbTitle.Clear()
        dtbTitle = dtb
        '//ADD 20030913 END

        Call Sub検索条件設定(dtbTitle, intMax)

        dtbTitle = Nothing

        ' ''2005.11.22
        Dim radioIndex As Integer = 2
        ' Radio box 2 feeds lbl11. gintRbn2_Type picks which of the eight choice names follows the
        ' group name after two spaces. A type outside 1 to 8 leaves the text as laid out, but the
        ' label is still made visible.
        If gudtラジオボックス項目Data(radioIndex).mintFlag = 1 Then
            lbl11.Visible = True
            ' For example, with type 3 the text is mstrGbxNm, two spaces, then mstrchkNm3.
            Select Case gintRbn2_Type
                Case 1
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm1
                Case 2
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm2
                Case 3
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm3
                Case 4
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm4
                Case 5
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm5
                Case 6
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm6
                Case 7
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm7
                Case 8
                    Me.lbl11.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm8
            End Select
        End If

        ' Index 1 goes to lbl12 through gintRbn1_Type, and index 3 goes to lbl13 through
        ' gintRbn3_Type, so the label numbers do not follow the index order. These labels are only
        ' ever made visible here, never hidden.
        radioIndex = 1
        If gudtラジオボックス項目Data(radioIndex).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm1
                Case 2
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm2
                Case 3
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm3
                Case 4
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm4
                Case 5
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm5
                Case 6
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm6
                Case 7
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm7
                Case 8
                    Me.lbl12.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm8
            End Select
        End If

        radioIndex = 3
        If gudtラジオボックス項目Data(radioIndex).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm1
                Case 2
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm2
                Case 3
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm3
                Case 4
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm4
                Case 5
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm5
                Case 6
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm6
                Case 7
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm7
                Case 8
                    Me.lbl13.Text = gudtラジオボックス項目Data(radioIndex).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(radioIndex).mstrchkNm8
            End Select
        End If

        ' Column headers come from header set 1. H1 and H2 come from set 4 and depend on the
        ' grouping. If neither flag is 1, H1 and H2 keep their layout text.
        Dim intHeaderIndex As Integer = 1
        ' The flags are tested in the same order as in DataInitialize, so flag 1 wins when both
        ' are 1.
        If gintRbnFlag1 = 1 Then
            Me.lblH1.Text = gudt帳票ヘッダー項目Data(4).mstrHeaderNm1
            Me.lblH2.Text = gudt帳票ヘッダー項目Data(4).mstrHeaderNm2
        ElseIf gintRbnFlag2 = 1 Then
            Me.lblH1.Text = gudt帳票ヘッダー項目Data(4).mstrHeaderNm3
            Me.lblH2.Text = gudt帳票ヘッダー項目Data(4).mstrHeaderNm4
        End If

        ' lblH3 to lblH12 read set 1 whatever the grouping. lblH11 has its own fallback below.
        Me.lblH3.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm3
        Me.lblH4.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm4
        Me.lblH5.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm5
        Me.lblH6.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm6
        Me.lblH7.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm7
        Me.lblH8.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm8
        Me.lblH9.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm9
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm10
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm12

        ' A String compared with Nothing using = is also true for "", so an empty header name
        ' falls back to "粗利率".
        If gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm11 = Nothing Then
            Me.lblH11.Text = "粗利率"
        Else
            Me.lblH11.Text = gudt帳票ヘッダー項目Data(intHeaderIndex).mstrHeaderNm11
        End If



    End Sub

    ''' <summary>
    ''' Must get a fresh table, because adding these columns a second time throws.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        ' Clear empties the rows but leaves existing columns. That is why a second call on the
        ' same table still fails at Columns.Add.
        dtbtitle.Clear()
        ' Defaults let rows that skip TO and TOFLAG read back as "" and 0. The loader's CInt and
        ' CStr then never meet DBNull, and a TOFLAG of 0 keeps the upper bound hidden.
        dtbtitle.Columns.Add("NAME", GetType(System.String)) '画面項目名
        ' POSY is Int32, so the later DataView sort is numeric: 10 sorts after 9, not between 1
        ' and 2.
        dtbtitle.Columns.Add("POSY", GetType(System.Int32)) '位置Ｙ
        dtbtitle.Columns.Add("FROM", GetType(System.String)) '開始
        ' Lookups written as "TO" resolve to this column because DataTable matches column names
        ' without case when the match is unambiguous.
        dtbtitle.Columns.Add("To", GetType(System.String)) 'から 
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32)) 'から
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Builds one row per active print condition. intJ is raised once for every row added, so on
    ''' return it equals the row count minus one. The caller starts it at -1, which gives -1 for an
    ''' empty table. The loop runs to 28, but only cases 1 to 23 add rows.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim dtr As DataRow
        Dim i As Integer
        For i = 1 To 28
            ' Inside the With block, .gudt項目Data(i) is item i of the print range form. The text
            ' boxes are read through the full form name, which is the same object.
            With gFrmプリント範囲
                Select Case i
                    Case 1 '店舗
                        ' A store row is added when the item is flagged, or when a single store is
                        ' processed. An upper bound is added only when all stores (99999) are
                        ' processed, so a single store prints only its From value.
                        If .gudt項目Data(i).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            ' intJ is raised before the row is built. Since it starts at -1, it
                            ' always equals the index the new row gets at the end of the table.
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            ' POSY carries the item's position, which the caller later sorts on to
                            ' order the header slots.
                            dtr.Item("POSY") = .gudt項目Data(i).mintPosY
                            ' Asterisks are removed from the item name before it prints.
                            dtr.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                dtr.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                ' TOFLAG comes from the item's setting. Only a value of 1 later
                                ' shows the upper bound.
                                dtr.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtr)
                        End If
                        ' Flags 10 and 11 add a separate "自由選択" row with no range. This can come
                        ' on top of the range row added above.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            ' FROM holds the literal 自由選択, so the header slot shows that word in
                            ' place of a range. TO and TOFLAG are set explicitly to the same
                            ' values as the column defaults.
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 2 '年月
                        ' The year-month row depends on the form label's visibility, not on the
                        ' item flag.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            ' POSY still comes from item 2, so this row sorts by that item's
                            ' position even though its flag is not checked.
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 3 '日付
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The upper date bound is taken only when the To box is visible.
                            ' Otherwise TO and TOFLAG keep their defaults.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                dtr("TO") = gFrmプリント範囲.txt日付To.Text
                                dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 4 '中分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            ' The range comes from the txt大分類 boxes. The printed name comes from
                            ' item 4's mstrName.
                            dtr("FROM") = gFrmプリント範囲.txt大分類From.Text
                            dtr("TO") = gFrmプリント範囲.txt大分類To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 5 '小分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            ' Item 5 reads the txt分類 boxes. Its name likewise comes from the item
                            ' data.
                            dtr("FROM") = gFrmプリント範囲.txt分類From.Text
                            dtr("TO") = gFrmプリント範囲.txt分類To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 6 '部門
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt部門From.Text
                            dtr("TO") = gFrmプリント範囲.txt部門To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                        ' Items 1, 6, 7, 8 and 19 are the only ones that can add a 自由選択 row. The
                        ' other items ignore flags 10 and 11.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 7 '仕入先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            dtr("TO") = gFrmプリント範囲.txt仕入先To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 8 'メーカー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 9 '商品
                        ' From here through item 18, each case follows one pattern: flag 1 adds
                        ' one row from the item's own From and To boxes, and any other flag adds
                        ' nothing.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt商品From.Text
                            dtr("TO") = gFrmプリント範囲.txt商品To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 10 '得意先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt得意先From.Text
                            dtr("TO") = gFrmプリント範囲.txt得意先To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 11 '担当者
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt担当者From.Text
                            dtr("TO") = gFrmプリント範囲.txt担当者To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 12 'クラス
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtクラスTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 13 '委託区分
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt委託From.Text
                            dtr("TO") = gFrmプリント範囲.txt委託To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 14 'レポート
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtレポートTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 15 'レジ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtレジTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 16 '品番
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt品番From.Text
                            ' VB resolves names without regard to case, so txt品番to names the same
                            ' control whatever case it was declared with.
                            dtr("TO") = gFrmプリント範囲.txt品番to.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 17 'カラー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtカラーTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 18 'サイズ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtサイズTo.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 19 '季節
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt季節From.Text
                            dtr("TO") = gFrmプリント範囲.txt季節To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    ' Cases 20 to 23 each read their own numbered txt年月日 From and To pair.
                    ' Otherwise they follow the same single-row pattern.
                    Case 20
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 21
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日２To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 22
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日３To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                    Case 23
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(i).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日４To.Text
                            dtr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If
                End Select
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Fills header slots lbl1..lbl10 from the sorted condition rows, where row i goes to slot i+1.
    ''' When intmax is -1 the loop does not run and no slot is touched. Rows past index 9 are read
    ''' but match no Case, so at most ten conditions print. Visibility is only ever set to True, so
    ''' unused slots keep their layout state.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim dtrTitleM As DataRow
        Dim i As Integer
        For i = 0 To intmax

            ' The index follows the physical row order set by the sort in sub検索条件設定処理.
            dtrTitleM = dtbTitle.Rows(i) ''20040903

            Select Case i
                Case 0
                    ' TOFLAG 1 shows the lblNKara and lblNTo labels with the upper bound. Any
                    ' other value leaves them as laid out.
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        ' This line is reached only when TOFLAG is 1. Each branch of the loader
                        ' that copies mintToTxtFlag into TOFLAG also sets TO.
                        lbl1To.Text = CStr(dtrTitleM("TO"))
                    End If

                    ' The name and From always show for a filled slot, even when From is empty.
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    ' The loader has already removed any asterisks from NAME.
                    lbl1.Text = CStr(dtrTitleM("NAME"))
                    lbl1From.Text = CStr(dtrTitleM("FROM"))
                ' Cases 1 to 9 repeat Case 0 for the next slot, from lbl2 up to lbl10.
                Case 1
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(dtrTitleM("NAME"))
                    lbl2From.Text = CStr(dtrTitleM("FROM"))
                Case 2
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(dtrTitleM("NAME"))
                    lbl3From.Text = CStr(dtrTitleM("FROM"))
                Case 3
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(dtrTitleM("NAME"))
                    lbl4From.Text = CStr(dtrTitleM("FROM"))
                Case 4
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(dtrTitleM("NAME"))
                    lbl5From.Text = CStr(dtrTitleM("FROM"))
                Case 5
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(dtrTitleM("NAME"))
                    lbl6From.Text = CStr(dtrTitleM("FROM"))
                Case 6
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(dtrTitleM("TO"))
                    End If


                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(dtrTitleM("NAME"))
                    lbl7From.Text = CStr(dtrTitleM("FROM"))
                Case 7
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(dtrTitleM("NAME"))
                    lbl8From.Text = CStr(dtrTitleM("FROM"))
                Case 8
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(dtrTitleM("NAME"))
                    lbl9From.Text = CStr(dtrTitleM("FROM"))
                ' This is the last slot. For example, with intmax 11, rows 10 and 11 are read but
                ' print nowhere.
                Case 9
                    If CInt(dtrTitleM("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(dtrTitleM("TO"))
                    End If

                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(dtrTitleM("NAME"))
                    lbl10From.Text = CStr(dtrTitleM("FROM"))

            End Select
        Next
    End Sub

End Class
