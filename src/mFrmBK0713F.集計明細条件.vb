' Translates the range choices on the print-range form into the where conditions of the
' totals-detail form. sub集計明細_共通項目作成 walks each item in a fixed order. For each item whose
' gudt項目Data flag enables it, it reads the From and To text boxes and writes blnWhereFlag, lngFrom
' and lngTo into one slot of gFrm集計明細.gPara基本; for the part number it writes gstrHINBANFrom and
' gstrHINBANTo instead. Items flagged 10 or 11 take their values from a checkbox selection form,
' through helpers such as sub店舗_範囲_To_集計 and sub部門_範囲_To_集計, which copy only the checked codes
' into arrays on gFrm集計明細. Both forms and gudt項目Data are shared globals, so the print-range form
' and its selection forms must be filled before this runs.
Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

#Region "集計明細_共通項目作成"
    Private Sub sub集計明細_共通項目作成()
        ' All writes go to gFrm集計明細. The gudt項目Data index and the gPara基本 slot it fills are not
        ' always the same number, so each section must be read as its own pair: for example, class
        ' reads item 12 into slot 9, and SKU reads item 9 into slot 10.
        With gFrm集計明細
            '----------------------------------------------------------
            '店舗判断
            If gudt項目Data(1).mintFlag <> 0 Then
                ' Flags 10 and 11 take the stores from the checkbox selection form instead of the
                ' From/To boxes.
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    sub店舗_範囲_To_集計()
                Else
                    ' When the configured store is 99999, the range is taken from the text boxes;
                    ' any other value pins both ends to that single store and ignores the boxes.
                    If gintIni処理店舗 = 99999 Then
                        ' A From of 0 with a To of 99999 or more spans every store, so the
                        ' condition is switched off explicitly. CLng raises InvalidCastException
                        ' if either box holds empty or non-numeric text, here and in every numeric
                        ' section below.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    Else
                        ' Example: a configured store of 120 gives lngFrom = 120 and lngTo = 120.
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gintIni処理店舗
                        .gPara基本(3).lngTo = gintIni処理店舗
                    End If
                End If
            End If

            '　大分類
            If gudt項目Data(4).mintFlag = 1 Then '>>>(真)
                ' A full range (From 0 and To at least 9999) jumps to the next section and leaves
                ' gPara基本(4) as it was, so any earlier blnWhereFlag value stays in effect. The
                ' same pattern repeats for every item below, each with its own upper limit.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                    GoTo EXT1
                Else
                    .gPara基本(4).blnWhereFlag = True
                    ' mintToTxtFlag = 1 means the item takes a range. Otherwise only the From box
                    ' counts and both ends get its value: From 5 and To 20 with the flag at 0
                    ' gives lngFrom = 5 and lngTo = 5.
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If
            End If
EXT1:

            '　分類
            If gudt項目Data(5).mintFlag = 1 Then '>>>(真)
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                    GoTo EXT2
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If
            End If
EXT2:

            '　部門
            If gudt項目Data(6).mintFlag <> 0 Then '>>>(真)
                ' Department follows the store pattern: flag 10 or 11 uses the checked list from
                ' the department selection form, and any other non-zero flag uses the text boxes.
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                        GoTo EXT3
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If
EXT3:

            '　仕入先
            If gudt項目Data(7).mintFlag <> 0 Then '>>>(真)
                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                        GoTo EXT4
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If
                    End If
                End If
            End If
EXT4:

            '　メーカー
            If gudt項目Data(8).mintFlag <> 0 Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    subメーカー_範囲_To_集計()
                Else
                    ' Maker codes treat 999999999 as the top of the range; each item has its own
                    ' upper value that signals an unrestricted selection.
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                        GoTo EXT5
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If
EXT5:

            '　クラス
            If gudt項目Data(12).mintFlag = 1 Then '>>>(真)
                ' Class is item 12 in gudt項目Data but fills gPara基本(9).
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                    GoTo EXT6
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If
EXT6:

            '　SKU
            If gudt項目Data(9).mintFlag = 1 Then '>>>(真)
                ' SKU is item 9 and fills slot 10. Its limit of thirteen nines is beyond Integer
                ' but fits the Long that CLng returns.
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                    GoTo EXT7
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If
EXT7:

            '　担当者
            If gudt項目Data(11).mintFlag = 1 Then
                ' Staff is item 11 and fills slot 11; customer, below, is item 10 and is written
                ' to slot 12.
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                    GoTo EXT10
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If
EXT10:

            '　得意先
            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                    GoTo EXT11
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If
EXT11:

            '　移管
            If gudt項目Data(13).mintFlag = 1 Then
                ' Item 13 reads the txt委託 boxes and fills slot 19, with 999999999 as its
                ' full-range value.
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) >= 999999999 Then
                    GoTo EXT12
                Else
                    .gPara基本(19).blnWhereFlag = True
                    If gudt項目Data(13).mintToTxtFlag = 1 Then
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                    Else
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                    End If
                End If
            End If
EXT12:

            '　レポート
            If gudt項目Data(14).mintFlag = 1 Then
                ' Reports are item 14 and go to slot 15.
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                    GoTo EXT13
                Else
                    .gPara基本(15).blnWhereFlag = True
                    If gudt項目Data(14).mintToTxtFlag = 1 Then
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                    Else
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    End If
                End If
            End If
EXT13:
            '　レジ
            If gudt項目Data(15).mintFlag = 1 Then
                ' Registers are item 15 and go to slot 20.
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                    GoTo EXT14
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If
EXT14:
            '　品番
            If gudt項目Data(16).mintFlag = 1 Then
                ' Part numbers are compared as text and never converted. An empty From, together
                ' with a To that sorts at or after fifteen 'z' characters, counts as the full
                ' range.
                If gFrmプリント範囲.txt品番From.Text = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                    GoTo EXT15
                Else
                    ' The flag is set in slot 26, but the bounds go into the string fields
                    ' gstrHINBANFrom and gstrHINBANTo rather than lngFrom and lngTo.
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If
EXT15:
            '　カラー
            If gudt項目Data(17).mintFlag = 1 Then
                ' Color and size use 999 as their top value; they fill slots 27 and 28 from items
                ' 17 and 18.
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                    GoTo EXT16
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If
EXT16:
            '　サイズ
            If gudt項目Data(18).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                    GoTo EXT17
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If
EXT17:

            '　季節
            If gudt項目Data(19).mintFlag <> 0 Then
                ' Season, like store, department, supplier and maker, accepts any non-zero flag
                ' and switches to a checked-list helper for flags 10 and 11; otherwise it fills
                ' slot 29.
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                        GoTo EXT18
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If
EXT18:
        End With
    End Sub

    ''' <summary>
    ''' Builds gFrm集計明細.mudtTENPO_SET from the stores checked on the store selection form, keeping
    ''' their order, and stores the count in mintTENPO_Free_MAX. Example: five entries with indexes
    ''' 1 and 3 checked give a two-element array of their intCd values and a count of 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim wk_In As Integer
        Dim wk_out As Integer
        Dim wkTenpoCnt As Integer
        'チェック数
        wkTenpoCnt = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細
            ' wk_out is the last filled index. It starts at -1 so that the ReDim below yields an
            ' empty array and the first checked store lands at index 0.
            wk_out = -1
            ' The condition is turned on even if nothing is checked; in that case the array stays
            ' empty and the count stays 0.
            .gPara基本(3).blnWhereFlag = True

            ' ReDim without Preserve discards any list from an earlier run and leaves a
            ' zero-length array.
            ReDim .mudtTENPO_SET(wk_out)

            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            ' Only the first mintTenpo_Max entries of the selection form's array are scanned.
            For wk_In = 0 To wkTenpoCnt - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(wk_In).blnTSEL Then
                    wk_out = wk_out + 1
                    ' The count is always the last index plus one, so it matches the array length
                    ' after each append.
                    .mintTENPO_Free_MAX = wk_out + 1
                    ' The array grows by one element per checked store; Preserve keeps the codes
                    ' already copied.
                    ReDim Preserve .mudtTENPO_SET(wk_out)
                    .mudtTENPO_SET(wk_out) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(wk_In).intCd
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' Does the same as the store helper, for departments. It copies each checked intCd from the
    ''' department selection form into mudtBUMON_SET, stores the count in mintBUMON_Free_MAX, and
    ''' turns on gPara基本(6).
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim wk_In As Integer
        Dim wk_out As Integer
        Dim wkBumonCnt As Integer
        'チェック数
        wkBumonCnt = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            ' Starting at -1 makes the ReDim below produce an empty array, so a run with nothing
            ' checked leaves zero codes and a count of 0.
            wk_out = -1
            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(wk_out)

            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            ' Each checked department appends one code. For example, with mintBumon_Max = 4 and
            ' only index 2 checked, the array holds one code and the count is 1.
            For wk_In = 0 To wkBumonCnt - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(wk_In).blnBSEL Then
                    wk_out = wk_out + 1
                    .mintBUMON_Free_MAX = wk_out + 1
                    ReDim Preserve .mudtBUMON_SET(wk_out)
                    .mudtBUMON_SET(wk_out) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(wk_In).intCd
                End If
            Next
        End With

    End Sub
#End Region

End Class
