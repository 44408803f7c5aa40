' Handles the function keys of the print-range input form held in gFrmプリント範囲: it opens a settings
' dialog, closes the forms, or runs a print, sample print, list print or CSV export. Each output
' key first calls fnc実行条件チェック, which validates the form and copies its checkbox and radio choices
' into shared globals. It then calls subプリント実行処理, and the record count left in mdecRec_Cnt decides
' whether output goes on. The shared print form mFrmRptPrint is shown with gintPrintType set to 1,
' 2 or 3 to pick the kind of output. Messages are fetched by number through gobjCommDB.FncGET_MSG
' and shown on the form's CntFP control.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form


    '***************************************************
    '機能      : プリント範囲入力画面のサプファンクションキー押下-処理
    '引数      : Fkey対応Index
    '          : 
    '          : 
    '戻り値    : 無し
    '説明      : 
    '***************************************************
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim objPrint As mFrmRptPrint

        Dim objPARA設定 As FrmBK0713F_設定

        ' One print form is created per key press, and each branch shows it at most once and then
        ' disposes it.
        objPrint = New mFrmRptPrint

        With gFrmプリント範囲
            ' The first progress value and the message text are cleared before each redisplay, so
            ' nothing from an earlier press carries over. The four radio flags are zeroed next
            ' because fnc実行条件チェック only ever sets flag 1 or 2 and never clears them.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            '2011/10/28 修正  -----------------------------------------------------STR
            gintRbnFlag1 = 0
            gintRbnFlag2 = 0
            gintRbnFlag3 = 0
            gintRbnFlag4 = 0
            '2011/10/28 修正  -----------------------------------------------------END

            Select Case e

                Case 17
                    '2011/11/14 追加修正 --------------------------------------------STR
                    '設定を行う。
                    objPARA設定 = New FrmBK0713F_設定

                    ' The settings dialog is modal, so the key display is redrawn with index 1
                    ' only after the dialog closes.
                    objPARA設定.ShowDialog()
                    objPARA設定.Dispose()

                    objPARA設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)
                    '2011/11/14 追加修正 --------------------------------------------END
                Case 1
                    'Fkey 1,F16
                    glngIni担当者 = .glngIni担当者

                    ' The form's 担当者 value is saved into the global before both the print-range
                    ' form and this form are closed.
                    .Close()

                    Me.Close()

                ' Print runs only when the check passes and subプリント実行処理 leaves a positive
                ' mdecRec_Cnt. With zero records nothing is shown.
                Case 5
                    ''Fkey 6 F23 プリント----172
                    ' 実行条件チェック
                    If fnc実行条件チェック() = True Then
                        'プリント処理実行
                        subプリント実行処理()

                        ' 2013/12/06 買掛対応 upd start
                        If mdecRec_Cnt > 0 Then
                            ' 2013/12/06 買掛対応 upd end

                            gintPrintType = 1

                            objPrint.ShowDialog()
                            objPrint.Dispose()

                            objPrint = Nothing

                        End If
                    End If

                ' For the sample print, message 24 is on screen while the print form is open with
                ' type 2, and message 25 replaces it after the form closes. Refresh repaints the
                ' control before the modal dialog blocks.
                Case 6
                    '     'Fkey 7 F25 サンプル印刷
                    If fnc実行条件チェック() = True Then
                        'プリント処理実行
                        subプリント実行処理()

                        ' 2013/12/06 買掛対応 upd start
                        If mdecRec_Cnt > 0 Then
                            ' 2013/12/06 買掛対応 upd end

                            If gobjCommDB.FncGET_MSG(24, 24) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If

                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()
                            gintPrintType = 2

                            objPrint.ShowDialog()
                            objPrint.Dispose()

                            objPrint = Nothing

                            If gobjCommDB.FncGET_MSG(25, 25) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If

                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()

                        End If
                    End If

                ' For the list print, message 28 is shown first, and the print form opens with
                ' type 3 only if fncPDFFile_Out returns 0. With no records the message is cleared
                ' instead.
                Case 7
                    'Fkey 8 F26 リスト印刷

                    '実行条件チェック
                    If fnc実行条件チェック() = True Then
                        'プリント処理実行
                        subプリント実行処理()

                        ' 2013/12/06 買掛対応 upd start
                        If mdecRec_Cnt > 0 Then
                            ' 2013/12/06 買掛対応 upd end

                            If gobjCommDB.FncGET_MSG(28, 28) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


                            If fncPDFFile_Out() = 0 Then
                                gintPrintType = 3

                                objPrint.ShowDialog()
                                objPrint.Dispose()

                                objPrint = Nothing
                            End If
                        Else
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

                ' The CSV export uses the same check and record search, then writes through
                ' subＣＳＶ書出処理 without the print form.
                Case 8
                    'CSV書込処理 2006/09/11
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()

                        ' 2013/12/06 買掛対応 upd start
                        If mdecRec_Cnt > 0 Then
                            ' 2013/12/06 買掛対応 upd end

                            subＣＳＶ書出処理()
                        Else

                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If


                    End If

            End Select

        End With

    End Sub

    '***************************************************
    '機能      : 実行条件設定チェック
    '引数      : 無し
    '          : 
    '          : 
    '戻り値    : 正常:True　ｴﾗｰ：False
    '説明      : 
    '***************************************************
    Private Function fnc実行条件チェック() As Boolean

        ' The result starts as True, so only the two failure branches need to set it.
        fnc実行条件チェック = True


        With gFrmプリント範囲


            ' An input error flagged on the form fails with message 17, and so does having neither
            ' chk1_1 nor chk1_2 checked.
            If .mblnERR_On = True Then
                If gobjCommDB.FncGET_MSG(17, 17) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If

                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False

            ElseIf ((.chk1_1.Checked = False) And (.chk1_2.Checked = False)) Then
                ' 2013/12/06 買掛対応 add start
                ' チェックがされていない場合
                If gobjCommDB.FncGET_MSG(17, 17) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If

                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                ' 2013/12/06 買掛対応 add end
            Else

                gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked
                gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked

                ' If neither radio button is checked, gintRbn1_Type keeps its earlier value and
                ' both flags stay 0.
                If gFrmプリント範囲.rbn1_1.Checked = True Then
                    gintRbnFlag1 = 1
                    gintRbn1_Type = 1
                ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
                    gintRbnFlag2 = 1
                    gintRbn1_Type = 2
                End If


            End If
        End With

    End Function
End Class
