' Stand-in for Excel's Worksheet and the objects it hands out (PageSetup, Shapes, Pictures,
' Shape, Hyperlinks, AutoFilter), part of the Excel.Application stand-in (Application.vb). Only the
' members the project calls; the work is done on a ClosedXML worksheet.
Imports ClosedXML.Excel
Imports ClosedXML.Excel.Drawings

Namespace Excel

    Public Class Worksheet
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Ws As IXLWorksheet

        Friend Sub New(book As Workbook, ws As IXLWorksheet)
            Me.Book = book
            Me.Ws = ws
        End Sub

        Public Property Name As String
            Get
                Return Ws.Name
            End Get
            Set(value As String)
                Ws.Name = value
            End Set
        End Property

        Public Sub Activate()
            Book.Active = Ws
            Book.ShowWindow()
        End Sub

        ' The copy is named "<name> (2)" and so on, and becomes the active sheet, as in Excel.
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim pos As Integer = If(After IsNot Nothing, CType(After, Worksheet).Ws.Position + 1, CType(Before, Worksheet).Ws.Position)
            Dim n As Integer = 2
            Do While Book.Book.Worksheets.Contains(Name & " (" & n & ")")
                n += 1
            Loop
            Book.Active = Ws.CopyTo(Name & " (" & n & ")", pos)
        End Sub

        Public Sub Delete()
            Dim wasActive As Boolean = Book.Active Is Ws
            Ws.Delete()
            If wasActive Then Book.Active = Book.Book.Worksheet(1)
        End Sub

        ' No arguments: every cell of the sheet.
        Public ReadOnly Property Cells(Optional RowIndex As Object = Nothing, Optional ColumnIndex As Object = Nothing) As Range
            Get
                If RowIndex Is Nothing Then Return New Range(Me, 1, 1, MaxRow, MaxCol)
                Return New Range(Me, CInt(RowIndex), CInt(ColumnIndex), CInt(RowIndex), CInt(ColumnIndex))
            End Get
        End Property

        ' Range("B3"), ("A3:E5"), ("$A$1:$N$26"), ("5:10") or (cell1, cell2). Setting it sets the
        ' block's Value, as Excel's default member does.
        Public Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Object
            Get
                If Cell2 IsNot Nothing Then
                    Dim a As Range = Cell1, b As Range = Cell2
                    Return New Range(Me, a.R1, a.C1, b.R2, b.C2)
                End If
                Return Excel.Range.Parse(Me, CStr(Cell1))
            End Get
            Set(value As Object)
                CType(Range(Cell1, Cell2), Range).Value = value
            End Set
        End Property

        ' Rows(n), or Rows("1:36").
        Public ReadOnly Property Rows(Optional Index As Object = Nothing) As Range
            Get
                If TypeOf Index Is String AndAlso CStr(Index).Contains(":") Then Return Excel.Range.Parse(Me, CStr(Index))
                Return Cells.Rows(Index)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells.Columns
            End Get
        End Property

        ' As in Excel, formatted cells count as used. An empty sheet gives A1.
        Public ReadOnly Property UsedRange As Range
            Get
                Dim used = Ws.RangeUsed(XLCellsUsedOptions.All)
                If used Is Nothing Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, used.FirstRow().RowNumber(), used.FirstColumn().ColumnNumber(),
                                 used.LastRow().RowNumber(), used.LastColumn().ColumnNumber())
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return New PageSetup(Ws)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        ' Pictures.Insert(file), or Pictures(n): the sheet's n-th picture.
        Public ReadOnly Property Pictures(Optional Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return New Pictures(Me)
                Return New Shape(Ws.Pictures.ElementAt(CInt(Index) - 1), Book.App)
            End Get
        End Property

        ' Pastes what Range.Copy took, values and formats (whole rows also their heights), with its
        ' top left at Destination, in place of what was there (blanks too).
        Public Sub Paste(Destination As Object)
            Dim src = Book.App.Copied, dest As Range = Destination
            Ws.Range(dest.R1, dest.C1, dest.R1 + src.R2 - src.R1, dest.C1 + src.C2 - src.C1).Clear()
            Dim lastCol = src.Sheet.Ws.LastColumnUsed(XLCellsUsedOptions.All)
            If lastCol IsNot Nothing Then
                src.Sheet.Ws.Range(src.R1, src.C1, src.R2, Math.Min(src.C2, lastCol.ColumnNumber())).CopyTo(Ws.Cell(dest.R1, dest.C1))
            End If
            If src.C1 = 1 AndAlso src.C2 = MaxCol Then
                For r = src.R1 To src.R2
                    Ws.Row(dest.R1 + r - src.R1).Height = src.Sheet.Ws.Row(r).Height
                Next
            End If
        End Sub

        ' A printer is a device: the preview is the sheet in a window of its own, modal as Excel's,
        ' until the user closes it.
        Public Sub PrintPreview()
            Using w As New SheetWindow()
                w.Preview("印刷プレビュー - " & Book.Name, Ws)
            End Using
        End Sub

        ' No printer is driven; the sheet is not printed.
        Public Sub PrintOut()
        End Sub

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks()
            End Get
        End Property

        Public ReadOnly Property AutoFilterMode As Boolean
            Get
                Return Ws.AutoFilter.IsEnabled
            End Get
        End Property

        Public ReadOnly Property AutoFilter As AutoFilter
            Get
                Return If(Ws.AutoFilter.IsEnabled, New AutoFilter(Ws), Nothing)
            End Get
        End Property

        ' Clears the filter criteria and shows every row; the filter stays on its range.
        Public Sub ShowAllData()
            Dim area = Ws.AutoFilter.Range
            Ws.AutoFilter.Clear()
            area.SetAutoFilter()
        End Sub

        ' Type 0 is PDF: the sheet becomes one page.
        Public Sub ExportAsFixedFormat(Type As Object, Filename As Object)
            If CInt(Type) <> 0 Then Throw New NotSupportedException("Only Type 0 (PDF) is written.")
            PdfExport.Write({Ws}.ToList(), CStr(Filename))
        End Sub
    End Class

    Public Class PageSetup
        Private ReadOnly Ws As IXLWorksheet

        Friend Sub New(ws As IXLWorksheet)
            Me.Ws = ws
        End Sub

        Public WriteOnly Property PrintTitleRows As String
            Set(value As String)
                If value <> "" Then Ws.PageSetup.SetRowsToRepeatAtTop(value)
            End Set
        End Property

        Public WriteOnly Property PrintTitleColumns As String
            Set(value As String)
                If value <> "" Then Ws.PageSetup.SetColumnsToRepeatAtLeft(value)
            End Set
        End Property

        ' "$A$1:$N$26", or "" when the sheet has no print area; setting "" removes it.
        Public Property PrintArea As String
            Get
                Dim area = Ws.PageSetup.PrintAreas.FirstOrDefault()
                Return If(area Is Nothing, "", area.RangeAddress.ToStringFixed())
            End Get
            Set(value As String)
                Ws.PageSetup.PrintAreas.Clear()
                If value <> "" Then Ws.PageSetup.PrintAreas.Add(value)
            End Set
        End Property
    End Class

    Public Class Shapes
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        ' Positions and sizes are in points; a size of 0 keeps the picture's own size.
        Public Function AddPicture(Filename As Object, LinkToFile As Object, SaveWithDocument As Object,
                                   Left As Object, Top As Object, Width As Object, Height As Object) As Shape
            Dim pic As New Shape(Sheet.Ws.AddPicture(IO.Path.GetFullPath(CStr(Filename))), Sheet.Book.App)
            pic.Left = CDbl(Left)
            pic.Top = CDbl(Top)
            If CDbl(Width) > 0 Then pic.Width = CDbl(Width)
            If CDbl(Height) > 0 Then pic.Height = CDbl(Height)
            Return pic
        End Function
    End Class

    Public Class Pictures
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        ' At its own size, with its top left at the selected cell (A1 when the selection is elsewhere).
        Public Function Insert(Filename As Object) As Shape
            Dim pic = Sheet.Ws.AddPicture(IO.Path.GetFullPath(CStr(Filename)))
            Dim at = TryCast(Sheet.Book.App.Selected, Range)
            If at IsNot Nothing AndAlso at.Sheet.Ws Is Sheet.Ws Then pic.MoveTo(Sheet.Ws.Cell(at.R1, at.C1))
            Return New Shape(pic, Sheet.Book.App) With {.LockAspectRatio = True}
        End Function
    End Class

    ' A picture (also its own ShapeRange). Excel measures in points; ClosedXML in pixels at 96 dpi.
    Public Class Shape
        Private Const PxPerPt As Double = 96 / 72
        Private ReadOnly Pic As IXLPicture
        Private ReadOnly App As Application

        Friend Sub New(pic As IXLPicture, app As Application)
            Me.Pic = pic
            Me.App = app
        End Sub

        ' True: setting the height or width scales the other too.
        Public Property LockAspectRatio As Boolean

        Public ReadOnly Property ShapeRange As Shape
            Get
                Return Me
            End Get
        End Property

        Public Sub [Select]()
            App.Selected = Me
        End Sub

        Public Sub ScaleHeight(Factor As Object, RelativeToOriginalSize As Object)
            Pic.ScaleHeight(CDbl(Factor), CBool(RelativeToOriginalSize))
        End Sub

        Public Sub ScaleWidth(Factor As Object, RelativeToOriginalSize As Object)
            Pic.ScaleWidth(CDbl(Factor), CBool(RelativeToOriginalSize))
        End Sub

        Public Property Width As Double
            Get
                Return Pic.Width / PxPerPt
            End Get
            Set(value As Double)
                If LockAspectRatio Then Pic.Height = CInt(Pic.Height * value * PxPerPt / Pic.Width)
                Pic.Width = CInt(value * PxPerPt)
            End Set
        End Property

        Public Property Height As Double
            Get
                Return Pic.Height / PxPerPt
            End Get
            Set(value As Double)
                If LockAspectRatio Then Pic.Width = CInt(Pic.Width * value * PxPerPt / Pic.Height)
                Pic.Height = CInt(value * PxPerPt)
            End Set
        End Property

        Public WriteOnly Property Left As Double
            Set(value As Double)
                Pic.MoveTo(CInt(value * PxPerPt), Pic.Top)
            End Set
        End Property

        Public WriteOnly Property Top As Double
            Set(value As Double)
                Pic.MoveTo(Pic.Left, CInt(value * PxPerPt))
            End Set
        End Property
    End Class

    Public Class Hyperlinks
        Public Sub Add(Anchor As Object, Address As Object)
            Dim cell As Range = Anchor
            cell.Sheet.Ws.Cell(cell.R1, cell.C1).Hyperlink = New XLHyperlink(CStr(Address))
        End Sub
    End Class

    Public Class AutoFilter
        Private ReadOnly Ws As IXLWorksheet

        Friend Sub New(ws As IXLWorksheet)
            Me.Ws = ws
        End Sub

        ' True while the filter hides rows (ClosedXML keeps the criteria themselves out of reach).
        Public ReadOnly Property FilterMode As Boolean
            Get
                Return Ws.AutoFilter.HiddenRows.Any()
            End Get
        End Property
    End Class

End Namespace
