Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Windows.Forms

Namespace NnsTextBox

    '***********************************************************************************
    '*　@機能      : NnsTextBox（バイト数制限付きテキストボックス）
    '*　@機能説明  : Shift_JIS に直したバイト数が NnsMaxByte を超える入力（キー入力・貼付け）を受け付けない。
    '*　             NnsMaxByte = 0 は制限なし。プログラムから Text に入れた値はそのまま通す。
    '***********************************************************************************
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        '==================================================================
        ' 公開項目
        '==================================================================
        ''' <summary>
        ''' 入力できる最大バイト数（Shift_JIS）。0 は制限なし。
        ''' </summary>
        Public NnsMaxByte As Integer

        '==================================================================
        ' 内部項目
        '==================================================================
        Private Shared ReadOnly mencShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        ' 利用者の入力で制限を超えたときに戻す直前の値
        Private mstrLastText As String = ""
        ' 戻し中（TextChanged の再入を止める）
        Private mblnRestore As Boolean
        ' プログラムから Text に入れている最中
        Private mblnProgram As Boolean

        '***********************************************************************************
        '*　@機能      : Text
        '*　@機能説明  : プログラムから入れた値は制限しない（利用者の入力と区別する）
        '***********************************************************************************
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' The previous flag is saved and put back in Finally, so a set made from inside
                ' another set does not switch the flag off early, and an exception from the base
                ' setter does not leave it on.
                Dim blnSave As Boolean = mblnProgram
                mblnProgram = True
                Try
                    ' Setting the base Text raises OnTextChanged while the flag is on, so that
                    ' handler skips the byte check, records the value and raises the event.
                    MyBase.Text = value
                Finally
                    mblnProgram = blnSave
                End Try
                ' The value stored here is where a later over-limit user edit is reverted to. It
                ' is read back from MyBase.Text so it matches what the control actually holds.
                mstrLastText = MyBase.Text
            End Set
        End Property

        '***********************************************************************************
        '*　@機能      : fncByteCount
        '*　@戻り値    : Shift_JIS でのバイト数
        '***********************************************************************************
        Private Shared Function fncByteCount(ByVal strData As String) As Integer
            If strData Is Nothing OrElse strData.Length = 0 Then Return 0
            ' Shift_JIS counts half-width characters as one byte and full-width ones as two, so
            ' "aあ" gives 3.
            Return mencShift_JIS.GetByteCount(strData)
        End Function

        '***********************************************************************************
        '*　@機能      : fncInsertText
        '*　@戻り値    : 選択範囲を strIns に置き換えたときの全体の文字列
        '***********************************************************************************
        Private Function fncInsertText(ByVal strIns As String) As String
            ' Builds the text as it would be after the keystroke, with the selection replaced by
            ' strIns. For example, "abc" with SelectionStart 1, SelectionLength 1 and strIns "X"
            ' gives "aXc".
            Dim strText As String = Me.Text
            ' Clamping keeps Substring inside the string. For example, a start of 5 on "abc" is
            ' treated as 3, and the length then becomes 0.
            Dim intStart As Integer = Math.Min(Me.SelectionStart, strText.Length)
            Dim intLen As Integer = Math.Min(Me.SelectionLength, strText.Length - intStart)
            Return strText.Substring(0, intStart) & strIns & strText.Substring(intStart + intLen)
        End Function

        '***********************************************************************************
        '*　@機能      : OnKeyPress
        '*　@機能説明  : 入力した文字で上限を超えるときは受け付けない
        '***********************************************************************************
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' The base call runs first, so KeyPress handlers attached to the control can reject
            ' the key themselves. A key already handled, or a NnsMaxByte of 0 or less, needs no
            ' check.
            MyBase.OnKeyPress(e)
            If e.Handled OrElse NnsMaxByte <= 0 Then Exit Sub
            ' 制御文字（BackSpace・Ctrl+…）はそのまま通す
            If Char.IsControl(e.KeyChar) Then Exit Sub
            ' For example, with NnsMaxByte 4 and text "あa" (3 bytes), typing "い" would give 5
            ' bytes, so the key is dropped. Typing "b" gives 4 and is accepted.
            If fncByteCount(fncInsertText(e.KeyChar.ToString)) > NnsMaxByte Then
                e.Handled = True
            End If
        End Sub

        '***********************************************************************************
        '*　@機能      : OnTextChanged
        '*　@機能説明  : 貼付け等の利用者の入力で上限を超えたら直前の値に戻す
        '***********************************************************************************
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            ' During a revert the nested change is swallowed whole, so the base TextChanged event
            ' is never raised for the restored value.
            If mblnRestore Then Exit Sub
            ' Only user changes are checked. The test on mstrLastText means that if the saved
            ' value is itself over the limit (because it was set from code), the new text is
            ' accepted rather than reverted to another over-limit value.
            If NnsMaxByte > 0 AndAlso Not mblnProgram AndAlso fncByteCount(Me.Text) > NnsMaxByte _
               AndAlso fncByteCount(mstrLastText) <= NnsMaxByte Then
                mblnRestore = True
                Try
                    ' This goes through the overridden setter, which records mstrLastText again.
                    Me.Text = mstrLastText
                    Me.SelectionStart = Me.Text.Length
                Finally
                    mblnRestore = False
                End Try
                ' The rejected change never reaches MyBase.OnTextChanged, so TextChanged handlers
                ' see neither it nor the revert.
                Exit Sub
            End If
            ' Every accepted change, made by the user or by code, becomes the new revert point
            ' before the event is raised.
            mstrLastText = Me.Text
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
