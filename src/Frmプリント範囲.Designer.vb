Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    '固定部分（ヘッダー・ファンクションキー・処理区分・会社名称）だけをここで配置する。
    '範囲入力の項目・チェック・ラジオは画面定義から Load 時に配置する（subItem_Layout・subBox_Layout）。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(800, 80)
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(2, 481)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(796, 99)
        Me.CntFP.TabStop = False
        '
        'lbl処理区分
        '
        Me.lbl処理区分.AutoSize = False
        Me.lbl処理区分.Location = New System.Drawing.Point(14, 88)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(260, 22)
        Me.lbl処理区分.ForeColor = System.Drawing.Color.Navy
        Me.lbl処理区分.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl処理区分.UseMnemonic = False
        '
        'lbl会社名称
        '
        Me.lbl会社名称.AutoSize = False
        Me.lbl会社名称.Location = New System.Drawing.Point(440, 88)
        Me.lbl会社名称.Name = "lbl会社名称"
        Me.lbl会社名称.Size = New System.Drawing.Size(346, 22)
        Me.lbl会社名称.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl会社名称.UseMnemonic = False
        '
        'lbl年月（項目 2 の見出し。位置は Load で決める）
        '
        Me.lbl年月.AutoSize = False
        Me.lbl年月.Name = "lbl年月"
        Me.lbl年月.Visible = False
        '
        'Frmプリント範囲
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(800, 580)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.lbl会社名称)
        Me.Controls.Add(Me.lbl年月)
        Me.Controls.Add(Me.CntFP)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frmプリント範囲"
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Frmプリント範囲"
        Me.ResumeLayout(False)

    End Sub

    '==================================================================
    ' 固定部分
    '==================================================================
    Friend WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86
    Friend WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86
    Friend lbl処理区分 As New Label
    Friend lbl会社名称 As New Label
    Friend lbl年月 As New Label

    '==================================================================
    ' 範囲入力の項目（From / To）。項目番号との対応は subItem_Table
    '==================================================================
    Friend txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
    Friend txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
    Friend txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
    Friend txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
    Friend txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
    Friend txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
    Friend txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
    Friend txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
    Friend txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
    Friend txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
    Friend txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
    Friend txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
    Friend txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
    Friend txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
    Friend txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
    Friend txt品番From As New NnsTextBox.NnsTextBox, txt品番to As New NnsTextBox.NnsTextBox
    Friend txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
    Friend txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
    Friend txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
    Friend txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
    Friend txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
    Friend txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
    Friend txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox

    '==================================================================
    ' チェック 1・ラジオ 1 の選択肢 1/2（その他の選択肢は Load で作る）
    '==================================================================
    Friend chk1_1 As New CheckBox, chk1_2 As New CheckBox
    Friend rbn1_1 As New RadioButton, rbn1_2 As New RadioButton

End Class
