Option Strict Off
Option Explicit On

'***********************************************************************************
'*　@機能      : clsマスター
'*　@機能説明  : マスタークラス共通の接続と共通処理
'***********************************************************************************
Public MustInherit Class clsマスター
    ''' <summary>
    ''' Every query in FncTable_Get runs on this connection, so it must be assigned before any
    ''' lookup method is called.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mobjcommDB As cls共通処理

    ''' <summary>
    ''' パラメータ付きSELECTを実行し、1行目を返す（該当なしは Nothing）
    ''' </summary>
    Protected Function FncRow_Get(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataRow
        ' Runs the same parameter binding as FncTable_Get and keeps only the first row.
        Dim dtb As DataTable = FncTable_Get(strSQL, objPara)
        ' An empty result gives Nothing, which every lookup method checks before reading columns.
        If dtb.Rows.Count = 0 Then Return Nothing
        Return dtb.Rows(0)
    End Function

    ''' <summary>
    ''' パラメータ付きSELECTを実行する。パラメータは @p0, @p1 … の順に渡す
    ''' </summary>
    Protected Function FncTable_Get(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
            ' Parameters are named by position: the first value becomes p0, the second p1. A value
            ' used twice in the SQL, like @p0, needs only one entry. Calling with no values binds
            ' nothing.
            For i As Integer = 0 To objPara.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objPara(i))
            Next
            Using adp As New Npgsql.NpgsqlDataAdapter(cmd)
                ' Fill builds the table's columns from the query result, so column names follow
                ' the SELECT list.
                adp.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function
End Class

' 以下のマスターは、このプログラムでは接続の受け渡しだけに使う
Public Class clsTENPO
    Inherits clsマスター
End Class

Public Class clsNRI
    Inherits clsマスター
End Class

Public Class clsTANTO
    Inherits clsマスター
End Class

Public Class clsSIIRE
    Inherits clsマスター
End Class

Public Class clsSYOHN
    Inherits clsマスター
End Class

Public Class clsKMF
    Inherits clsマスター
End Class

Public Class clsCLASS
    Inherits clsマスター
End Class

Public Class clsREGMF
    Inherits clsマスター
End Class
