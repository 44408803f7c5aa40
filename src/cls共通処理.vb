Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

'***********************************************************************************
'*　@機能      : cls共通処理
'*　@機能説明  : 初期設定ファイル・データベース接続・メッセージ・ＣＳＶ書出し・ログの共通処理
'***********************************************************************************
Public Class cls共通処理

    ''' <summary>
    ''' 初期設定ファイル（INI\初期設定.xml）の内容
    ''' </summary>
    Public Structure XmlSetting
        ''' <summary>
        ''' XmlSerializer reads and writes these public fields by name as XML elements, so renaming
        ''' a field changes the file format.
        ''' </summary>
        Dim Xml会社 As Integer
        Dim Xml店舗 As Integer
        Dim Xml名称 As String
        Dim Xml端末 As Integer
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As Integer
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As Integer
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As Integer
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As Integer
        Dim Xml担当Level As String
        Dim XmlメンテMode As Integer
        Dim Xml実行チェック As Boolean
        Dim XmlSuperPassWord As Integer
        Dim XmlPrintNo As Integer
        Dim Xml検索 As Integer
        Dim Xml処理店舗 As Integer
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As Integer
        Dim Xml下代表示 As Integer
        Dim XmlTotalPage As Integer
    End Structure

    ''' <summary>
    ''' Appended to mstrPATH as is. A path of "C:\App" becomes "C:\App\INI\初期設定.xml".
    ''' </summary>
    Private Const mstr初期設定_File As String = "\INI\初期設定.xml"
    ''' <summary>
    ''' Every file this class reads or writes uses this encoding: the settings file, the log and the
    ''' CSV output.
    ''' </summary>
    Private ReadOnly mencShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Built once per instance and shared by the read in pfc共通開始 and the write in psb共通終了.
    ''' </summary>
    Private ReadOnly mserializer As New XmlSerializer(GetType(XmlSetting))

    ''' <summary>
    ''' Must be set before pfc共通開始 or psb共通終了, because both build the settings path from it.
    ''' </summary>
    Public mstrPATH As String = ""
    Public Xml初期設定 As XmlSetting
    ''' <summary>
    ''' Replaced by pfcDBOpen. This initial instance has no connection string.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection

    ''' <summary>
    ''' Filled by pfcGetSysdate: the date as a yyyymmdd integer and the time as an hhmmss integer.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    ' ＣＳＶ書出し（保存ダイアログ）の設定と結果
    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    ''' <summary>
    ''' Set by pfcCSV_Write_Main: 0 chosen, 1 cancelled or folder missing, 2 file exists, 9
    ''' exception.
    ''' </summary>
    Public mintCSV_Write_Status As Integer

    '***********************************************************************************
    '*　@機能      : pfc共通開始
    '*　@戻り値    : True:読込成功 False:ファイルなし・読込不可
    '*　@機能説明  : 初期設定ファイルを読み込む
    '***********************************************************************************
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        Dim strFile As String = mstrPATH & mstr初期設定_File
        ' A missing file returns False without touching Xml初期設定.
        If File.Exists(strFile) = False Then Return False
        Try
            Using objReader As New StreamReader(strFile, mencShift_JIS)
                ' Xml初期設定 is assigned only after deserialization succeeds, so on any exception it
                ' keeps its earlier contents.
                Xml初期設定 = CType(mserializer.Deserialize(objReader), XmlSetting)
            End Using
            Return True
        Catch ex As Exception
            ' Every exception, including malformed XML, becomes False.
            Return False
        End Try
    End Function

    '***********************************************************************************
    '*　@機能      : psb共通終了
    '*　@機能説明  : 初期設定ファイルを書き戻す（担当者・最後のＣＳＶフォルダを保存）
    '***********************************************************************************
    Public Sub psb共通終了()
        ' Overwrites the whole file with the current structure, so any field changed in memory is
        ' saved. No exception is caught here, so a write error reaches the caller.
        Using objWriter As New StreamWriter(mstrPATH & mstr初期設定_File, False, mencShift_JIS)
            mserializer.Serialize(objWriter, Xml初期設定)
        End Using
    End Sub

    '***********************************************************************************
    '*　@機能      : pfcDBOpen
    '*　@戻り値    : True:接続 False:接続失敗
    '***********************************************************************************
    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string is read from Xmlオラクル, so pfc共通開始 must have loaded the settings
            ' first.
            mcnnMate = New Npgsql.NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            ' Any failure, whether a bad connection string or an unreachable server, returns
            ' False.
            Return False
        End Try
    End Function

    '***********************************************************************************
    '*　@機能      : pfcGetSysdate
    '*　@機能説明  : データベースの日付(yyyymmdd)と時刻(hhmmss)を取得する
    '***********************************************************************************
    Public Function pfcGetSysdate() As Boolean
        ' Date and time come from the server in one statement. In PostgreSQL now() is fixed for
        ' the transaction, so both parts describe the same instant.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                rdr.Read()
                mintSYSDATE = CInt(rdr.GetString(0))
                ' CInt drops the leading zero, so "093015" becomes 93015.
                mintSYSDATE_Time = CInt(rdr.GetString(1))
            End Using
        End Using
        ' Always True. Query or conversion errors propagate as exceptions.
        Return True
    End Function

    '***********************************************************************************
    '*　@機能      : FncGET_MSG
    '*　@戻り値    : True:メッセージあり（mstrMsg_1） False:該当なし
    '***********************************************************************************
    Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
        ' Uses named parameters no1 and no2, not the @p0 style of clsマスター.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT msg1 FROM msg WHERE no1 = @no1 AND no2 = @no2", mcnnMate)
            cmd.Parameters.AddWithValue("no1", intNo1)
            cmd.Parameters.AddWithValue("no2", intNo2)
            Dim objMsg As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when there is no row and DBNull when msg1 is null. Both
            ' return False and leave mstrMsg_1 unchanged.
            If objMsg Is Nothing OrElse IsDBNull(objMsg) Then Return False
            mstrMsg_1 = CStr(objMsg)
            Return True
        End Using
    End Function

    '***********************************************************************************
    '*　@機能      : pfcGetPrintSEQ_999
    '*　@機能説明  : 文書管理連番をシーケンス seq_999 から取得する
    '***********************************************************************************
    Public Function pfcGetPrintSEQ_999() As Boolean
        Using cmd As New Npgsql.NpgsqlCommand("SELECT nextval('seq_999')", mcnnMate)
            ' Each call takes a new sequence value even if it is never used, since PostgreSQL does
            ' not roll back nextval. CInt throws if the value exceeds the Integer range.
            mintPrintSEQ_999 = CInt(cmd.ExecuteScalar())
        End Using
        Return True
    End Function

    '***********************************************************************************
    '*　@機能      : psbログ出力
    '*　@機能説明  : ログフォルダのログファイルに日時付きで１行追加する
    '***********************************************************************************
    Public Sub psbログ出力(ByVal strText As String)
        ' One log file per program id inside XmlLOG_PATH.
        Dim strFile As String = Path.Combine(Xml初期設定.XmlLOG_PATH, gstrPGMID & ".log")
        ' Each line reads "yyyy/MM/dd HH:mm:ss,text". AppendAllText creates the file if it is
        ' absent, but the folder must exist or the exception reaches the caller.
        File.AppendAllText(strFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbNewLine, mencShift_JIS)
    End Sub

    '***********************************************************************************
    '*　@機能      : pfcCSV_Write_Main
    '*　@機能説明  : 保存ダイアログで書出し先を決める
    '*　            mintCSV_Write_Status 0:決定 1:キャンセル・フォルダなし 2:ファイルあり 9:その他
    '***********************************************************************************
    Public Function pfcCSV_Write_Main() As Boolean
        ' Cleared first so a cancel or error leaves no earlier file name behind.
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                ' The dialog's own overwrite and path checks are off, so this method decides both:
                ' a missing folder below gives status 1, an existing file gives status 2.
                dlg.OverwritePrompt = False
                dlg.CheckPathExists = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Return False
                End If
                Dim strFile As String = dlg.FileName
                ' The expected extension is added when missing, so "data" with ".csv" becomes
                ' "data.csv". "DATA.CSV" stays as it is because the check ignores case.
                If strFile.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) = False Then
                    strFile = strFile & mstrCSV_Write_Filter_Chk
                End If
                Dim strFolder As String = Path.GetDirectoryName(strFile)
                If Directory.Exists(strFolder) = False Then
                    mintCSV_Write_Status = 1
                    Return False
                End If
                ' Name and folder are stored before the existence check. With status 2, the chosen
                ' file is still in mstrCSV_Write_File_Name, and the next dialog opens in that
                ' folder.
                mstrCSV_Write_File_Name = strFile
                mstrCSV_Write_Path = strFolder
                If File.Exists(strFile) Then
                    mintCSV_Write_Status = 2
                    Return False
                End If
                mintCSV_Write_Status = 0
                Return True
            End Using
        Catch ex As Exception
            ' Any exception raised by the dialog or the path handling gives status 9.
            mintCSV_Write_Status = 9
            Return False
        End Try
    End Function

    '***********************************************************************************
    '*　@機能      : pfcCSV_Write_Item
    '*　@戻り値    : True:書込み成功 False:書込み失敗
    '*　@機能説明  : 選ばれたファイルに１行書く（False:新規 True:追加）
    '***********************************************************************************
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            ' blnAppend False creates or truncates the file, and True appends. The first line is
            ' written with False and later lines with True. Each call opens and closes the file on
            ' its own.
            Using objWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mencShift_JIS)
                objWriter.WriteLine(strText)
            End Using
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function

End Class
