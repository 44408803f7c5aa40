Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace cntHaedPanel86

    '***********************************************************************************
    '*　@機能      : cntHeadPanel86（ヘッダーパネル 800×80）
    '*　@機能説明  : mcntHP_NAME(0..11) を mcntHP_Disp で表示する。
    '*　             0 = 表題（大きく）、1 = 会社名称、2 = バージョン、
    '*　             3/4・5/6・7/8・9/10 = 見出し／値の組（店舗番号・端末番号・担当者）、11 = プリンター
    '***********************************************************************************
    Public Class cntHeadPanel86
        Inherits System.Windows.Forms.UserControl

        '==================================================================
        ' 公開項目
        '==================================================================
        Public mcntHP_NAME(11) As String

        '==================================================================
        ' 内部項目
        '==================================================================
        Private mlblName(11) As Label

        ''' <summary>
        ''' Colors shared by every instance: a dark background, white for the title and values, and
        ''' pale blue for the version line, the pair captions and the printer line.
        ''' </summary>
        Private Shared ReadOnly mcolBack As Color = Color.FromArgb(0, 51, 102)
        Private Shared ReadOnly mcolTitle As Color = Color.White
        Private Shared ReadOnly mcolCaption As Color = Color.FromArgb(190, 210, 235)
        Private Shared ReadOnly mcolValue As Color = Color.White

        '***********************************************************************************
        '*　@機能      : New
        '*　@機能説明  : 12 個のラベルを配置する
        '***********************************************************************************
        Public Sub New()
            MyBase.New()
            Dim intI As Integer

            ' Layout is suspended while the twelve labels are built and placed, and resumed with
            ' False once all of them are added, so no layout pass runs for each label.
            Me.SuspendLayout()
            Me.Size = New Size(800, 80)
            Me.BackColor = mcolBack
            Me.Font = fncFont(9.75!, FontStyle.Regular)

            ' Each label first gets shared defaults, and the blocks below override the position,
            ' size, font and color per index. UseMnemonic False shows an ampersand in a name as a
            ' literal character instead of an access-key underline.
            For intI = 0 To 11
                mlblName(intI) = New Label
                With mlblName(intI)
                    .AutoSize = False
                    .BackColor = Color.Transparent
                    .ForeColor = mcolValue
                    .TextAlign = ContentAlignment.MiddleLeft
                    .UseMnemonic = False
                    .Text = ""
                End With
            Next

            ' 表題
            With mlblName(0)
                ' The title takes the left side, x 12 to 472, while everything else sits in a
                ' right column that starts at x 484.
                .Location = New Point(12, 18)
                .Size = New Size(460, 40)
                .Font = fncFont(18.0!, FontStyle.Bold)
                .ForeColor = mcolTitle
            End With
            ' 会社名称
            With mlblName(1)
                .Location = New Point(484, 4)
                .Size = New Size(310, 18)
            End With
            ' バージョン
            With mlblName(2)
                .Location = New Point(14, 60)
                .Size = New Size(200, 16)
                .Font = fncFont(8.25!, FontStyle.Regular)
                .ForeColor = mcolCaption
            End With
            ' 見出し／値の組
            subPair_Set(3, 484, 23)     '店舗番号
            ' With the call above and the two below, indices 3 to 10 become four caption and value
            ' pairs in a two by two grid, at x 484 or 642 and y 23 or 42.
            subPair_Set(5, 642, 23)     '端末番号
            subPair_Set(7, 484, 42)     '担当者
            subPair_Set(9, 642, 42)
            ' プリンター
            With mlblName(11)
                .Location = New Point(484, 61)
                .Size = New Size(310, 17)
                .ForeColor = mcolCaption
            End With

            ' Labels are added only after every property is set, while layout is still suspended.
            For intI = 0 To 11
                Me.Controls.Add(mlblName(intI))
            Next
            Me.ResumeLayout(False)

            ' Ending with mcntHP_Init fills the name array with empty strings and pushes them to
            ' the labels, so the array holds no Nothing once construction finishes.
            mcntHP_Init()
        End Sub

        '***********************************************************************************
        '*　@機能      : mcntHP_Init
        '*　@機能説明  : 表示内容をすべて消す
        '***********************************************************************************
        Public Sub mcntHP_Init()
            Dim intI As Integer
            ' All twelve entries are cleared, including the printer, so a caller that sets only
            ' some entries and then calls mcntHP_Disp leaves the rest blank.
            For intI = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
            mcntHP_Disp()
        End Sub

        '***********************************************************************************
        '*　@機能      : mcntHP_Disp
        '*　@機能説明  : mcntHP_NAME の内容を表示する
        '***********************************************************************************
        Public Sub mcntHP_Disp()
            Dim intI As Integer
            ' Indices 0 to 10 are shown as given, with Nothing shown as empty. Index 11 is handled
            ' below.
            For intI = 0 To 10
                mlblName(intI).Text = fncNz(mcntHP_NAME(intI))
            Next
            ' プリンターは名前があるときだけ見出しを付ける
            If fncNz(mcntHP_NAME(11)).Trim.Length > 0 Then
                mlblName(11).Text = "プリンター:  " & mcntHP_NAME(11).Trim
            Else
                mlblName(11).Text = ""
            End If
            ' Refresh repaints at once, but it is skipped before the window handle exists, as when
            ' this runs from the constructor.
            If Me.IsHandleCreated Then Me.Refresh()
        End Sub

        '==================================================================
        ' 内部処理
        '==================================================================
        Private Sub subPair_Set(ByVal intI As Integer, ByVal intX As Integer, ByVal intY As Integer)
            ' intI is the caption and intI + 1 the value, so intI must be at most 10 to stay
            ' within the array. The caption is 70 wide and right-aligned. The value starts 72 to
            ' the right, leaving a 2 pixel gap.
            With mlblName(intI)
                .Location = New Point(intX, intY)
                .Size = New Size(70, 18)
                .TextAlign = ContentAlignment.MiddleRight
                .ForeColor = mcolCaption
            End With
            With mlblName(intI + 1)
                .Location = New Point(intX + 72, intY)
                .Size = New Size(80, 18)
                .Font = fncFont(9.75!, FontStyle.Bold)
                .ForeColor = mcolValue
            End With
        End Sub

        ''' <summary>
        ''' Nothing becomes an empty string, so Trim and Text never receive Nothing, and any other
        ''' string is returned unchanged.
        ''' </summary>
        Private Shared Function fncNz(ByVal strData As String) As String
            If strData Is Nothing Then Return ""
            Return strData
        End Function


    End Class

End Namespace
