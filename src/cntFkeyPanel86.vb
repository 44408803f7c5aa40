Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace cntFkeyPanel86

    '***********************************************************************************
    '*　@機能      : cntFkeyPanel86（ファンクションキーパネル 796×99）
    '*　@機能説明  : 案内メッセージ行・進捗バーと 24 個のキーボタン
    '*　             （上段 F1～F12 = 1～12、下段 Shift+F1～F12 = 13～24）
    '*　             ボタンは mcntFPintF_FUNC(0) と mcntFPintF_FUNC(n) がともに True のとき押せる。
    '*　             押せるキーが押される（cntFkey_Down_Chk・ボタンのクリック）と cntFkey_Down(n) を上げる。
    '***********************************************************************************
    Public Class cntFkeyPanel86
        Inherits System.Windows.Forms.UserControl

        '==================================================================
        ' 公開項目
        '==================================================================
        Public mcntFPintF_FUNC(24) As Boolean                    '使用可否（0 = 全体）
        Public mcntFPstrL_NAME(24) As String                     'キー名（F1 …）
        Public mcntFPstrB_NAME(24) As String                     '機能名（終了 …）
        Public mcntFPcolBColor(24) As System.Drawing.Color       '背景色
        Public mcntFPcolFColor(24) As System.Drawing.Color       '文字色
        Public mcntFPstrMsg As String = ""                       '案内メッセージ
        Public mcntFPintPbar(1) As Integer                       '進捗 0 = 最大値、1 = 現在値

        ''' <summary>
        ''' The argument is the key number, 1 to 24.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        '==================================================================
        ' 内部項目
        '==================================================================
        Private mbtnFkey(24) As clsFkeyButton
        Private mlblMsg As Label
        Private mpbrBar As ProgressBar

        ''' <summary>
        ''' Buttons are 62 wide on a 64-pixel step, which leaves 2 pixels between neighbours.
        ''' </summary>
        Private Const mintBtnWidth As Integer = 62
        Private Const mintBtnHeight As Integer = 35

        ''' <summary>
        ''' フォーカスを取らないボタン（押しても入力中の項目からフォーカスが移らない）
        ''' </summary>
        Private Class clsFkeyButton
            Inherits System.Windows.Forms.Button
            Public Sub New()
                MyBase.New()
                ' With Selectable off, a click still raises Click, but focus stays on the input
                ' control.
                Me.SetStyle(ControlStyles.Selectable, False)
                Me.TabStop = False
            End Sub
        End Class

        '***********************************************************************************
        '*　@機能      : New
        '*　@機能説明  : メッセージ行・進捗バー・キーボタンを配置する
        '***********************************************************************************
        Public Sub New()
            MyBase.New()
            Dim intI As Integer
            Dim intCol As Integer

            ' Layout is suspended while all the child controls are added and resumed once at the
            ' end.
            Me.SuspendLayout()
            Me.Size = New Size(796, 99)
            Me.BackColor = Color.FromArgb(224, 224, 224)
            Me.Font = fncFont(9.0!, FontStyle.Regular)

            mlblMsg = New Label
            With mlblMsg
                .AutoSize = False
                .Location = New Point(4, 3)
                .Size = New Size(580, 20)
                .BorderStyle = BorderStyle.Fixed3D
                .BackColor = Color.White
                .ForeColor = Color.Red
                .Font = fncFont(10.5!, FontStyle.Regular)
                .TextAlign = ContentAlignment.MiddleLeft
                ' Off so that an '&' in the message is shown literally.
                .UseMnemonic = False
                .Text = ""
            End With
            Me.Controls.Add(mlblMsg)

            mpbrBar = New ProgressBar
            With mpbrBar
                .Location = New Point(590, 4)
                .Size = New Size(200, 18)
                .Minimum = 0
                ' The maximum starts at 1. cntsubFP_Disp(6) never sets it below 1.
                .Maximum = 1
                .Value = 0
                .TabStop = False
            End With
            Me.Controls.Add(mpbrBar)

            For intI = 1 To 24
                ' The same column, 0 to 11, is used for the upper row (keys 1 to 12) and the lower
                ' row (keys 13 to 24).
                intCol = (intI - 1) Mod 12
                mbtnFkey(intI) = New clsFkeyButton
                With mbtnFkey(intI)
                    ' 4 個ずつの組の間を少し空ける
                    .Location = New Point(4 + intCol * 64 + (intCol \ 4) * 8, If(intI <= 12, 25, 62))
                    .Size = New Size(mintBtnWidth, mintBtnHeight)
                    ' subFkey_Click reads the key number back from Tag.
                    .Tag = intI
                    .Text = ""
                    .UseMnemonic = False
                    ' Every button starts disabled and is enabled only by cntsubFP_Disp(1).
                    .Enabled = False
                    .FlatStyle = FlatStyle.Standard
                End With
                AddHandler mbtnFkey(intI).Click, AddressOf subFkey_Click
                Me.Controls.Add(mbtnFkey(intI))
            Next
            Me.ResumeLayout(False)

            ' Clears the arrays and draws the empty state, so a new panel shows no keys and no
            ' message.
            mcntFP_Init()
        End Sub

        '***********************************************************************************
        '*　@機能      : mcntFP_Init
        '*　@機能説明  : キーの設定・メッセージ・進捗をすべて消す
        '***********************************************************************************
        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                ' Set to system colors, not Color.Empty, so fncColor keeps them as they are.
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            ' Redraws the buttons, the message and the bar so the display matches the cleared
            ' arrays.
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        '***********************************************************************************
        '*　@機能      : cntsubFP_Disp
        '*　@機能説明  : 1 = キーボタンを描き直す、5 = メッセージを表示、6 = 進捗バーを表示
        '***********************************************************************************
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim intI As Integer
            Select Case intMode
                ' Changes to the public arrays show only after this mode runs. The caller fills
                ' the arrays first and then calls with 1.
                Case 1
                    For intI = 1 To 24
                        With mbtnFkey(intI)
                            .Text = fncLabel(intI)
                            .Enabled = fncKeyEnabled(intI)
                            If .Enabled Then
                                .BackColor = fncColor(mcntFPcolBColor(intI), SystemColors.Control)
                                .ForeColor = fncColor(mcntFPcolFColor(intI), SystemColors.ControlText)
                            Else
                                .BackColor = SystemColors.Control
                                .ForeColor = SystemColors.GrayText
                            End If
                        End With
                    Next
                    ' Refresh runs only once a window handle exists, so calls made during
                    ' construction do not force one to be created.
                    If Me.IsHandleCreated Then Me.Refresh()
                Case 5
                    ' A message set to Nothing is shown as blank.
                    If mcntFPstrMsg Is Nothing Then mcntFPstrMsg = ""
                    mlblMsg.Text = mcntFPstrMsg
                    If mlblMsg.IsHandleCreated Then mlblMsg.Refresh()
                Case 6
                    ' The maximum is at least 1 and the value is held between 0 and that maximum.
                    ' A maximum of 0 forces the value to 0; a maximum of 10 turns a current value
                    ' of 15 into 10 and -3 into 0.
                    Dim intMax As Integer = Math.Max(1, mcntFPintPbar(0))
                    Dim intVal As Integer = Math.Min(Math.Max(0, mcntFPintPbar(1)), intMax)
                    If mcntFPintPbar(0) <= 0 Then intVal = 0
                    ' 最大値を先に広げてから値を入れる（値 > 最大値 の例外を避ける）
                    If mpbrBar.Value > intMax Then mpbrBar.Value = 0
                    mpbrBar.Maximum = intMax
                    mpbrBar.Value = intVal
                    If mpbrBar.IsHandleCreated Then mpbrBar.Refresh()
            End Select
        End Sub

        '***********************************************************************************
        '*　@機能      : cntFkey_Down_Chk
        '*　@機能説明  : キー n が押せるとき cntFkey_Down(n) を上げる
        '***********************************************************************************
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Key numbers outside 1 to 24 are ignored without raising anything.
            If intKey < 1 OrElse intKey > 24 Then Exit Sub
            ' Clicks and keyboard calls pass the same check, so a key with no button enabled never
            ' raises the event.
            If fncKeyEnabled(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

        '==================================================================
        ' 内部処理
        '==================================================================
        Private Sub subFkey_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Routes the click through the enabled check using the key number stored in Tag.
            cntFkey_Down_Chk(CInt(CType(sender, Control).Tag))
        End Sub

        Private Function fncKeyEnabled(ByVal intKey As Integer) As Boolean
            ' Index 0 switches the whole panel: when it is False, no key is enabled, whatever its
            ' own flag says.
            Return mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(intKey)
        End Function

        Private Function fncLabel(ByVal intKey As Integer) As String
            ' Nothing counts as empty, and both names are trimmed. "F1" with "終了" gives two lines.
            ' If only one name is set, it is shown alone.
            Dim strL As String = If(mcntFPstrL_NAME(intKey), "").Trim
            Dim strB As String = If(mcntFPstrB_NAME(intKey), "").Trim
            If strL.Length = 0 Then Return strB
            If strB.Length = 0 Then Return strL
            Return strL & vbCrLf & strB
        End Function

        Private Shared Function fncColor(ByVal col As Color, ByVal colDefault As Color) As Color
            ' Only Color.Empty falls back to the default. Any real color, black included, is kept.
            If col.IsEmpty Then Return colDefault
            Return col
        End Function


    End Class

End Namespace
