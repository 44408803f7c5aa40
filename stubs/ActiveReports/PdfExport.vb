' このファイルは DataDynamics ActiveReports 帳票レンダラーの素朴な代替（スタンドイン）です。
' 本プログラム（RptBK0713F_Out / mFrmRptPrint）の呼び出し側だけを見て書いたもので、製品そのものではありません。
' (A plain stand-in for the DataDynamics ActiveReports report renderer, written for this program from its callers.)
Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Text

Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>PDF の利用許可（値は PDF の /P のビット）。</summary>
    <Flags()>
    Public Enum PdfPermissions
        AllowPrint = 4
        AllowModifyContents = 8
        AllowCopy = 16
        AllowModifyAnnotations = 32
        AllowFillIn = 256
        AllowAccessibleReaders = 512
        AllowAssembly = 1024
    End Enum

    ''' <summary>利用許可の設定。値は持つだけで、暗号化はしない（出す PDF はいつも全部許可）。</summary>
    Public Class PdfSecurity
        Public Property Permissions As PdfPermissions = PdfPermissions.AllowPrint Or PdfPermissions.AllowCopy
    End Class

    ''' <summary>文書を PDF にする。1 ページを 1 枚の画像（JPEG, /DCTDecode）にして用紙いっぱいに置く。</summary>
    Public Class PdfExport
        Public ReadOnly Property Security As New PdfSecurity

        ''' <summary>画像の細かさ（ドット／インチ）。</summary>
        Private Const msngDpi As Single = 150.0!

        ''' <summary>
        ''' Each page is rasterised at 150 dpi and stored as a single JPEG image that fills the
        ''' page. The text in the resulting PDF therefore cannot be selected or searched in this
        ''' stub, whereas the ActiveReports PDF export writes text and drawings as PDF content.
        ''' </summary>
        Public Sub Export(ByVal doc As DataDynamics.ActiveReports.Document.Document, ByVal strFileName As String)
            If doc Is Nothing Then Throw New ArgumentNullException("doc")

            Dim lstOffset As New List(Of Long)       ' オブジェクト番号 1 から
            Dim intPages As Integer = doc.Pages.Count
            Dim intObjects As Integer = 2 + intPages * 3

            Using fs As New IO.FileStream(strFileName, IO.FileMode.Create, IO.FileAccess.Write)
                Dim subWrite As Action(Of String) = Sub(s)
                                                        Dim b() As Byte = Encoding.ASCII.GetBytes(s)
                                                        fs.Write(b, 0, b.Length)
                                                    End Sub
                Dim subBegin As Action = Sub() lstOffset.Add(fs.Position)

                subWrite("%PDF-1.4" & vbLf)
                fs.Write(New Byte() {&H25, &HE2, &HE3, &HCF, &HD3, &HA}, 0, 6)

                ' 1: カタログ, 2: ページ一覧
                subBegin()
                subWrite("1 0 obj" & vbLf & "<< /Type /Catalog /Pages 2 0 R >>" & vbLf & "endobj" & vbLf)
                Dim sbKids As New StringBuilder
                For i As Integer = 0 To intPages - 1
                    sbKids.Append(CStr(3 + i * 3) & " 0 R ")
                Next
                subBegin()
                subWrite("2 0 obj" & vbLf & "<< /Type /Pages /Kids [" & sbKids.ToString().TrimEnd() & "] /Count " & CStr(intPages) & " >>" & vbLf & "endobj" & vbLf)

                ' ページごとに：ページ、描画命令、画像
                For i As Integer = 0 To intPages - 1
                    Dim intPageObj As Integer = 3 + i * 3
                    Dim pg As DataDynamics.ActiveReports.Document.Page = doc.Pages(i)
                    Dim bytJpeg() As Byte
                    Dim intPxW, intPxH As Integer
                    Using bmp As Bitmap = pg.ToBitmap(msngDpi)
                        intPxW = bmp.Width
                        intPxH = bmp.Height
                        bytJpeg = FncJpeg(bmp)
                    End Using

                    Dim strW As String = FncNum(pg.Width * 72)
                    Dim strH As String = FncNum(pg.Height * 72)

                    subBegin()
                    subWrite(CStr(intPageObj) & " 0 obj" & vbLf &
                             "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & strW & " " & strH & "]" &
                             " /Resources << /XObject << /Im0 " & CStr(intPageObj + 2) & " 0 R >> >>" &
                             " /Contents " & CStr(intPageObj + 1) & " 0 R >>" & vbLf & "endobj" & vbLf)

                    Dim strContent As String = "q " & strW & " 0 0 " & strH & " 0 0 cm /Im0 Do Q" & vbLf
                    subBegin()
                    subWrite(CStr(intPageObj + 1) & " 0 obj" & vbLf & "<< /Length " & CStr(strContent.Length) & " >>" & vbLf & "stream" & vbLf &
                             strContent & "endstream" & vbLf & "endobj" & vbLf)

                    subBegin()
                    subWrite(CStr(intPageObj + 2) & " 0 obj" & vbLf &
                             "<< /Type /XObject /Subtype /Image /Width " & CStr(intPxW) & " /Height " & CStr(intPxH) &
                             " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & CStr(bytJpeg.Length) & " >>" & vbLf &
                             "stream" & vbLf)
                    fs.Write(bytJpeg, 0, bytJpeg.Length)
                    subWrite(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                Next

                ' 相互参照表と trailer
                Dim lngXref As Long = fs.Position
                Dim sbXref As New StringBuilder
                sbXref.Append("xref" & vbLf & "0 " & CStr(intObjects + 1) & vbLf)
                sbXref.Append("0000000000 65535 f " & vbLf)
                For Each lng As Long In lstOffset
                    sbXref.Append(lng.ToString("0000000000", CultureInfo.InvariantCulture) & " 00000 n " & vbLf)
                Next
                sbXref.Append("trailer" & vbLf & "<< /Size " & CStr(intObjects + 1) & " /Root 1 0 R >>" & vbLf)
                sbXref.Append("startxref" & vbLf & CStr(lngXref) & vbLf & "%%EOF" & vbLf)
                subWrite(sbXref.ToString())
            End Using
        End Sub

        Private Shared Function FncNum(ByVal sng As Single) As String
            Return Math.Round(sng, 2).ToString("0.##", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function FncJpeg(ByVal bmp As Bitmap) As Byte()
            Dim codec As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
            Using eps As New EncoderParameters(1)
                eps.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90L)
                Using ms As New IO.MemoryStream
                    bmp.Save(ms, codec, eps)
                    Return ms.ToArray()
                End Using
            End Using
        End Function
    End Class

End Namespace
