Option Strict Off
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

'***********************************************************************************
'*　@機能      : 起動・終了・設定画面のテスト
'***********************************************************************************
<Collection("画面")>
Public Class 起動と終了Test

    ''' <summary>
    ''' Both XML files are read and written as Shift_JIS, so every read and rewrite below must use
    ''' this encoding or the Japanese text in them will not match.
    ''' </summary>
    Private ReadOnly encShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' The screen definition and the initial settings sit in the INI folder beside the executable
    ''' and are shared by every test in the "画面" collection, so each test must leave them as it
    ''' found them.
    ''' </summary>
    Private ReadOnly str画面定義 As String = Path.Combine(実行フォルダ, "INI", "BK0713F_棚卸報告書Ｆ.xml")
    Private ReadOnly str初期設定 As String = Path.Combine(実行フォルダ, "INI", "初期設定.xml")

    <Fact>
    Public Sub 起動_画面定義がなければ既定値で書き_次の起動はそれを読む()
        ' With no definition file, the first launch must fall back to defaults and write the file
        ' itself.
        File.Delete(str画面定義)
        Dim strTitle As String = "", strStore As String = "", intType As Integer = -1
        起動(範囲画面(Sub(f)
                      strTitle = f.CntHP.mcntHP_NAME(0)
                      strStore = f.txt店舗From.Text
                      intType = gint処理タイプ
                      キー(f, Keys.F1)
                  End Sub))
        Assert.Equal("棚卸報告書Ｆ（更新前） ", strTitle)
        Assert.Equal("0", strStore)
        Assert.Equal(0, intType)
        Assert.True(File.Exists(str画面定義))

        ' 書かれた定義を書き換えると、次の起動は表題と店舗の初期値をそこから取る
        Dim strXml As String = File.ReadAllText(str画面定義, encShift_JIS)
        strXml = strXml.Replace("棚卸報告書Ｆ", "在庫報告書Ｇ")
        ' Skips the first 13 comma-terminated fields inside <Xml店舗> and changes the 14th from
        ' 0000000000000 to 0000000000012, which the second launch shows in the store box as "12".
        strXml = Regex.Replace(strXml, "(<Xml店舗>(?:[^,]*,){13})0000000000000", "${1}0000000000012")
        File.WriteAllText(str画面定義, strXml, encShift_JIS)
        起動(範囲画面(Sub(f)
                      strTitle = f.CntHP.mcntHP_NAME(0)
                      strStore = f.txt店舗From.Text
                      キー(f, Keys.F1)
                  End Sub))
        ' The file is deleted before the asserts, so a failed assert still leaves later tests
        ' starting from defaults.
        File.Delete(str画面定義)
        Assert.Equal("在庫報告書Ｇ（更新前） ", strTitle)
        Assert.Equal("12", strStore)
    End Sub

    <Fact>
    Public Sub F1終了で担当者を初期設定に保存する()
        ' The whole settings file is kept as text and written back in Finally, so the saved 担当者
        ' does not carry into other tests.
        Dim strSave As String = File.ReadAllText(str初期設定, encShift_JIS)
        Try
            起動(範囲画面(Sub(f)
                          f.glngIni担当者 = 4321
                          キー(f, Keys.F1)
                      End Sub))
            ' 4321 is stored zero-padded to five digits, as 04321.
            Assert.Contains("<Xml担当者>04321</Xml担当者>", File.ReadAllText(str初期設定, encShift_JIS))
        Finally
            File.WriteAllText(str初期設定, strSave, encShift_JIS)
        End Try
    End Sub

    ''' <summary>
    ''' Handlers run in the order given: wrong password and its message, then a second Shift+F5 with
    ''' the configured super password, then the settings screen, then F1 on the range screen.
    ''' </summary>
    <Fact>
    Public Sub 設定_違うパスワードは閉じ_正しいパスワードはF1まで開いたまま()
        Dim strMsg As String = ""
        Dim blnOpen As Boolean = False
        起動(範囲画面(Sub(f) キー(f, Keys.F5 Or Keys.Shift)),
             画面(Of FrmPassWord)(Sub(p)
                                     p.txtPassWord.Text = "1111"
                                     p.btnOK.PerformClick()
                                 End Sub),
             メッセージ(Sub(s) strMsg = s),
             範囲画面(Sub(f) キー(f, Keys.F5 Or Keys.Shift)),
             画面(Of FrmPassWord)(Sub(p)
                                     p.txtPassWord.Text = CStr(gintIniSuperPassWord)
                                     p.btnOK.PerformClick()
                                 End Sub),
             画面(Of FrmBK0713F_設定)(Sub(s)
                                         blnOpen = True
                                         キー(s, Keys.F1)
                                     End Sub),
             範囲画面(Sub(f) キー(f, Keys.F1)))
        ' The wrong password's message must be seen and the settings screen must still open
        ' afterwards, so a wrong attempt does not block the next one.
        Assert.Equal("パスワードが違います。処理を終了します。", strMsg)
        Assert.True(blnOpen)
    End Sub
End Class
