Option Strict Off
Imports System.IO
Imports System.Reflection
Imports System.Threading

'***********************************************************************************
'*　@機能      : 画面操作（テスト用）
'*　@機能説明  : プログラムを Sub Main と同じく Application.Run(New mFrmBK0713F) で動かし、
'*　            同じスレッドのタイマーから手順を順に実行する（モーダル画面の中でも動く）
'***********************************************************************************
Public Module 画面操作

    ''' <summary>手順：条件が整っていれば操作を予約して True を返す</summary>
    Public Delegate Function 手順() As Boolean

    ''' <summary>
    ''' First failure of the current 起動 run. It is cleared at the start, set by a timer step, a
    ''' deferred action or the run thread, and rethrown by 起動 on the test thread.
    ''' </summary>
    Private mobjErr As Exception

    Public ReadOnly Property 実行フォルダ As String
        Get
            ' Folder of the test assembly. It is also the base of the INI folder and the working
            ' folder of the separately started program.
            Return Path.GetDirectoryName(GetType(画面操作).Assembly.Location)
        End Get
    End Property

    ''' <summary>
    ''' プログラムを起動して手順を実行する。終わらなければ全画面を閉じて失敗にする
    ''' </summary>
    Public Sub 起動(ByVal ParamArray steps() As 手順)
        mobjErr = Nothing
        Dim intStep As Integer = 0
        ' A separate STA thread gives WinForms a fresh message loop for each run, while the test
        ' thread waits in Join.
        Dim th As New Thread(
            Sub()
                Try
                    ' Reset first, so the forms captured below are this run's forms and not those
                    ' of the previous run.
                    subGlobals_Reset()
                    Dim frm範囲 As Frmプリント範囲 = gFrmプリント範囲
                    Dim frm集計 As Form = gFrm集計明細
                    ' A WinForms timer ticks on the UI thread and keeps firing inside modal loops,
                    ' so steps still run while a dialog is open.
                    Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                    Dim dteLimit As Date = Now.AddSeconds(90)
                    AddHandler tmr.Tick,
                        Sub()
                            Try
                                ' Each tick tries only the current step. A step that returns False
                                ' is retried on the next tick, and one that returns True moves to
                                ' the next step.
                                If intStep < steps.Length AndAlso steps(intStep)() Then intStep += 1
                                ' The 90-second limit covers the whole run, including after the
                                ' last step, so a program that never closes fails through sub失敗.
                                If Now > dteLimit Then Throw New TimeoutException("手順 " & intStep & " で止まった")
                            Catch ex As Exception
                                tmr.Stop()
                                sub失敗(ex)
                            End Try
                        End Sub
                    tmr.Start()
                    ' Blocks until the main form closes.
                    Application.Run(New mFrmBK0713F)
                    tmr.Stop()
                    ' 同じプロセスで何度も動かすので、閉じた画面はここで破棄する（終了時の後始末で Mono が止まらないように）
                    For Each frm As Form In frm範囲.OwnedForms.Concat({frm範囲, frm集計}).ToList()
                        frm.Dispose()
                    Next
                Catch ex As Exception
                    ' An earlier failure recorded by the timer takes precedence.
                    If mobjErr Is Nothing Then mobjErr = ex
                End Try
            End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        th.Join()
        ' The original error is kept as the inner exception.
        If mobjErr IsNot Nothing Then Throw New Exception("プログラムの操作に失敗: " & mobjErr.Message, mobjErr)
        ' A program that closed before all steps ran leaves intStep short, and this check fails.
        Assert.Equal(steps.Length, intStep)
    End Sub

    ''' <summary>失敗を記録し、開いている画面をすべて閉じてプログラムを終わらせる</summary>
    Private Sub sub失敗(ByVal ex As Exception)
        If mobjErr Is Nothing Then mobjErr = ex
        ' Forms are closed newest first, and each is re-enabled in case a modal child had disabled
        ' it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Enabled = True
            f.Close()
        Next
    End Sub

    ''' <summary>画面 f への操作をタイマーの外で実行する（操作がモーダル画面を開いても次の手順が動くように）</summary>
    Private Sub sub後で実行(ByVal f As Form, ByVal act As Action)
        ' BeginInvoke queues the action and returns at once, so a modal window opened by the
        ' action does not block the timer tick.
        f.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    act()
                Catch ex As Exception
                    sub失敗(ex)
                End Try
            End Sub))
    End Sub

    ''' <summary>前のテストが閉じた共通オブジェクトとテーブルを作り直す（プログラムの起動直後と同じ状態）</summary>
    Private Sub subGlobals_Reset()
        gobjCommDB = New cls共通処理
        gobjTenpo = New clsTENPO : gobjDbnri = New clsNRI : gobjBunri = New clsNRI
        gobjBumon = New clsBUMON : gobjTanto = New clsTANTO : gobjSiire = New clsSIIRE
        gobjMaker = New clsMAKER : gobjSyohn = New clsSYOHN : gobjKmf = New clsKMF
        gobjClass = New clsCLASS : gobjSname = New clsSNAME : gobjRegmf = New clsREGMF
        gobjSystm = New clsSYSTM
        gFrmMs_Get = New FrmMs_Get
        gFrm集計明細 = New Frm集計明細
        gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable : gdtbWork = New DataTable : gdtbBumonG = New DataTable
        gdtbBumon_Sub = New DataTable : gdtbMaker_Sub = New DataTable
    End Sub

    ''' <summary>型 T の画面が表示されていれば（Shown の処理が済むよう次の刻みで）、それを操作する</summary>
    Public Function 画面(Of T As Form)(ByVal act As Action(Of T)) As 手順
        ' An action runs only when the same visible form is found on two ticks in a row. This
        ' leaves one tick for its Shown handling.
        Dim objSeen As T = Nothing
        Return Function()
                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                   ' A missing or different form restarts the wait with that form remembered.
                   If f Is Nothing OrElse f IsNot objSeen Then
                       objSeen = f
                       Return False
                   End If
                   sub後で実行(f, Sub() act(f))
                   Return True
               End Function
    End Function

    ''' <summary>範囲画面が一番上（ほかの画面が開いていない）になったら操作する</summary>
    Public Function 範囲画面(ByVal act As Action(Of Frmプリント範囲)) As 手順
        Dim stp As 手順 = 画面(Of Frmプリント範囲)(act)
        ' Waits until every visible form is either the range form or the main form, so any message
        ' box or sub form on top delays the step.
        Return Function() Application.OpenForms.Cast(Of Form)().All(Function(x) Not x.Visible OrElse TypeOf x Is Frmプリント範囲 OrElse TypeOf x Is mFrmBK0713F) AndAlso stp()
    End Function

    ''' <summary>メッセージボックスが出ていれば、その本文を受け取って閉じる</summary>
    Public Function メッセージ(ByVal act As Action(Of String)) As 手順
        Return Function()
                   ' Message boxes are found only by their type name.
                   Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name.Contains("MessageBox"))
                   If f Is Nothing Then Return False
                   ' The text is the first non-empty private string field whose value differs from
                   ' the window caption.
                   Dim strText As String = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                       .Where(Function(fi) fi.FieldType Is GetType(String)) _
                       .Select(Function(fi) CStr(fi.GetValue(f))) _
                       .FirstOrDefault(Function(s) Not String.IsNullOrEmpty(s) AndAlso s <> f.Text)
                   ' act gets the text at once, inside the tick, and the close is deferred.
                   act(strText)
                   sub後で実行(f, AddressOf f.Close)
                   Return True
               End Function
    End Function

    ''' <summary>画面にキーを押す（KeyDown と同じ経路）</summary>
    Public Sub キー(ByVal f As Control, ByVal keyData As Keys)
        ' Calls the protected OnKeyDown through reflection, so the control's KeyDown handlers run
        ' without focus or a window message. ProcessCmdKey is not involved.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(f, New Object() {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>標準ダイアログ（保存・印刷）が出ていれば、ファイル名を入れてボタンを押す</summary>
    Public Function ダイアログ(ByVal strButton As String, Optional ByVal strFile As String = Nothing) As 手順
        Return Function()
                   ' Standard dialogs are matched by a full type name that starts with
                   ' System.Windows.Forms.CommonDialog.
                   Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().FullName.StartsWith("System.Windows.Forms.CommonDialog"))
                   If f Is Nothing Then Return False
                   sub後で実行(f, Sub()
                                       If strFile IsNot Nothing Then
                                           ' The file name goes into the editable ComboBox whose
                                           ' exact type is ComboBox, not a subclass.
                                           f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                       End If
                                       ' The button is found by its caption, such as "Save". First
                                       ' throws if none matches, and sub失敗 records the error.
                                       f.Controls.OfType(Of Button)().First(Function(b) b.Text = strButton).PerformClick()
                                   End Sub)
                   Return True
               End Function
    End Function
    ''' <summary>題名が strTitle の入力画面が出ていれば、テキストを入れて決定（AcceptButton）する</summary>
    Public Function 入力画面(ByVal strTitle As String, ByVal strText As String) As 手順
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.Text = strTitle)
                   If f Is Nothing Then Return False
                   sub後で実行(f, Sub()
                                       ' The first TextBox gets the text. AcceptButton must be
                                       ' set, or this throws.
                                       f.Controls.OfType(Of TextBox)().First().Text = strText
                                       f.AcceptButton.PerformClick()
                                   End Sub)
                   Return True
               End Function
    End Function

    ''' <summary>条件が整うまで待つ（操作はしない）</summary>
    Public Function 待つ(ByVal cond As Func(Of Boolean)) As 手順
        Return Function() cond()
    End Function
End Module
