' Gathers figures for a report from a shared aggregation dialog, rolls them into summary tables,
' and handles events from the print range form. Each data routine (period, inventory, stock,
' opening figures and retail-method data) resets or fills the dialog's parameter arrays, shows it
' modally and, unless cancelled, passes a mode number (1, 2, 3, 11 or 12) to
' subdtbData_To_dtbWork_Syori. FncWork_To_Main then sums gdtbWork rows into gdtbMain under store
' and code keys. Fnc売価還元_Main first computes a cost ratio for each row of gdtbBumonG and then uses
' those ratios to fill the cost columns of gdtbWork, so the two steps must run in that order.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

Partial Public Class mFrmBK0713F
	Inherits System.Windows.Forms.Form

#Region "グローバル変数"
    '---< 各処理用項目定義 >---
    '＜―＞'帳票ヘッダー項目定義変換処理
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Copies strData(1) to strData(30) into header names 1 to 30 of entry intI; strData(0) is
        ' not read, and strData needs an upper bound of at least 30 or an IndexOutOfRangeException
        ' is raised.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    '=========================================================================
    ' 処 理 名 : Workからdtbへの書き込み処理
    ' 関 数 名 : FncWork_To_Main
    ' 処理説明 : 
    ' 引    数 : for read
    ' 戻 り 値 : True ： 計算出来た
    '=========================================================================
    Private Function FncWork_To_Main() As Boolean
        '初期処理
        Dim objKey(1) As Object
        Dim lngTENPO As Integer
        Dim lngBUMON As Integer
        Dim lngGRUP As Integer
        Dim RowW As DataRow
        Dim dtbRow As DataRow
        Dim strNAME As String
        Dim K As Integer
        ' Nothing later in this function sets the result to False, so the function returns True
        ' whenever it finishes without an exception.
        FncWork_To_Main = True     'True:normal,False:error
        '
        lngTENPO = 0
        lngBUMON = 0
        lngGRUP = 0
        strNAME = ""
        For K = 0 To gdtbWork.Rows.Count - 1
            RowW = gdtbWork.Rows(K)
            ' Type 1 keys the summary by department and takes the group from the work row; type 2
            ' puts the maker code in the same CD slot and sets group 0, so both modes share one
            ' (TENPO, CD) key shape.
            Select Case gintRbn1_Type
                Case 1 '店舗別
                    lngTENPO = RowW.Item("TENPO")
                    lngBUMON = RowW.Item("BUMON")
                    lngGRUP = RowW.Item("GRUP")
                    strNAME = fncBUMON_Nm_Get(lngBUMON)
                Case 2 'メーカー別
                    lngTENPO = RowW.Item("TENPO")
                    lngBUMON = RowW.Item("MAKER")
                    lngGRUP = 0
                    strNAME = fncMAKER_Nm_Get(lngBUMON)
            End Select
            ' Rows.Find with a two-element key requires gdtbMain to have a two-column primary key
            ' in (TENPO, CD) order; without a primary key, Find raises MissingPrimaryKeyException.
            If gblnItemTenpo = True Then
                '店の合計を作成
                objKey(0) = lngTENPO
                objKey(1) = lngBUMON
                dtbRow = gdtbMain.Rows.Find(objKey)
                ' A new row is summed before it is added, and subWork_To_Main_UpDate reads its
                ' current values with CDec, so gdtbMain's amount columns need defaults that
                ' convert to a number (DBNull would raise an InvalidCastException). NAME and GRUP
                ' come from the first work row that creates the key.
                If dtbRow Is Nothing Then
                    dtbRow = gdtbMain.NewRow
                    dtbRow.Item("TENPO") = lngTENPO
                    dtbRow.Item("CD") = lngBUMON
                    dtbRow.Item("GRUP") = lngGRUP
                    dtbRow.Item("NAME") = strNAME
                    Call subWork_To_Main_UpDate(dtbRow, RowW)
                    gdtbMain.Rows.Add(dtbRow)
                Else
                    Call subWork_To_Main_UpDate(dtbRow, RowW)
                End If
            End If
            If gblnAllTenpo = True Then
                '全の合計を作成
                objKey(0) = 99999
                objKey(1) = lngBUMON
                dtbRow = gdtbMain.Rows.Find(objKey)
                If dtbRow Is Nothing Then
                    dtbRow = gdtbMain.NewRow
                    dtbRow.Item("TENPO") = 99999
                    dtbRow.Item("CD") = lngBUMON
                    dtbRow.Item("GRUP") = lngGRUP
                    dtbRow.Item("NAME") = strNAME
                    Call subWork_To_Main_UpDate(dtbRow, RowW)
                    gdtbMain.Rows.Add(dtbRow)
                Else
                    Call subWork_To_Main_UpDate(dtbRow, RowW)
                End If
            End If
        Next K
    End Function
    '=============================================================================
    'プロシージャ名　：Workデータ部品
    '機能　　　　　　：
    '引数　　　　　　：RowM :OUT :DataRow 
    '                ：RowW :in  :DataRow  (dtbW)Workデータ
    'コメント　      ：
    '=============================================================================
    Private Sub subWork_To_Main_UpDate(ByVal RowM As DataRow, ByVal RowW As DataRow)
        ' Adds each of 21 figures from the work row onto the target row: seven prefixes (Z, S, I,
        ' F, U, TA, TY), each with KOSU, DKEI and UKEI. The row is changed in place, and both
        ' sides must hold values that CDec can convert.
        RowM.Item("Z_KOSU") = CDec(RowM.Item("Z_KOSU")) + CDec(RowW.Item("Z_KOSU"))
        RowM.Item("Z_DKEI") = CDec(RowM.Item("Z_DKEI")) + CDec(RowW.Item("Z_DKEI"))
        RowM.Item("Z_UKEI") = CDec(RowM.Item("Z_UKEI")) + CDec(RowW.Item("Z_UKEI"))
        RowM.Item("S_KOSU") = CDec(RowM.Item("S_KOSU")) + CDec(RowW.Item("S_KOSU"))
        RowM.Item("S_DKEI") = CDec(RowM.Item("S_DKEI")) + CDec(RowW.Item("S_DKEI"))
        RowM.Item("S_UKEI") = CDec(RowM.Item("S_UKEI")) + CDec(RowW.Item("S_UKEI"))
        RowM.Item("I_KOSU") = CDec(RowM.Item("I_KOSU")) + CDec(RowW.Item("I_KOSU"))
        RowM.Item("I_DKEI") = CDec(RowM.Item("I_DKEI")) + CDec(RowW.Item("I_DKEI"))
        RowM.Item("I_UKEI") = CDec(RowM.Item("I_UKEI")) + CDec(RowW.Item("I_UKEI"))
        RowM.Item("F_KOSU") = CDec(RowM.Item("F_KOSU")) + CDec(RowW.Item("F_KOSU"))
        RowM.Item("F_DKEI") = CDec(RowM.Item("F_DKEI")) + CDec(RowW.Item("F_DKEI"))
        RowM.Item("F_UKEI") = CDec(RowM.Item("F_UKEI")) + CDec(RowW.Item("F_UKEI"))
        RowM.Item("U_KOSU") = CDec(RowM.Item("U_KOSU")) + CDec(RowW.Item("U_KOSU"))
        RowM.Item("U_DKEI") = CDec(RowM.Item("U_DKEI")) + CDec(RowW.Item("U_DKEI"))
        RowM.Item("U_UKEI") = CDec(RowM.Item("U_UKEI")) + CDec(RowW.Item("U_UKEI"))
        RowM.Item("TA_KOSU") = CDec(RowM.Item("TA_KOSU")) + CDec(RowW.Item("TA_KOSU"))
        RowM.Item("TA_DKEI") = CDec(RowM.Item("TA_DKEI")) + CDec(RowW.Item("TA_DKEI"))
        RowM.Item("TA_UKEI") = CDec(RowM.Item("TA_UKEI")) + CDec(RowW.Item("TA_UKEI"))
        RowM.Item("TY_KOSU") = CDec(RowM.Item("TY_KOSU")) + CDec(RowW.Item("TY_KOSU"))
        RowM.Item("TY_DKEI") = CDec(RowM.Item("TY_DKEI")) + CDec(RowW.Item("TY_DKEI"))
        RowM.Item("TY_UKEI") = CDec(RowM.Item("TY_UKEI")) + CDec(RowW.Item("TY_UKEI"))

    End Sub
    '=========================================================================
    ' 処 理 名 : 期間データ部品
    ' 関 数 名 : Fnc期間データ取得
    ' 処理説明 : 
    ' 引    数 : for read
    ' 戻 り 値 : False:エラー True：正常終了
    '=========================================================================
    Private Function Fnc期間データ取得() As Boolean
        ' The result becomes False only when the dialog is cancelled. On acceptance, collection
        ' mode 1 is passed to the work-table step.
        Fnc期間データ取得 = True
        With gFrm集計明細
            '１．初期設定
            Call .subPara_new()
            '初期定義
            .gintDataTableNo = 1    '使用テーブル 1:刻/2:月　（省略可）
            .gintBaraType = 1       '原単位区分 1:単価/2:金額　（省略可）
            .gintTanaDate = 0       '棚卸日付 0:指定しない/その他:個別指定　（省略可）
            '
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
            '
            '２．対象項目初期設定
            Call sub集計明細_共通項目作成()
            '
            .gPara基本(1).blnWhereFlag = False '全て
            .gPara基本(1).lngFrom = gintDate '日付
            .gPara基本(1).lngTo = gintDate '日付
            '
            .gPara基本(3).intGroup = 0 '店舗
            .gPara基本(6).intGroup = 1 '部門
            .gPara基本(8).intGroup = 2 'グループ
            .gPara基本(10).intGroup = 3 'メーカー
            '
            .gPara取得(41).blnGetFlag = True '客数
            '
            .gPara取得(1).blnGetFlag = True '総売上-発生数量【数量】
            .gPara取得(1).intTotal41 = 1 '合計区分
            .gPara取得(7).blnGetFlag = True '総売上-発生金額【売価】
            .gPara取得(7).intTotal41 = 1 '合計区分
            '
            .gPara取得(8).blnGetFlag = True '総返品-返品金額【売価】
            .gPara取得(8).intTotal41 = 1    '合計区分
            .gPara取得(9).blnGetFlag = True    '総売上-消費税額【売価】()
            .gPara取得(9).intTotal41 = 1    '合計区分
            .gPara取得(59).blnGetFlag = True
            .gPara取得(59).intTotal41 = 1   '合計区分
            .gPara取得(60).blnGetFlag = True
            .gPara取得(60).intTotal41 = 1   '合計区分
            '
            .gPara取得(11).blnGetFlag = True '総返品-消費税額【売価】()
            ' Items 11 and 12 take total class -1, while every other item enabled in this routine
            ' takes 1.
            .gPara取得(11).intTotal41 = -1  '合計区分
            .gPara取得(12).blnGetFlag = True '総返品-返品金額【売価】()
            .gPara取得(12).intTotal41 = -1  '合計区分
            '
            ' プレビュー用
            .gPara明細(1).blnGetFlag = True '店
            .gPara明細(2).blnGetFlag = True '部門
            .gPara明細(3).blnGetFlag = True 'ｸﾞﾙｰﾌﾟ
            '
            Call .ShowDialog()
            '
            If .gblnCancel = False Then
                '集計処理
                Call subdtbData_To_dtbWork_Syori(1)
            Else
                Fnc期間データ取得 = False
                Exit Function
            End If
            '
        End With
    End Function
    '=========================================================================
    ' 処 理 名 : プリント用棚卸部品
    ' 関 数 名 ：Fncプリント棚卸取得()
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : FALSE:失敗 TURE:成功
    '=========================================================================
    Private Function Fncプリント棚卸取得() As Boolean
        ' Matches the period routine except that the inventory date is set to gintDate, items
        ' depend on settings, and mode 2 is passed on.
        Fncプリント棚卸取得 = True
        With gFrm集計明細
            '１．初期設定
            Call .subPara_new()
            '初期定義
            .gintDataTableNo = 1    '使用テーブル
            .gintBaraType = 1       '原単位区分 1:単価/2:金額
            ' This is the only routine here that sets a nonzero inventory date; the others set 0
            ' or leave it unset.
            .gintTanaDate = gintDate '棚卸日付
            '
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
            '
            '２．対象項目初期設定
            Call sub集計明細_共通項目作成()
            '
            .gPara基本(3).intGroup = 0 '店舗
            .gPara基本(6).intGroup = 1 '部門
            .gPara基本(8).intGroup = 2 'グループ
            .gPara基本(10).intGroup = 3 'メーカー
            '
            .gPara取得(41).blnGetFlag = True '客数
            ' gintIni棚卸Type 1 selects item 32 and any other value selects item 31. Within each
            ' branch, correction setting 1 adds items 33, 34, 61 and 62 at +1 plus 36 and 37 at
            ' -1; setting 2 adds only 36 and 37 at -1; any other value adds no correction items.
            If gintIni棚卸Type = 1 Then
                .gPara取得(32).blnGetFlag = True '棚卸-帳簿在庫金額【売価】
                .gPara取得(32).intTotal41 = 1 '合計区分
                If gintIni棚卸補正 = 1 Then
                    .gPara取得(33).blnGetFlag = True '棚卸-内税額【売価】
                    .gPara取得(33).intTotal41 = 1 '合計区分
                    .gPara取得(34).blnGetFlag = True '棚卸-外税額【売価】
                    .gPara取得(34).intTotal41 = 1 '合計区分
                    .gPara取得(61).blnGetFlag = True
                    .gPara取得(61).intTotal41 = 1 '合計区分
                    .gPara取得(62).blnGetFlag = True
                    .gPara取得(62).intTotal41 = 1 '合計区分
                    .gPara取得(36).blnGetFlag = True '累積値引額(内税補正)【売価】()
                    .gPara取得(36).intTotal41 = -1 '合計区分
                    .gPara取得(37).blnGetFlag = True '累積値引額(外税補正)【売価】()
                    .gPara取得(37).intTotal41 = -1 '合計区分
                ElseIf gintIni棚卸補正 = 2 Then
                    .gPara取得(36).blnGetFlag = True '累積値引額(内税補正)【売価】()
                    .gPara取得(36).intTotal41 = -1 '合計区分
                    .gPara取得(37).blnGetFlag = True '累積値引額(外税補正)【売価】()
                    .gPara取得(37).intTotal41 = -1 '合計区分
                End If
            Else
                .gPara取得(31).blnGetFlag = True '棚卸-帳簿在庫金額【売価】
                .gPara取得(31).intTotal41 = 1 '合計区分
                If gintIni棚卸補正 = 1 Then
                    .gPara取得(33).blnGetFlag = True '棚卸-内税額【売価】
                    .gPara取得(33).intTotal41 = 1 '合計区分
                    .gPara取得(34).blnGetFlag = True '棚卸-外税額【売価】
                    .gPara取得(34).intTotal41 = 1 '合計区分
                    .gPara取得(61).blnGetFlag = True
                    .gPara取得(61).intTotal41 = 1 '合計区分
                    .gPara取得(62).blnGetFlag = True
                    .gPara取得(62).intTotal41 = 1 '合計区分
                    .gPara取得(36).blnGetFlag = True '累積値引額(内税補正)【売価】()
                    .gPara取得(36).intTotal41 = -1 '合計区分
                    .gPara取得(37).blnGetFlag = True '累積値引額(外税補正)【売価】()
                    .gPara取得(37).intTotal41 = -1 '合計区分
                ElseIf gintIni棚卸補正 = 2 Then
                    .gPara取得(36).blnGetFlag = True '累積値引額(内税補正)【売価】()
                    .gPara取得(36).intTotal41 = -1 '合計区分
                    .gPara取得(37).blnGetFlag = True '累積値引額(外税補正)【売価】()
                    .gPara取得(37).intTotal41 = -1 '合計区分
                End If
            End If
            ' プレビュー用
            .gPara明細(1).blnGetFlag = True '店
            .gPara明細(2).blnGetFlag = True '部門
            .gPara明細(3).blnGetFlag = True 'ｸﾞﾙｰﾌﾟ
            '
            Call .ShowDialog()
            '
            If .gblnCancel = False Then
                '集計処理
                Call subdtbData_To_dtbWork_Syori(2)
            Else
                Fncプリント棚卸取得 = False
                Exit Function
            End If
            '
        End With
    End Function
    '=========================================================================
    ' 処 理 名 : プリント在庫部品
    ' 関 数 名 : Fncプリント在庫取得
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Function Fncプリント在庫取得() As Boolean
        ' Requests only item 4 for the single day gintDate with the date filter on, and passes
        ' mode 3 on acceptance.
        Fncプリント在庫取得 = True
        With gFrm集計明細
            '１．初期設定
            Call .subPara_new()
            '初期定義
            .gintDataTableNo = 1    '使用テーブル
            .gintBaraType = 1       '原単位区分
            .gintTanaDate = 0       '棚卸日付
            '
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
            '
            '２．対象項目初期設定
            Call sub集計明細_共通項目作成()
            '
            .gPara基本(1).blnWhereFlag = True '日付
            .gPara基本(1).lngFrom = gintDate '日付
            .gPara基本(1).lngTo = gintDate '日付
            '
            .gPara基本(3).intGroup = 0 '店舗
            .gPara基本(6).intGroup = 1 '部門
            .gPara基本(8).intGroup = 2 'グループ
            .gPara基本(10).intGroup = 3 'メーカー
            '
            .gPara取得(4).blnGetFlag = True '在庫
            ' プレビュー用
            .gPara明細(1).blnGetFlag = True '店
            .gPara明細(2).blnGetFlag = True '部門
            .gPara明細(3).blnGetFlag = True 'ｸﾞﾙｰﾌﾟ
            '
            Call .ShowDialog()
            '
            If .gblnCancel = False Then
                '集計処理
                Call subdtbData_To_dtbWork_Syori(3)
            Else
                Fncプリント在庫取得 = False
                Exit Function
            End If
            '
        End With
    End Function
    '=========================================================================
    ' 処 理 名 : 売価還元部門Ｇ取得-1部品
    ' 関 数 名 : Fnc売価還元期首
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Function Fnc売価還元期首() As Boolean
        ' Unlike the three routines above, no subPara_new call and no table, unit or hint settings
        ' come before the common item setup; the dialog is filtered to the single day gintDateSK,
        ' grouped by store and department, and mode 11 is passed on acceptance.
        Fnc売価還元期首 = True
        With gFrm集計明細
            '２．対象項目初期設定
            Call sub集計明細_共通項目作成()
            .gPara基本(3).intGroup = 0 '店舗
            .gPara基本(6).intGroup = 1 '部門
            '
            .gPara基本(1).blnWhereFlag = True '対象
            .gPara基本(1).lngFrom = gintDateSK '日付(期首）
            .gPara基本(1).lngTo = gintDateSK '日付
            '
            .gPara取得(1).blnGetFlag = True '総売上-発生数量【数量】
            ' プレビュー用
            .gPara明細(1).blnGetFlag = True '店
            .gPara明細(2).blnGetFlag = True '部門
            .gPara明細(3).blnGetFlag = True 'ｸﾞﾙｰﾌﾟ
            '
            Call .ShowDialog()
            '
            If .gblnCancel = False Then
                '集計処理
                Call subdtbData_To_dtbWork_Syori(11)
            Else
                Fnc売価還元期首 = False
                Exit Function
            End If
        End With
    End Function
    '=========================================================================
    ' 処 理 名 : 売価還元部門Ｇ取得-3
    ' 関 数 名 : Fnc売価還元データ
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Function Fnc売価還元データ() As Boolean
        ' Filters from gintDateSK to gintDate, requests items 53 and 51, and passes mode 12 on
        ' acceptance. The hint text in slots 4 and 6 adds a hash-join hint, and slot 8 is not set
        ' here.
        Fnc売価還元データ = True
        With gFrm集計明細
            '２．対象項目初期設定
            Call sub集計明細_共通項目作成()
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) USE_HASH( A Z ) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) USE_HASH( A Z ) */ "
            '
            .gPara基本(1).blnWhereFlag = True '対象
            .gPara基本(1).lngFrom = gintDateSK '日付
            .gPara基本(1).lngTo = gintDate '日付
            '
            .gPara基本(3).intGroup = 0 '店舗
            .gPara基本(6).intGroup = 1 '部門
            '
            .gPara取得(53).blnGetFlag = True '仕入高
            '
            .gPara取得(51).blnGetFlag = True '還元_抜_期末棚卸金額
            '
            ' プレビュー用
            .gPara明細(2).blnGetFlag = True '部門
            .gPara明細(3).blnGetFlag = True 'ｸﾞﾙｰﾌﾟ
            .gPara明細(11).blnGetFlag = True 'ﾒｰｶｰ
            '
            Call .ShowDialog()
            '
            If .gblnCancel = False Then
                '集計処理
                Call subdtbData_To_dtbWork_Syori(12)
            Else
                Fnc売価還元データ = False
                Exit Function
            End If
        End With
    End Function
#End Region
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:OPEN時 表示設定Go
    ' 関 数 名 : gFrmプリント範囲_TxtIn
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : 
    '=========================================================================
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
        End Select
    End Sub

    '=========================================================================
    ' 処 理 名 : プリント範囲　初期スタート設定Go
    ' 関 数 名 : gFrmプリント範囲_ShownGo
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Public Sub gFrmプリント範囲_ShownGo()
        ' gint処理タイプ 0 appends the before-update suffix and any other value appends the
        ' after-update suffix; the suffix is added to the shared gHeaderTitle, so each call
        ' appends again.
        With gFrmプリント範囲
            '処理タイプに応じた表示(処理タイプ:0=更新前/0＜更新後)
            If gint処理タイプ = 0 Then
                gHeaderTitle = gHeaderTitle & "（更新前） "
            Else
                gHeaderTitle = gHeaderTitle & "（更新後） "
            End If
            ' The title goes into slot 0 of the header control and is redrawn before focus moves
            ' to the first store field.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle '表題
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()
        End With
    End Sub
    '=========================================================================
    ' 処 理 名 : プリント範囲　案内表示再設定Go
    ' 関 数 名 : gFrmプリント範囲_Disp_New_Go
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            ' Returns the input focus to the start-date field.
            .txt年月日From.Focus()
        End With
    End Sub
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:空白時 表示設定Go
    ' 関 数 名 : gFrmプリント範囲_TxtChg
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : 
    '=========================================================================
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
            End Select
        End With
    End Sub

	Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' Returns at once if the range form no longer exists, which protects against events that
        ' arrive after it is gone.
        If gFrmプリント範囲 Is Nothing Then Exit Sub
		With gFrmプリント範囲
			'キャンセル時は以下の処理をスキップ
			If .mblnChk_Cancel = False Then
				Select Case e
				End Select
			End If
			' The cancel flag is cleared after each focus-lost event, so one cancel suppresses the
			' handling of only the next event.
			.mblnChk_Cancel = False
		End With
	End Sub
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:Rbn1変更時
    ' 関 数 名 : gFrmプリント範囲_Rbn1Chg
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : モードチェンジせず
    '=========================================================================
	Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
		Select Case e
			Case 1
			Case 2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub
	Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
		Select Case e
			Case 1
			Case 2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub
	Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
		Select Case e
			Case 1
			Case 2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:Chk1変更時
    ' 関 数 名 : gFrmプリント範囲_Chk1Chg
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : モードチェンジせず
    '=========================================================================
	Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
		Select Case e
			Case 1
			Case 2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:Chk2変更時
    ' 関 数 名 : gFrmプリント範囲_Chk2Chg
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : モードチェンジせず
    '=========================================================================
	Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
		Select Case e
			Case 1
			Case 2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub
    '=========================================================================
    ' 処 理 名 : プリント印刷範囲:エラー時 表示設定Go
    ' 関 数 名 : gFrmプリント範囲_Got
    ' 処理説明 : 
    ' 引    数 : e :IN  :?
    ' 戻 り 値 : 
    '=========================================================================
	Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
	End Sub
    '=========================================================================
    ' 処 理 名 : 売価還元部門Ｇ取得 - Main
    ' 関 数 名 : Fnc売価還元_Main
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Function Fnc売価還元_Main() As Boolean
        ' The ratios must be computed before they are applied. The result is set to True and no
        ' path here changes it.
        Fnc売価還元_Main = True
        Call subBumon_GRitu_Get()
        Call subBumon_GRitu_To_gdtbWork()
    End Function
    '=========================================================================
    ' 処 理 名 : 売価還元部門Ｇ取得 - 部分１
    ' 関 数 名 : subBumon_GRitu_Get
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Sub subBumon_GRitu_Get()
        '初期処理
        Dim W_DKEI As Decimal
        Dim W_RITU As Decimal
        Dim W_UKEI As Decimal
        Dim R1 As Integer
        Dim RowK As DataRow
        '
        For R1 = 0 To gdtbBumonG.Rows.Count - 1
            ' For each row, the ratio is DKEI/UKEI when both amounts have the same sign and are
            ' not zero; otherwise the stored GENKARITU is used.
            RowK = gdtbBumonG.Rows(R1)
            W_DKEI = RowK.Item("DKEI")
            W_UKEI = RowK.Item("UKEI")
            ' Zero or mixed signs fall back to GENKARITU, so a ratio is never taken from a zero
            ' divisor or from amounts with opposite signs.
            If W_DKEI = 0 Or W_UKEI = 0 Then
                W_RITU = RowK.Item("GENKARITU")
            ElseIf W_DKEI > 0 And W_UKEI < 0 Then
                W_RITU = RowK.Item("GENKARITU")
            ElseIf W_DKEI < 0 And W_UKEI > 0 Then
                W_RITU = RowK.Item("GENKARITU")
            ElseIf W_DKEI < 0 And W_UKEI < 0 Then
                ' Negating both amounts gives the same quotient as dividing directly; for example,
                ' DKEI -300 and UKEI -400 give 0.75.
                W_RITU = W_DKEI * -1 / (W_UKEI * -1)
            Else
                ' Both amounts are positive here; for example, DKEI 700 and UKEI 1000 give 0.7
                ' before rounding.
                W_RITU = W_DKEI / W_UKEI
            End If
            ' The raw ratio is passed through the shared rounding object with type 1 and a digit
            ' setting of 5, and its output is what goes into RITU.
            With gobj4Out5in
                .mdecInData = W_RITU
                .mintInType = 1
                .mintInKETA = 5
                .sub4Out5In()
                RowK.Item("RITU") = .mdecOutData
            End With
        Next R1
    End Sub
    '=========================================================================
    ' 処 理 名 : 売価還元部門Ｇ取得 - 部分２
    ' 関 数 名 : subBumon_GRitu_To_gdtbWork
    ' 処理説明 : 
    ' 引    数 : 
    ' 戻 り 値 : 
    '=========================================================================
    Private Sub subBumon_GRitu_To_gdtbWork()
        '初期処理
        Dim W_RITU As Decimal
        Dim lngBUMON As Integer
        Dim lngTENPO As Integer
        Dim R1 As Integer
        Dim key(1) As Object
        Dim RowK As DataRow
        Dim RowT As DataRow
        '
        For R1 = 0 To gdtbWork.Rows.Count - 1
            RowT = gdtbWork.Rows(R1)
            lngTENPO = RowT.Item("TENPO")
            lngBUMON = RowT.Item("BUMON")
            key(0) = lngTENPO
            key(1) = lngBUMON
            RowK = gdtbBumonG.Rows.Find(key)
            ' Missing keys get a new entry with GENKARITU 0, filled by subBumon_Get and then
            ' added, so later work rows for the same key reuse it.
            If RowK Is Nothing Then
                RowK = gdtbBumonG.NewRow
                RowK.Item("TENPO") = lngTENPO
                RowK.Item("BUMON") = lngBUMON
                RowK.Item("GENKARITU") = 0
                Call subBumon_Get(lngBUMON, RowK)
                gdtbBumonG.Rows.Add(RowK)
            End If
            ' The work row's group is replaced by the entry's BUNRI value, and the ratio is read
            ' from RITU.
            RowT.Item("GRUP") = RowK.Item("BUNRI")
            W_RITU = RowK.Item("RITU")
            ' The I, F and TY cost amounts are each their sale-value amount times the ratio,
            ' rounded by Fnc4Out5In; for example, I_UKEI 1000 at a ratio of 0.7 gives 700.
            RowT.Item("I_DKEI") = Fnc4Out5In(CDec(RowT.Item("I_UKEI")) * W_RITU)
            RowT.Item("F_DKEI") = Fnc4Out5In(CDec(RowT.Item("F_UKEI")) * W_RITU)
            RowT.Item("TY_DKEI") = Fnc4Out5In(CDec(RowT.Item("TY_UKEI")) * W_RITU)
            ' U_DKEI is computed after the three lines above because it uses their new values: Z +
            ' S + I + F - TY. For example, 100 + 50 + 20 + 10 - 30 gives 150.
            RowT.Item("U_DKEI") = CDec(RowT.Item("Z_DKEI")) + CDec(RowT.Item("S_DKEI")) + CDec(RowT.Item("I_DKEI")) + CDec(RowT.Item("F_DKEI")) - CDec(RowT.Item("TY_DKEI"))
            RowT.Item("TA_DKEI") = Fnc4Out5In(CDec(RowT.Item("TA_UKEI")) * W_RITU)
        Next R1
    End Sub

	''' <summary>
	''' Copies strData(0) to strData(4) into command entries 1 to 5; elements beyond index 4 are
	''' ignored, a shorter array fills fewer entries, and an empty array changes nothing.
	''' </summary>
	Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim L As Integer
        '
        For L = 0 To strData.GetUpperBound(0)
            Select Case L
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next
	End Sub

End Class
