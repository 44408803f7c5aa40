Option Strict Off
Option Explicit On

Namespace cntHaedPanel86
    ' SKELETON: to be completed
    Public Class cntHeadPanel86
        Inherits System.Windows.Forms.UserControl
        Public mcntHP_NAME(11) As String
        Public Sub mcntHP_Init()
        End Sub
        Public Sub mcntHP_Disp()
        End Sub
    End Class
End Namespace
