' Tests of the Excel jobs, through DevClassLib's ClassOutput and ClassExcel as the forms call them, on a
' copy of the sample site (TestSite). Excel is the stand-in stubs/Excel; its save dialog is answered the
' way a user would, with the name it proposes. Files are read back with ClosedXML.
Public Class ExcelTests
    Implements IDisposable

    ''' <summary>
    ''' The form list is copied with ToList first, because closing a form removes it from
    ''' Application.OpenForms while the loop runs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ' Runs action, clicking OK (or Cancel) in each dialog it opens: the save dialog, or a message box.
    Private Shared Function SavingAs(Of T)(ok As Boolean, action As Func(Of T)) As T
        ' The tick handler runs on the UI thread every 100 ms while action runs. A modal dialog's
        ' own message loop keeps the ticks coming, which is how a dialog opened by action gets
        ' answered.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   ' If no modal form is open yet, this tick does nothing and the
                                   ' next one tries again.
                                   If dlg Is Nothing Then Return
                                   ' A dialog without the button asked for is left alone, because
                                   ' the null-conditional call then clicks nothing.
                                   If ok Then dlg.AcceptButton?.PerformClick() Else dlg.CancelButton?.PerformClick()
                               End Sub
        timer.Start()
        Try
            Return action()
        Finally
            ' Disposing stops the timer, so no dialog opened later in the test is answered by this
            ' call.
            timer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Two data rows under the headers. Only the first phone value starts with TEL:, so the link
    ''' test has one cell that should link and one that should not.
    ''' </summary>
    Private Shared ReadOnly People As DataGridView = Grid({"氏名", "電話"}, {"山田", "TEL:03-1111-2222"}, {"佐藤", "1002"})

    <Fact>
    Public Sub ExcelOutputSavesTheListWithTitleHeadersAndEveryRow()
        Dim root = NewSite()
        ' The saved name 電話帳_ア行.xlsx joins the title and the sheet name with an underscore, and it
        ' lands in Data\ExcelOut under the site.
        Assert.Equal("OK", SavingAs(True, Function() New DevClassLib.ClassOutput().Excel_Output("DataOutput", "ＭＳ ゴシック", 10, People, 2, "電話帳", "ア行")))
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(root, "Data", "ExcelOut", "電話帳_ア行.xlsx"))
            Dim ws = wb.Worksheet("ア行")
            ' Row 1 holds the title with the sheet name in brackets and row 2 the headers. A №
            ' column comes first, so every grid column moves one to the right.
            Assert.Equal("電話帳 (ア行)", ws.Cell(1, 1).GetString())
            Assert.Equal({"№", "氏名", "電話"}, {1, 2, 3}.Select(Function(c) ws.Cell(2, c).GetString()))
            ' Row 4 is the second data row, numbered 2 in column A. The used range A1:C4 proves
            ' nothing is written beyond the title, headers and two rows.
            Assert.Equal({"2", "佐藤", "1002"}, {1, 2, 3}.Select(Function(c) ws.Cell(4, c).GetString()))
            Assert.Equal("A1:C4", ws.RangeUsed().RangeAddress.ToStringRelative())
        End Using
    End Sub

    <Fact>
    Public Sub ExcelOutputLinksTelCellsOfTheNamedColumns()
        Dim root = NewSite()
        ' The two extra arguments give the prefix to look for and the column whose cells may
        ' become links.
        SavingAs(True, Function() New DevClassLib.ClassOutput().Excel_Output("DataOutput", "ＭＳ ゴシック", 10, People, 2, "電話帳", "モバイル", "TEL", "電話"))
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(root, "Data", "ExcelOut", "電話帳_モバイル.xlsx"))
            Dim ws = wb.Worksheet(1)
            ' 山田's phone cell C3 gets a lowercase tel: link. 佐藤's 1002 in C4 has no TEL prefix, so
            ' it gets no link.
            Assert.Equal("tel:03-1111-2222", ws.Cell(3, 3).Hyperlink.ExternalAddress.OriginalString)
            Assert.False(ws.Cell(4, 3).HasHyperlink)
        End Using
    End Sub

    <Fact>
    Public Sub ExcelOutputOfAllTabsMakesOneSheetPerTabWithoutTheTemplate()
        Dim root = NewSite()
        Dim output As New DevClassLib.ClassOutput()
        ' The Start and Next calls only build sheets and open no dialog. Only the End call saves,
        ' so only it is wrapped in SavingAs.
        output.Excel_Output("DataOutputStart", "ＭＳ ゴシック", 10, People, 2, "電話帳50音", "ア行")
        output.Excel_Output("DataOutputNext", "ＭＳ ゴシック", 10, Grid({"氏名"}, {"加藤"}), 2, "電話帳50音", "カ行")
        Assert.Equal("OK", SavingAs(True, Function() output.Excel_Output("DataOutputEnd", "ＭＳ ゴシック", 10, People, 2, "電話帳50音", "")))
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(root, "Data", "ExcelOut", "電話帳50音.xlsx"))
            ' Exactly the two tab sheets remain, in order, so the template sheet was dropped
            ' before saving.
            Assert.Equal({"ア行", "カ行"}, wb.Worksheets.Select(Function(w) w.Name))
            ' The second grid has only 氏名, so 加藤 is in column B after the № column, on row 3, the
            ' first data row.
            Assert.Equal("加藤", wb.Worksheet("カ行").Cell(3, 2).GetString())
        End Using
    End Sub

    <Fact>
    Public Sub ExcelOutputCancelledSavesNothing()
        Dim root = NewSite()
        ' Cancelling the save dialog still returns OK. What matters is that no xlsx file is
        ' written.
        Assert.Equal("OK", SavingAs(False, Function() New DevClassLib.ClassOutput().Excel_Output("DataOutput", "ＭＳ ゴシック", 10, People, 2, "電話帳", "ア行")))
        Assert.Empty(Directory.GetFiles(Path.Combine(root, "Data", "ExcelOut"), "*.xlsx"))
    End Sub

    <Fact>
    Public Sub ImportReadsSheetNamesAndTheWholeSheetWithHiddenRows()
        Dim root = NewSite()
        Dim file = Path.Combine(root, "import.xlsx")
        Using wb As New ClosedXML.Excel.XLWorkbook()
            Dim ws = wb.AddWorksheet("名簿")
            wb.AddWorksheet("その他")
            ws.Cell("A1").Value = "氏名" : ws.Cell("C1").Value = "内線"
            ws.Cell("A2").Value = "山田" : ws.Cell("C2").Value = 1001
            ' Row 3 is hidden to show that the import reads hidden rows as well.
            ws.Cell("A3").Value = "佐藤" : ws.Row(3).Hide()
            wb.SaveAs(file)
        End Using
        Dim names As String() = Nothing
        Assert.Equal("OK", New DevClassLib.ClassExcel().Get_SheetName(file, 1, names))
        ' Index 0 stays Nothing and the sheet names follow from index 1, in workbook order.
        Assert.Equal({Nothing, "名簿", "その他"}, names)
        Dim ret = ""
        Dim dt = New DevClassLib.ClassExcel().excelToDt2("IMPORT", False, 0, file, ret, "名簿")
        Assert.Equal("OK", ret)
        ' Columns are named by Excel letter rather than by the row 1 headers. The empty column B
        ' is still present because column C holds data.
        Assert.Equal({"A", "B", "C"}, dt.Columns.Cast(Of Data.DataColumn)().Select(Function(c) c.ColumnName))
        ' Table row 0 is the header row, so rows 1 and 2 are 山田 and the hidden 佐藤. The number 1001
        ' comes back as "1001", and the empty B cell as "".
        Assert.Equal({"山田", "", "1001"}, dt.Rows(1).ItemArray.Select(Function(v) Convert.ToString(v)))
        Assert.Equal("佐藤", dt.Rows(2)(0))
    End Sub
End Class
