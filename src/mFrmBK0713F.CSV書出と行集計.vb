' Exports the summary table gdtbMain to a CSV file, and merges extracted rows into the work tables
' gdtbWork and gdtbBumonG. For the export, subＣＳＶ書出処理 sets up the file parameters on gobjCommDB
' and runs its save routine. When that returns status 0, it writes a header line, then a title
' row, then one line per gdtbMain row, updating the progress display on gFrmプリント範囲 as it goes. For
' extraction, subdtbData_To_dtbWork_Syori walks gFrm集計明細.gudtOutTable_1 and dispatches each row,
' by type code, to a merge keyed either by store/department/maker/product or by store/department.
' The merges write the shared globals gintTENPO, gintBUMON, gintMAKER and glngSYOHN with each
' row's keys.
Imports System.Data.OracleClient
Imports DataDynamics.ActiveReports
Imports Microsoft.VisualBasic.FileIO
Imports BK0713F.clsCLASS
Imports BK0713F.clsBUMON
Imports BK0713F.clsTANTO
Imports BK0713F.clsSIIRE
Imports BK0713F.clsMAKER
Imports BK0713F.clsSYOHN
Imports BK0713F.clsNRI
Imports BK0713F.clsTENPO
Imports BK0713F.cls共通処理

Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

#Region "ＣＳＶ書出し処理"

    '   ************************************************************************************************
    '   * 処理概要     : ＣＳＶ書出し処理
    '   * 関数名       : subＣＳＶ書出処理
    '   * 引数         : なし 
    '   * 戻り値       : なし
    '   *
    '   * 機能説明     : 
    '   *
    '   * 備考         : 
    '   *
    '   ************************************************************************************************
    Private Sub subＣＳＶ書出処理()

        'メンバー初期化
        With gobjCommDB
            ' Message 26 is copied into the progress form only when FncGET_MSG succeeds; otherwise
            ' the form keeps its previous text, and display mode 5 shows whatever is there.
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        'ＣＳＶ書き込み用引数設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, ChrW(12288), ""), " ", "") + "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the dialog starts in the folder remembered from the
        ' last successful export; otherwise it starts in the configured default folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, ChrW(12288), ""), " ", "") + "_" + gstrPGMID + ".csv"
        ' The filter uses the file dialog's "description|pattern" form, so only *.CSV files are
        ' listed.
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        'ＣＳＶ書き込み処理
        '-------------------------
        gobjCommDB.pfcCSV_Write_Main()
        '--------------------------
        Select Case gobjCommDB.mintCSV_Write_Status
            ' Status 0 means a target file was chosen. The header and title are written before any
            ' item row, and a failure in either exits before the completion message and before the
            ' folder is remembered.
            Case 0
                'ＣＳＶ書込み共通関数
                '-------------------------
                If fncCSV_Write_Head() = False Then Exit Sub
                '-------------------------
                'ＣＳＶファイル書込み       
                '-----------------------------
                If fncCSV_Write_Item() = False Then Exit Sub
                '-----------------------------
                'ＣＳＶファイル書込み完了メッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(27, 27) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                ' Remembering the folder only here means cancelled or failed exports never change
                ' where the next dialog opens.
                gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path                                  '### 2011.02.24 ADD 

            ' Statuses 1 (cancel), 2 (file already open in the preview) and any other value
            ' (failure) differ only in the message number shown through the same display mode 5.
            Case 1
                'キャンセルボタンが押された場合
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2
                'プレビュー画面上にファイルが存在している場合メッセージを出力
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                '失敗した場合処理を終了させる
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select


    End Sub

    '   ************************************************************************************************
    '   * 処理概要     : ＣＳＶ書出し
    '   * 関数名       : fncCSV_Write_Head
    '   * 引数         : なし ：
    '   * 戻り値       : 成功:[True]  失敗:[False]
    '   *
    '   * 機能説明     : 
    '   *
    '   * 備考         : 
    '   *
    '   ************************************************************************************************
    Private Function fncCSV_Write_Head() As Boolean

        Dim strHead As String

        ' The first line is the cleaned title plus "(program ID)" and an explicit newline, so "AB"
        ' with ID "P1" becomes "AB(P1)". It is the only write here that passes False as the second
        ' argument; the title and item rows pass True.
        strHead = Replace(Replace(gHeaderTitle, ChrW(12288), ""), " ", "") + "(" + gstrPGMID + ")" + vbNewLine

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
        '------------------------------------------------
        'ＣＳＶタイトル書込み
        '------------------------------------------------
        If fncCSV_Write_Title() = False Then Return False
        '------------------------------------------------

        Return True
    End Function

    '   ************************************************************************************************
    '   * 処理概要     : ＣＳＶタイトル書出し
    '   * 関数名       : fncCSV_Write_Title
    '   * 引数         : なし ：
    '   * 戻り値       : 成功:[True]  失敗:[False]
    '   *
    '   * 機能説明     : 
    '   *              
    '   ************************************************************************************************
    Private Function fncCSV_Write_Title() As Boolean

        ' The column order built here must match the field order written per row in
        ' fncCSV_Write_Item, because nothing else aligns headers with data.
        Dim strTitle As String

        '' *** 表示時項目　タイトルをＣＳＶ書き込み対象とする ***
        strTitle = ""
        strTitle = strTitle + "店舗" + ","
        strTitle = strTitle + "店舗名称" + ","

        '項目固定列
        If gintRbnFlag1 = 1 Then
            ' Radio flag 1 selects header names 1 and 2, and flag 2 selects names 3 and 4, as
            ' labels for the CD and NAME fields that follow the store columns in each data row;
            ' flag 1 wins if both are set.
            strTitle = strTitle + gudt帳票ヘッダー項目Data(4).mstrHeaderNm1 + ","
            strTitle = strTitle + gudt帳票ヘッダー項目Data(4).mstrHeaderNm2 + ","
        ElseIf gintRbnFlag2 = 1 Then
            strTitle = strTitle + gudt帳票ヘッダー項目Data(4).mstrHeaderNm3 + ","
            strTitle = strTitle + gudt帳票ヘッダー項目Data(4).mstrHeaderNm4 + ","
        End If

        '明細１行目（数量）
        With gudt帳票ヘッダー項目Data(1)
            ' The eight quantity headings use names 3, 4, 5, 12, 7, 8, 9 and 10 in that order.
            ' They line up with Z, S, I, F, U, TY and TA quantities, then the TA−TY difference, in
            ' each data row.
            strTitle = strTitle + .mstrHeaderNm3 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm4 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm5 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm12 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm7 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm8 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm9 + "（数量) ,"
            strTitle = strTitle + .mstrHeaderNm10 + "（数量) ,"
            ' The cost block is gated by the same gintIni下代表示 test as the cost values in the data
            ' rows, so header and data keep the same column count in both settings.
            If gintIni下代表示 <> 0 Then
                '明細１行目（原価)
                strTitle = strTitle + .mstrHeaderNm3 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm4 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm5 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm12 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm7 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm8 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm9 + "（原価) ,"
                strTitle = strTitle + .mstrHeaderNm10 + "（原価) ,"
            End If
            '明細１行目（売価)
            strTitle = strTitle + .mstrHeaderNm3 + "（売価) ,"
            strTitle = strTitle + .mstrHeaderNm4 + "（売価) ,"
            strTitle = strTitle + .mstrHeaderNm5 + "（売価) ,"
            strTitle = strTitle + .mstrHeaderNm12 + "（売価) ,"
            ' Name 6 sits after the fourth price heading because each data row writes the
            ' cost-ratio field between F_UKEI and U_UKEI.
            strTitle = strTitle + .mstrHeaderNm6 + ","
            strTitle = strTitle + .mstrHeaderNm7 + " （売価) ,"
            strTitle = strTitle + .mstrHeaderNm8 + "（売価) ,"
            strTitle = strTitle + .mstrHeaderNm9 + "（売価) ,"
            strTitle = strTitle + .mstrHeaderNm10 + "（売価) ,"


            ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so
            ' a blank name 11 also falls back to the default margin-rate label.
            If .mstrHeaderNm11 = Nothing Then
                strTitle = strTitle + "粗利率" + ","
            Else
                strTitle = strTitle + .mstrHeaderNm11 + ","
            End If
        End With

        ' The title row is written with True like the data rows; a failure shows message 20 in a
        ' message box and stops the export.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        Return True

    End Function

    '   ************************************************************************************************
    '   * 処理概要     : ＣＳＶファイル書込み処理()
    '   * 関数名       : fncCSV_Write_Item()
    '   * 引数         : なし 
    '   * 戻り値       : 成功:[True]  失敗:[False]
    '   *
    '   * 機能説明     : 
    '   *
    '   * 備考         : 
    '   *
    '   ************************************************************************************************
    Private Function fncCSV_Write_Item() As Boolean

        Dim drwROW As DataRow
        Dim strItemData As String
        Dim intRCNT As Integer
        Dim intI As Integer

        Dim dec分子 As Decimal          '' 粗利計算用
        Dim dec分母 As Decimal          '' 粗利計算用

        'プログレスバー表示
        intRCNT = gdtbMain.Rows.Count
        ' The progress bar maximum is the row count and its position starts at 0. With zero rows
        ' the loop never runs, and the file holds only the header and title.
        intI = 0


        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = intRCNT
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
            ' The return value is preset to True, but every exit below uses an explicit Return, so
            ' this preset never decides the result.
            fncCSV_Write_Item = True

            For intI = 0 To intRCNT - 1
                '
                .CntFP.mcntFPintPbar(1) = intI
                .CntFP.cntsubFP_Disp(6)
                '
                drwROW = gdtbMain.Rows(intI)
                strItemData = ""

                ' Store code 99999 marks the store-total row. It gets an empty store field and the
                ' label "店舗合計" instead of a code and looked-up name, so such a row starts
                ' ",店舗合計,".
                If CInt(drwROW.Item("TENPO")) = 99999 Then
                    strItemData = strItemData + "," + "店舗合計" + ","
                Else
                    strItemData = strItemData + drwROW.Item("TENPO").ToString + ","         '' 表示時項目
                    strItemData = strItemData + FncTenpo_Nm_Get(CInt(drwROW.Item("TENPO"))) + ","         '' 表示時項目
                End If

                ' CD goes through CInt and "#0", so it is written as a plain integer with no
                ' leading zeros; a non-numeric or null value raises an exception here.
                strItemData = strItemData + Format(CInt(drwROW.Item("CD")), "#0") + ","

                strItemData = strItemData + CStr(drwROW.Item("NAME")) + ","

                ' "#0" writes whole numbers only, with fractions rounded by Format; for example,
                ' 12.6 is written as "13".
                strItemData = strItemData + Format(CDec(drwROW.Item("Z_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("S_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("I_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("F_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("U_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("TY_KOSU")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("TA_KOSU")), "#0") + ","
                ' The eighth quantity is end-of-month minus month total, computed from the raw
                ' values; for example, TA_KOSU 30 and TY_KOSU 25 give "5".
                strItemData = strItemData + Format(CDec(drwROW.Item("TA_KOSU")) - CDec(drwROW.Item("TY_KOSU")), "#0") + ","
                If gintIni下代表示 <> 0 Then
                    strItemData = strItemData + Format(CDec(drwROW.Item("Z_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("S_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("I_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("F_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("U_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("TY_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("TA_DKEI")), "#0") + ","
                    strItemData = strItemData + Format(CDec(drwROW.Item("TA_DKEI")) - CDec(drwROW.Item("TY_DKEI")), "#0") + ","
                End If
                strItemData = strItemData + Format(CDec(drwROW.Item("Z_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("S_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("I_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("F_UKEI")), "#0") + ","

                ' The ratio field is always written, as "0" when costs are hidden, so the column
                ' count stays fixed. Otherwise it is U_DKEI / U_UKEI × 100 to two decimals; for
                ' example, 600 / 1000 gives "60.00".
                If gintIni下代表示 = 0 Then
                    strItemData = strItemData + "0" + ","
                Else
                    dec分子 = CDec(drwROW.Item("U_DKEI"))
                    dec分母 = CDec(drwROW.Item("U_UKEI"))

                    ' A zero or negative cost or sales value yields "0", which also keeps the
                    ' division from running on a zero denominator.
                    If (dec分子 <= 0) Or (dec分母 <= 0) Then
                        strItemData = strItemData + "0" + ","
                    Else
                        strItemData = strItemData + Format(((dec分子 / dec分母) * 100), "#0.00") + ","
                    End If
                End If

                strItemData = strItemData + Format(CDec(drwROW.Item("U_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("TY_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("TA_UKEI")), "#0") + ","
                strItemData = strItemData + Format(CDec(drwROW.Item("TA_UKEI")) - CDec(drwROW.Item("TY_UKEI")), "#0") + ","


                ' The gross margin rate is (U_UKEI − U_DKEI) / U_UKEI × 100 and is computed even
                ' when cost columns are hidden. For example, sales 1000 and cost 600 give "40.00".
                dec分子 = CDec(drwROW.Item("U_UKEI")) - CDec(drwROW.Item("U_DKEI"))
                dec分母 = CDec(drwROW.Item("U_UKEI"))

                ' A zero or negative margin, or zero sales, is written as "0", so loss-making rows
                ' never show a negative rate.
                If (dec分子 <= 0) Or (dec分母 <= 0) Then
                    strItemData = strItemData + "0" + ","
                Else
                    strItemData = strItemData + Format(((dec分子 / dec分母) * 100), "#0.00") + ","
                End If

                ' Each line is written as soon as it is built. On the first failure, message 20 is
                ' shown and the function returns False, leaving the lines already written in the
                ' file.
                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItemData) = False Then
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    Return False
                End If
            Next

        End With

        Return True

    End Function

#End Region


#Region "メイン抽出処理"

    '''====================================================================================================
    '''<summary>
    '''処理概要    : 
    '''処理名      : Sub subdtbData_To_dtbWork_Syori(ByVal intType As Integer)
    '''引数        : intType As Integer
    ''' 
    '''機能説明    : 
    '''備考        : 
    '''
    '''</summary>
    '''====================================================================================================
    Private Sub subdtbData_To_dtbWork_Syori(ByVal intType As Integer)

        Dim intCNT As Integer
        Dim intI As Integer

        With gFrm集計明細
            ' Types 1, 2 and 3 merge at product level into gdtbWork, and types 11 and 12 merge at
            ' department level into gdtbBumonG. Any other code leaves both tables unchanged. Every
            ' case reads the same gudtOutTable_1.
            Select Case intType
                Case 1
                    intCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intCNT - 1
                        subRowData_Syori(1, .gudtOutTable_1.Rows(intI))
                    Next
                Case 2
                    intCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intCNT - 1
                        subRowData_Syori(2, .gudtOutTable_1.Rows(intI))
                    Next
                Case 3
                    intCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intCNT - 1
                        subRowData_Syori(3, .gudtOutTable_1.Rows(intI))
                    Next

                Case 11
                    intCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intCNT - 1
                        subRowData_Bumon_Syori(11, .gudtOutTable_1.Rows(intI))
                    Next

                Case 12
                    intCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intCNT - 1
                        subRowData_Bumon_Syori(12, .gudtOutTable_1.Rows(intI))
                    Next
            End Select
        End With

    End Sub

    '''====================================================================================================
    '''<summary>
    '''処理概要    : 
    '''処理名      : Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
    '''引数        : intTYpe As Integer
    '''           : dROW    As DataRow
    ''' 
    '''機能説明    : 
    '''備考        : dataTable  "gdtbWork"
    '''           :  "TENPO"    '店舗コード                 Integer
    '''           :  "BUMON"    '部門コード		            Integer
    '''           :  "MAKER"    'メーカーコード	            Integer
    '''           :  "SYOHN"    '商品コード		            Long
    '''           :  "Z_KOSU"   '前年 個数
    '''           :  "Z_DKEI"   '前年 下代計
    '''           :  "Z_UKEI"   '前年 売価計
    '''           :  "S_KOSU"   '計上 個数
    '''           :  "S_DKEI"   '計上 下代計
    '''           :  "S_UKEI"   '計上 売価計
    '''           :  "I_KOSU"   '移動 個数
    '''           :  "I_DKEI"   '移動 下代計
    '''           :  "I_UKEI"   '移動 売価計
    '''           :  "F_KOSU"   '振替 個数
    '''           :  "F_DKEI"   '振替 下代計
    '''           :  "F_UKEI"   '振替 売価計
    '''           :  "U_KOSU"   '売上 個数
    '''           :  "U_DKEI"   '売上 下代計
    '''           :  "U_UKEI"   '売上 売価計
    '''           :  "TY_KOSU"  '当月計 個数
    '''           :  "TY_DKEI"  '当月計 下代計
    '''           :  "TY_UKEI"  '当月計 売価計
    '''           :  "TA_KOSU"  '当月期末 個数
    '''           :  "TA_DKEI"  '当月期末 下代計
    '''           :  "TA_UKEI"  '当月期末 売価計
    '''           : 
    '''           : intType = 1 '期間計データ：商品単位の期間計 払出/預入/粗利の各項目にて「当月データ」が格納済
    '''           : intType = 2"当月"データ
    '''           : intType = 3"期末在庫の計算データ"
    '''
    '''</summary>
    '''====================================================================================================
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)

        ' The key array order (store, department, maker, product) must match gdtbWork's primary
        ' key column order, because Rows.Find matches values positionally and throws if the table
        ' has no primary key.
        Dim objKey(3) As Object

        'Workのキー格納
        gintTENPO = dROW.Item("GTENPO")
        ' These globals are overwritten on every row, so after a pass they hold the keys of the
        ' last row processed.
        gintBUMON = dROW.Item("GBUMON")
        gintMAKER = dROW.Item("GMAKER")
        glngSYOHN = dROW.Item("GSYOHN")
        objKey(0) = gintTENPO
        objKey(1) = gintBUMON
        objKey(2) = gintMAKER
        objKey(3) = glngSYOHN

        Dim drwWork As DataRow                            'WORK行

        ' Find returns the existing row for this key so the new values accumulate into it; Nothing
        ' means the key is new.
        drwWork = gdtbWork.Rows.Find(objKey)
        If drwWork Is Nothing Then
            '     '該当データなし＝新規データ
            drwWork = gdtbWork.NewRow

            drwWork.Item("TENPO") = gintTENPO                                'マスタ・表示設定
            drwWork.Item("BUMON") = gintBUMON                                'マスタ・表示設定
            drwWork.Item("MAKER") = gintMAKER                                '組合条件
            drwWork.Item("SYOHN") = glngSYOHN                                '組合条件

            ' The sums are applied before Rows.Add, so the new row enters the table already
            ' holding its first values. Because the key was looked up first, the Add does not
            ' create a duplicate key.
            Call subWork_Update(intTYpe, drwWork, dROW)                    'WORK更新

            gdtbWork.Rows.Add(drwWork)

        Else
            '     '該当データあり
            Call subWork_Update(intTYpe, drwWork, dROW)                    'WORK更新
        End If

    End Sub

    '''====================================================================================================
    '''<summary>
    '''処理概要    : 
    '''処理名      : Private Sub subWork_Update(ByVal intType As Integer, ByVal RowW As DataRow, ByVal dRow As DataRow)
    '''引数        : RowW   As DataRow ：WORK  
    '''           : dRow   As DataRow ：INPUT  
    '''           : intType As Integer:  
    ''' 
    '''機能説明    : 
    '''備考        : 行の加算更新
    '''           :
    '''           : ''   intType = 1      '期間計データ：商品単位の期間計 払出/預入/粗利の各項目にて「当月データ」が格納済
    '''           : ''   intType = 2       "当月"データ
    '''           : ''   intType = 3       "期末在庫の計算データ"
    '''
    '''</summary>
    '''====================================================================================================
    Private Sub subWork_Update(ByVal intType As Integer, ByVal RowW As DataRow, ByVal dRow As DataRow)

        ' Each case adds the source values onto the current work values, so repeated rows with the
        ' same key sum. Types 2 and 3 both add into TA_KOSU and TA_UKEI. No case here updates
        ' I_DKEI, F_DKEI, U_DKEI or TY_DKEI.
        Select Case intType
            Case 1
                '期間計データ
                '***   数量
                RowW("Z_KOSU") = CDec(RowW("Z_KOSU")) + CDec(dRow("SZAI_TA_KOSU"))        '前年 個数
                RowW("Z_DKEI") = CDec(RowW("Z_DKEI")) + CDec(dRow("SZAI_TA_DKEI"))        '前年 下代計
                RowW("Z_UKEI") = CDec(RowW("Z_UKEI")) + CDec(dRow("SZAI_TA_UKEI"))        '前年 売価計
                ' The recorded receipt combines three source groups; for example, SSIR_B 10, SSIR
                ' 5 and SSIR_N 2 add 17 to S_KOSU.
                RowW("S_KOSU") = CDec(RowW("S_KOSU")) + CDec(dRow("SSIR_B_KOSU")) + CDec(dRow("SSIR_KOSU")) + CDec(dRow("SSIR_N_KOSU"))        '計上 個数
                RowW("S_DKEI") = CDec(RowW("S_DKEI")) + CDec(dRow("SSIR_B_DKEI")) + CDec(dRow("SSIR_DKEI")) + CDec(dRow("SSIR_N_DKEI"))        '計上 下代計
                RowW("S_UKEI") = CDec(RowW("S_UKEI")) + CDec(dRow("SSIR_B_UKEI")) + CDec(dRow("SSIR_UKEI")) + CDec(dRow("SSIR_N_UKEI"))        '計上 売価計
                RowW("I_KOSU") = CDec(RowW("I_KOSU")) + CDec(dRow("SIDO_IDO_KOSU"))        '移動 個数
                RowW("I_UKEI") = CDec(RowW("I_UKEI")) + CDec(dRow("SIDO_IDO_UKEI"))        '移動 売価計
                RowW("F_KOSU") = CDec(RowW("F_KOSU")) + CDec(dRow("SIDO_FUR_KOSU"))        '振替 個数
                RowW("F_UKEI") = CDec(RowW("F_UKEI")) + CDec(dRow("SIDO_FUR_UKEI"))        '振替 売価計
                ' Sales combine the SURI and SURI_N columns, so both parts count toward the sales
                ' figures that the CSV margin rates are based on.
                RowW("U_KOSU") = CDec(RowW("U_KOSU")) + CDec(dRow("SURI_KOSU")) + CDec(dRow("SURI_N_KOSU"))        '売上 個数
                RowW("U_UKEI") = CDec(RowW("U_UKEI")) + CDec(dRow("SURI_UKEI")) + CDec(dRow("SURI_N_UKEI"))        '売上 売価計
                RowW("TY_KOSU") = CDec(RowW("TY_KOSU")) + CDec(dRow("TOT1_KOSU"))        '当月計 個数
                RowW("TY_UKEI") = CDec(RowW("TY_UKEI")) + CDec(dRow("TOT1_UKEI"))        '当月計 売価計
            Case 2
                '当月期末在庫データ（処理済）
                '*** 数量
                RowW("TA_KOSU") = CDec(RowW("TA_KOSU")) + CDec(dRow("TOT1_KOSU"))        '当月期末 個数
                RowW("TA_UKEI") = CDec(RowW("TA_UKEI")) + CDec(dRow("TOT1_UKEI"))        '当月期末 売価計
            Case 3
                '*** 数量
                RowW("TA_KOSU") = CDec(RowW("TA_KOSU")) + CDec(dRow("EZAI_TA_KOSU"))        '当月期末 個数
                RowW("TA_DKEI") = CDec(RowW("TA_DKEI")) + CDec(dRow("EZAI_TA_DKEI"))        '当月期末 下代計
                RowW("TA_UKEI") = CDec(RowW("TA_UKEI")) + CDec(dRow("EZAI_TA_UKEI"))        '当月期末 売価計
        End Select


    End Sub

    '''====================================================================================================
    '''<summary>
    '''処理概要    : 
    '''処理名      : Private Sub subRowData_Bumon_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
    '''引数        : intTYpe As Integer
    '''           : dROW As DataRow
    ''' 
    '''機能説明    : 
    '''備考        : intTYpe = 11 : 部門計
    '''           : intTYpe = 12 : 総合計
    '''</summary>
    '''====================================================================================================
    Private Sub subRowData_Bumon_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)

        ' Department-level rows are keyed by store and department only, so all makers and products
        ' of a department merge into one gdtbBumonG row.
        Dim objKey(1) As Object

        'Workのキー格納
        gintTENPO = dROW.Item("GTENPO")
        gintBUMON = dROW.Item("GBUMON")
        objKey(0) = gintTENPO
        objKey(1) = gintBUMON

        Dim drwWork As DataRow                            'WORK行

        drwWork = gdtbBumonG.Rows.Find(objKey)
        If drwWork Is Nothing Then
            '     '該当データなし＝新規データ
            drwWork = gdtbBumonG.NewRow

            drwWork.Item("TENPO") = gintTENPO                                'マスタ・表示設定
            drwWork.Item("BUMON") = gintBUMON                                'マスタ・表示設定

            ' GENKARITU starts at 0 only on a newly created row, before subBumon_Get and
            ' subBumonG_UpDate receive it.
            drwWork.Item("GENKARITU") = 0

            ' subBumon_Get is called only on the new-row path, so it runs once per
            ' store/department key and never for rows that are merged into.
            Call subBumon_Get(gintBUMON, drwWork)

            Call subBumonG_UpDate(intTYpe, drwWork, dROW)                    'WORK更新

            ' The row is added only after both calls have run on it, the same add-after-fill order
            ' as the product-level merge.
            gdtbBumonG.Rows.Add(drwWork)

        Else
            '     '該当データあり
            Call subBumonG_UpDate(intTYpe, drwWork, dROW)                    'WORK更新
        End If

    End Sub

#End Region


End Class
