Option Strict Off
Option Explicit On

Namespace NnsTextBox
    ' SKELETON: to be completed
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
        Public NnsMaxByte As Integer
    End Class
End Namespace
