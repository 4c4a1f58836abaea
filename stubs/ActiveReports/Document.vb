' Stand-in for the report document of DataDynamics.ActiveReports: the laid-out pages, their drawing
' for the viewer, PDF export (through PDFsharp) and printing. The printer is a device and is not
' rebuilt: Print writes the pages as a PDF into a spool folder under the printer's name.

''' <summary>
''' ページに並べた項目(位置・大きさはインチ)。
''' </summary>
Public Class PageItem
    Public Enum ItemKind
        Text
        Line
        Fill
    End Enum

    Public Kind As ItemKind
    Public Left As Single
    Public Top As Single
    Public Width As Single
    Public Height As Single
    Public Text As String
    Public Alignment As StringAlignment
    Public FontSize As Single
    Public Bold As Boolean
    Public Color As Color
End Class

''' <summary>
''' 帳票のページ。プレビューの描画、PDF、印刷(スプール)。
''' </summary>
Public Class Document

    ''' <summary>用紙(A4 横、インチ)</summary>
    Public Const PAGE_WIDTH As Single = 11.69F
    Public Const PAGE_HEIGHT As Single = 8.27F
    ''' <summary>日本語を書くフォント(Debian の fonts-ipafont-gothic)</summary>
    Private Const FONT_FILE As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"
    ''' <summary>
    ''' Every text item is drawn in this one font at the item's size and weight, while ActiveReports
    ''' draws each control in its own Font.
    ''' </summary>
    Private Const FONT_NAME As String = "IPAGothic"

    Public ReadOnly Pages As New List(Of List(Of PageItem))
    ''' <summary>しおり(文字とページ番号)</summary>
    Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of String, Integer))

    ''' <summary>
    ''' ページ intPage(0 から)を 1 インチ sngDpi ピクセルで描く。
    ''' </summary>
    Public Sub DrawPage(ByVal intPage As Integer, ByVal g As Graphics, ByVal sngDpi As Single)
        g.FillRectangle(Brushes.White, 0, 0, PAGE_WIDTH * sngDpi, PAGE_HEIGHT * sngDpi)
        For Each itm As PageItem In Pages(intPage)
            Dim rect As New RectangleF(itm.Left * sngDpi, itm.Top * sngDpi, itm.Width * sngDpi, itm.Height * sngDpi)
            Select Case itm.Kind
                Case PageItem.ItemKind.Fill
                    Using brs As New SolidBrush(itm.Color)
                        g.FillRectangle(brs, rect)
                    End Using
                Case PageItem.ItemKind.Line
                    g.DrawLine(Pens.Black, rect.Left, rect.Top, rect.Right, rect.Bottom)
                Case Else
                    Using fnt As New Font(FONT_NAME, itm.FontSize * sngDpi / 72, If(itm.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
                        Using fmt As New StringFormat With {.Alignment = itm.Alignment, .FormatFlags = StringFormatFlags.NoWrap}
                            g.DrawString(itm.Text, fnt, Brushes.Black, rect, fmt)
                        End Using
                    End Using
            End Select
        Next
    End Sub

    ''' <summary>
    ''' ページを PDF ファイルにする(文字は IPA ゴシックを埋め込む)。
    ''' </summary>
    Public Sub ExportPdf(ByVal strFile As String)
        If GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New IpaFontResolver
        End If
        Using pdf As New PdfDocument
            For Each colItem As List(Of PageItem) In Pages
                Dim pg As PdfPage = pdf.AddPage()
                pg.Width = XUnit.FromInch(PAGE_WIDTH)
                pg.Height = XUnit.FromInch(PAGE_HEIGHT)
                Using g As XGraphics = XGraphics.FromPdfPage(pg)
                    For Each itm As PageItem In colItem
                        Dim rect As New XRect(itm.Left * 72, itm.Top * 72, itm.Width * 72, itm.Height * 72)
                        Select Case itm.Kind
                            Case PageItem.ItemKind.Fill
                                g.DrawRectangle(New XSolidBrush(XColor.FromArgb(itm.Color.ToArgb())), rect)
                            Case PageItem.ItemKind.Line
                                g.DrawLine(XPens.Black, rect.Left, rect.Top, rect.Right, rect.Bottom)
                            Case Else
                                Dim fmt As New XStringFormat With {.Alignment = CType(itm.Alignment, XStringAlignment), .LineAlignment = XLineAlignment.Near}
                                g.DrawString(itm.Text, New XFont(FONT_NAME, itm.FontSize, If(itm.Bold, XFontStyleEx.Bold, XFontStyleEx.Regular)), XBrushes.Black, rect, fmt)
                        End Select
                    Next
                End Using
            Next
            pdf.Save(strFile)
        End Using
    End Sub

    ''' <summary>
    ''' 印刷。一時フォルダの ActiveReports_spool\プリンター名 に PDF で書き、そのファイル名を返す。
    ''' </summary>
    Public Function Print(ByVal strPrinter As String) As String
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ActiveReports_spool", If(String.IsNullOrEmpty(strPrinter), "default", strPrinter))
        Dim strFile As String = IO.Path.Combine(strDir, DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".pdf")

        IO.Directory.CreateDirectory(strDir)
        ExportPdf(strFile)
        Return strFile
    End Function

    ''' <summary>
    ''' PDFsharp に IPA ゴシックを渡す。
    ''' </summary>
    Private Class IpaFontResolver
        Implements IFontResolver

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(FONT_NAME, bold, False)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return IO.File.ReadAllBytes(FONT_FILE)
        End Function
    End Class

End Class
