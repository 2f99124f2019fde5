' Record editing (PhoneDetail, PhoneRecEdit), column headings (PhoneNameEdit with PhoneNamePreview and Dialog1) and
' the list editor (PhoneRecListEdit), each opened from the main window as its menu or button does.
Imports PhoneSearch
Imports PhoneSearch.MainProc

''' <summary>
''' xUnit makes a new instance for every Fact, so the constructor, the site field and Dispose run
''' once per test. The tests drive the forms through their buttons, grids and menus, then read the
''' site's tables back through Query to check what was written.
''' </summary>
Public Class RecordEditTests
    Implements IDisposable
    ''' <summary>
    ''' NewSite is called once per instance. Every Query, the photo path and the list edits in these
    ''' tests point at this site.
    ''' </summary>
    Private ReadOnly site As String = NewSite()

    Public Sub New()
        ' Answered is not a member of this class, so it outlives the instance. Clearing it here
        ' keeps each test's Assert.Contains(Answered, ...) checks to text collected during that
        ' test.
        Answered.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing runs inside Answering with "No". Where a test wants a form's close to keep its
        ' edits, it wraps Close with "Yes" instead, as ColumnTitleIsSavedAndTheListsReloadIt does.
        Answering("No", Sub()
                            ' ToList copies the open forms before the loop, because each Close
                            ' removes a form from Application.OpenForms and the lazy Reverse would
                            ' otherwise enumerate a changing collection. Reversing closes the most
                            ' recently opened forms first.
                            For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                f.Close()
                            Next
                        End Sub)
    End Sub

    Private Shared Sub WhenOpen(Of T As Form)(act As Action(Of T))
        ' A Windows Forms timer ticks on the UI thread and keeps ticking inside a modal dialog's
        ' message loop. So it is armed before the click that shows the form, and it acts while
        ' that click is still blocked. There is no timeout: a form that never opens leaves the
        ' timer polling every 100 ms.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                ' Only the first open T is considered. If it exists but is not yet
                                ' visible, the tick waits for it, unlike ListWindow.WhenOpen,
                                ' which looks for any visible one.
                                If f Is Nothing OrElse Not f.Visible Then Return
                                ' Stopping before act makes act run once, even when act opens a
                                ' modal form during which further ticks would fire.
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
    End Sub
    ' A mouse click on the grid at the cell (-1: a header).
    Private Shared Sub Click(g As DataGridView, col As Integer, row As Integer, Optional button As MouseButtons = MouseButtons.Right)
        ' The point is 3 px inside the cell's displayed rectangle, and -1 for the row or column
        ' gives a header cell. A cell scrolled out of view has an empty rectangle, so the click
        ' would land at (3, 3). That is why FilteredRowsAreDeletedTogether scrolls the column into
        ' view first.
        Dim r = g.GetCellDisplayRectangle(col, row, False)
        ' Only OnMouseClick is raised, with no press or release, unlike ListWindow.RightClick.
        Raise(g, "OnMouseClick", New MouseEventArgs(button, 1, r.X + 3, r.Y + 3, 0))
    End Sub
    Private Shared Function RowOf(g As DataGridView, name As String) As Integer
        ' Unlike ListWindow.RowOf, this matches the name in any cell and also counts hidden rows,
        ' because the name is not in column 0 of every grid here (the main list has it in column
        ' 6). First throws when no row holds the name.
        Return g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) CStr(c.Value) = name)).Index
    End Function
    Private Shared Function Headers(g As DataGridView) As String
        ' Empty header texts stay in the join, so a trailing empty column ends the string with a
        ' comma, as DepartmentPasswordOpensItsOwnListLayout expects.
        Return String.Join(",", g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
    End Function
    ' Types text into the cell as a user does and moves to another row.
    Private Shared Sub EditCell(g As DataGridView, col As Integer, row As Integer, text As String)
        ' The grid is focused and the cell made current before BeginEdit(True), which selects the
        ' cell's text so the new text replaces it.
        g.Focus()
        g.CurrentCell = g(col, row)
        g.BeginEdit(True)
        g.EditingControl.Text = text
        ' Marking the cell dirty makes the grid treat the typed text as a change to commit. Moving
        ' to another row then ends the edit, which runs the grid's validation and row handlers.
        ' Row 0 moves to row 1 and any other row moves to row 0, so the grid needs at least two
        ' rows.
        g.NotifyCurrentCellDirty(True)
        g.CurrentCell = g(col, If(row = 0, 1, 0))
        ' DoEvents lets messages posted by those handlers run before the test asserts.
        Application.DoEvents()
    End Sub

    ' The main window after the user button with that password (admin: admin mode), all records listed.
    Private Shared Function Main(Optional password As String = "admin") As PhoneKeySearch
        ' R_UserCode is set before any click, so rows saved afterwards carry U001 in updateid and
        ' addid, as the assertions read.
        Dim m = Shown(New PhoneKeySearch())
        m.R_UserCode = "U001"
        ' The input dialog's handler is armed before BtnSysMenu is clicked, since that click shows
        ' the dialog. Main("naika") enters a department password; the default "admin" gives admin
        ' mode.
        WhenOpen(Of InputDialog)(Sub(d)
                                     d.TxtInput.Text = password
                                     d.BtnOK.PerformClick()
                                 End Sub)
        Answering("OK", Sub() m.BtnSysMenu.PerformClick())
        ' DoEvents lets the tab change finish before tests look rows up in GridPhone.
        m.TabName.SelectedIndex = m.TabName.TabCount - 1
        Application.DoEvents()
        Return m
    End Function
    ' Right click on the person's row in the main list, then the menu item.
    Private Shared Sub RowMenu(m As PhoneKeySearch, name As String, item As String)
        Dim row = RowOf(m.GridPhone, name)
        ' The cell is made current before the right click is raised on column 0 of the row. Choose
        ' then picks the menu item by its text.
        m.GridPhone.CurrentCell = m.GridPhone(0, row)
        Raise(m.GridPhone, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(0, row, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
        Choose(m.MenuPhone, item)
    End Sub

    <Fact>
    Public Sub DetailUpdateSavesUnderTheUserJournalsAndHighlightsTheRow()
        Dim m = Main()
        ' P00000001 is the key that the queries below read for 青木 太郎.
        RowMenu(m, "青木 太郎", "詳細入力")
        Dim d = cPhoneDetail
        Assert.Equal({"基本情報", "電話番号", "資料"}, d.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
        Find(Of TextBox)(d, "TxtPost").Text = "院長"
        Dim photo = Find(Of TextBox)(d, "TxtPhoto")
        photo.Text = Path.Combine(site, "Data", "aoki.jpg")
        ' Enter in the photo box is what is expected to load the path into PicPhoto, so
        ' ImageLocation is compared with the text just typed.
        Raise(photo, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(photo.Text, Find(Of PictureBox)(d, "PicPhoto").ImageLocation)
        Answering("OK", Sub() d.BtnSave.PerformClick())
        ' The photo path is stored in yobi1 of M01_Phone, and updateid is the user set in Main.
        Assert.Equal({"院長|U001|" & photo.Text}, Query(site, "SELECT post||'|'||updateid||'|'||yobi1 FROM M01_Phone WHERE recordkey='P00000001'"))
        ' One update writes two journal rows, ordered by jnlrecordkey: 修正前 with the old post 部長,
        ' then 修正後 with the new 院長.
        Assert.Equal({"修正前|部長|U001", "修正後|院長|U001"}, Query(site, "SELECT datakbn||'|'||post||'|'||addid FROM M20_MainJournal WHERE recordkey='P00000001' ORDER BY jnlrecordkey"))
        ' The main list keeps the saved record selected and shows the new post in column 5.
        Assert.Equal("院長", m.GridPhone.SelectedRows(0).Cells(5).Value)
    End Sub

    <Fact>
    Public Sub DetailAddAndReferenceAddSaveNewKeys()
        Dim m = Main()
        ' The sample's keys end at P00000013. So the plain add gets P00000014, and the reference
        ' add, a copy of 青木 太郎, gets P00000015. Each gets one 新規登録 journal row.
        RowMenu(m, "青木 太郎", "レコード追加")
        Find(Of TextBox)(cPhoneDetail, "TxtSerialNo").Text = "20"
        Find(Of TextBox)(cPhoneDetail, "TxtPhoneBook").Text = "新人 一郎"
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        RowMenu(m, "青木 太郎", "レコード参照追加")
        ' The message checked next says the copy is unchanged from its source. Under "Yes", the
        ' copy is still saved with serial number 1, the same as 青木 太郎.
        Answering("Yes", Sub() Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick()))
        Assert.Contains(Answered, Function(a) a.Contains("参照元の値から変更されていません"))
        Assert.Equal({"P00000014|20|新人 一郎|U001", "P00000015|1|青木 太郎|U001"}, Query(site, "SELECT recordkey||'|'||serialno||'|'||phonebook||'|'||addid FROM M01_Phone WHERE recordkey>'P00000013' ORDER BY 1"))
        Assert.Equal({"新規登録|P00000014", "新規登録|P00000015"}, Query(site, "SELECT datakbn||'|'||recordkey FROM M20_MainJournal WHERE recordkey>'P00000013' ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub DetailRejectsNonNumericAndDuplicateSerialNumbers()
        Dim m = Main()
        ' The count is read before the add, so the last check proves neither refused save inserted
        ' a record.
        Dim count = Query(site, "SELECT count(*) FROM M01_Phone")
        RowMenu(m, "青木 太郎", "レコード追加")
        Dim serial = Find(Of TextBox)(cPhoneDetail, "TxtSerialNo")
        ' abc fails the numeric check, and 2 is a number already in use. In both cases the detail
        ' window must stay open.
        serial.Text = "abc"
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        serial.Text = "2"
        Answering("No", Sub() cPhoneDetail.BtnSave.PerformClick())
        Assert.Contains(Answered, Function(a) a.Contains("数値で入力してください"))
        Assert.Contains(Answered, Function(a) a.Contains("既に使用されてる番号です"))
        Assert.True(cPhoneDetail.Visible)
        Assert.Equal(count, Query(site, "SELECT count(*) FROM M01_Phone"))
    End Sub

    <Fact>
    Public Sub DetailDeleteIsSoftAndTheReadOnlyViewStillShowsTheRecord()
        Dim m = Main()
        RowMenu(m, "井上 花子", "レコード削除")
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        ' The delete only sets delflg to 9 and journals a single 削除前 row. The main list, whose
        ' names are in column 6, no longer shows the record.
        Assert.Equal({"9|U001"}, Query(site, "SELECT delflg||'|'||updateid FROM M01_Phone WHERE recordkey='P00000002'"))
        Assert.Equal({"削除前"}, Query(site, "SELECT datakbn FROM M20_MainJournal WHERE recordkey='P00000002'"))
        Assert.DoesNotContain(m.GridPhone.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(6).Value) = "井上 花子")
        ' As the change list opens the journal's record.
        cPhoneDetailRef = New PhoneDetail("ReadOnlyAll", "U001", "", "") With {.TargetPhone = "P00000002"}
        ' A new read-only PhoneDetail for the deleted key takes the name PhoneDetailRef and marks
        ' its title 削除済み. It hides BtnSave and still fills its fields, disabled.
        Dim d = Shown(cPhoneDetailRef)
        Assert.Equal("PhoneDetailRef", d.Name)
        Assert.Contains("削除済み", d.Text)
        Assert.False(d.BtnSave.Visible)
        Assert.Equal("井上 花子", Find(Of TextBox)(d, "TxtPhoneBook").Text)
        Assert.False(Find(Of TextBox)(d, "TxtPhoneBook").Enabled)
    End Sub

    <Fact>
    Public Sub AllFieldsEditSavesTheRecordAndJournals()
        Dim m = Main()
        RowMenu(m, "加藤 一郎", "全項目入力")
        Dim r = cPhoneRecEdit
        ' GridRec lists one field per row, with the field's key in column 0 and its value in
        ' column 1.
        r.GridRec.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells(0).Value) = "Post").Cells(1).Value = "部長"
        r.BtnUpdate.PerformClick()
        ' After the update, the editor reports the mode Update and the key of the record it wrote.
        Assert.Equal({"Update", "P00000003"}, {r.ResultMode, r.TargetCode})
        Assert.Equal({"部長|U001"}, Query(site, "SELECT post||'|'||updateid FROM M01_Phone WHERE recordkey='P00000003'"))
        Assert.Equal({"修正前|医長", "修正後|部長"}, Query(site, "SELECT datakbn||'|'||post FROM M20_MainJournal WHERE recordkey='P00000003' ORDER BY jnlrecordkey"))
    End Sub

    <Fact>
    Public Sub ColumnTitleIsSavedAndTheListsReloadIt()
        ' This first main window, not logged in through Main, opens the personal list and a search
        ' result list. The heading change must therefore reach lists opened earlier; Main() then
        ' opens a second, admin window.
        Dim m = Shown(New PhoneKeySearch())
        m.R_UserCode = "U001"
        m.BtnPersonal.PerformClick()
        m.TxtSearch.ForeColor = Drawing.Color.Black
        m.TxtSearch.Text = "内科"
        m.BtnSearch.PerformClick()
        m = Main()
        m.BtnNameEdit.PerformClick()
        EditCell(cPhoneNameEdit.MeisaiGridView, 1, 6, "名前")
        Answering("OK", Sub() cPhoneNameEdit.BtnSave.PerformClick())
        Assert.Equal({"名前|U001"}, Query(site, "SELECT yobi1||'|'||updateid FROM M90_Config WHERE line=107"))
        Assert.Contains("名前", Headers(m.GridPhone))
        Assert.Contains("名前", Headers(cPhoneDisp.GridPhone))
        Assert.Contains("名前", Headers(cPhonePersonal.GridPhone))
        ' A title and a department layout's position changed in one row are both saved on closing.
        m.BtnNameEdit.PerformClick()
        EditCell(cPhoneNameEdit.MeisaiGridView, 1, 6, "氏名")
        cPhoneNameEdit.CmbTarget.SelectedIndex = 4
        EditCell(cPhoneNameEdit.MeisaiGridView, 3, 6, "2")
        Answering("Yes", Sub() cPhoneNameEdit.Close())
        Assert.Equal({"氏名|2"}, Query(site, "SELECT a.yobi1||'|'||b.yobi4 FROM M90_Config a, M90_Config b WHERE a.line=107 AND b.line=207"))
    End Sub

    <Fact>
    Public Sub PreviewFollowsEditsAndRejectedValuesAreNotKept()
        Dim m = Main()
        m.BtnNameEdit.PerformClick()
        Dim ne = cPhoneNameEdit
        ' The preview is opened first, so the title edit can be seen in it at once.
        ne.BtnPreview.PerformClick()
        EditCell(ne.MeisaiGridView, 1, 6, "名前")
        Assert.Equal("名前", cPhoneNamePreview.MeisaiGridView.Columns(0).HeaderText)
        ' A width of 0 is outside 1 to 65535 and is refused.
        Answering("OK", Sub() EditCell(ne.MeisaiGridView, 2, 6, "0"))
        Assert.Contains(Answered, Function(a) a.Contains("1から65535までの数字"))
        ' A later edit in the same row saves the row again; the refused width must not go with it.
        EditCell(ne.MeisaiGridView, 1, 6, "氏名")
        ' 110 is the width the row had before the refused 0, and it is saved again with the new
        ' title.
        Assert.Equal("110", ne.PhoneNameConfig(6).M90_yobi2)
    End Sub

    <Fact>
    Public Sub PasteOfOneColumnFillsEverySelectedColumn()
        Dim m = Main()
        m.BtnNameEdit.PerformClick()
        Dim g = cPhoneNameEdit.MeisaiGridView
        ' One column of two values: 5 over 6.
        Clipboard.SetText("5" & vbCrLf & "6")
        g.CurrentCell = g(3, 1)
        ' Together with the current cell (3, 1), the selection covers columns 2 and 3 of rows 0
        ' and 1. Each row's value goes into both columns: row 0 reads 5/5 and row 1 reads 6/6 in
        ' yobi2 and yobi26.
        For Each c In {g(2, 0), g(3, 0), g(2, 1)}
            c.Selected = True
        Next
        ' Character 22 is Ctrl+V as a key press.
        Raise(g, "OnKeyPress", New KeyPressEventArgs(ChrW(22)))
        Assert.Equal({"5/5", "6/6"}, cPhoneNameEdit.PhoneNameConfig.Take(2).Select(Function(c) c.M90_yobi2 & "/" & c.M90_yobi26))
        ' Delete on a selection in one row that reaches column 0.
        g.CurrentCell = g(3, 2)
        For c = 0 To 2
            g(c, 2).Selected = True
        Next
        ' After Delete on columns 0 to 3 of row 2, both values read 100, not blank.
        Raise(g, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Equal("100/100", cPhoneNameEdit.PhoneNameConfig(2).M90_yobi2 & "/" & cPhoneNameEdit.PhoneNameConfig(2).M90_yobi26)
        ' A pasted empty cell leaves a blank width, which sorts as 0 when the width header is clicked.
        Clipboard.SetText(vbTab & "7")
        g.ClearSelection()
        g.CurrentCell = g(2, 3)
        Raise(g, "OnKeyPress", New KeyPressEventArgs(ChrW(22)))
        ' The comparison is raised directly, and its Handled and SortResult are read back
        ' afterwards. The blank width of row 3 must compare below row 4's width.
        Dim sort As New DataGridViewSortCompareEventArgs(g.Columns(2), g(2, 3).Value, g(2, 4).Value, 3, 4)
        Raise(g, "OnSortCompare", sort)
        Assert.True(sort.Handled AndAlso sort.SortResult < 0)
    End Sub

    <Fact>
    Public Sub ExcelColumnPickedInTheDialogIsSaved()
        Dim m = Main()
        m.BtnNameEdit.PerformClick()
        Dim ne = cPhoneNameEdit
        ' A left click on column 4 of row 6 opens Dialog1. Single also checks that only one is
        ' open.
        Raise(ne.MeisaiGridView, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(4, 6, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Dim picker = Application.OpenForms.OfType(Of Dialog1)().Single()
        Answering("OK", Sub() Raise(picker.flpLbl.Controls.Cast(Of Label).First(Function(l) l.Text = "C"), "OnClick", EventArgs.Empty))
        Assert.Contains(Answered, Function(a) a.Contains("C は No.4「部署」で既に使用されています"))
        Assert.Equal("C", ne.MeisaiGridView(4, 6).Value)
        Answering("OK", Sub() ne.BtnSave.PerformClick())
        Assert.Equal({"C"}, Query(site, "SELECT yobi28 FROM M90_Config WHERE line=107"))
    End Sub

    <Fact>
    Public Sub DepartmentPasswordsAreCheckedAndSaved()
        Dim m = Main()
        m.BtnNameEdit.PerformClick()
        Dim ne = cPhoneNameEdit
        ne.BtnDepartEdit.PerformClick()
        ' In GridDepartEdit, row 1 holds the department name in column 1, its password in column 2
        ' and its layout number in column 3.
        Dim g = ne.GridDepartEdit
        g(1, 1).Value = "外科" : g(2, 1).Value = "geka"
        For Each bad In {"16", "x"}
            g(3, 1).Value = bad
            ' Answered is cleared on each pass, so each value's check finds only its own message:
            ' 16 is over 15, and x is not a number.
            Answered.Clear()
            Answering("OK", Sub() ne.BtnDepartOK.PerformClick())
            Assert.Contains(Answered, Function(a) a.Contains("レイアウト番号は 1～15"))
        Next
        g(3, 1).Value = "2"
        Answering("OK", Sub() ne.BtnDepartOK.PerformClick())
        ' PhonePassword keeps password, name and layout as triples of yobi columns. naika|内科|1
        ' from the sample fills yobi4 to yobi6, then the new geka|外科|2 fills yobi7 to yobi9.
        ' CmbTarget then offers 外科 at index 5.
        Assert.Equal({"naika|内科|1|geka|外科|2"}, Query(site, "SELECT yobi4||'|'||yobi5||'|'||yobi6||'|'||yobi7||'|'||yobi8||'|'||yobi9 FROM M90_Config WHERE configname='PhonePassword'"))
        Assert.Contains("外科", ne.CmbTarget.Items(5).ToString())
    End Sub

    <Fact>
    Public Sub ListEditSavesAnEditedCellAndRefusesATextSerialNumber()
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        Dim g = cPhoneRecListEdit.MeisaiGridView
        ' Column 5 of this list is the post, and the edit is committed when EditCell moves to
        ' another row.
        EditCell(g, 5, RowOf(g, "青木 太郎"), "院長")
        ' Column 0 is the serial number, and x is refused. So 井上 花子 keeps serial 2, post 師長 and a
        ' NULL updateid, which coalesce reads as an empty string.
        Answering("OK", Sub() EditCell(g, 0, RowOf(g, "井上 花子"), "x"))
        Assert.Contains(Answered, Function(a) a.Contains("数値で入力してください"))
        Assert.Equal({"1|院長|U001", "2|師長|"}, Query(site, "SELECT serialno||'|'||post||'|'||coalesce(updateid,'') FROM M01_Phone WHERE recordkey IN ('P00000001','P00000002') ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub ListEditShowsTheFirstRowsSerialNumber()
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        ' With the sample's 13 records, the list's first row shows serial number 13.
        Assert.Equal("13", CStr(cPhoneRecListEdit.MeisaiGridView(0, 0).Value))
    End Sub

    ' Mono's grid threw when its columns were cleared for a new zoom while a cell was current.
    <Fact>
    Public Sub ListEditZoomAfterAClickShowsTheListAgain()
        Main().BtnRecListEdit.PerformClick()
        Dim g = cPhoneRecListEdit.MeisaiGridView
        ' Press leaves a current cell before Cmb_DispScaling changes, and the first row must still
        ' show serial 13 afterwards.
        Press(g, 5, 1)
        cPhoneRecListEdit.Cmb_DispScaling.Text = "150%"
        Assert.Equal("13", CStr(g(0, 0).Value))
    End Sub

    <Fact>
    Public Sub ReplaceAllWorksOnTheNamedColumnAndHonoursExactMatch()
        ' 建物 hidden from the list leaves an empty grid column before フロア.
        Query(site, "UPDATE M90_Config SET yobi18='999' WHERE line=102")
        ' P00000011 becomes 内科外来, which only contains 内科. With ChkExact, only the three records
        ' whose department is exactly 内科 are replaced.
        Query(site, "UPDATE M01_Phone SET depart='内科外来' WHERE recordkey='P00000011'")
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        Dim le = cPhoneRecListEdit
        Raise(le.LblRepShow, "OnClick", EventArgs.Empty)
        ' The field is chosen by its heading 部署, so the gap left by 建物 must not shift the replace
        ' onto another grid column.
        le.CmbField.SelectedItem = "部署"
        le.TxtBefore.Text = "内科"
        le.TxtAfter.Text = "総合内科"
        le.ChkExact.Checked = True
        Answering("OK", Sub() le.BtnReplace.PerformClick())
        Assert.Contains(Answered, Function(a) a.Contains("置換件数：3件"))
        Assert.Equal({"内科外来", "総合内科", "総合内科", "総合内科"}, Query(site, "SELECT depart FROM M01_Phone WHERE depart LIKE '%内科%' ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub ListEditWritesAliasFieldsToTheirYobiColumn()
        ' This adds a PhoneName entry for hopenumber, titled 希望番号, with width 80 and list position
        ' 19, which appears as grid column 18.
        Query(site, "INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi5, yobi18) VALUES ('0', 'PhoneName', 19, 'hopenumber', 119, '希望番号', '80', '1', '19')")
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        Dim g = cPhoneRecListEdit.MeisaiGridView
        ' The edit in column 18 lands in yobi39 of M01_Phone, as the query reads.
        EditCell(g, 18, RowOf(g, "青木 太郎"), "5099")
        Assert.Equal({"5099"}, Query(site, "SELECT yobi39 FROM M01_Phone WHERE recordkey='P00000001'"))
    End Sub

    <Fact>
    Public Sub FilteredRowsAreDeletedTogether()
        Query(site, "UPDATE M90_Config SET yobi18 = '19' WHERE configname = 'PhoneName' AND line = 118")
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        Dim le = cPhoneRecListEdit
        ' Column 18 is a gap in the positions, with no value in its cells.
        le.MeisaiGridView.FirstDisplayedScrollingColumnIndex = 17
        ' Click uses the displayed rectangle, so the column is scrolled into view before its
        ' header is clicked.
        Click(le.MeisaiGridView, 17, -1)
        Assert.Equal({"（すべて選択）", "（空白）"}, le.FilterTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        le.MeisaiGridView.FirstDisplayedScrollingColumnIndex = 0
        ' Column 3 is filtered to 外科. A row header click on the first visible row then opens the
        ' menu for 一括削除.
        Click(le.MeisaiGridView, 3, -1)
        For Each n As TreeNode In le.FilterTreeView.Nodes
            n.Checked = n.Text = "外科"
        Next
        le.BtnFilterDisp.PerformClick()
        Click(le.MeisaiGridView, -1, le.MeisaiGridView.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Visible).Index)
        Answering("Yes", Sub() Answering("OK", Sub() Choose(le.MenuPhone, "一括削除")))
        ' Every 外科 record is deleted and no other.
        Assert.Equal({"0"}, Query(site, "SELECT count(*) FROM M01_Phone WHERE (depart='外科') = (delflg='0')"))
        ' 13 sample records minus the 3 in 外科 leave 10 rows.
        Assert.Equal(10, le.MeisaiGridView.RowCount)
    End Sub

    <Fact>
    Public Sub ListEditOpensTheDetailAndShowsItsSave()
        Dim m = Main()
        m.BtnRecListEdit.PerformClick()
        Dim g = cPhoneRecListEdit.MeisaiGridView
        ' A click on the row header (column -1) opens the row menu, where 修正 opens the detail
        ' window for P00000009.
        Click(g, -1, RowOf(g, "林 由美"))
        Choose(cPhoneRecListEdit.MenuPhone, "修正")
        Find(Of TextBox)(cPhoneDetail, "TxtPost").Text = "係長"
        Answering("OK", Sub() cPhoneDetail.BtnSave.PerformClick())
        Assert.Equal({"係長|U001"}, Query(site, "SELECT post||'|'||updateid FROM M01_Phone WHERE recordkey='P00000009'"))
        ' The list shows the saved post in column 5 of the same record.
        Assert.Equal("係長", g(5, RowOf(g, "林 由美")).Value)
    End Sub

    <Fact>
    Public Sub DepartmentPasswordOpensItsOwnListLayout()
        ' The password naika opens the list editor directly, without BtnRecListEdit, in the 内科
        ' layout.
        Dim m = Main("naika")
        Dim le = cPhoneRecListEdit
        Assert.Equal("氏名,フリガナ,部署,職種,役職,内線,PHS,", Headers(le.MeisaiGridView))
        ' Only 4 records are listed. Column 5 here is 内線, which is written to extnumber.
        Assert.Equal(4, le.MeisaiGridView.RowCount)
        EditCell(le.MeisaiGridView, 5, RowOf(le.MeisaiGridView, "中村 大輔"), "4102")
        Assert.Equal({"4102|U001"}, Query(site, "SELECT extnumber||'|'||updateid FROM M01_Phone WHERE recordkey='P00000008'"))
        Click(le.MeisaiGridView, -1, 0)
        ' The row menu of this login offers only 修正.
        Assert.Equal({"修正"}, le.MenuPhone.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
    End Sub
End Class
