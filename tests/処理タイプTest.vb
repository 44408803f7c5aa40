Option Strict Off
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

'***********************************************************************************
'*　@機能      : 処理タイプをコマンドラインから受け取るテスト
'*　@機能説明  : 利用者と同じく mono BK0713F.exe 1 で起動し、xdotool でキーを押す
'***********************************************************************************
<Collection("画面")>
Public Class 処理タイプTest
    Inherits 試験データ

    ' 引数 1 は（更新後）。F5 のプレビューがログに書く表題で確かめる（対象日付は今日のまま、前回棚卸の行が出る）
    <Fact>
    Public Sub コマンドラインの1で更新後の表題になる()
        ' The log folder comes from the XmlLOG_PATH element of the settings file, read as
        ' Shift_JIS, and the log file is the program id plus ".log".
        Dim strLog As String = Path.Combine(Regex.Match(encSJIS.GetString(File.ReadAllBytes(str初期設定)), "<XmlLOG_PATH>(.*)</XmlLOG_PATH>").Groups(1).Value, gstrPGMID & ".log")
        ' Remember the current log length so that only text written by this run is read. A missing
        ' log counts as length 0.
        Dim lngStart As Long = If(File.Exists(strLog), New FileInfo(strLog).Length, 0)
        ' Starts the program as its own process under mono with the argument 1, as a user would,
        ' from the folder that holds the test assembly.
        Dim psi As New ProcessStartInfo("mono", "BK0713F.exe 1") With {.WorkingDirectory = 実行フォルダ, .UseShellExecute = False}
        ' MONO_IOMAP=all makes Mono accept file paths that differ in case or use backslashes.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Try
                ' --sync blocks until a window with this title exists, and %1 is the first window
                ' found.
                xdotool("search --sync --name BK0713F棚卸報告書 mousemove --window %1 300 120")
                Dim strAdd As String = ""
                ' Polls up to 150 times at 200 ms, about 30 seconds. F5 is sent on tries 1, 26,
                ' 51, 76, 101 and 126.
                For i As Integer = 1 To 150
                    If i Mod 25 = 1 Then xdotool("key F5")      ' 画面が入力を受けるまで押し直す
                    Thread.Sleep(200)
                    ' Stop as soon as the log has grown, and decode only the bytes after the
                    ' remembered length.
                    If File.Exists(strLog) AndAlso New FileInfo(strLog).Length > lngStart Then
                        Dim byt() As Byte = File.ReadAllBytes(strLog)
                        strAdd = encSJIS.GetString(byt, CInt(lngStart), byt.Length - CInt(lngStart))
                        Exit For
                    End If
                Next
                ' If the log never grew, strAdd is still empty and this check fails.
                Assert.Contains("棚卸報告書Ｆ（更新後）プレビュー", strAdd)
                ' F1 でプレビューを閉じ、もう一度の F1 で終了する
                For i As Integer = 1 To 15
                    ' Up to 15 presses with 2-second waits. The first F1 closes the preview and a
                    ' later one ends the program.
                    xdotool("key F1")
                    If p.WaitForExit(2000) Then Exit For
                Next
                Assert.True(p.HasExited)
            Finally
                ' The program must not outlive the test when an assertion failed before it exited.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    Private Shared Sub xdotool(ByVal strArgs As String)
        ' Waits up to 30 seconds. A timeout does not raise an error; the method just returns.
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False})
            p.WaitForExit(30000)
        End Using
    End Sub
End Class
