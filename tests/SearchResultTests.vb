' The search result list (PhoneDisp) opened from the main window's search box as a user does, on a copy of
' the sample site: the kinds of search, the filters, the row menu with the editors and lists it opens, the
' Excel output and the main window's notices.
Imports PhoneSearch
Imports PhoneSearch.MainProc

''' <summary>
''' xUnit makes a new instance per test, so each test has its own site. The helpers come from
''' ListWindow below, and Search returns whatever cPhoneDisp holds after the search click.
''' </summary>
Public Class SearchResultTests
    Implements IDisposable
    ''' <summary>
    ''' NewSite runs once per instance, and the UPDATE and INSERT queries in the tests run against
    ''' this site.
    ''' </summary>
    Private ReadOnly site As String = NewSite()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed most recently opened first, from a copy made by ToList, because each
        ' Close removes a form from Application.OpenForms. Unlike RecordEditTests, no Answering
        ' wraps the closing.
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Close()
        Next
    End Sub

    Private Shared Sub AssertNames(d As PhoneDisp, ParamArray names As String())
        ' Both sides are sorted, so row order does not matter, but each name must appear exactly
        ' as often as expected.
        Assert.Equal(names.OrderBy(Function(n) n), VisibleNames(d).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub FreeTextFindsAnyWordOrWithAndEveryWord()
        ' Without AND mode, records matching either word are listed (5 here); with AND mode, only
        ' the 3 matching both are listed.
        AssertNames(Search("内科 医師"), "青木 太郎", "井上 花子", "加藤 一郎", "中村 大輔", "山田 誠")
        AssertNames(Search("内科 医師", True), "青木 太郎", "中村 大輔", "山田 誠")
    End Sub

    <Fact>
    Public Sub FamilyNameFindsEverySpellingListedInP02()
        Dim d = Search("渡邉")
        ' The title shows the spellings searched for 渡邉, so 渡辺 愛 is found. In AND mode, the
        ' expanded family name still counts as one word.
        Assert.Equal("電話帳検索一覧　( 渡辺 渡邊 渡邉 )", d.Text)
        AssertNames(d, "渡辺 愛")
        AssertNames(Search("渡邉 愛", True), "渡辺 愛")
        ' A P02 entry whose only spelling is 加藤 itself must leave the result unchanged in both
        ' modes.
        Query(site, "INSERT INTO M09_Name (namecode, namename, namedivision, line) VALUES ('加藤', '加藤', 'P02', 35)")
        AssertNames(Search("加藤"), "加藤 一郎")
        AssertNames(Search("加藤", True), "加藤 一郎")
    End Sub

    <Fact>
    Public Sub FloorAndElevenDigitNumberAreAlsoTriedInTheOtherSpelling()
        AssertNames(Search("#floor 本館 3階"), "佐藤 健", "鈴木 次郎", "渡辺 愛")
        ' P00000003 (加藤 一郎) gets a hyphenated number, which the unhyphenated 11 digits must still
        ' find.
        Query(site, "UPDATE M01_Phone SET outsidephone = '090-1234-5678' WHERE recordkey = 'P00000003'")
        AssertNames(Search("#number 09012345678"), "加藤 一郎")
    End Sub

    <Theory>
    <InlineData("#doctor", "青木 太郎,加藤 一郎,中村 大輔,山田 誠")>
    <InlineData("#nurse", "井上 花子,木村 さくら,松本 翔")>
    <InlineData("#comedical", "佐藤 健,田中 美咲")>
    <InlineData("#officework", "鈴木 次郎,林 由美,渡辺 愛,Smith John")>
    <InlineData("#occupation コメディカル", "佐藤 健,田中 美咲")>
    <InlineData("#phonetype IP", "佐藤 健,林 由美")>
    <InlineData("#f_depart 本館 1F 内科", "青木 太郎,井上 花子")>
    <InlineData("#f_phone 1F * PHS", "青木 太郎,井上 花子,田中 美咲,中村 大輔,松本 翔")>
    <InlineData("#f_occ * * PHS 医師", "青木 太郎,中村 大輔")>
    <InlineData("#exact 外科", "加藤 一郎,木村 さくら,松本 翔")>
    <InlineData("#exact 外", "")>
    <InlineData("1001", "青木 太郎")>
    Public Sub CommandsListTheirRecords(command As String, names As String)
        ' RemoveEmptyEntries turns the empty names of "#exact 外" into an empty array, so that
        ' command must list no rows.
        AssertNames(Search(command), names.Split({","c}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub ZoomScalesColumnsAndFont()
        Dim d = Search("")
        d.Cmb_DispScaling.Text = "150%"
        Assert.Equal(165, d.GridPhone.Columns(0).Width)
        ' The precision 1 makes xUnit compare the font size rounded to one decimal place.
        Assert.Equal(14.6, d.GridPhone.Font.Size, 1)
    End Sub

    <Fact>
    Public Sub OccupationButtonsAndBoxesFilterTheRows()
        Dim d = Search("")
        d.BtnDoctor.PerformClick()
        AssertNames(d, "青木 太郎", "加藤 一郎", "中村 大輔", "山田 誠")
        d.ChkNurse.Checked = True
        ' ChkNurse adds the nurses to the doctors that BtnDoctor showed, and ChkAllOccupation then
        ' shows all 13 sample records.
        AssertNames(d, "青木 太郎", "加藤 一郎", "中村 大輔", "山田 誠", "井上 花子", "木村 さくら", "松本 翔")
        d.ChkAllOccupation.Checked = True
        Assert.Equal(13, VisibleNames(d).Length)
    End Sub

    <Fact>
    Public Sub DepartmentSearchHasOneTabPerOccupationAlsoAfterAReload()
        Dim d = Search("#f_depart * * *")
        Dim tabs As Func(Of String()) = Function() d.TabMain.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
        ' There is one 全職種 tab, then one per occupation. Index 4 is 看護師, and the row menu's 一覧再表示
        ' must rebuild the same five tabs.
        Assert.Equal({"全職種", "コメディカル", "事務", "医師", "看護師"}, tabs())
        d.TabMain.SelectedIndex = 4
        AssertNames(d, "井上 花子", "木村 さくら", "松本 翔")
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "井上 花子"))
        Choose(d.MenuPhone, "一覧再表示")
        Assert.Equal({"全職種", "コメディカル", "事務", "医師", "看護師"}, tabs())
    End Sub

    <Fact>
    Public Sub HeaderFilterShowsTheCheckedValuesUntilLifted()
        Query(site, "UPDATE M90_Config SET yobi10 = '10' WHERE configname = 'PhoneName' AND line = 103")
        Dim d = Search("")
        ' Row -1 is column 2's header. Only the 外科 node is left checked before BtnFilterDisp.
        RightClick(d.GridPhone, 2, -1)
        For Each n As TreeNode In d.FilterTreeView.Nodes
            n.Checked = n.Text = "外科"
        Next
        d.BtnFilterDisp.PerformClick()
        AssertNames(d, "加藤 一郎", "木村 さくら", "松本 翔")
        RightClick(d.GridPhone, 2, -1)
        ' BtnFilterLift in the same header brings back all 13 rows.
        d.BtnFilterLift.PerformClick()
        Assert.Equal(13, VisibleNames(d).Length)
        ' Column 9 is a gap in the positions, with no value in its cells.
        RightClick(d.GridPhone, 8, -1)
        Assert.Equal({"（すべて選択）", "（空白）"}, d.FilterTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    ' Under Mono the right button once left only the clicked row of a selection selected, so only it was added.
    <Fact>
    Public Sub PersonalAddWritesTheSelectedRowsAndTheOpenPersonalListShowsThem()
        Dim d = Search("内科")
        cPhoneKeySearch.BtnPersonal.PerformClick()
        d.GridPhone.Rows(RowOf(d.GridPhone, "青木 太郎")).Selected = True
        d.GridPhone.Rows(RowOf(d.GridPhone, "井上 花子")).Selected = True
        ' Right-clicking one of two selected rows keeps both selected. Both keys are written for
        ' namecode U001:2 as key|1 in yobi3 and yobi4. The open personal list moves to tab index 1
        ' and selects the clicked row.
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "井上 花子"))
        Choose(d.MenuPhone, "パーソナルに追加 2:外来")
        Assert.Equal({"P00000001|1 P00000002|1 U001"}, Query(site, "SELECT yobi3 || ' ' || yobi4 || ' ' || updateid FROM M09_Name WHERE namedivision = 'P01' AND namecode = 'U001:2'"))
        Assert.Equal(1, cPhonePersonal.TabMain.SelectedIndex)
        Assert.Equal("井上 花子", cPhonePersonal.GridPhone.SelectedRows(0).Cells(0).Value)
    End Sub

    <Fact>
    Public Sub DetailInputSavesAndTheListShowsTheRecordSelected()
        Dim d = Search("内科")
        ' NotifyProcess passes the main window's AdminMode notice to the list directly.
        d.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "中村 大輔"))
        Choose(d.MenuPhone, "詳細入力")
        Find(Of TextBox)(cPhoneDetail, "TxtPost").Text = "医長"
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        ' Single requires that exactly one row is selected after the save: 中村 大輔, with the new
        ' post in column 4.
        Dim row = d.GridPhone.SelectedRows.Cast(Of DataGridViewRow).Single()
        Assert.Equal({"中村 大輔", "医長"}, {row.Cells(0).Value, row.Cells(4).Value})
    End Sub

    <Fact>
    Public Sub RecordItemsOpenTheDetailWindowAndADeletionLeavesTheList()
        Dim d = Search("内科")
        d.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        ' Each item opens the detail window for the clicked record, and only the plain add has no
        ' target key. The last one, the delete, is the window that gets saved.
        For Each item In {"レコード追加", "レコード参照追加", "レコード削除"}
            RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "中村 大輔"))
            Answering("OK", Sub() Choose(d.MenuPhone, item))
            Assert.Equal(If(item = "レコード追加", "", "P00000008"), cPhoneDetail.TargetPhone)
        Next
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        ' Deleting 中村 大輔 leaves the other three 内科 records.
        AssertNames(d, "青木 太郎", "山田 誠", "井上 花子")
    End Sub

    <Fact>
    Public Sub AllFieldsInputUpdatesTheRecordAndTheList()
        Dim d = Search("内科")
        d.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "中村 大輔"))
        Choose(d.MenuPhone, "全項目入力")
        Dim post = cPhoneRecEdit.GridRec.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Post")
        post.Cells(1).Value = "医長"
        cPhoneRecEdit.BtnUpdate.PerformClick()
        Assert.Equal({"医長"}, Query(site, "SELECT post FROM M01_Phone WHERE recordkey = 'P00000008'"))
        ' After the update, the result list shows the new post in column 4 of the selected row.
        Assert.Equal("医長", d.GridPhone.SelectedRows(0).Cells(4).Value)
    End Sub

    <Fact>
    Public Sub RowMenuAndTabMenuReadTheDatabaseAgain()
        Dim d = Search("内科")
        ' The record is changed directly in the table, so only a reread can show 医長.
        Query(site, "UPDATE M01_Phone SET post = '医長' WHERE recordkey = 'P00000008'")
        RightClick(d.GridPhone, 0, 0)
        Choose(d.MenuPhone, "一覧再表示")
        Assert.Equal("医長", d.GridPhone.Rows(RowOf(d.GridPhone, "中村 大輔")).Cells(4).Value)
        Query(site, "UPDATE M01_Phone SET delflg = '9' WHERE recordkey = 'P00000008'")
        ' The click defaults to the right button. At (5, 5) on the tab strip it opens MenuPhone
        ' with 再表示, which must drop the record marked delflg 9.
        Click(d.TabMain, 5, 5)
        Choose(d.MenuPhone, "再表示")
        AssertNames(d, "青木 太郎", "山田 誠", "井上 花子")
    End Sub

    ' Mono's grid threw when the list was emptied for a reload while the filter hid rows above the current row.
    <Fact>
    Public Sub ReloadAfterAClickOnAFilteredListShowsTheList()
        Dim d = Search("#floor * 1F")
        ' ChkOfficework leaves Smith John shown among hidden rows, and Press makes his cell
        ' current before the reload.
        d.ChkOfficework.Checked = True
        Press(d.GridPhone, 0, RowOf(d.GridPhone, "Smith John"))
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "Smith John"))
        Choose(d.MenuPhone, "一覧再表示")
        AssertNames(d, "Smith John")
    End Sub

    <Fact>
    Public Sub ExcelOutputWritesTheShownRows()
        Dim d = Search("内科")
        d.BtnDoctor.PerformClick()
        ' Both handlers are armed before BtnExcelOutput, whose click opens the choice dialog and
        ' then the save dialog.
        WhenOpen(Of SelectDialog)(Sub(s) s.BtnFunc1.PerformClick())
        AcceptNextFileDialog()
        d.BtnExcelOutput.PerformClick()
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "ExcelOut", "電話帳_検索結果.xlsx"))
            Dim ws = wb.Worksheet(1)
            Assert.Equal("電話帳検索結果 ( 内科 )", ws.Cell(1, 1).GetString())
            Assert.Equal({"氏名", "青木 太郎", "中村 大輔", "山田 誠"}, {2, 3, 4, 5}.Select(Function(r) ws.Cell(r, 2).GetString()))
            ' A1:J5 covers the title row, the heading row and the 3 doctors across ten columns,
            ' with the names in column B.
            Assert.Equal("A1:J5", ws.RangeUsed().RangeAddress.ToStringRelative())
        End Using
    End Sub

    <Fact>
    Public Sub ExportSettingsPreviewTheShownRows()
        Dim d = Search("内科")
        d.BtnDoctor.PerformClick()
        ' BtnFunc2 opens the export settings instead, with R_Proc set to 検索, and its preview lists
        ' the same three doctors.
        WhenOpen(Of SelectDialog)(Sub(s) s.BtnFunc2.PerformClick())
        d.BtnExcelOutput.PerformClick()
        Assert.Equal("検索", cPhoneExport.R_Proc)
        cPhoneExport.BtnPreview.PerformClick()
        Assert.Equal({"中村 大輔", "山田 誠", "青木 太郎"}, cPhoneExpPreview.MeisaiGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub MainWindowNoticesChangeUserAdminModeAndPassword()
        Dim d = Search("内科")
        ' The handler is armed first. A left click on LblUser then opens the input dialog, and
        ' U002 becomes the user, whose first personal tab is 電話帳1.
        EnterText("U002")
        Click(cPhoneKeySearch.LblUser, 1, 1, MouseButtons.Left)
        RightClick(d.GridPhone, 0, 0)
        Assert.Equal("パーソナルに追加 1:電話帳1", d.MenuPhone.Items(0).Text)
        d.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        ' ChangeAdminPass passes kanri, so the special entry is saved under namecode kanri with
        ' addid U002.
        d.NotifyProcess("PhoneKeySearch", "ChangeAdminPass", -1, "kanri")
        RightClick(d.GridPhone, 0, RowOf(d.GridPhone, "青木 太郎"))
        Choose(d.MenuPhone, "スペシャルに追加 1:共用")
        Assert.Equal({"P00000001|1 U002"}, Query(site, "SELECT yobi1 || ' ' || addid FROM M09_Name WHERE namedivision = 'P01' AND namecode = 'kanri'"))
    End Sub

    <Fact>
    Public Sub RenamedPersonalTabIsOfferedInTheRowMenu()
        Dim d = Search("内科")
        cPhoneKeySearch.BtnPersonal.PerformClick()
        ' The new name is typed into the dialog opened by the right click on the third tab, and
        ' the result list's row menu offers it as item 2.
        EnterText("病棟")
        Dim tab = cPhonePersonal.TabMain.GetTabRect(2)
        Click(cPhonePersonal.TabMain, tab.X + 3, tab.Y + 3)
        RightClick(d.GridPhone, 0, 0)
        Assert.Equal("パーソナルに追加 3:病棟", d.MenuPhone.Items(2).Text)
    End Sub
End Class

' The main window, mouse and dialog helpers for the list windows' tests.
Friend Module ListWindow
    ''' <summary>The main window (user U001), opened when there is none.</summary>
    Function MainWindow() As PhoneKeySearch
        ' Creating a PhoneKeySearch must set cPhoneKeySearch, since the new window is reached only
        ' through it. A closed window is replaced; an open one is reused with whatever user it
        ' has.
        If cPhoneKeySearch Is Nothing OrElse cPhoneKeySearch.IsDisposed Then Shown(New PhoneKeySearch()).R_UserCode = "U001"
        Return cPhoneKeySearch
    End Function

    ''' <summary>Types the text into the main window's search box and clicks 検索; returns the result list.</summary>
    Function Search(text As String, Optional andMode As Boolean = False) As PhoneDisp
        With MainWindow()
            .TxtSearch.ForeColor = Drawing.Color.Black
            .TxtSearch.Text = text
            ' ChkSearchAnd selects AND mode, and DoEvents lets the click's work finish before
            ' cPhoneDisp is read.
            .ChkSearchAnd.Checked = andMode
            .BtnSearch.PerformClick()
        End With
        Application.DoEvents()
        Return cPhoneDisp
    End Function

    ''' <summary>Names (first column) of the visible rows.</summary>
    Function VisibleNames(d As PhoneDisp) As String()
        ' Hidden rows, such as rows a filter leaves out, are skipped.
        Return d.GridPhone.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
    End Function

    ''' <summary>Index of the first visible row whose first cell is the text.</summary>
    Function RowOf(g As DataGridView, text As String) As Integer
        ' Only visible rows and only column 0 are matched, and First throws when no row matches.
        Return g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Visible AndAlso CStr(r.Cells(0).Value) = text).Index
    End Function

    ''' <summary>A mouse click on the control at x, y as the control gets it from the mouse.</summary>
    Sub Click(c As Control, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Right)
        ' The protected On... methods are looked up on Control and invoked by reflection. Invoke
        ' dispatches virtually, so a DataGridView's own override runs.
        Dim raise = Sub(name As String, e As EventArgs) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
        ' A left click raises OnClick before OnMouseClick; any other button raises only
        ' OnMouseClick.
        If button = MouseButtons.Left Then raise("OnClick", EventArgs.Empty)
        raise("OnMouseClick", New MouseEventArgs(button, 1, x, y, 0))
        Application.DoEvents()
    End Sub

    ''' <summary>A right click on the cell (row -1: the column header, column -1: the row header): press, release and click, as Mono delivers it.</summary>
    Sub RightClick(g As DataGridView, col As Integer, row As Integer)
        ' -1 for the row or column gives a header cell. The same point, 3 px inside it, gets the
        ' press, the release and the click, in that order.
        Dim r = g.GetCellDisplayRectangle(col, row, False)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, r.X + 3, r.Y + 3, 0))
        Raise(g, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, r.X + 3, r.Y + 3, 0))
        Click(g, r.X + 3, r.Y + 3)
    End Sub

    ''' <summary>Runs act once on the first shown form of type T (that match accepts), such as a dialog opened meanwhile.</summary>
    Sub WhenOpen(Of T As Form)(act As Action(Of T), Optional match As Func(Of T, Boolean) = Nothing)
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                ' The visibility test sits inside the predicate, so a hidden form
                                ' of type T does not block a later visible one.
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (match Is Nothing OrElse match(x)))
                                If f Is Nothing Then Return
                                ' The timer is stopped before act, so act runs once even if it
                                ' opens a modal form.
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Types the text into the next input dialog (a password, a user or a name) and clicks OK.</summary>
    Sub EnterText(text As String)
        ' The handler is armed before the action that opens the dialog. If no InputDialog ever
        ' opens, the timer keeps running.
        WhenOpen(Of InputDialog)(Sub(i)
                                     i.TxtInput.Text = text
                                     i.BtnOK.PerformClick()
                                 End Sub)
    End Sub

    ''' <summary>Clicks OK in the next file dialog (the Excel stand-in's save dialog), keeping the name it proposes.</summary>
    Sub AcceptNextFileDialog()
        ' WhenOpen(Of Form) would match any form, so the predicate narrows it to a modal form
        ' whose type is named DialogForm. Its AcceptButton must be set, or PerformClick fails.
        WhenOpen(Of Form)(Sub(f) f.AcceptButton.PerformClick(), Function(f) f.Modal AndAlso f.GetType().Name = "DialogForm")
    End Sub
End Module
