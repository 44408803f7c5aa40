Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : FrmPassWord（パスワード入力画面）
'*　@機能説明  : OK・Enter で入力した番号を mintPassWord に入れる。中止・Esc は -1
'***********************************************************************************
Public Class FrmPassWord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' -1 means no usable number. Callers read this after ShowDialog returns, and Shown resets it
    ''' to -1 on every showing.
    ''' </summary>
    Public mintPassWord As Integer = -1

    Friend WithEvents lblPassWord As System.Windows.Forms.Label
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.lblPassWord = New System.Windows.Forms.Label
        Me.txtPassWord = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        With Me.lblPassWord
            .Location = New System.Drawing.Point(16, 18)
            .Size = New System.Drawing.Size(90, 20)
            .Text = "パスワード"
        End With
        With Me.txtPassWord
            .Location = New System.Drawing.Point(110, 15)
            .Size = New System.Drawing.Size(130, 20)
            .PasswordChar = "*"c
            ' Nine characters keep any all-digit entry within Integer range (at most 999999999),
            ' so TryParse fails only on text that is not a number.
            .MaxLength = 9
        End With
        With Me.btnOK
            .Location = New System.Drawing.Point(64, 52)
            .Size = New System.Drawing.Size(80, 26)
            .Text = "OK"
        End With
        With Me.btnCancel
            .Location = New System.Drawing.Point(160, 52)
            .Size = New System.Drawing.Size(80, 26)
            .Text = "中止"
        End With
        ' Enter clicks btnOK and Esc clicks btnCancel, so the keyboard goes through the same
        ' handlers as the mouse.
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(260, 92)
        Me.Controls.Add(Me.lblPassWord)
        Me.Controls.Add(Me.txtPassWord)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "パスワード"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Clears the previous result and text each time the form is shown, so a reused instance does
    ''' not return an old entry.
    ''' </summary>
    Private Sub FrmPassWord_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        mintPassWord = -1
        txtPassWord.Text = ""
        txtPassWord.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim intPassWord As Integer
        ' Integer.TryParse with its default style also accepts a leading sign and surrounding
        ' blanks. Empty or non-numeric text gives -1 but still closes with OK, so callers must
        ' test the value and not only the DialogResult; for example "abc" returns OK with -1.
        If Integer.TryParse(txtPassWord.Text, intPassWord) Then
            mintPassWord = intPassWord
        Else
            mintPassWord = -1
        End If
        ' Setting DialogResult on a modal form closes it, and ShowDialog returns this value.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mintPassWord = -1
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
