Option Strict Off

'***********************************************************************************
'*　@機能      : プリント範囲画面のテスト（入力検査・キー・F3 中止・Shift+F1 担当者）
'***********************************************************************************
<Collection("画面")>
Public Class 範囲画面Test

    ' 部門は 0～9999、Memo1 は「部門を設定してください。　０－９９９９」。日付は NoteFlag 2 の項目
    <Fact>
    Public Sub 項目を離れると範囲_大小_日付を検査し誤りならMemo1を出して留まる()
        Dim lst As New List(Of String)
        ' State is the error flag, the message in the function-key area and the name of the
        ' focused field, joined by "|".
        Dim fnc状態 = Function(f As Frmプリント範囲) f.mblnERR_On & "|" & f.CntFP.mcntFPstrMsg & "|" & fnc入力中(f)
        起動(範囲画面(Sub(f)
                      ' 10000 is outside 0～9999, so leaving txt部門From is expected to keep focus
                      ' there and show the message.
                      f.txt部門From.Focus()
                      f.txt部門From.Text = "10000"
                      f.txt部門To.Focus()
                  End Sub),
             範囲画面(Sub(f)
                      lst.Add(fnc状態(f))
                      ' 50 is valid, so focus may move to txt部門To.
                      f.txt部門From.Text = "50"
                      f.txt部門To.Focus()
                  End Sub),
             範囲画面(Sub(f)
                      lst.Add(fnc状態(f))
                      ' 40 is below From 50, so the error keeps focus on txt部門To.
                      f.txt部門To.Text = "40"
                      f.txt日付From.Focus()
                  End Sub),
             範囲画面(Sub(f)
                      lst.Add(fnc状態(f))
                      f.txt部門To.Text = "60"
                      f.txt日付From.Focus()
                      ' February 30 is not a date, so leaving txt日付From fails.
                      f.txt日付From.Text = "2024/02/30"
                      f.txt部門From.Focus()
                  End Sub),
             範囲画面(Sub(f)
                      lst.Add(fnc状態(f))
                      ' 2024 is a leap year, so 20240229 is valid. The last entry expects it to be
                      ' shown as 2024/02/29.
                      f.txt日付From.Text = "20240229"
                      f.txt部門From.Focus()
                  End Sub),
             範囲画面(Sub(f)
                      lst.Add(fnc状態(f) & "|" & f.txt日付From.Text)
                      キー(f, Keys.F1)
                  End Sub))
        Dim str部門 As String = "部門を設定してください。　０－９９９９"
        Assert.Equal({"True|" & str部門 & "|txt部門From",
                      "False||txt部門To",
                      "True|" & str部門 & "|txt部門To",
                      "True|基準日付を設定してください。|txt日付From",
                      "False||txt部門From|2024/02/29"}, lst)
    End Sub

    ' 押せないキーは何も起こさない。F3 は Out(3) と中止（初期値に戻す）、Shift+F1 は担当者、Enter は次の項目
    <Fact>
    Public Sub キー_押せないキーは無視しF3で初期値に戻しShiftF1で担当者を変える()
        Dim lstOut As New List(Of Integer)
        Dim lst As New List(Of String)
        ' This class has no base class to restore the settings file, so its bytes are saved here
        ' and written back after the run.
        Dim str初期設定 As String = IO.Path.Combine(実行フォルダ, "INI", "初期設定.xml")
        Dim byt初期設定() As Byte = IO.File.ReadAllBytes(str初期設定)
        起動(範囲画面(Sub(f)
                      ' Records each code raised by the Out event. The expected codes are 3 for
                      ' F3, 13 for each Shift+F1 and 1 for the final F1.
                      AddHandler f.Frmプリント範囲_Out, Sub(n) lstOut.Add(n)
                      f.txt店舗From.Focus()
                      キー(f, Keys.Enter)
                      lst.Add(fnc入力中(f))
                      f.txt店舗To.Text = "20"
                      f.txt部門From.Text = "30"
                      キー(f, Keys.F2)
                      キー(f, Keys.F3 Or Keys.Shift)
                      キー(f, Keys.F3)
                      ' After F3 the fields return to their defaults, 99999 and 0, and the cancel
                      ' flag is True.
                      lst.Add(f.txt店舗To.Text & "," & f.txt部門From.Text & "," & f.mblnChk_Cancel)
                      キー(f, Keys.F1 Or Keys.Shift)
                  End Sub),
             入力画面("担当者", "123"),
             範囲画面(Sub(f)
                      ' The entered 123 is shown zero-padded to five digits in name slot 8.
                      lst.Add(f.glngIni担当者 & "," & f.CntHP.mcntHP_NAME(8))
                      キー(f, Keys.F1 Or Keys.Shift)
                  End Sub),
             入力画面("担当者", "abc"),
             範囲画面(Sub(f)
                      ' The non-numeric "abc" leaves the previous worker 123 unchanged.
                      lst.Add(f.glngIni担当者 & "," & f.CntHP.mcntHP_NAME(8))
                      キー(f, Keys.F1)
                  End Sub))
        IO.File.WriteAllBytes(str初期設定, byt初期設定)
        Assert.Equal({3, 13, 13, 1}, lstOut)
        Assert.Equal({"txt店舗To", "99999,0,True", "123,00123", "123,00123"}, lst)
    End Sub

    ' 入力中（フォーカスのある）項目の名前
    Private Shared Function fnc入力中(ByVal f As Frmプリント範囲) As String
        Dim dic As New Dictionary(Of String, Control) From {
            {"txt店舗To", f.txt店舗To}, {"txt部門From", f.txt部門From}, {"txt部門To", f.txt部門To}, {"txt日付From", f.txt日付From}}
        ' Returns Nothing when focus is on a field that is not in the dictionary.
        Return dic.FirstOrDefault(Function(kv) kv.Value Is f.ActiveControl).Key
    End Function
End Class
