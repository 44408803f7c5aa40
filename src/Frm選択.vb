Option Strict Off
Option Explicit On

' SKELETON: to be completed
Public Structure udtTENPO_SET
    Dim blnTSEL As Boolean
    Dim intCd As Integer
End Structure
Public Structure udtBUMON_SET
    Dim blnBSEL As Boolean
    Dim intCd As Integer
End Structure
Public Structure udtSEL_SET
    Dim blnSEL As Boolean
    Dim intCd As Integer
End Structure

Public Class Frm店舗選択
    Inherits System.Windows.Forms.Form
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET
End Class
Public Class Frm部門選択
    Inherits System.Windows.Forms.Form
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET
End Class
Public Class Frmメーカー選択
    Inherits System.Windows.Forms.Form
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udtSEL_SET
End Class
Public Class Frm仕入選択
    Inherits System.Windows.Forms.Form
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udtSEL_SET
End Class
Public Class Frm季節選択
    Inherits System.Windows.Forms.Form
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udtSEL_SET
End Class
