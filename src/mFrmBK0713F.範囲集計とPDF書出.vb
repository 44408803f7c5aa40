' Copies the codes ticked in the supplier, maker and season selection dialogs of gFrmプリント範囲 into
' the matching arrays of gFrm集計明細, marking the related condition entry of gPara基本 as active. It
' also runs the PDF save dialog through gobjCommDB. fncPDFFile_Out fills the dialog settings,
' calls the shared write routine, shows the resulting message on the function-key panel of
' gFrmプリント範囲 and returns the status. The file name chosen there is the path mFrmRptPrint later
' exports to. XmlData groups a screen's condition values as plain strings.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OracleClient
Imports System.Windows.Forms

Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one string per condition item, plus four date values, two check values, three radio
    ''' values, four report header values and the printer name.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String

        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String

        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String

        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String


    End Structure

    ''' <summary>
    ''' Rebuilds the supplier list from scratch. WKAddCnt starts at -1 so the first ticked row lands
    ''' at index 0, and mintSIIRE_Free_MAX always ends as the number of codes copied. For example,
    ''' with 5 rows where rows 1 and 4 are ticked, mudtSIIRE_SET becomes those two intCd values in
    ''' that order and the count is 2.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim intMaxCnt As Integer
        Dim intLoop As Integer
        Dim WKAddCnt As Integer

        intMaxCnt = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        With gFrm集計明細
            WKAddCnt = -1
            .gPara基本(7).blnWhereFlag = True
            ' ReDim to -1 leaves an empty array, dropping codes from an earlier run; if nothing is
            ' ticked it stays empty with a count of 0, while the where flag and the free flag are
            ' still set to True.
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For intLoop = 0 To intMaxCnt - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop).blnSEL = True Then
                    WKAddCnt += 1
                    .mintSIIRE_Free_MAX = WKAddCnt + 1
                    ' Grows the array by one for each ticked row, keeping the codes already
                    ' copied.
                    ReDim Preserve .mudtSIIRE_SET(WKAddCnt)
                    .mudtSIIRE_SET(WKAddCnt) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Uses the same pattern as the supplier copy, applied to makers and condition entry 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        Dim intMaxCnt As Integer
        Dim intLoop As Integer
        Dim WKAddCnt As Integer

        intMaxCnt = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
        With gFrm集計明細
            WKAddCnt = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            For intLoop = 0 To intMaxCnt - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop).blnSEL = True Then
                    WKAddCnt += 1
                    .mintMAKER_Free_MAX = WKAddCnt + 1
                    ReDim Preserve .mudtMAKER_SET(WKAddCnt)
                    .mudtMAKER_SET(WKAddCnt) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Uses the same pattern again for seasons, with condition entry 29.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intMaxCnt As Integer
        Dim intLoop As Integer
        Dim WKAddCnt As Integer

        intMaxCnt = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrm集計明細
            WKAddCnt = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For intLoop = 0 To intMaxCnt - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop).blnSEL = True Then
                    WKAddCnt += 1
                    .mintKISETU_Free_MAX = WKAddCnt + 1
                    ReDim Preserve .mudtKISETU_SET(WKAddCnt)
                    .mudtKISETU_SET(WKAddCnt) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop).intCd
                End If
            Next
        End With
    End Sub

#Region "PDFファイル出力"
    '----------------------------------------------------------------------
    '処理概要  : PDFファイル出力
    '引数      : なし
    'RETURN値  : 終了ｽﾃｰﾀｽ　0 = 「正常終了」
    '                        1 = 「フォルダアクセス不可」
    '                        2 = 「ファイル存在」
    '                   その他 = 「例外エラー」
    '----------------------------------------------------------------------
    Private Function fncPDFFile_Out() As Int32

        '-------------------- ＣＳＶファイル出力処理 --------------------
        '会話ボックスのタイトル
        gobjCommDB.mstrCSV_Write_Title = _
                            Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        '会話ボックスの初期表示フォルダ
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        '会話ボックスの初期表示名称
        gobjCommDB.mstrCSV_Write_Name = _
                            Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                                    "_" & gstrPGMID & ".PDF"

        '会話ボックスのファイルフィルター
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        '会話ボックスの拡張子チェック
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' This call reads the dialog title, folder, default name, filter and extension set above.
        ' The default name is the header title with full-width and half-width spaces removed, then
        ' an underscore, the program ID and .PDF. The call leaves its result in
        ' mintCSV_Write_Status.
        gobjCommDB.pfcCSV_Write_Main()

        ' Each status picks a message number (0 → 29, 1 → 21, 2 → 23, anything else → 20). The
        ' text is copied to the panel only when FncGET_MSG returns True, otherwise the earlier
        ' message stays, and the panel is redrawn in mode 5 either way.
        Select Case gobjCommDB.mintCSV_Write_Status
            Case 0  '完了時
                With gobjCommDB
                    '「実行しました」
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1  'フォルダアクセス不可
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        ' 指定されたフォルダは、存在しません。
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2  'ファイル存在不可
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        ' 指定されたファイル名は、存在します。
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else   '例外時
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
        ' The status is returned unchanged, so the caller can tell a completed save (0) from the
        ' other cases.
        Return gobjCommDB.mintCSV_Write_Status
    End Function

#End Region

End Class
