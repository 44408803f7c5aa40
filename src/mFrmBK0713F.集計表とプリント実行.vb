' Builds the in-memory tables behind a stock summary printout and runs the print preparation.
' subプリント実行処理 empties the shared tables gdtbWork, gdtbBumonG and gdtbMain. It can seed gdtbMain
' with one row per store and department, or per store and maker, from the range chosen on
' gFrmプリント範囲. It then runs a chain of stage functions, each gated on the one before it succeeding,
' and advances the progress display as it goes. Afterwards gdtbMain is re-sorted into a new table,
' some rows are zeroed or copied by a per-department class, and an empty result shows a message.
' The schema methods give these tables the keys that the Rows.Find calls need, and
' subBumonG_UpDate and subBumon_Get fill rows shaped by subBumonGDataTable_Set.
Option Strict Off
Option Explicit On

Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------
    '   Module Name     : 部門グループ集計テーブルを更新する
    '   
    '   Parameter       : (INP)intType      集計タイプ
    '                     (I/O)RowB         部門グループレコード
    '                     (INP)dRow         集計元レコード
    '---------------------------------------------------------------------------------------
    Private Sub subBumonG_UpDate( _
        ByVal intType As Integer, _
        ByVal RowB As DataRow, _
        ByVal dRow As DataRow)

        ' Adds one source row's amounts onto the running DKEI and UKEI of a group row, and any
        ' intType other than 11 or 12 leaves RowB untouched. Both branches add rather than assign,
        ' so RowB must already hold numbers (the schema default 0 does this). Passing the same
        ' dRow twice counts it twice, and a DBNull in any column read here raises a conversion
        ' error.
        Select Case intType

            Case 11
                ' Example: DKEI 100 plus SZAI_TA_DKEI 20 leaves DKEI at 120.
                RowB("DKEI") = CDec(RowB("DKEI")) + CDec(dRow("SZAI_TA_DKEI"))
                RowB("UKEI") = CDec(RowB("UKEI")) + CDec(dRow("SZAI_TA_UKEI"))


            Case 12
                RowB("DKEI") = CDec(RowB("DKEI")) + CDec(dRow("SIRALL_DKEI"))
                ' Type 12 also folds URIALL_UNEBIK into UKEI. With SIRALL_UKEI 50 and
                ' URIALL_UNEBIK 5, an existing UKEI of 10 becomes 65, while DKEI gains only
                ' SIRALL_DKEI.
                RowB("UKEI") = CDec(RowB("UKEI")) + CDec(dRow("SIRALL_UKEI")) + CDec(dRow("URIALL_UNEBIK"))


        End Select

    End Sub

    '---------------------------------------------------------------------------------------
    '   Module Name     : 部門マスターを取得する
    '   
    '   Parameter       : (INP)intCD        部門コード
    '                     (OUT)RowB         部門グループレコード
    '---------------------------------------------------------------------------------------
    Private Sub subBumon_Get( _
        ByVal intCD As Integer, _
        ByVal RowB As DataRow)

        ' Looks up one department through gobjBumon, using slot 0 of its mudtBUMON array both as
        ' the search key and as the result. RowB is a reference, so the writes below land in the
        ' caller's row.
        With gobjBumon
            'ユニークデータ初期化処理

            Call .sub部門_Clear_All()
            ' The lookup key is company gintIni会社 plus the given code, set in slot 0 after the
            ' clear call.
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intCD

            ' When the lookup returns False nothing is written, so the row keeps its previous or
            ' default values. When it succeeds, GENKARITU becomes the stored percentage over 100
            ' (65 becomes 0.65), RITU starts as a copy of that fraction, and BUNRI takes the
            ' master's group number.
            If .fnc部門_get() Then
                'マスター存在時の処理
                RowB("GENKARITU") = .mudtBUMON(0).mdecGENKARITU / 100
                RowB("RITU") = CDec(RowB("GENKARITU"))
                RowB("BUNRI") = .mudtBUMON(0).mintGRUP
            End If
        End With

    End Sub
    '---------------------------------------------------------------------------------------
    '   Module Name     : ﾌﾟﾘﾝﾄ用テーブルスキーマ作成
    '
    '   Parameter       : 
    '---------------------------------------------------------------------------------------
    Private Sub subMainDataTable_Set()
        ' Defines gdtbMain, the table the printout reads. It has one row per store (TENPO) and
        ' code (CD), where CD holds a department or a maker code depending on which seeding sub
        ' filled it.
        Dim dcMyKey(1) As DataColumn

        With gdtbMain
            ' Clear removes rows only and the columns stay. Columns.Add raises an exception for a
            ' name already in the table, so this schema build works only on a table that has no
            ' columns yet.
            .Clear()

            dcMyKey(0) = .Columns.Add("TENPO", GetType(Integer))        '//店ｺｰﾄﾞ
            dcMyKey(1) = .Columns.Add("CD", GetType(Integer))        '//仕入先・部門・メーカー・・商品コード

            .Columns("TENPO").DefaultValue = 0
            .Columns("CD").DefaultValue = 0

            ' The two-part key lets Rows.Find take a (TENPO, CD) array in that order, as the
            ' seeding subs do, and it rejects a second row for the same store and code.
            .PrimaryKey = dcMyKey

            .Columns.Add("GRUP", GetType(Integer))    '//部門グループ
            .Columns("GRUP").DefaultValue = 0


            .Columns.Add("NAME", GetType(String))    '//部門名 
            .Columns("NAME").DefaultValue = ""

            ' Seven prefixes (Z, S, I, F, U, TY, TA) each get KOSU, DKEI and UKEI Decimal columns
            ' defaulting to 0. A new row therefore starts with every amount at zero, so later
            ' steps can add into it.
            .Columns.Add("Z_KOSU", GetType(Decimal))    '//個数
            .Columns("Z_KOSU").DefaultValue = 0

            .Columns.Add("Z_DKEI", GetType(Decimal))    '//売価
            .Columns("Z_DKEI").DefaultValue = 0

            .Columns.Add("Z_UKEI", GetType(Decimal))    '//売価
            .Columns("Z_UKEI").DefaultValue = 0

            .Columns.Add("S_KOSU", GetType(Decimal))    '//前期在庫個数 
            .Columns("S_KOSU").DefaultValue = 0

            .Columns.Add("S_DKEI", GetType(Decimal))    '//前期在庫売価現計 
            .Columns("S_DKEI").DefaultValue = 0

            .Columns.Add("S_UKEI", GetType(Decimal))    '//前期在庫売価現計
            .Columns("S_UKEI").DefaultValue = 0

            .Columns.Add("I_KOSU", GetType(Decimal))      '//仕入在庫個数
            .Columns("I_KOSU").DefaultValue = 0

            .Columns.Add("I_DKEI", GetType(Decimal))    '//仕入在庫売価現計 
            .Columns("I_DKEI").DefaultValue = 0

            .Columns.Add("I_UKEI", GetType(Decimal))    '//仕入在庫売価現計
            .Columns("I_UKEI").DefaultValue = 0

            .Columns.Add("F_KOSU", GetType(Decimal))    '//他処在庫個数
            .Columns("F_KOSU").DefaultValue = 0

            .Columns.Add("F_DKEI", GetType(Decimal))    '//他処在庫売価現計 
            .Columns("F_DKEI").DefaultValue = 0

            .Columns.Add("F_UKEI", GetType(Decimal))    '//他処在庫売価現計
            .Columns("F_UKEI").DefaultValue = 0

            .Columns.Add("U_KOSU", GetType(Decimal))    '//売上在庫個数
            .Columns("U_KOSU").DefaultValue = 0

            .Columns.Add("U_DKEI", GetType(Decimal))    '//売上在庫売価現計 
            .Columns("U_DKEI").DefaultValue = 0

            .Columns.Add("U_UKEI", GetType(Decimal))    '//売上在庫売価現計
            .Columns("U_UKEI").DefaultValue = 0

            .Columns.Add("TY_KOSU", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_KOSU").DefaultValue = 0

            .Columns.Add("TY_DKEI", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_DKEI").DefaultValue = 0

            .Columns.Add("TY_UKEI", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_UKEI").DefaultValue = 0

            .Columns.Add("TA_KOSU", GetType(Decimal))    '//帳簿在庫
            .Columns("TA_KOSU").DefaultValue = 0

            .Columns.Add("TA_DKEI", GetType(Decimal))    '//帳簿在庫（伝発後）
            .Columns("TA_DKEI").DefaultValue = 0

            .Columns.Add("TA_UKEI", GetType(Decimal))    '//帳簿在庫（伝発後）
            .Columns("TA_UKEI").DefaultValue = 0

        End With
    End Sub
    '---------------------------------------------------------------------------------------
    '   Module Name     : ﾜｰｸテーブルスキーマ作成
    '
    '   Parameter       : 
    '---------------------------------------------------------------------------------------
    Private Sub subWorkDataTable_Set()
        ' Defines gdtbWork with the same seven groups of amount columns as gdtbMain, but with a
        ' finer four-part key of store, department, maker and item and no NAME column. SYOHN is
        ' Long, while the other key parts are Integer.
        Dim dcMyKey(3) As DataColumn

        With gdtbWork
            .Clear()

            dcMyKey(0) = .Columns.Add("TENPO", GetType(Integer))        '//店ｺｰﾄﾞ
            dcMyKey(1) = .Columns.Add("BUMON", GetType(Integer))        '//部門コード
            dcMyKey(2) = .Columns.Add("MAKER", GetType(Integer))        '//メーカーコード
            dcMyKey(3) = .Columns.Add("SYOHN", GetType(Long))          '//商品コード

            .Columns("TENPO").DefaultValue = 0
            .Columns("BUMON").DefaultValue = 0
            .Columns("MAKER").DefaultValue = 0
            .Columns("SYOHN").DefaultValue = 0

            ' Rows.Find on this table needs all four values in TENPO, BUMON, MAKER, SYOHN order,
            ' and no two rows may share all four.
            .PrimaryKey = dcMyKey

            .Columns.Add("GRUP", GetType(Integer))    '//部門・仕入先・メーカー・商品グループ１
            .Columns("GRUP").DefaultValue = 0

            .Columns.Add("Z_KOSU", GetType(Decimal))    '//個数
            .Columns("Z_KOSU").DefaultValue = 0

            .Columns.Add("Z_DKEI", GetType(Decimal))    '//売価
            .Columns("Z_DKEI").DefaultValue = 0

            .Columns.Add("Z_UKEI", GetType(Decimal))    '//売価
            .Columns("Z_UKEI").DefaultValue = 0

            .Columns.Add("S_KOSU", GetType(Decimal))    '//前期在庫個数 
            .Columns("S_KOSU").DefaultValue = 0

            .Columns.Add("S_DKEI", GetType(Decimal))    '//前期在庫売価現計 
            .Columns("S_DKEI").DefaultValue = 0

            .Columns.Add("S_UKEI", GetType(Decimal))    '//前期在庫売価現計
            .Columns("S_UKEI").DefaultValue = 0

            .Columns.Add("I_KOSU", GetType(Decimal))      '//仕入在庫個数
            .Columns("I_KOSU").DefaultValue = 0

            .Columns.Add("I_DKEI", GetType(Decimal))    '//仕入在庫売価現計 
            .Columns("I_DKEI").DefaultValue = 0

            .Columns.Add("I_UKEI", GetType(Decimal))    '//仕入在庫売価現計
            .Columns("I_UKEI").DefaultValue = 0

            .Columns.Add("F_KOSU", GetType(Decimal))    '//他処在庫個数
            .Columns("F_KOSU").DefaultValue = 0

            .Columns.Add("F_DKEI", GetType(Decimal))    '//他処在庫売価現計 
            .Columns("F_DKEI").DefaultValue = 0

            .Columns.Add("F_UKEI", GetType(Decimal))    '//他処在庫売価現計
            .Columns("F_UKEI").DefaultValue = 0

            .Columns.Add("U_KOSU", GetType(Decimal))    '//売上在庫個数
            .Columns("U_KOSU").DefaultValue = 0

            .Columns.Add("U_DKEI", GetType(Decimal))    '//売上在庫売価現計 
            .Columns("U_DKEI").DefaultValue = 0

            .Columns.Add("U_UKEI", GetType(Decimal))    '//売上在庫売価現計
            .Columns("U_UKEI").DefaultValue = 0

            .Columns.Add("TY_KOSU", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_KOSU").DefaultValue = 0

            .Columns.Add("TY_DKEI", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_DKEI").DefaultValue = 0

            .Columns.Add("TY_UKEI", GetType(Decimal))    '//帳簿在庫
            .Columns("TY_UKEI").DefaultValue = 0

            .Columns.Add("TA_KOSU", GetType(Decimal))    '//帳簿在庫
            .Columns("TA_KOSU").DefaultValue = 0

            .Columns.Add("TA_DKEI", GetType(Decimal))    '//帳簿在庫（伝発後）
            .Columns("TA_DKEI").DefaultValue = 0

            .Columns.Add("TA_UKEI", GetType(Decimal))    '//帳簿在庫（伝発後）
            .Columns("TA_UKEI").DefaultValue = 0

        End With
    End Sub
    '---------------------------------------------------------------------------------------
    '   Module Name     : 部門グループ集計テーブルスキーマ作成
    '
    '   Parameter       : 
    '---------------------------------------------------------------------------------------
    Private Sub subBumonGDataTable_Set()
        ' Defines gdtbBumonG with one row per store and department. It holds the columns
        ' subBumon_Get fills (GENKARITU, RITU, BUNRI) and the DKEI and UKEI totals that
        ' subBumonG_UpDate adds into.
        Dim dcMyKey(1) As DataColumn

        With gdtbBumonG
            .Clear()

            dcMyKey(0) = .Columns.Add("TENPO", GetType(Integer))        '//店ｺｰﾄﾞ
            .Columns("TENPO").DefaultValue = 0
            dcMyKey(1) = .Columns.Add("BUMON", GetType(Integer))        '//部門コード
            .Columns("BUMON").DefaultValue = 0
            .PrimaryKey = dcMyKey

            ' BUNRI is Decimal although subBumon_Get stores an integer group number in it; the
            ' DataRow converts the value when it is assigned.
            .Columns.Add("BUNRI", GetType(Decimal))    '//部門分離率
            .Columns("BUNRI").DefaultValue = 0
            .Columns.Add("GENKARITU", GetType(Decimal))    '//原価率
            .Columns("GENKARITU").DefaultValue = 0
            .Columns.Add("ZKUBN", GetType(Decimal))    '//雑区分
            .Columns("ZKUBN").DefaultValue = 0
            .Columns.Add("DKEI", GetType(Decimal))    '//売価更正現計
            .Columns("DKEI").DefaultValue = 0
            .Columns.Add("UKEI", GetType(Decimal))    '//売上現計
            .Columns("UKEI").DefaultValue = 0
            .Columns.Add("RITU", GetType(Decimal))    '//分離率
            .Columns("RITU").DefaultValue = 0
        End With
    End Sub
    '********************************************************************************
    '    機能　：　プリント実行処理を行う。                             
    '                                                                
    '    引数　：　なし                                              
    '********************************************************************************
    Private Sub subプリント実行処理()

        Dim blnContinue As Boolean
        Dim strSort As String
        Dim dv As DataView
        Dim drv As DataRowView
        Dim dtbTemp As DataTable
        Dim i As Integer
        Dim intBumonZkubn As Integer
        Dim dRow As DataRow

        'ソート順設定
        strSort = "TENPO , GRUP , CD "

        ' Each stage runs only while blnContinue is still True, so the first stage that returns False
        ' skips all later stages. The progress reset at the end still runs.
        blnContinue = True

        ' All progress updates go through gFrmプリント範囲.CntFP. Index 0 of mcntFPintPbar is set to 10
        ' here and back to 0 at the end, while index 1 steps from 1 to 10 as the stages advance.
        ' cntsubFP_Disp(6) follows each change of the indices, and cntsubFP_Disp(5) follows each
        ' change of mcntFPstrMsg.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 10
            .CntFP.mcntFPintPbar(1) = 1
            Call .CntFP.cntsubFP_Disp(6)

            ' Message 37 is fetched as the progress text. If the fetch fails the text keeps its
            ' old value, yet it is still redisplayed below.
            With gobjCommDB
                'プリント中メッセージ取得処理
                If .FncGET_MSG(37, 37) Then

                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1

                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            End With

            ' Removing the slashes turns the From date text into one integer made of its digits in
            ' order. CInt raises an error if anything non-numeric remains.
            gintDate = CInt(Replace(.txt日付From.Text, "/", ""))

            ' The date helper gets the week start, period start and closing day from globals, plus
            ' a one-day range whose start and end are both gintDate. Its two range functions then
            ' fill its fields, and the start field read below becomes gintDateSK.
            With gobj日付管理
                .mint週開始 = gintIni週開始曜日
                .mint期首 = gint期首
                .mint締日 = gint締日
                .mintStartDate = gintDate
                .mintEndDate = gintDate
                .Fnc日付範囲取得()
                .Fnc年月範囲取得()

            End With

            gintDateSK = gobj日付管理.mintStart年日付


            ' All three shared tables lose their rows so nothing from an earlier run survives;
            ' their columns and keys remain.
            gdtbWork.Clear()

            gdtbBumonG.Clear()

            gdtbMain.Clear()


            'メインデータテーブル作成処理
            If gudt項目Data(0).mintFlag = 2 Then
                ' Seeding runs only when gudt項目Data(0).mintFlag is 2. gintRbnFlag1 is tested
                ' first, so if both flags are 1 the department seed wins; if neither is 1,
                ' gdtbMain gets no seed rows here.
                If gintRbnFlag1 = 1 Then
                    gobjBumon.mintKaisya = gintIni会社
                    Call subMainTable_New_Set_Bumon()
                ElseIf gintRbnFlag2 = 1 Then
                    gobjMaker.mintKaisya = gintIni会社
                    Call subMainTable_New_Set_maker()
                End If
            End If

            '期間データ取得
            If blnContinue Then

                .CntFP.mcntFPintPbar(1) = 2
                Call .CntFP.cntsubFP_Disp(6)

                blnContinue = Fnc期間データ取得()
            End If

            If blnContinue Then

                .CntFP.mcntFPintPbar(1) = 3
                Call .CntFP.cntsubFP_Disp(6)

                ' gint処理タイプ 0 selects Fncプリント棚卸取得 and any other value selects Fncプリント在庫取得. A False
                ' from either one stops the chain.
                If gint処理タイプ = 0 Then
                    If Fncプリント棚卸取得() = False Then
                        blnContinue = False
                    End If
                Else
                    If Fncプリント在庫取得() = False Then
                        blnContinue = False
                    End If
                End If

            End If

            '　売価還元期首在庫取得処理
            If blnContinue Then

                .CntFP.mcntFPintPbar(1) = 4
                Call .CntFP.cntsubFP_Disp(6)

                blnContinue = Fnc売価還元期首()
            End If

            '　売価還元データ取得処理
            If blnContinue Then

                .CntFP.mcntFPintPbar(1) = 5
                Call .CntFP.cntsubFP_Disp(6)

                blnContinue = Fnc売価還元データ()
            End If

            If blnContinue Then
                .CntFP.mcntFPintPbar(1) = 6
                Call .CntFP.cntsubFP_Disp(6)

                blnContinue = Fnc売価還元_Main()
            End If

            If blnContinue Then
                .CntFP.mcntFPintPbar(1) = 7
                Call .CntFP.cntsubFP_Disp(6)

                blnContinue = FncWork_To_Main()
            End If

            If blnContinue Then
                .CntFP.mcntFPintPbar(1) = 8
                Call .CntFP.cntsubFP_Disp(6)

                ' Setting the view's sort does not reorder gdtbMain itself. So the rows are
                ' imported one by one, in view order, into an empty clone with the same columns
                ' and key, and that clone replaces gdtbMain. With sort TENPO, GRUP, CD, rows
                ' (1,2,5) and (1,1,9) come out as (1,1,9) then (1,2,5). The old table is cleared
                ' after the copy, so anything still holding it sees no rows.
                dv = gdtbMain.DefaultView
                dtbTemp = gdtbMain.Clone()
                dv.Sort = strSort

                For Each drv In dv

                    dtbTemp.ImportRow(drv.Row)

                Next

                gdtbMain.Clear()
                gdtbMain = dtbTemp

            End If
            '部門雑区分が売価の行の税抜計と帳簿金額を0にする
            If blnContinue Then
                .CntFP.mcntFPintPbar(1) = 9
                Call .CntFP.cntsubFP_Disp(6)

                '当年伝発後 当年伝発後 雑区分が売価または水処理の時　救出したデータを0クリア
                If gintBumonZkubn = 1 And gint処理タイプ = 0 Then
                    ' Each row's CD is passed to FncBumonZkubn_Get. Class 1 copies the TY amounts
                    ' into TA, classes 2 and 3 zero both TY and TA, and class 0 or any other value
                    ' leaves the row alone. Example: a class 1 row with TY_DKEI 300 and TA_DKEI
                    ' 250 ends with TA_DKEI 300.
                    For i = 0 To gdtbMain.Rows.Count - 1
                        dRow = gdtbMain.Rows(i)
                        intBumonZkubn = FncBumonZkubn_Get(CInt(dRow("CD")))

                        Select Case intBumonZkubn
                            Case 0
                            Case 1
                                dRow("TA_KOSU") = CDec(dRow("TY_KOSU"))
                                dRow("TA_DKEI") = CDec(dRow("TY_DKEI"))
                                dRow("TA_UKEI") = CDec(dRow("TY_UKEI"))
                            Case 2, 3
                                dRow("TA_KOSU") = 0
                                dRow("TY_KOSU") = 0
                                dRow("TA_DKEI") = 0
                                dRow("TY_DKEI") = 0
                                dRow("TA_UKEI") = 0
                                dRow("TY_UKEI") = 0
                            Case Else

                        End Select
                    Next

                End If

            End If


            If blnContinue Then
                .CntFP.mcntFPintPbar(1) = 10
                Call .CntFP.cntsubFP_Disp(6)

                ' mdecRec_Cnt keeps the final row count. The no-data path runs only when it is 0,
                ' showing message 15 if that message can be fetched.
                mdecRec_Cnt = gdtbMain.Rows.Count()
                If mdecRec_Cnt = 0 Then

                    With gobjCommDB
                        'データなしメッセージ設定、表示処理
                        If .FncGET_MSG(15, 15) Then

                            MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)

                        End If
                    End With

                    ' Focus returns to the store From box when it is enabled, otherwise to the
                    ' date From box, and the step index is reset to 0.
                    If gFrmプリント範囲.txt店舗From.Enabled Then
                        gFrmプリント範囲.txt店舗From.Focus()

                    Else
                        gFrmプリント範囲.txt日付From.Focus()

                    End If

                    .CntFP.mcntFPintPbar(1) = 0
                    Call .CntFP.cntsubFP_Disp(6)

                End If
            End If

        End With

        ' Runs whether or not the chain stopped early. It resets the progress range to 0, blanks
        ' the message and repaints the control.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 0
        Call gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()
    End Sub

    '********************************************************************************
    '        機能　：　集計用テーブルに初期情報をセットする（店別部門別）           
    '********************************************************************************
    Private Sub subMainTable_New_Set_Bumon()
        Dim i As Integer
        Dim i_Max As Integer
        Dim strSTENPO_CD As String
        Dim strSBUMON_CD As String

        '条件文作成処理
        strSTENPO_CD = ""
        strSBUMON_CD = ""

        ' Builds two condition fragments from the range form: one on A.CD for stores and one on
        ' B.CD for departments. Each is a BETWEEN, an IN list or empty (no filter). They go to
        ' gobjBumon.FncBUMON_DT_Get_Print to fill gdtbBumon_Sub, which is then merged into
        ' gdtbMain.
        With gFrmプリント範囲

            'ダイアログ印刷範囲の部門項目の場合
            If gudt項目Data(1).mintFlag = 1 Then

                ' Builds a BETWEEN on the typed From and To values. When gintIni処理店舗 is not 99999,
                ' both bounds are the From value, so only one store is selected: From text 12
                ' gives BETWEEN 12 AND 12. CInt(Int(...)) requires numeric text.
                If gintIni処理店舗 = 99999 Then

                    strSTENPO_CD = " AND A.CD BETWEEN  " & CInt(Int(.txt店舗From.Text)) & " AND " & CInt(Int(.txt店舗To.Text))

                Else

                    strSTENPO_CD = " AND A.CD BETWEEN  " & CInt(Int(.txt店舗From.Text)) & " AND " & CInt(Int(.txt店舗From.Text))

                End If

            Else
                'かな範囲の部門項目の場合
                i_Max = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

                ' Flags 10 and 11 build an IN list from the ticked entries of the selection form.
                ' The list starts with 0 so it stays valid even when nothing is ticked. Ticked
                ' codes 3 and 7 give " AND A.CD IN ( 0 ,3,7 ) ". Any other flag leaves the
                ' fragment empty.
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then

                    strSTENPO_CD = " AND A.CD IN ( 0 "

                    For i = 0 To i_Max - 1

                        If .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL Then
                            strSTENPO_CD = strSTENPO_CD & "," & Format(.gFrm店舗選択.mudtTENPO_SET(i).intCd, "####")
                        End If

                    Next i

                    strSTENPO_CD = strSTENPO_CD & " ) "

                End If

            End If

            ' The department fragment follows the same rules, driven by gudt項目Data(6), except that
            ' its BETWEEN always uses both From and To.
            If gudt項目Data(6).mintFlag = 1 Then

                strSBUMON_CD = " AND B.CD BETWEEN  " & CInt(Int(.txt部門From.Text)) & " AND " & CInt(Int(.txt部門To.Text))

            Else
                'かな範囲の部門項目の場合
                i_Max = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then

                    strSBUMON_CD = " AND B.CD IN ( 0 "

                    For i = 0 To i_Max - 1

                        If .gFrm部門選択.mudtBUMON_SET(i).blnBSEL Then

                            strSBUMON_CD = strSBUMON_CD & "," & Format(.gFrm部門選択.mudtBUMON_SET(i).intCd, "####")

                        End If
                    Next i

                    strSBUMON_CD = strSBUMON_CD & " ) "

                End If

            End If
            ' gdtbBumon_Sub loses its rows before the fetch call fills it.
            gdtbBumon_Sub.Clear()

            Call gobjBumon.FncBUMON_DT_Get_Print(gdtbBumon_Sub, True, True, strSTENPO_CD, strSBUMON_CD)

            Call subMainTable_New_Set_Bumon_Sub()

        End With

    End Sub

    ''' <summary>
    ''' Adds one gdtbMain row per distinct (TENPO, BUMON) pair in gdtbBumon_Sub, with CD from BUMON,
    ''' GRUP from BUNRI and NAME copied. When a pair repeats, the first row wins and later ones are
    ''' skipped, so no key violation occurs. Amount columns keep their default of 0, and CInt or
    ''' CStr raise an error on a DBNull in the columns read.
    ''' </summary>
    Private Sub subMainTable_New_Set_Bumon_Sub()

        Dim i As Integer
        Dim i_Max As Integer
        Dim dRow As DataRow
        Dim kRow As DataRow
        Dim KEY(1) As Object

        i_Max = gdtbBumon_Sub.Rows.Count()

        For i = 0 To i_Max - 1

            dRow = gdtbBumon_Sub.Rows(i)

            KEY(0) = CInt(dRow("TENPO"))
            KEY(1) = CInt(dRow("BUMON"))

            ' KEY order must match gdtbMain's primary key: TENPO first, then CD.
            kRow = gdtbMain.Rows.Find(KEY)

            If kRow Is Nothing Then

                kRow = gdtbMain.NewRow

                kRow("TENPO") = CInt(dRow("TENPO"))
                kRow("CD") = CInt(dRow("BUMON"))
                kRow("GRUP") = CInt(dRow("BUNRI"))
                kRow("NAME") = CStr(dRow("NAME"))

                gdtbMain.Rows.Add(kRow)

            End If

        Next i

    End Sub

    '********************************************************************************
    '        機能　：　集計用テーブルに初期情報をセットする（店別メーカー別）           
    '********************************************************************************
    Private Sub subMainTable_New_Set_maker()
        Dim i As Integer
        Dim i_Max As Integer
        Dim strSTENPO_CD As String
        Dim strSMaker_CD As String

        '条件文作成処理
        strSTENPO_CD = ""
        strSMaker_CD = ""

        ' Builds filters the same way as the department version. Here the maker fragment on B.CD
        ' is driven by gudt項目Data(8) and by the maker selection form's blnSEL flags. The fragments
        ' go to gobjMaker.FncMAKER_DT_Get_Print, which fills gdtbMaker_Sub.
        With gFrmプリント範囲

            'ダイアログ印刷範囲の部門項目の場合
            If gudt項目Data(1).mintFlag = 1 Then

                If gintIni処理店舗 = 99999 Then

                    strSTENPO_CD = " AND A.CD BETWEEN  " & CInt(Int(.txt店舗From.Text)) & " AND " & CInt(Int(.txt店舗To.Text))

                Else

                    strSTENPO_CD = " AND A.CD BETWEEN  " & CInt(Int(.txt店舗From.Text)) & " AND " & CInt(Int(.txt店舗From.Text))

                End If

            Else
                'かな範囲の部門項目の場合
                i_Max = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then

                    strSTENPO_CD = " AND A.CD IN ( 0 "

                    For i = 0 To i_Max - 1

                        If .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL Then
                            strSTENPO_CD = strSTENPO_CD & "," & Format(.gFrm店舗選択.mudtTENPO_SET(i).intCd, "####")
                        End If

                    Next i

                    strSTENPO_CD = strSTENPO_CD & " ) "

                End If

            End If

            If gudt項目Data(8).mintFlag = 1 Then

                strSMaker_CD = " AND B.CD BETWEEN  " & CInt(Int(.txtメーカーFrom.Text)) & " AND " & CInt(Int(.txtメーカーTo.Text))

            Else
                'かな範囲の部門項目の場合
                i_Max = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then

                    strSMaker_CD = " AND B.CD IN ( 0 "

                    For i = 0 To i_Max - 1

                        If .gFrmメーカー選択.mudtmaker_SET(i).blnSEL Then

                            strSMaker_CD = strSMaker_CD & "," & Format(.gFrmメーカー選択.mudtmaker_SET(i).intCd, "####")

                        End If
                    Next i

                    strSMaker_CD = strSMaker_CD & " ) "

                End If

            End If
            gdtbMaker_Sub.Clear()

            Call gobjMaker.FncMAKER_DT_Get_Print(gdtbMaker_Sub, True, True, strSTENPO_CD, strSMaker_CD)

            Call subMainTable_New_Set_Maker_Sub()

        End With

    End Sub

    ''' <summary>
    ''' Works like the department merge but keyed on (TENPO, MAKER). GRUP is always 0 for maker
    ''' rows, so the later sort orders them by store and maker code only.
    ''' </summary>
    Private Sub subMainTable_New_Set_Maker_Sub()

        Dim i As Integer
        Dim i_Max As Integer
        Dim dRow As DataRow
        Dim kRow As DataRow
        Dim KEY(1) As Object

        i_Max = gdtbMaker_Sub.Rows.Count()

        For i = 0 To i_Max - 1

            dRow = gdtbMaker_Sub.Rows(i)

            KEY(0) = CInt(dRow("TENPO"))
            KEY(1) = CInt(dRow("MAKER"))

            kRow = gdtbMain.Rows.Find(KEY)

            If kRow Is Nothing Then

                kRow = gdtbMain.NewRow

                kRow("TENPO") = CInt(dRow("TENPO"))
                kRow("CD") = CInt(dRow("MAKER"))
                kRow("GRUP") = 0
                kRow("NAME") = CStr(dRow("NAME"))

                gdtbMain.Rows.Add(kRow)

            End If

        Next i

    End Sub


End Class
