' Stand-in for Microsoft Excel's automation object "Excel.Application" (COM), which can't be had
' here. The project drives Excel late-bound through CreateObject("Excel.Application"); the VB
' runtime on Mono finds this class by its ProgId in the .dll files beside the calling assembly.
' It serves only the members the project calls. Workbooks are read and written through ClosedXML
' (.xlsx); a visible workbook is a plain window showing its active sheet, titled with the
' workbook's file name, so that AppActivate(<name>) finds it.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Friend ReadOnly Books As New Workbooks(Me)
        Private _visible As Boolean

        ' Kept only: the stand-in asks nothing anyway (SaveAs overwrites, Delete does not confirm).
        Public Property DisplayAlerts As Boolean = True
        ' What Select chose last (a Range or a picture) and what Copy took.
        Friend Selected As Object
        Friend Copied As Range

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return Books
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return Selected
            End Get
        End Property

        ' The top left cell of the selected range.
        Public ReadOnly Property ActiveCell As Range
            Get
                Dim r As Range = Selected
                Return New Range(r.Sheet, r.R1, r.C1, r.R1, r.C1)
            End Get
        End Property

        ' True shows a window for every open workbook; False hides them.
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                For Each b In Books.Items
                    b.ShowWindow()
                Next
            End Set
        End Property

        ' Asks for a path and saves nothing; like Excel's it does not warn of an existing file.
        ' FileFilter is Excel's "text,pattern[,text,pattern]". Returns the path, or False when the
        ' user cancels.
        Public Function GetSaveAsFilename(Optional InitialFilename As Object = Nothing, Optional FileFilter As Object = Nothing) As Object
            Using dlg As New System.Windows.Forms.SaveFileDialog With {.OverwritePrompt = False}
                If InitialFilename IsNot Nothing Then
                    Dim full = IO.Path.GetFullPath(CStr(InitialFilename))
                    dlg.InitialDirectory = IO.Path.GetDirectoryName(full)
                    dlg.FileName = IO.Path.GetFileName(full)
                End If
                If FileFilter IsNot Nothing Then dlg.Filter = CStr(FileFilter).Replace(",", "|")
                If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return dlg.FileName
            End Using
            Return False
        End Function

        ' Closes every workbook without saving.
        Public Sub Quit()
            For Each b In Books.Items.ToArray()
                b.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly App As Application
        Friend ReadOnly Items As New List(Of Workbook)

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ' The file is read into memory and written only by SaveAs or SaveCopyAs, so ReadOnly
        ' changes nothing.
        Public Function Open(Filename As Object, Optional [ReadOnly] As Object = False) As Workbook
            Dim book As New Workbook(App, CStr(Filename))
            Items.Add(book)
            book.ShowWindow()
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly Book As XLWorkbook
        Friend FullName As String
        Friend Active As IXLWorksheet
        Private Window As SheetWindow

        Friend Sub New(app As Application, path As String)
            Me.App = app
            FullName = IO.Path.GetFullPath(path)
            ' Read through a copy, so a file another program holds open can still be read.
            Using fs As New IO.FileStream(FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim ms As New IO.MemoryStream
                fs.CopyTo(ms)
                ms.Position = 0
                Book = New XLWorkbook(ms)
            End Using
            Active = If(Book.Worksheets.FirstOrDefault(Function(w) w.TabActive), Book.Worksheet(1))
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return New Worksheet(Me, Active)
            End Get
        End Property

        ' The workbook takes the new path and name, as in Excel.
        Public Sub SaveAs(Filename As Object)
            FullName = IO.Path.GetFullPath(CStr(Filename))
            Active.SetTabActive()
            Book.SaveAs(FullName)
            ShowWindow()
        End Sub

        Public Sub SaveCopyAs(Filename As Object)
            Book.SaveAs(IO.Path.GetFullPath(CStr(Filename)))
        End Sub

        ' Closes without saving: the project always passes SaveChanges:=False.
        Public Sub Close(Optional SaveChanges As Object = False)
            App.Books.Items.Remove(Me)
            If Window IsNot Nothing Then Window.Close()
            Window = Nothing
            Book.Dispose()
        End Sub

        ' Type 0 is PDF: every sheet becomes one page.
        Public Sub ExportAsFixedFormat(Type As Object, Filename As Object)
            If CInt(Type) <> 0 Then Throw New NotSupportedException("Only Type 0 (PDF) is written.")
            PdfExport.Write(Book.Worksheets.ToList(), CStr(Filename))
        End Sub

        ' Shows, refreshes or hides this workbook's window after Application.Visible.
        Friend Sub ShowWindow()
            If App.Visible Then
                If Window Is Nothing OrElse Window.IsDisposed Then Window = New SheetWindow()
                Window.ShowSheet(Name, Active)
            ElseIf Window IsNot Nothing Then
                Window.Hide()
            End If
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly Owner As Workbook

        Friend Sub New(owner As Workbook)
            Me.Owner = owner
        End Sub

        ' A number picks by position (1-based), text by name without regard to case.
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim ws As IXLWorksheet
                If TypeOf Index Is String Then
                    ws = Owner.Book.Worksheets.FirstOrDefault(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If ws Is Nothing Then Throw New ArgumentException("No sheet named " & CStr(Index))
                Else
                    ws = Owner.Book.Worksheet(CInt(Index))
                End If
                Return New Worksheet(Owner, ws)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Book.Worksheets.Count
            End Get
        End Property
    End Class

    ' The window of a visible workbook: its active sheet's used cells as shown text.
    Friend Class SheetWindow
        Inherits System.Windows.Forms.Form
        Private ReadOnly Grid As New System.Windows.Forms.DataGridView With {
            .Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders}

        Friend Sub New()
            Width = 900
            Height = 600
            Controls.Add(Grid)
        End Sub

        Friend Sub ShowSheet(title As String, ws As IXLWorksheet)
            Fill(title, ws)
            If Not Visible Then Show()
        End Sub

        ' A print preview: modal, as Excel's, until the user closes it.
        Friend Sub Preview(title As String, ws As IXLWorksheet)
            Fill(title, ws)
            ShowDialog()
        End Sub

        Private Sub Fill(title As String, ws As IXLWorksheet)
            Text = title
            Grid.Rows.Clear()
            Grid.Columns.Clear()
            Dim used = ws.RangeUsed()
            If used IsNot Nothing Then
                Dim lastRow = used.LastRow().RowNumber(), lastCol = used.LastColumn().ColumnNumber()
                For c = 1 To lastCol
                    Grid.Columns.Add(XLHelper.GetColumnLetterFromNumber(c), XLHelper.GetColumnLetterFromNumber(c))
                Next
                For r = 1 To lastRow
                    Dim row = r
                    Grid.Rows.Add(Enumerable.Range(1, lastCol).Select(Function(c) CObj(ws.Cell(row, c).GetFormattedString())).ToArray())
                    Grid.Rows(r - 1).HeaderCell.Value = r.ToString()
                Next
            End If
        End Sub
    End Class

End Namespace
