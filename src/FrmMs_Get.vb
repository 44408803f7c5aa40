Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : FrmMs_Get（マスター検索画面）
'*　@機能説明  : このプログラムでは接続の受け渡しだけに使う
'***********************************************************************************
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public connection field, read and written by other code; the form itself opens or closes
    ''' nothing with it.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
