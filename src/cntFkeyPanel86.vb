Option Strict Off
Option Explicit On

Namespace cntFkeyPanel86
    ' SKELETON: to be completed
    Public Class cntFkeyPanel86
        Inherits System.Windows.Forms.UserControl
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As System.Drawing.Color
        Public mcntFPcolFColor(24) As System.Drawing.Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer
        Public Event cntFkey_Down(ByVal e As Integer)
        Public Sub mcntFP_Init()
        End Sub
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        End Sub
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub
    End Class
End Namespace
