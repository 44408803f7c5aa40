''' <summary>
''' Sets up the header panel and the function-key panel when the form is shown. It enables F1 (終了),
''' F3 (中止) and F12 (実行) with their labels and colours, saves each key's enabled state into Fkey,
''' and draws the panel. It then asks for the super password and closes the form on a mismatch.
''' Pressed keys F1 to F12 are turned into panel numbers 1 to 12 and passed to CntFP, which raises
''' cntFkey_Down back into this form, where only the F1 number closes the form.
''' </summary>
Public Class FrmBK0713F_設定

    '########## フォームロード ##########
    Dim Fkey(24) As Boolean
    
    ''' <summary>
    ''' Button numbers equal the key numbers worked out in KeyDown, so F1 maps to 1, F3 to 3 and F12
    ''' to 12.
    ''' </summary>
    Const F終了              As Integer = 1 'ボタン番号
    Const F中止              As Integer = 3 'ボタン番号
    Const F実行              As Integer = 12 'ボタン番号

    '########## フォームロード ##########
    ' 画面表示処理

    ''' <summary>
    ''' フォーム表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmBK0713F_設定_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim LoopCount As Integer


        'コントロールの初期化・表示
        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        CntHP.mcntHP_NAME(0) = "棚卸報告書Ｆ 設定"
        CntHP.mcntHP_Disp()

        '-------------------- コントロールﾊﾟﾈﾙ(CntFp)の制御 --------------------
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True

        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        '20181008 ↓
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen
        '20181008 ↑

        '全ボタンの使用可否のステータスを退避する
        For LoopCount = 1 To 24
            ' Only slots 1 to 24 are copied, so index 0 of Fkey is not filled here.
            Fkey(LoopCount) = CntFP.mcntFPintF_FUNC(LoopCount)
        Next

        'コントロールの表示開始
        CntFP.cntsubFP_Disp(1)

        ' The password prompt runs only after the panel has been displayed, so the form is already
        ' visible behind the dialog.
        sub処理開始()

    End Sub

    '########## F Key 処理部  ##########

    ''' <summary>
    ''' キーダウン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmBK0713F_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If CType(e.KeyCode, Integer) >= System.Windows.Forms.Keys.F1 Then
            If CType(e.KeyCode, Integer) <= System.Windows.Forms.Keys.F12 Then
                ' Turns the key code into a 1-based key number: F3 is Keys 114 and F1 - 1 is 111,
                ' so 114 - 111 = 3, which matches F中止.
                CntFP.cntFkey_Down_Chk(CType(e.KeyCode, Integer) - (System.Windows.Forms.Keys.F1 - 1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' FKey処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了
                Me.Close()
            Case F中止
            Case F実行
        End Select
    End Sub

    Private Sub sub処理開始()

        gobjPassWord.ShowDialog()

        ' Any value other than gintIniSuperPassWord shows the message and closes this form from
        ' inside its Shown handler.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
        End If

    End Sub

End Class
