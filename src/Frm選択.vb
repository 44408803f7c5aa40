Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

'***********************************************************************************
'*　@機能      : 自由選択画面（店舗・部門・メーカー・仕入先・季節）
'*　@機能説明  : マスターのコードと名称をチェック付きの一覧で出し、OK で選択結果を
'*　             各画面の mudt…_SET（一覧の全行とチェック）と mint…_Max（一覧の行数）に入れる。
'*　             中止では前の結果のまま。開くたびにマスターを読み直し、前のチェックを引き継ぐ。
'***********************************************************************************

'==================================================================
' 選択結果の構造体
'==================================================================
Public Structure udtTENPO_SET
    Dim blnTSEL As Boolean          'チェック
    Dim intCd As Integer            '店舗コード
End Structure
Public Structure udtBUMON_SET
    Dim blnBSEL As Boolean          'チェック
    Dim intCd As Integer            '部門コード
End Structure
''' <summary>
''' Shared row shape for the maker, supplier and season screens. fncSEL_SET builds it from the
''' base-class arrays, while the store and department screens fill their own structures field by
''' field.
''' </summary>
Public Structure udtSEL_SET
    Dim blnSEL As Boolean           'チェック
    Dim intCd As Integer            'コード
End Structure

'***********************************************************************************
'*　@機能      : Frm選択（一覧選択の共通画面）
'*　@機能説明  : 各選択画面はこれを継承し、subSelect_Set で自分の配列に結果を写す
'***********************************************************************************
Public Class Frm選択
    Inherits System.Windows.Forms.Form

    '==================================================================
    ' 継承先に渡す選択結果（一覧の全行）
    '==================================================================
    Protected mintSelCount As Integer                       '一覧の行数
    ''' <summary>
    ''' These start as empty arrays while mintSelCount is 0, so the first subList_Read finds no
    ''' earlier checks and every row starts unchecked. btnOK_Click replaces all three together, so
    ''' they always hold one entry per listed row.
    ''' </summary>
    Protected mintSelCd() As Integer = New Integer() {}     'コード
    Protected mblnSelChk() As Boolean = New Boolean() {}    'チェック

    '==================================================================
    ' 内部項目
    '==================================================================
    Private ReadOnly mstrTable As String                    'マスターのテーブル名（継承先の固定値）
    ''' <summary>
    ''' Holds the code of each list row at the same index as clbList.Items. btnOK_Click relies on
    ''' this to pair clbList.GetItemChecked(i) with mlstListCd(i).
    ''' </summary>
    Private mlstListCd As New List(Of Integer)              '一覧に出しているコード

    Private WithEvents clbList As CheckedListBox
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button
    Private lblTitle As Label

    '***********************************************************************************
    '*　@機能      : New
    '*　@引数      : strTable … マスターのテーブル名、strTitle … 画面の表題
    '***********************************************************************************
    Protected Sub New(ByVal strTable As String, ByVal strTitle As String)
        MyBase.New()
        mstrTable = strTable

        clbList = New CheckedListBox
        btnOK = New Button
        btnCancel = New Button
        lblTitle = New Label

        Me.SuspendLayout()
        Me.Font = fncFont(10.5!, FontStyle.Regular)

        With lblTitle
            .AutoSize = False
            .Location = New Point(12, 10)
            .Size = New Size(396, 22)
            .Text = strTitle & "（印刷するものにチェックを付けてください）"
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        With clbList
            .Location = New Point(12, 36)
            .Size = New Size(396, 340)
            ' CheckOnClick lets one click toggle a row's check instead of first selecting the row.
            .CheckOnClick = True
            .IntegralHeight = False
            .TabIndex = 0
        End With
        With btnOK
            .Location = New Point(220, 416)
            .Size = New Size(90, 30)
            .Text = "OK"
            .TabIndex = 3
        End With
        With btnCancel
            .Location = New Point(318, 416)
            .Size = New Size(90, 30)
            .Text = "中止"
            .TabIndex = 4
        End With

        Me.Controls.Add(lblTitle)
        Me.Controls.Add(clbList)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        ' Enter raises btnOK.Click and Esc raises btnCancel.Click, so the keyboard stores results
        ' exactly as the buttons do.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.ClientSize = New Size(420, 458)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = strTitle
        Me.ResumeLayout(False)
    End Sub

    '***********************************************************************************
    '*　@機能      : subSelect_Set
    '*　@機能説明  : OK の後、mintSelCount / mintSelCd / mblnSelChk を継承先の配列に写す
    '***********************************************************************************
    Protected Overridable Sub subSelect_Set()
    End Sub

    '***********************************************************************************
    '*　@機能      : fncSEL_SET
    '*　@戻り値    : 選択結果を udtSEL_SET の配列にしたもの（メーカー・仕入先・季節が使う）
    '***********************************************************************************
    Protected Function fncSEL_SET() As udtSEL_SET()
        Dim intI As Integer
        ' With no rows (mintSelCount = 0) this declares udtSet(-1), an empty array, and the loop
        ' does not run, so callers get a zero-length array rather than Nothing.
        Dim udtSet(mintSelCount - 1) As udtSEL_SET
        For intI = 0 To mintSelCount - 1
            udtSet(intI).blnSEL = mblnSelChk(intI)
            udtSet(intI).intCd = mintSelCd(intI)
        Next
        Return udtSet
    End Function

    '***********************************************************************************
    '*　@機能      : OnVisibleChanged
    '*　@機能説明  : 開くたびにマスターを読み直す
    '***********************************************************************************
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' VisibleChanged also fires when the dialog hides, and only the show side reloads. Each
        ' ShowDialog therefore sees the master as it is now, including codes added or removed
        ' since the last open.
        If Me.Visible Then
            subList_Read()
            clbList.Focus()
        End If
    End Sub

    '***********************************************************************************
    '*　@機能      : subList_Read
    '*　@機能説明  : マスター（会社 gintIni会社）のコードと名称を一覧に出し、前のチェックを付ける
    '***********************************************************************************
    Private Sub subList_Read()
        Dim intI As Integer
        Dim intCd As Integer
        Dim strName As String
        Dim dicChk As New Dictionary(Of Integer, Boolean)

        ' Earlier results are mapped by code, so a check carries to the same code even if the
        ' master's order or row count changed. If a code is repeated, the later entry wins.
        For intI = 0 To mintSelCount - 1
            dicChk(mintSelCd(intI)) = mblnSelChk(intI)
        Next

        ' BeginUpdate holds repainting while rows are added, and the Finally below always ends it,
        ' even when the read fails.
        clbList.BeginUpdate()
        ' Items and codes are cleared together to keep them index-aligned.
        clbList.Items.Clear()
        mlstListCd.Clear()
        Try
            ' テーブル名は継承先の固定値（利用者の入力ではない）
            Using cmd As New Npgsql.NpgsqlCommand("SELECT cd, name FROM " & mstrTable & " WHERE kaisya = @kaisya ORDER BY cd", gobjCommDB.mcnnMate)
                ' Only rows of the company in gintIni会社 are listed, ordered by cd, so the list
                ' order follows code order.
                cmd.Parameters.AddWithValue("kaisya", gintIni会社)
                Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        intCd = CInt(rdr("cd"))
                        ' A null name shows as an empty string, and trailing spaces are trimmed so
                        ' padded names line up after the code.
                        strName = If(IsDBNull(rdr("name")), "", CStr(rdr("name")).TrimEnd)
                        mlstListCd.Add(intCd)
                        ' The row text is the code zero-padded to five digits, two spaces, then
                        ' the name, so code 42 shows as "00042  " plus its name. The row is
                        ' checked only if the same code was checked at the last OK, so new codes
                        ' start unchecked.
                        clbList.Items.Add(Format(intCd, "00000") & "  " & strName, dicChk.ContainsKey(intCd) AndAlso dicChk(intCd))
                    End While
                End Using
            End Using
        Catch ex As Exception
            ' On failure the list keeps the rows read before the error. Those rows are still
            ' index-aligned with mlstListCd, so OK can still save them.
            MsgBox(Me.Text & "：マスターを読み込めませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        Finally
            clbList.EndUpdate()
        End Try
    End Sub

    '==================================================================
    ' ボタン
    '==================================================================
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim intI As Integer
        ' Results are rebuilt from the list as shown. Codes that left the master drop out, and
        ' every listed row is stored, checked or not.
        mintSelCount = mlstListCd.Count
        ' With an empty list this ReDims to (-1), giving empty arrays and a count of 0.
        ReDim mintSelCd(mintSelCount - 1)
        ReDim mblnSelChk(mintSelCount - 1)
        For intI = 0 To mintSelCount - 1
            mintSelCd(intI) = mlstListCd(intI)
            mblnSelChk(intI) = clbList.GetItemChecked(intI)
        Next
        ' The subclass copies the fresh arrays into its public fields before DialogResult is set,
        ' so the caller sees them as soon as ShowDialog returns OK.
        subSelect_Set()
        ' Setting DialogResult on a modal form closes it and becomes the ShowDialog return value.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cancel leaves mintSelCount, mintSelCd, mblnSelChk and the subclass fields untouched, so
        ' the next open still shows the earlier checks.
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class

'***********************************************************************************
'*　@機能      : Frm店舗選択（店舗マスター tenpo）
'***********************************************************************************
Public Class Frm店舗選択
    Inherits Frm選択
    ''' <summary>
    ''' Filled only by subSelect_Set after OK; until the first OK these stay 0 and Nothing.
    ''' </summary>
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET

    Public Sub New()
        MyBase.New("tenpo", "店舗選択")
    End Sub

    Protected Overrides Sub subSelect_Set()
        Dim intI As Integer
        ' Every listed row is copied, checked or not, so readers must test blnTSEL to find the
        ' chosen stores.
        ReDim mudtTENPO_SET(mintSelCount - 1)
        For intI = 0 To mintSelCount - 1
            mudtTENPO_SET(intI).blnTSEL = mblnSelChk(intI)
            mudtTENPO_SET(intI).intCd = mintSelCd(intI)
        Next
        ' This equals the array length, since both come from mintSelCount.
        mintTenpo_Max = mintSelCount
    End Sub
End Class

'***********************************************************************************
'*　@機能      : Frm部門選択（部門マスター bumon）
'***********************************************************************************
Public Class Frm部門選択
    Inherits Frm選択
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET

    Public Sub New()
        MyBase.New("bumon", "部門選択")
    End Sub

    Protected Overrides Sub subSelect_Set()
        Dim intI As Integer
        ' Same copy as the store form, into the department structure with its blnBSEL flag.
        ReDim mudtBUMON_SET(mintSelCount - 1)
        For intI = 0 To mintSelCount - 1
            mudtBUMON_SET(intI).blnBSEL = mblnSelChk(intI)
            mudtBUMON_SET(intI).intCd = mintSelCd(intI)
        Next
        mintBumon_Max = mintSelCount
    End Sub
End Class

'***********************************************************************************
'*　@機能      : Frmメーカー選択（メーカーマスター maker）
'***********************************************************************************
Public Class Frmメーカー選択
    Inherits Frm選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udtSEL_SET

    Public Sub New()
        MyBase.New("maker", "メーカー選択")
    End Sub

    Protected Overrides Sub subSelect_Set()
        ' fncSEL_SET returns a new array on every call, so a later OK replaces this field rather
        ' than changing an array the caller already holds.
        mudtmaker_SET = fncSEL_SET()
        mintmaker_Max = mintSelCount
    End Sub
End Class

'***********************************************************************************
'*　@機能      : Frm仕入選択（仕入先マスター siire）
'***********************************************************************************
Public Class Frm仕入選択
    Inherits Frm選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udtSEL_SET

    Public Sub New()
        MyBase.New("siire", "仕入先選択")
    End Sub

    Protected Overrides Sub subSelect_Set()
        ' Same pattern as the maker form, for the siire master.
        mudtSiire_SET = fncSEL_SET()
        mintSiire_Max = mintSelCount
    End Sub
End Class

'***********************************************************************************
'*　@機能      : Frm季節選択（季節マスター kisetu）
'***********************************************************************************
Public Class Frm季節選択
    Inherits Frm選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udtSEL_SET

    Public Sub New()
        MyBase.New("kisetu", "シーズン選択")
    End Sub

    Protected Overrides Sub subSelect_Set()
        mudtKISETU_SET = fncSEL_SET()
        mintKisetu_Max = mintSelCount
    End Sub
End Class
