' Hosts the report viewer. On load it fetches the system date and the document sequence number,
' then handles the report in one of three ways chosen by gintPrintType: 1 builds a preview, 2
' prints straight away, 3 exports a PDF. Each way writes a log line with the sequence number and
' the staff code. When shown, the form fixes its window style, removes two toolbar tools and adds
' an F9 print button (id 333) and an F1 close button (id 444). Both keys and both buttons lead to
' subPRINT_Go or Close.
Imports System.Data.OracleClient
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Export.Html
Imports DataDynamics.ActiveReports.Toolbar
Imports DataDynamics.ActiveReports.Document
Imports DataDynamics.ActiveReports.Viewer
Imports System.Drawing.Printing


Public Class mFrmRptPrint

    ''' <summary>
    ''' Wraps subCreateRun so the worker thread can hand it to Viewer1.Invoke.
    ''' </summary>
    Public Delegate Sub CreatereportDelegate()
    Private Const mstrPGMID As String = "mFrmRptPrint"

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ''########## システムから日付取得  ##########
        gobjCommDB.pfcGetSysdate()

        '文書管理連番取得
        gobjCommDB.pfcGetPrintSEQ_999()

        Dim oThread As System.Threading.Thread

        Select Case gintPrintType
            Case 1
                ' The thread only calls Invoke, so the report itself is built on the viewer's UI
                ' thread after Load has returned. IsBackground keeps the thread from holding the
                ' process open, and the apartment state has to be set before Start, which is the
                ' order used here.
                oThread = New System.Threading.Thread(AddressOf Thread1)
                oThread.IsBackground = True
                oThread.SetApartmentState(Threading.ApartmentState.STA)
                oThread.Start()
                With gobjCommDB
                    ' The sequence number is padded to eight digits, so 123 becomes 00000123,
                    ' while the staff code is written without padding, so 5 stays 5.
                    .psbログ出力(mstrPGMID & "," & _
                                Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "プレビュー ,文書管理連番 :" & _
                                Format(.mintPrintSEQ_999, "00000000") & _
                                ",担当者 : " & _
                                format(gFrmプリント範囲.glngIni担当者, "####0"))
                End With
            Case 2
                Dim rpt As New RptBK0713F_Out
                Dim blnFound As Boolean = False
                Viewer1.Document = rpt.Document

                gstrIniプリンター = gstrPrinterNm

                ' An empty name or NON means no printer is set up, so the first True shows the
                ' print dialog and the second shows a status window while printing.
                If gstrIniプリンター = "" Or gstrIniプリンター = "NON" Then
                    rpt.run(False)
                    rpt.Document.Print(True, True, False)
                Else
                    ' Only an exact match with an installed printer name is used. If none matches,
                    ' blnFound stays False and the dialog path below runs.
                    For Each strPrinter As String In PrinterSettings.InstalledPrinters
                        If strPrinter = gstrIniプリンター Then
                            ' The matching printer is assigned before the report runs, and the
                            ' report is then printed with no print dialog and no status window.
                            rpt.Document.Printer.PrinterName = gstrIniプリンター
                            rpt.run(False)
                            rpt.Document.Print(False, False, False)
                            blnFound = True
                            Exit For
                        End If
                    Next
                    If blnFound = False Then
                        rpt.run(False)
                        rpt.Document.Print(True, True, False)
                    End If
                End If

                ' The form closes right after printing, and the log line is written after Close
                ' returns.
                Me.Close()

                With gobjCommDB
                    .psbログ出力(mstrPGMID & "," & _
                                Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "即印字 ,文書管理連番 :" & _
                                Format(.mintPrintSEQ_999, "00000000") & _
                                ",担当者 : " & _
                                format(gFrmプリント範囲.glngIni担当者, "####0"))
                End With
            Case 3
                Dim rpt As New RptBK0713F_Out
                Viewer1.Document = rpt.Document

                ' The report is run first so that its Document holds pages for PdfExport1 to
                ' write.
                rpt.Run()

                ' The target path is the file chosen in the save dialog of fncPDFFile_Out.
                PdfExport1.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)


                Me.Close()

                With gobjCommDB
                    .psbログ出力(mstrPGMID & "," & _
                                Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "ＰＤＦ ,文書管理連番 :" & _
                                Format(.mintPrintSEQ_999, "00000000") & _
                                ",担当者 : " & _
                                format(gFrmプリント範囲.glngIni担当者, "####0"))
                End With
        End Select

    End Sub


    '***************************************************************
    'プレビュー
    '***************************************************************
    Private Sub Thread1()
        ' Invoke blocks this worker until subCreateRun has finished on the thread that owns
        ' Viewer1.
        Viewer1.Invoke(New CreatereportDelegate(AddressOf subCreateRun))
    End Sub
    Private Sub subCreateRun()
        Dim rpt As New RptBK0713F_Out
        Viewer1.Document = rpt.Document
        If gintIniTotalPage = 1 Then
            rpt.Run(True)
        Else
            rpt.Run()
        End If
    End Sub

    Private Sub rptmFrmRptPrint_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        With Me
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = FormBorderStyle.Fixed3D
            .BringToFront()
            .Viewer1.ReportViewer.Zoom = 0.83

            ' Index 4 is removed before index 2 so that the first removal does not shift the
            ' second tool out of place.
            .Viewer1.Toolbar.Tools.RemoveAt(4)
            .Viewer1.Toolbar.Tools.RemoveAt(2)

        End With

        'F9
        Dim Prvw_Print_F9 As New DataDynamics.ActiveReports.Toolbar.Button
        With Prvw_Print_F9
            .Caption = "F9 印刷"
            .ToolTip = "印刷"
            .ImageIndex = 1

            .ButtonStyle = ButtonStyle.TextAndIcon

            ' ToolClick checks ids 333 and 444 to tell the two added buttons apart.
            .id = 333
        End With

        Viewer1.Toolbar.Tools.Insert(20, Prvw_Print_F9)
        'F1
        Dim Prvw_Print_F1 As New DataDynamics.ActiveReports.Toolbar.Button
        With Prvw_Print_F1
            .Caption = "F1 終了"
            .ToolTip = "終了"
            .ButtonStyle = ButtonStyle.Text
            .id = 444
        End With

        ' This button goes in after the F9 button, so the F9 button moves one position to the
        ' right.
        Viewer1.Toolbar.Tools.Insert(2, Prvw_Print_F1)

    End Sub


    Private Sub Viewer1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Viewer1.KeyDown
        ' Keys reach this handler only while the viewer has focus; F1 and F9 match the two toolbar
        ' buttons added in Shown.
        If e.KeyCode = Keys.F1 Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F9 Then
            Call subPRINT_Go()
        End If
    End Sub

    Private Sub virPrtViewer_ToolClick(ByVal sender As Object, _
    ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs) Handles Viewer1.ToolClick
        If e.Tool.Id = 333 Then
            Call subPRINT_Go()
        ElseIf e.Tool.Id = 444 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens a print dialog on the viewer document's printer, with print-to-file turned off. On OK
    ''' it prints the pages already built, without a second dialog, and closes the form; Cancel
    ''' leaves the preview open.
    ''' </summary>
    Private Sub subPRINT_Go()

        Me.Refresh()

        Dim dlgPrint As New PrintDialog
        dlgPrint.Document = Viewer1.Document.Printer
        dlgPrint.AllowPrintToFile = False

        ' 2ページ目以降がある場合は、印刷範囲に「ページ指定」を許可する。
        ''----------------------------------------------------------------------------------
        If 1 < Viewer1.Document.Pages.Count Then
            dlgPrint.AllowSomePages = True
            dlgPrint.PrinterSettings.PrintRange = PrintRange.SomePages
            dlgPrint.PrinterSettings.FromPage = 1
            ' Pre-fills the whole document as the range, so 5 pages gives From 1 To 5, which the
            ' user can narrow in the dialog.
            dlgPrint.PrinterSettings.ToPage = Viewer1.Document.Pages.Count
        End If

        If dlgPrint.ShowDialog() = DialogResult.OK Then
            ' 印刷が実行された場合
            ''----------------------------------------------------------------------------------
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()

            ' ビューア上のレポートを印刷する
            Viewer1.Document.Print(False, False, False)

            ' The cursor is restored once Print returns, before the form closes.
            Me.Cursor = Cursors.Default

            dlgPrint = Nothing

            Me.Close()

        End If
        dlgPrint = Nothing

    End Sub

    ''' <summary>
    ''' ビューアの印刷が終わったら、ビューアを閉じる。
    ''' </summary>
    Private Sub onEndPrint(sender As Object, e As PrintEventArgs)
        ' 印刷終了したら、プレビュー画面を閉じる
        Me.Close()
    End Sub

End Class
