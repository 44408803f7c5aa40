' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Namespace DataDynamics.ActiveReports.Export.Html

    ''' <summary>
    ''' 置き場所だけの型。mFrmRptPrint はこの名前空間を Imports しているが、中のものは何も呼ばないので、
    ''' Imports が解決できるようにこの型だけを置く。
    ''' </summary>
    Public NotInheritable Class HtmlExport
        Private Sub New()
        End Sub
    End Class

End Namespace
