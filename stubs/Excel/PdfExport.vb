' Sheet-to-PDF export of the Excel.Application stand-in (ExportAsFixedFormat, Application.vb).
' Each sheet becomes one page (PDFsharp): its print area, or else its used cells and pictures,
' drawn as a table (fills, borders, grid lines, text) and scaled down to fit the page. The page is
' drawn as one picture, so any installed font can show the sheet's text.
Imports System.Drawing
Imports ClosedXML.Excel
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace Excel

    Friend Module PdfExport
        Private Const Dpi As Single = 150

        Friend Sub Write(sheets As List(Of IXLWorksheet), path As String)
            Using doc As New PdfDocument()
                ' Mono's deflate leaves the streams unfinished, so the page goes in unpacked (its
                ' picture is a JPEG).
                doc.Options.CompressContentStreams = False
                For Each ws In sheets
                    AddPage(doc, ws)
                Next
                doc.Save(System.IO.Path.GetFullPath(path))
            End Using
        End Sub

        Private Sub AddPage(doc As PdfDocument, ws As IXLWorksheet)
            Dim area = If(ws.PageSetup.PrintAreas.FirstOrDefault(), ws.RangeUsed(XLCellsUsedOptions.All))
            Dim r1 = 1, c1 = 1, r2 = 1, c2 = 1
            If area IsNot Nothing Then
                r1 = area.FirstRow().RowNumber() : c1 = area.FirstColumn().ColumnNumber()
                r2 = area.LastRow().RowNumber() : c2 = area.LastColumn().ColumnNumber()
            End If
            Dim pics = ws.Pictures.ToList()
            Dim lastC = pics.Select(Function(p) p.TopLeftCell.Address.ColumnNumber).DefaultIfEmpty(0).Max() + 1
            Dim lastR = pics.Select(Function(p) p.TopLeftCell.Address.RowNumber).DefaultIfEmpty(0).Max() + 1
            ' colX(c), rowY(r): left and top edges in points. A row of the default height grows to
            ' its largest font, as Excel fits it.
            Dim colX(Math.Max(c2, lastC) + 1) As Double, rowY(Math.Max(r2, lastR) + 1) As Double
            For c = 2 To colX.Length - 1
                colX(c) = colX(c - 1) + ColumnPoints(ws, c - 1)
            Next
            For r = 2 To rowY.Length - 1
                Dim h = RowPoints(ws, r - 1)
                If h = ws.RowHeight Then h = Math.Max(h, ws.Row(r - 1).CellsUsed().Select(Function(x) x.Style.Font.FontSize * 1.3).DefaultIfEmpty(0).Max())
                rowY(r) = rowY(r - 1) + h
            Next
            Dim x0 = colX(c1), y0 = rowY(r1), x1 = colX(c2 + 1), y1 = rowY(r2 + 1)
            Dim boxes = pics.Select(Function(p) New RectangleF(
                CSng(colX(p.TopLeftCell.Address.ColumnNumber) + p.GetOffset(Drawings.XLMarkerPosition.TopLeft).X * 0.75),
                CSng(rowY(p.TopLeftCell.Address.RowNumber) + p.GetOffset(Drawings.XLMarkerPosition.TopLeft).Y * 0.75),
                CSng(p.Width * 0.75), CSng(p.Height * 0.75))).ToList()
            If ws.PageSetup.PrintAreas.Count() = 0 Then
                For Each b In boxes
                    x1 = Math.Max(x1, b.Right) : y1 = Math.Max(y1, b.Bottom)
                Next
            End If

            ' Headers and footers of the page setup are not drawn, though Excel's export prints
            ' them.
            Dim page = doc.AddPage()
            ' The paper is A4 whatever size the sheet's page setup names, where Excel uses that
            ' size.
            page.Size = PdfSharp.PageSize.A4
            If ws.PageSetup.PageOrientation = XLPageOrientation.Landscape Then page.Orientation = PdfSharp.PageOrientation.Landscape
            Dim m = ws.PageSetup.Margins
            ' The page setup's zoom and fit-to-pages settings play no part here: the area only
            ' shrinks to fit one page and is never enlarged, where Excel follows those settings.
            Dim fit = Math.Min(1, Math.Min((page.Width.Point - (m.Left + m.Right) * 72) / (x1 - x0), (page.Height.Point - (m.Top + m.Bottom) * 72) / (y1 - y0)))

            Dim k = CSng(fit * Dpi / 72)
            Using bmp As New Bitmap(Math.Max(1, CInt((x1 - x0) * k)), Math.Max(1, CInt((y1 - y0) * k)))
                bmp.SetResolution(Dpi, Dpi)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.ScaleTransform(k, k)
                    g.TranslateTransform(CSng(-x0), CSng(-y0))
                    For r = r1 To r2
                        For c = c1 To c2
                            Dim cell = ws.Cell(r, c)
                            Dim box = RectangleF.FromLTRB(CSng(colX(c)), CSng(rowY(r)), CSng(colX(c + 1)), CSng(rowY(r + 1)))
                            If cell.IsMerged() Then
                                Dim mr = cell.MergedRange()
                                If mr.FirstCell().Address.RowNumber <> r OrElse mr.FirstCell().Address.ColumnNumber <> c Then Continue For
                                box = RectangleF.FromLTRB(box.Left, box.Top, CSng(colX(Math.Min(mr.LastColumn().ColumnNumber() + 1, colX.Length - 1))), CSng(rowY(Math.Min(mr.LastRow().RowNumber() + 1, rowY.Length - 1))))
                            End If
                            If box.Width <= 0 OrElse box.Height <= 0 Then Continue For
                            DrawCell(g, cell, box, c = c2 OrElse ws.Cell(r, c + 1).IsEmpty())
                        Next
                    Next
                    For i = 0 To pics.Count - 1
                        Using img = Image.FromStream(pics(i).ImageStream)
                            g.DrawImage(img, boxes(i))
                        End Using
                    Next
                End Using
                Using jpg As New System.IO.MemoryStream()
                    bmp.Save(jpg, Imaging.ImageFormat.Jpeg)
                    jpg.Position = 0
                    Using gfx = XGraphics.FromPdfPage(page), img = XImage.FromStream(jpg)
                        gfx.DrawImage(img, m.Left * 72, m.Top * 72, (x1 - x0) * fit, (y1 - y0) * fit)
                    End Using
                End Using
            End Using
        End Sub

        ' Unwrapped text runs on over an empty right neighbour, as in Excel.
        Private Sub DrawCell(g As Graphics, cell As IXLCell, box As RectangleF, spill As Boolean)
            Dim st = cell.Style
            If st.Fill.PatternType <> XLFillPatternValues.None Then
                Using b As New SolidBrush(ToColor(st.Fill.BackgroundColor, Color.White))
                    g.FillRectangle(b, box)
                End Using
            End If
            ' Grid lines go round every cell even when the page setup does not ask for printed
            ' grid lines, where Excel then leaves them out.
            g.DrawRectangle(Pens.Gainsboro, box.X, box.Y, box.Width, box.Height)
            Dim edges = {
                (st.Border.TopBorder, st.Border.TopBorderColor, box.Left, box.Top, box.Right, box.Top),
                (st.Border.BottomBorder, st.Border.BottomBorderColor, box.Left, box.Bottom, box.Right, box.Bottom),
                (st.Border.LeftBorder, st.Border.LeftBorderColor, box.Left, box.Top, box.Left, box.Bottom),
                (st.Border.RightBorder, st.Border.RightBorderColor, box.Right, box.Top, box.Right, box.Bottom)}
            For Each e In edges
                If e.Item1 <> XLBorderStyleValues.None Then
                    ' Every border style other than Thick and Medium, dashed, dotted and double
                    ' ones included, becomes a thin solid line, where Excel draws each style as it
                    ' is.
                    Using p As New Pen(ToColor(e.Item2, Color.Black), If(e.Item1 = XLBorderStyleValues.Thick, 2.0F, If(e.Item1 = XLBorderStyleValues.Medium, 1.5F, 0.75F)))
                        g.DrawLine(p, e.Item3, e.Item4, e.Item5, e.Item6)
                    End Using
                End If
            Next

            Dim text = cell.GetFormattedString()
            If text = "" Then Return
            Dim fs = If(st.Font.Bold, FontStyle.Bold, FontStyle.Regular) Or If(st.Font.Italic, FontStyle.Italic, FontStyle.Regular)
            Using f As New System.Drawing.Font(st.Font.FontName, CSng(st.Font.FontSize), fs, GraphicsUnit.Point),
                  b As New SolidBrush(ToColor(st.Font.FontColor, Color.Black)),
                  sf As New StringFormat()
                Dim h = st.Alignment.Horizontal
                If h = XLAlignmentHorizontalValues.General Then h = If(cell.DataType = XLDataType.Number OrElse cell.DataType = XLDataType.DateTime, XLAlignmentHorizontalValues.Right, XLAlignmentHorizontalValues.Left)
                sf.Alignment = If(h = XLAlignmentHorizontalValues.Center OrElse h = XLAlignmentHorizontalValues.CenterContinuous, StringAlignment.Center, If(h = XLAlignmentHorizontalValues.Right, StringAlignment.Far, StringAlignment.Near))
                sf.LineAlignment = If(st.Alignment.Vertical = XLAlignmentVerticalValues.Top, StringAlignment.Near, If(st.Alignment.Vertical = XLAlignmentVerticalValues.Center, StringAlignment.Center, StringAlignment.Far))
                If Not st.Alignment.WrapText Then sf.FormatFlags = StringFormatFlags.NoWrap Or If(spill, StringFormatFlags.NoClip, 0)
                g.DrawString(text, f, b, box, sf)
            End Using
        End Sub

        ' Only plain RGB colours are known; theme and indexed colours fall back.
        Private Function ToColor(c As XLColor, fallback As Color) As Color
            Return If(c IsNot Nothing AndAlso c.ColorType = XLColorType.Color, c.Color, fallback)
        End Function

        ' Excel's column width (characters of the default font's 7-pixel digits, plus 5 pixels) in
        ' points. Read from the columns the sheet holds, so that reading adds none.
        Friend Function ColumnPoints(ws As IXLWorksheet, c As Integer) As Double
            Dim col = ws.Columns().FirstOrDefault(Function(x) x.ColumnNumber() = c)
            If col IsNot Nothing AndAlso col.IsHidden Then Return 0
            Return Math.Truncate(If(col Is Nothing, ws.ColumnWidth, col.Width) * 7 + 5) * 0.75
        End Function

        Friend Function RowPoints(ws As IXLWorksheet, r As Integer) As Double
            Dim row = ws.Rows().FirstOrDefault(Function(x) x.RowNumber() = r)
            If row IsNot Nothing AndAlso row.IsHidden Then Return 0
            Return If(row Is Nothing, ws.RowHeight, row.Height)
        End Function
    End Module

End Namespace
