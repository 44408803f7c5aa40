Option Strict Off
Option Explicit On

' SKELETON: to be completed
Public Class Frm集計明細
    Inherits System.Windows.Forms.Form

    Public Structure udtPara基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
    End Structure
    Public Structure udtPara明細
        Dim blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Dim strHinto As String
    End Structure

    Public gcnnMate As Npgsql.NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gintTanaDate As Integer
    Public gParaヒント(10) As udtParaヒント
    Public gPara基本(30) As udtPara基本
    Public gPara取得(70) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""
    Public mudtTENPO_SET() As Long
    Public mintTENPO_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Long
    Public mintBUMON_Free_MAX As Integer
    Public mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Long
    Public mintSIIRE_Free_MAX As Integer
    Public mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Long
    Public mintMAKER_Free_MAX As Integer
    Public mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Long
    Public mintKISETU_Free_MAX As Integer
    Public mblnKisetuFree As Boolean
    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    Public Sub subPara_new()
    End Sub
End Class
