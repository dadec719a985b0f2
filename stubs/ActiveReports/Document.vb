' Stand-in for the report renderer (DataDynamics.ActiveReports.Document): the pages a Run made,
' drawn with System.Drawing, their bookmarks, printing and PDF export.
' A printer is a device, so Print(printer) writes each page as a PNG (200 dpi) into a spool folder:
'   <folder of the running exe (AppDomain BaseDirectory)>/spool/<printer name, with \ / : * ? " < > |
'   and other invalid file-name characters replaced by _ ("default" when blank)>/<yyyyMMddHHmmss>_<page 000>.png
' ExportPdf writes each page (drawn at 200 dpi) as a full-page image into a PDF with PDFsharp 6.2.4.
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace DataDynamics.ActiveReports.Document

    Public Enum PageItemKind
        Text
        Line
        Fill
    End Enum

    ''' <summary>ページ上の描画要素1つ（位置はページ左上からのインチ）</summary>
    Public Class PageItem
        Public Property Kind As PageItemKind
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Text As String = ""
        Public Property FontName As String = ""
        Public Property FontSize As Single = 8
        Public Property Bold As Boolean
        Public Property Alignment As StringAlignment
        Public Property LineWeight As Single = 1
        Public Property Color As Color = Color.Black
        ''' <summary>0=なし、1=総頁数、2=通し頁（Run の最後に Text を確定）</summary>
        Public Property Role As Integer
    End Class

    Public Class Page
        Public Property Width As Single
        Public Property Height As Single
        ''' <summary>ページヘッダーの下端（本文の開始位置）</summary>
        Public Property BodyTop As Single
        Public ReadOnly Property Items As New List(Of PageItem)

        Private Shared mdicFamily As New Dictionary(Of String, FontFamily)

        Public Sub New(ByVal sngWidth As Single, ByVal sngHeight As Single)
            Width = sngWidth
            Height = sngHeight
        End Sub

        ''' <summary>ページを g に描く（g は画素単位、sngDpi 画素／インチ）</summary>
        Public Sub Draw(ByVal g As Graphics, ByVal sngDpi As Single)
            g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
            For Each it As PageItem In Items
                Dim rc As New RectangleF(it.X * sngDpi, it.Y * sngDpi, it.Width * sngDpi, it.Height * sngDpi)
                Select Case it.Kind
                    Case PageItemKind.Fill
                        Using br As New SolidBrush(it.Color)
                            g.FillRectangle(br, rc)
                        End Using
                    Case PageItemKind.Line
                        Using pn As New Pen(it.Color, Math.Max(1.0F, it.LineWeight * sngDpi / 72.0F))
                            g.DrawLine(pn, rc.X, rc.Y, rc.X + rc.Width, rc.Y + rc.Height)
                        End Using
                    Case PageItemKind.Text
                        If it.Text = "" Then Continue For
                        ' In this stub text stays on one line in its box, whereas ActiveReports
                        ' text boxes wrap long text by default.
                        Using fnt As New Font(fncFamily(it.FontName), it.FontSize * sngDpi / 72.0F,
                                              If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                              sf As New StringFormat(StringFormatFlags.NoWrap), br As New SolidBrush(it.Color)
                            sf.Alignment = it.Alignment
                            sf.LineAlignment = StringAlignment.Center
                            sf.Trimming = StringTrimming.None
                            g.DrawString(it.Text, fnt, br, rc, sf)
                        End Using
                End Select
            Next
        End Sub

        Public Function ToBitmap(ByVal sngDpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(Width * sngDpi), CInt(Height * sngDpi))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Draw(g, sngDpi)
            End Using
            Return bmp
        End Function

        ''' <summary>レイアウトの書体が無ければ IPAGothic、それも無ければ既定のゴシックにする</summary>
        Private Shared Function fncFamily(ByVal strName As String) As FontFamily
            SyncLock mdicFamily
                If Not mdicFamily.ContainsKey(strName) Then
                    Dim fam As FontFamily = Nothing
                    For Each strTry As String In {strName, "IPAGothic", "ＭＳ ゴシック"}
                        Try
                            fam = New FontFamily(strTry)
                            Exit For
                        Catch ex As ArgumentException
                        End Try
                    Next
                    mdicFamily(strName) = If(fam, FontFamily.GenericSansSerif)
                End If
                Return mdicFamily(strName)
            End SyncLock
        End Function
    End Class

    Public Class Bookmark
        Public Property Text As String
        ''' <summary>1 始まりのページ番号</summary>
        Public Property PageNumber As Integer
    End Class

    Public Class Document
        Public Const PrintDpi As Single = 200
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Bookmarks As New List(Of Bookmark)

        ''' <summary>同じ文字列のブックマークは最初のページだけを残す</summary>
        Friend Sub subAddBookmark(ByVal strText As String, ByVal intPage As Integer)
            If Bookmarks.Exists(Function(b) b.Text = strText) Then Exit Sub
            Bookmarks.Add(New Bookmark With {.Text = strText, .PageNumber = intPage})
        End Sub

        ''' <summary>プリンターのスプールフォルダ（先頭コメント参照）</summary>
        Public Shared Function SpoolFolder(ByVal strPrinterName As String) As String
            Dim strSafe As String = If(strPrinterName, "").Trim()
            If strSafe = "" Then strSafe = "default"
            For Each c As Char In Path.GetInvalidFileNameChars().Concat("\/:*?""<>|")
                strSafe = strSafe.Replace(c, "_"c)
            Next
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spool", strSafe)
        End Function

        ''' <summary>全ページをプリンターへ送る（スプールフォルダに PNG を書く）。</summary>
        Public Sub Print(ByVal strPrinterName As String)
            ' No printer is reached in this stub: the name only chooses a folder for PNG files,
            ' whereas ActiveReports' Document.Print sends the pages to that printer.
            Dim strDir As String = SpoolFolder(strPrinterName)
            Directory.CreateDirectory(strDir)
            Dim strStamp As String = Now.ToString("yyyyMMddHHmmss")
            For p As Integer = 0 To Pages.Count - 1
                Dim strFile As String = Path.Combine(strDir, strStamp & "_" & (p + 1).ToString("000") & ".png")
                Using bmp As Bitmap = Pages(p).ToBitmap(PrintDpi)
                    bmp.Save(strFile, Imaging.ImageFormat.Png)
                End Using
            Next
        End Sub

        ''' <summary>全ページを PDF に書き出す（1ページ＝ページ全面の画像1枚）</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            Using pdf As New PdfDocument()
                For Each pg As Page In Pages
                    Dim pdfPage As PdfPage = pdf.AddPage()
                    pdfPage.Width = XUnit.FromInch(pg.Width)
                    pdfPage.Height = XUnit.FromInch(pg.Height)
                    Using bmp As Bitmap = pg.ToBitmap(PrintDpi), stm As New MemoryStream()
                        bmp.Save(stm, Imaging.ImageFormat.Png)
                        stm.Position = 0
                        Using gfx As XGraphics = XGraphics.FromPdfPage(pdfPage), img As XImage = XImage.FromStream(stm)
                            gfx.DrawImage(img, 0, 0, pdfPage.Width.Point, pdfPage.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

End Namespace
