Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : 棚卸報告書Ｆ グローバル定義
'*　@機能説明  : 設定値・データテーブル・画面定義配列・共通オブジェクト・共通関数
'***********************************************************************************
Public Module modBK0713F

    '==================================================================
    ' プログラム情報
    '==================================================================
    Public Const gstrPGMID As String = "BK0713F"
    ''' <summary>
    ''' Set to "" rather than left as Nothing, so string methods such as Trim or Length can be
    ''' called on these fields before any value is assigned without raising a
    ''' NullReferenceException.
    ''' </summary>
    Public gstrVER As String = ""
    Public gstrAPL_PATH As String = ""
    Public gHeaderTitle As String = ""
    Public gstrPrinterNm As String = ""

    ''' <summary>
    ''' ヘッダー欄1の名称。初期設定ファイルの名称をそのまま使う。
    ''' </summary>
    Public ReadOnly Property gstrName As String
        Get
            ' Reads gstrIni名称 at each access instead of holding a copy, so a later change to that
            ' field shows up here at once.
            Return gstrIni名称
        End Get
    End Property

    '==================================================================
    ' 初期設定ファイルの値
    '==================================================================
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    '==================================================================
    ' その他名・システムの設定値
    '==================================================================
    Public gintIni棚卸Type As Integer
    Public gintIni棚卸補正 As Integer
    Public gint粗利率タイプ As Integer
    Public gintBumonZkubn As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    '==================================================================
    ' 処理中の値
    '==================================================================
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint処理タイプ As Integer
    Public gintPrintType As Integer
    Public gintDate As Integer
    Public gintDateSK As Integer
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintTENPO As Integer
    Public gintBUMON As Integer
    Public gintMAKER As Integer
    Public glngSYOHN As Long

    '==================================================================
    ' データテーブル
    '==================================================================
    Public gdtbMain As New DataTable
    ''' <summary>
    ''' Each table is created once with the module and shared by every caller, so rows and columns
    ''' stay from one use to the next until some code clears or replaces them.
    ''' </summary>
    Public gdtbWork As New DataTable
    Public gdtbBumonG As New DataTable
    Public gdtbBumon_Sub As New DataTable
    Public gdtbMaker_Sub As New DataTable

    '==================================================================
    ' 画面定義の構造体
    '==================================================================
    Public Structure udt項目Data
        ''' <summary>
        ''' Structure fields cannot carry initialisers, so the String members here start as Nothing,
        ''' not "" like the module-level strings above. Code that reads an element nobody has filled
        ''' must allow for that.
        ''' </summary>
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' チェックボックス・ラジオボタンのグループ定義（選択肢は6つ、名称は8つまで）
    ''' </summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' Only the first six names have position and flag fields, and there are only two
        ''' checked-state flags, so mstrchkNm7 and mstrchkNm8 carry text alone.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mblnchkNm2Flag As Boolean
        Dim mblnchkNm3Flag As Boolean
        Dim mblnchkNm4Flag As Boolean
        Dim mblnchkNm5Flag As Boolean
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm1 As String
        Dim mstrchkNm2 As String
        Dim mstrchkNm3 As String
        Dim mstrchkNm4 As String
        Dim mstrchkNm5 As String
        Dim mstrchkNm6 As String
        Dim mstrchkNm7 As String
        Dim mstrchkNm8 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2_Chk As Boolean
    End Structure

    ''' <summary>
    ''' A fixed set of thirty header names per report. The count cannot change without editing the
    ''' structure, and every name that is not set stays Nothing.
    ''' </summary>
    Public Structure udt帳票ヘッダー項目Data
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    Public Structure udtCommandData
        Dim mstrCommand As String
    End Structure

    '==================================================================
    ' 画面定義の配列（項目は 0-23 を使い、帳票は 28 まで読む）
    '==================================================================
    Public gudt項目Data(28) As udt項目Data
    Public gudtチェックボックス項目Data(3) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData

    '==================================================================
    ' ファンクションキーの色
    '==================================================================
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    '==================================================================
    ' 接続・共通オブジェクト
    '==================================================================
    Public mcnnMate As New Npgsql.NpgsqlConnection

    ''' <summary>
    ''' All these objects, forms included, are built together the first time any member of the
    ''' module is used. Each one is the single shared instance that the whole program reaches
    ''' through these fields.
    ''' </summary>
    Public gobjCommDB As New cls共通処理
    Public gobjTenpo As New clsTENPO
    Public gobjDbnri As New clsNRI
    ''' <summary>
    ''' Same class as gobjDbnri but a separate instance, so each one keeps its own state.
    ''' </summary>
    Public gobjBunri As New clsNRI
    Public gobjBumon As New clsBUMON
    Public gobjTanto As New clsTANTO
    Public gobjSiire As New clsSIIRE
    Public gobjMaker As New clsMAKER
    Public gobjSyohn As New clsSYOHN
    Public gobjKmf As New clsKMF
    Public gobjClass As New clsCLASS
    Public gobjSname As New clsSNAME
    Public gobjRegmf As New clsREGMF
    Public gobjSystm As New clsSYSTM
    Public gobj日付管理 As New cls日付管理
    Public gobj4Out5in As New cls4Out5in
    Public gobjPassWord As New FrmPassWord

    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲

    ''' <summary>
    ''' 帳票の進捗表示に使うプリント範囲画面のファンクションキーパネル
    ''' </summary>
    Public ReadOnly Property gcntFP As cntFkeyPanel86.cntFkeyPanel86
        Get
            ' Looks the panel up on every read, so it refers to the panel of whichever form
            ' gFrmプリント範囲 holds at that moment.
            Return gFrmプリント範囲.CntFP
        End Get
    End Property

    '==================================================================
    ' 部門の雑区分
    '==================================================================
    Private mdicBumonZkubn As New Dictionary(Of Integer, Integer)

    '***********************************************************************************
    '*　@機能      : SubBumonZkubn_Get
    '*　@機能説明  : 会社の全部門の雑区分を読み込む
    '***********************************************************************************
    Public Sub SubBumonZkubn_Get()
        ' Cleared first, so a reload leaves no entry for a department that is no longer in the
        ' table for this company.
        mdicBumonZkubn.Clear()
        ' The query runs on gobjCommDB.mcnnMate, which must already be open, because Npgsql throws
        ' on a closed connection. The parameter is added under the name kaisya and matches @kaisya
        ' in the SQL text.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT cd, zkubn FROM bumon WHERE kaisya = @kaisya", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", gintIni会社)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    ' The indexer overwrites an existing entry instead of throwing on a repeated
                    ' cd, so the last row read wins. A NULL in cd or zkubn makes CInt throw, and
                    ' the dictionary then holds only the rows read before it.
                    mdicBumonZkubn(CInt(rdr("cd"))) = CInt(rdr("zkubn"))
                End While
            End Using
        End Using
    End Sub

    '***********************************************************************************
    '*　@機能      : FncBumonZkubn_Get
    '*　@戻り値    : 部門の雑区分（読み込まれていない部門は 0）
    '***********************************************************************************
    Public Function FncBumonZkubn_Get(ByVal intCD As Integer) As Integer
        ' On a miss, TryGetValue itself writes 0 to intZkubn. A department whose zkubn is 0 and a
        ' department that was never loaded therefore give the same answer.
        Dim intZkubn As Integer = 0
        mdicBumonZkubn.TryGetValue(intCD, intZkubn)
        Return intZkubn
    End Function

    '***********************************************************************************
    '*　@機能      : 名称取得（店舗・部門・メーカー）
    '*　@戻り値    : マスターの名称（該当なしは ""）
    '***********************************************************************************
    Public Function FncTenpo_Nm_Get(ByVal intCD As Integer) As String
        ' Each SQL text must use exactly @kaisya and @cd, because FncMaster_Nm_Get binds those two
        ' names and no others.
        Return FncMaster_Nm_Get("SELECT name FROM tenpo WHERE kaisya = @kaisya AND cd = @cd", intCD)
    End Function

    Public Function fncBUMON_Nm_Get(ByVal intCD As Integer) As String
        Return FncMaster_Nm_Get("SELECT name FROM bumon WHERE kaisya = @kaisya AND cd = @cd", intCD)
    End Function

    Public Function fncMAKER_Nm_Get(ByVal intCD As Integer) As String
        Return FncMaster_Nm_Get("SELECT name FROM maker WHERE kaisya = @kaisya AND cd = @cd", intCD)
    End Function

    Private Function FncMaster_Nm_Get(ByVal strSQL As String, ByVal intCD As Integer) As String
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", gintIni会社)
            cmd.Parameters.AddWithValue("cd", intCD)
            ' ExecuteScalar gives the first column of the first row. It returns Nothing when no
            ' row matches, DBNull when the name column is NULL, and the first row's value when
            ' several rows match.
            Dim objName As Object = cmd.ExecuteScalar()
            If objName Is Nothing OrElse IsDBNull(objName) Then Return ""
            ' TrimEnd drops trailing blanks, so a padded "本店   " comes back as "本店"; leading
            ' spaces stay.
            Return CStr(objName).TrimEnd
        End Using
    End Function

    '***********************************************************************************
    '*　@機能      : Fnc4Out5In
    '*　@戻り値    : 四捨五入した整数（0 から遠い方へ丸める）
    '***********************************************************************************
    Public Function Fnc4Out5In(ByVal decData As Decimal) As Decimal
        ' AwayFromZero turns 2.5 into 3 and -2.5 into -3, where the default Math.Round would give
        ' 2 and -2; 2.4 still becomes 2. The result stays Decimal, so callers that need an integer
        ' type must convert it.
        Return Math.Round(decData, 0, MidpointRounding.AwayFromZero)
    End Function

    '***********************************************************************************
    '*　@機能      : fncFont
    '*　@戻り値    : 日本語が表示できる書体（Windows は MS UI Gothic、Linux の Mono は IPA ゴシック）
    '***********************************************************************************
    Friend Function fncFont(ByVal sngSize As Single, ByVal style As FontStyle) As Font
        ' The search runs only on the first call. The chosen name is cached in mstrFontName and
        ' reused, so a font installed later is not noticed while the program runs.
        If mstrFontName Is Nothing Then
            ' Fallback that is kept when none of the listed names is installed.
            mstrFontName = FontFamily.GenericSansSerif.Name
            ' The first installed name in this order wins, so MS UI Gothic is preferred over the
            ' IPA fonts wherever both exist.
            For Each strName As String In New String() {"MS UI Gothic", "IPAGothic", "IPAPGothic"}
                ' Names are compared against every installed family, ignoring case.
                If Array.Exists(FontFamily.Families, Function(f) String.Compare(f.Name, strName, True) = 0) Then
                    mstrFontName = strName
                    Exit For
                End If
            Next
        End If
        ' A new Font is made on every call, and since Font is IDisposable the caller owns the
        ' returned object.
        Return New Font(mstrFontName, sngSize, style)
    End Function
    ''' <summary>
    ''' Nothing means the search has not run yet; after the first call it always holds a name.
    ''' </summary>
    Private mstrFontName As String

End Module
