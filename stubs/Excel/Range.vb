' Stand-in for Excel's Range and Font, part of the Excel.Application stand-in (Application.vb).
' A Range is a block of one sheet, R1..R2 x C1..C2 (1-based). A block's Value is a 1-based
' Object(,) and an empty cell reads as Nothing, as in Excel. One difference from Excel: a span
' whose end lies before its start (Range("8:7"), Range(Cells(1, 5), Cells(1, 4))) is empty, where
' Excel would swap the ends. The project deletes "rows after the data" and "columns after the
' data" so, and expects nothing to go when there are none.
Imports ClosedXML.Excel

Namespace Excel

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        ' What Count counts: "C" cells, "R" rows, "L" columns.
        Private ReadOnly Kind As Char

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As Char = "C"c)
            Me.Sheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
            Me.Kind = kind
        End Sub

        ' "B3", "$A$1:$N$26", "A3:E5" or "5:10" (whole rows).
        Friend Shared Function Parse(sheet As Worksheet, address As String) As Range
            Dim parts = address.Replace("$", "").ToUpperInvariant().Split(":"c)
            If parts.Length = 1 Then parts = {parts(0), parts(0)}
            If parts(0).All(AddressOf Char.IsDigit) Then
                Return New Range(sheet, CInt(parts(0)), 1, CInt(parts(1)), Worksheet.MaxCol)
            End If
            Dim col = Function(p As String) XLHelper.GetColumnNumberFromLetter(New String(p.TakeWhile(AddressOf Char.IsLetter).ToArray()))
            Dim row = Function(p As String) CInt(p.Substring(p.TakeWhile(AddressOf Char.IsLetter).Count()))
            Return New Range(sheet, row(parts(0)), col(parts(0)), row(parts(1)), col(parts(1)))
        End Function

        Private ReadOnly Property IsEmpty As Boolean
            Get
                Return R1 > R2 OrElse C1 > C2
            End Get
        End Property

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Worksheet.MaxCol
            End Get
        End Property

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return R1 = 1 AndAlso R2 = Worksheet.MaxRow
            End Get
        End Property

        Private Function Block() As IXLRange
            Return Sheet.Ws.Range(R1, C1, R2, C2)
        End Function

        ' Whole sheet, rows and columns keep their format at sheet, row or column level.
        Friend Function Style() As IXLStyle
            If WholeRows AndAlso WholeColumns Then Return Sheet.Ws.Style
            If WholeRows Then Return Sheet.Ws.Rows(R1, R2).Style
            If WholeColumns Then Return Sheet.Ws.Columns(C1, C2).Style
            Return Block().Style
        End Function

        Private Function CellValue(r As Integer, c As Integer) As Object
            Dim cell = Sheet.Ws.Cell(r, c)
            ' A formula read from a file gives the value Excel stored with it.
            Dim v = If(cell.HasFormula AndAlso cell.CachedValue IsNot Nothing, cell.CachedValue, cell.Value)
            If TypeOf v Is String AndAlso CStr(v) = "" Then Return Nothing
            Return v
        End Function

        ' One cell gives its value; a block gives a 1-based Object(,). Setting a 2-D array fills the
        ' block from its top left; setting one value fills every cell. Text that reads as a number,
        ' date or truth value is stored as one, as Excel does with typed or assigned text.
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return CellValue(R1, C1)
                Dim a = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
                For r = R1 To R2
                    For c = C1 To C2
                        a.SetValue(CellValue(r, c), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(value As Object)
                If TypeOf value Is Array Then
                    Dim a As Array = value
                    For r = 0 To Math.Min(a.GetLength(0), R2 - R1 + 1) - 1
                        For c = 0 To Math.Min(a.GetLength(1), C2 - C1 + 1) - 1
                            Dim v = a.GetValue(a.GetLowerBound(0) + r, a.GetLowerBound(1) + c)
                            Sheet.Ws.Cell(R1 + r, C1 + c).Value = If(v, "")
                        Next
                    Next
                Else
                    Block().Value = If(value, "")
                End If
            End Set
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Count As Long
            Get
                If Kind = "R"c Then Return R2 - R1 + 1
                If Kind = "L"c Then Return C2 - C1 + 1
                Return CLng(R2 - R1 + 1) * (C2 - C1 + 1)
            End Get
        End Property

        ' No index: the same block, counted by rows. Rows(n): its n-th row.
        Public ReadOnly Property Rows(Optional Index As Object = Nothing) As Range
            Get
                If Index Is Nothing Then Return New Range(Sheet, R1, C1, R2, C2, "R"c)
                Dim r = R1 + CInt(Index) - 1
                Return New Range(Sheet, r, C1, r, C2)
            End Get
        End Property

        ' The same block, counted by columns.
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, "L"c)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, Worksheet.MaxCol)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, Worksheet.MaxRow, C2)
            End Get
        End Property

        ' "B3" without the $ signs when both are False; "$B$3" by default.
        Public Function Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
            Dim ref = Function(r As Integer, c As Integer) If(CBool(ColumnAbsolute), "$", "") & XLHelper.GetColumnLetterFromNumber(c) & If(CBool(RowAbsolute), "$", "") & r
            Return ref(R1, C1) & If(R1 = R2 AndAlso C1 = C2, "", ":" & ref(R2, C2))
        End Function

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ' Only xlCenter (-4108), xlLeft (-4131) and xlRight (-4152) are known.
        Public WriteOnly Property HorizontalAlignment As Integer
            Set(value As Integer)
                Style().Alignment.Horizontal = If(value = -4131, XLAlignmentHorizontalValues.Left, If(value = -4152, XLAlignmentHorizontalValues.Right, XLAlignmentHorizontalValues.Center))
            End Set
        End Property

        ' Only xlCenter (-4108), xlTop (-4160) and xlBottom (-4107) are known.
        Public WriteOnly Property VerticalAlignment As Integer
            Set(value As Integer)
                Style().Alignment.Vertical = If(value = -4160, XLAlignmentVerticalValues.Top, If(value = -4107, XLAlignmentVerticalValues.Bottom, XLAlignmentVerticalValues.Center))
            End Set
        End Property

        Public WriteOnly Property WrapText As Boolean
            Set(value As Boolean)
                Style().Alignment.WrapText = value
            End Set
        End Property

        Public WriteOnly Property ColumnWidth As Double
            Set(value As Double)
                For c = C1 To C2
                    Sheet.Ws.Column(c).Width = value
                Next
            End Set
        End Property

        ' Of EntireRow: hides or shows the block's rows that the sheet holds (rows it does not hold
        ' are empty and shown).
        Public WriteOnly Property Hidden As Boolean
            Set(value As Boolean)
                For Each x In Sheet.Ws.Rows().Where(Function(w) w.RowNumber() >= R1 AndAlso w.RowNumber() <= R2)
                    If value Then x.Hide() Else x.Unhide()
                Next
            End Set
        End Property

        Public Sub [Select]()
            Sheet.Ws.SelectedRanges.RemoveAll()
            Block().Select()
            Sheet.Book.App.Selected = Me
        End Sub

        ' Remembers the block for Worksheet.Paste and PasteSpecial, which read it when they run.
        Public Sub Copy()
            Sheet.Book.App.Copied = Me
        End Sub

        ' Only Paste 12 (xlPasteValuesAndNumberFormats) with Operation 4 (multiply), the one form
        ' the project uses: the copied block, repeated over this one, multiplies each number here
        ' (a blank counts as 0, text stays) and gives it its number format.
        Public Sub PasteSpecial(Paste As Object, Operation As Object, SkipBlanks As Object, Transpose As Object)
            If CInt(Paste) <> 12 OrElse CInt(Operation) <> 4 Then Throw New NotSupportedException("Only Paste:=12, Operation:=4 is served.")
            Dim src = Sheet.Book.App.Copied
            For r = R1 To R2
                For c = C1 To C2
                    Dim s = src.Sheet.Ws.Cell(src.R1 + (r - R1) Mod (src.R2 - src.R1 + 1), src.C1 + (c - C1) Mod (src.C2 - src.C1 + 1))
                    Dim t = Sheet.Ws.Cell(r, c)
                    If s.DataType = XLDataType.Number AndAlso (t.IsEmpty() OrElse t.DataType = XLDataType.Number) Then
                        t.Value = If(t.IsEmpty(), 0, t.GetDouble()) * s.GetDouble()
                    End If
                    t.Style.NumberFormat.Format = s.Style.NumberFormat.Format
                Next
            Next
        End Sub

        Public WriteOnly Property NumberFormatLocal As String
            Set(value As String)
                Style().NumberFormat.Format = value
            End Set
        End Property

        ' Only constants are written this way by the project ("1").
        Public WriteOnly Property FormulaR1C1 As String
            Set(value As String)
                Me.Value = value
            End Set
        End Property

        ' The rows of the block; for the whole sheet also the height of rows yet to come.
        Public WriteOnly Property RowHeight As Double
            Set(value As Double)
                If WholeColumns Then
                    Sheet.Ws.RowHeight = value
                    Sheet.Ws.Rows().Height = value
                Else
                    Sheet.Ws.Rows(R1, R2).Height = value
                End If
            End Set
        End Property

        ' xlPageBreakManual (-4135), the only value the project sets: a page break above the block.
        Public WriteOnly Property PageBreak As Integer
            Set(value As Integer)
                Sheet.Ws.PageSetup.AddHorizontalPageBreak(R1 - 1)
            End Set
        End Property

        Public Sub ClearContents()
            If WholeRows AndAlso WholeColumns Then
                For Each cell In Sheet.Ws.CellsUsed(XLCellsUsedOptions.Contents)
                    cell.Clear(XLClearOptions.Contents)
                Next
            Else
                Block().Clear(XLClearOptions.Contents)
            End If
        End Sub

        ' Whole rows and whole columns are removed; other blocks shift the cells below up.
        Public Sub Delete()
            If IsEmpty Then Return
            If WholeRows Then
                Sheet.Ws.Rows(R1, R2).Delete()
            ElseIf WholeColumns Then
                Sheet.Ws.Columns(C1, C2).Delete()
            Else
                Block().Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
        End Sub

        ' Ctrl+arrow from the top left cell: xlUp -4162, xlDown -4121, xlToLeft -4159,
        ' xlToRight -4161. From a filled cell with a filled neighbour it runs to the end of that
        ' block; otherwise it goes to the next filled cell, or to the sheet's edge.
        Public Function [End](Direction As Integer) As Range
            Dim vertical = (Direction = -4162 OrElse Direction = -4121)
            Dim stepBy = If(Direction = -4162 OrElse Direction = -4159, -1, 1)
            Dim pos = If(vertical, R1, C1), last = If(vertical, Worksheet.MaxRow, Worksheet.MaxCol)
            ' The filled cells of this row or column, read without adding rows or columns to the sheet.
            Dim filled As New HashSet(Of Integer)(Sheet.Ws.CellsUsed(XLCellsUsedOptions.Contents).
                Where(Function(x) If(vertical, x.Address.ColumnNumber = C1, x.Address.RowNumber = R1)).
                Select(Function(x) If(vertical, x.Address.RowNumber, x.Address.ColumnNumber)))
            If filled.Contains(pos) AndAlso filled.Contains(pos + stepBy) Then
                Do While filled.Contains(pos + stepBy)
                    pos += stepBy
                Loop
            Else
                Dim ahead = filled.Where(Function(x) (x - pos) * stepBy > 0)
                pos = If(ahead.Any(), If(stepBy > 0, ahead.Min(), ahead.Max()), If(stepBy > 0, last, 1))
            End If
            Return If(vertical, New Range(Sheet, pos, C1, pos, C1), New Range(Sheet, R1, pos, R1, pos))
        End Function

        ' Positions and sizes in points.
        Public ReadOnly Property Left As Double
            Get
                Return Enumerable.Range(1, C1 - 1).Sum(Function(c) PdfExport.ColumnPoints(Sheet.Ws, c))
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return Enumerable.Range(1, R1 - 1).Sum(Function(r) PdfExport.RowPoints(Sheet.Ws, r))
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Enumerable.Range(C1, C2 - C1 + 1).Sum(Function(c) PdfExport.ColumnPoints(Sheet.Ws, c))
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Enumerable.Range(R1, R2 - R1 + 1).Sum(Function(r) PdfExport.RowPoints(Sheet.Ws, r))
            End Get
        End Property
    End Class

    Public Class Font
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        Public WriteOnly Property Name As String
            Set(value As String)
                Owner.Style().Font.FontName = value
            End Set
        End Property

        Public WriteOnly Property Size As Double
            Set(value As Double)
                Owner.Style().Font.FontSize = value
            End Set
        End Property
    End Class

End Namespace
