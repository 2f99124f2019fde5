Imports System.Reflection
Imports PhoneSearch
Imports PhoneSearch.MainProc

' Tests of the main window's jobs (PhoneKeySearch), opened as Sub Main opens it, on a copy of the sample
' site. Clicks go through the controls' own mouse events; the dialogs are answered as a user would.
Public Class MainWindowTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so each test gets its own copy of
    ''' the site and its own main window.
    ''' </summary>
    Private ReadOnly site As String = NewSite()
    Private ReadOnly main As PhoneKeySearch = Shown(New PhoneKeySearch())

    ''' <summary>
    ''' Forms are closed with any message box a close raises answered "No", so closing does not go
    ''' on to the work the Yes answer starts (compare the backup test, which answers "Yes").
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Answering("No", Sub()
                            ' Newest forms close first, so dialogs and child windows go before the
                            ' windows that opened them. ToList takes a snapshot because each Close
                            ' changes OpenForms while the loop runs.
                            For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                f.Close()
                            Next
                        End Sub)
        ' Every shared Form field of MainProc is cleared. Tests assert on these fields
        ' (cPhoneDisp, cPhoneDetail, …), and a form left over from an earlier test could otherwise
        ' pass or fail an assertion in the next one.
        For Each f In GetType(MainProc).GetFields().Where(Function(x) GetType(Form).IsAssignableFrom(x.FieldType))
            f.SetValue(Nothing, Nothing)
        Next
    End Sub

    ' Runs action, answering each dialog it opens: an InputDialog with the next reply ("user|password" or
    ' "text"), a SelectDialog with button 1 or 2 (reply "#1", "#2"), any other modal window with its accept button.
    Private Shared Sub Replying(replies As String(), action As Action)
        ' Replies are used in order, one per InputDialog or SelectDialog. If a dialog asks when
        ' the queue is empty, Dequeue throws inside the Tick handler.
        Dim queue As New Queue(Of String)(replies)
        ' This is the Windows Forms timer, so Tick runs on the UI thread. A modal dialog's own
        ' message loop keeps it ticking, which is how it reaches dialogs opened inside action.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' ToArray takes a snapshot, because pressing a button closes
                                   ' the form and changes OpenForms during the loop.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                       If TypeOf f Is InputDialog Then
                                           ' "U001|naika" splits into two parts: "U001" goes to
                                           ' TxtUser and "naika" to TxtInput. "admin" has one
                                           ' part, so only TxtInput is set.
                                           Dim r = queue.Dequeue().Split("|"c)
                                           If r.Length = 2 Then CType(f, InputDialog).TxtUser.Text = r(0)
                                           CType(f, InputDialog).TxtInput.Text = r.Last()
                                           CType(f, InputDialog).BtnOK.PerformClick()
                                       ElseIf TypeOf f Is SelectDialog Then
                                           ' Any reply other than "#1" presses the second button.
                                           If queue.Dequeue() = "#1" Then CType(f, SelectDialog).BtnFunc1.PerformClick() Else CType(f, SelectDialog).BtnFunc2.PerformClick()
                                       ElseIf f.GetType().Name <> "MessageBoxForm" Then
                                           f.AcceptButton?.PerformClick()
                                       End If
                                   Next
                               End Sub
        ' The timer is disposed in Finally, so it stops polling even when action or an assertion
        ' throws.
        timer.Start()
        Try
            Answering("OK", action)
        Finally
            timer.Dispose()
        End Try
    End Sub

    ' A right click on a grid cell (row -1: the column header): press, release and click, as Mono delivers it.
    Private Sub RightClick(col As Integer, row As Integer)
        ' Row -1 gives the column header's rectangle. The point 3 pixels inside its top-left
        ' corner falls on that cell.
        Dim r = main.GridPhone.GetCellDisplayRectangle(col, row, False)
        For Each ev In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            Raise(main.GridPhone, ev, New MouseEventArgs(MouseButtons.Right, 1, r.X + 3, r.Y + 3, 0))
        Next
    End Sub

    Private Sub Choose(text As String)
        Ui.Choose(main.MenuPhone, text)
    End Sub

    Private Sub Tab(name As String)
        ' First throws when no tab has that caption. DoEvents lets the tab change's handlers
        ' reload the grid before the test reads it.
        main.TabName.SelectedTab = main.TabName.TabPages.Cast(Of TabPage).First(Function(p) p.Text = name)
        Application.DoEvents()
    End Sub

    Private Function Col(header As String) As Integer
        ' Columns are found by header text, not by index, so lookups still hold when admin mode
        ' changes the set of columns.
        Return main.GridPhone.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.HeaderText = header).Index
    End Function

    ' Visible rows as "name/type".
    Private Function Rows() As String()
        ' Only visible rows count, because filters hide rows and leave them in the grid.
        Return main.GridPhone.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(Col("氏名")).Value) & "/" & CStr(r.Cells(Col("種別")).Value)).ToArray()
    End Function

    Private Function RowOf(name As String) As Integer
        ' Returns the first visible row that has any cell equal to name. Throws when there is
        ' none.
        Return main.GridPhone.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Visible AndAlso r.Cells.Cast(Of DataGridViewCell).Any(Function(c) CStr(c.Value) = name)).Index
    End Function

    Private Sub EnterAdminMode(reply As String)
        ' The password dialog gets the reply: "admin" for the admin password, or "user|password"
        ' for a user's own.
        Replying({reply}, Sub() main.BtnSysMenu.PerformClick())
    End Sub

    <Fact>
    Public Sub KanaTabsListTheirRowsAndSubLetterTabsNarrowThem()
        Tab("ア行")
        Assert.Equal({"青木 太郎/PHS", "井上 花子/PHS"}, Rows())
        ' Index 1 is the second sub-letter tab. Under ア行 it keeps only 井上 and drops 青木.
        main.TabNameSub.SelectedIndex = 1
        Assert.Equal({"井上 花子/PHS"}, Rows())
        ' The label shows the shown count, then the tab's total in brackets.
        Assert.Equal("1 件 (2 件中)", main.LblRecCnt.Text)
        Tab("その他")
        Assert.Equal({"Smith John/アナログ"}, Rows())
        Tab("全表示")
        ' 全表示 lists all 13 sample rows.
        Assert.Equal(13, Rows().Length)
    End Sub

    ' Mono's grid threw when the list was emptied for a reload while the filter hid rows above the current row.
    <Fact>
    Public Sub TabChangeAfterAClickOnAFilteredListShowsTheTab()
        ' The same steps run twice. Admin mode lists other rows (in the admin test, ア行 goes from
        ' three rows to two).
        For Each admin In {False, True}
            If admin Then EnterAdminMode("admin")
            Tab("全表示")
            ' The nurse check hides rows, so some rows above 井上 are hidden when its cell is
            ' pressed.
            main.ChkNurse.Checked = True
            Press(main.GridPhone, 0, RowOf("井上 花子"))
            Tab("ア行")
            Assert.Equal({"井上 花子/PHS"}, Rows())
        Next
    End Sub

    ' A reading that starts with a voiced or semi-voiced kana belongs to its letter's row and sub-letter tab.
    <Fact>
    Public Sub VoicedReadingsAreListedUnderTheirLetter()
        ' ゴトウ starts with a voiced kana and ポーター with a semi-voiced one. Both must be filed under
        ' the plain letters コ and ホ.
        TestSite.Query(site, "INSERT INTO M01_Phone (recordkey, delflg, serialno, phonebook, kananame, syurui, extnumber, status) VALUES ('P00000014', '0', 14, '後藤 学', 'ゴトウ マナブ', 'PHS', '2004', '使用中'), ('P00000015', '0', 15, 'Porter Anne', 'ポーター アン', 'PHS', '2005', '使用中')")
        Tab("カ行")
        ' Index 4 is the fifth sub-letter tab of カ行.
        main.TabNameSub.SelectedIndex = 4
        Assert.Equal({"後藤 学/PHS"}, Rows())
        Tab("ハ行")
        Assert.Equal({"林 由美/IP", "Porter Anne/PHS"}, Rows())
    End Sub

    ' Under Mono a row's InheritedRowStyle has no colour of its own (Color.Empty), and numbers drawn in it were invisible.
    <Fact>
    Public Sub GridDrawsRowNumbers()
        Tab("ア行")
        ' Column -1 with row 1 is the row header of the second row, where its number is painted.
        Assert.True(InkIn(main.GridPhone, main.GridPhone.GetCellDisplayRectangle(-1, 1, False)))
    End Sub

    <Fact>
    Public Sub OccupationButtonsAndChecksFilterTheList()
        Tab("全表示")
        ' The doctor button alone leaves 4 rows. Adding the nurse check brings in 3 more, for 7.
        main.BtnDoctor.PerformClick()
        Assert.Equal(4, Rows().Length)
        main.ChkNurse.Checked = True
        Assert.Equal(7, Rows().Length)
        Assert.False(main.ChkAllOccupation.Checked)
        ' Turning on the all-occupations check restores all 13 rows and clears the single checks.
        main.ChkAllOccupation.Checked = True
        Assert.Equal(13, Rows().Length)
        Assert.False(main.ChkDoctor.Checked OrElse main.ChkNurse.Checked)
    End Sub

    ' Mono reports a click on a column header only as ColumnHeaderMouseClick.
    <Fact>
    Public Sub ColumnHeaderFilterPanelFiltersAndLifts()
        Tab("全表示")
        Dim depart = Col("部署")
        ' A right click on the 部署 header opens the filter panel for that column's values.
        RightClick(depart, -1)
        Assert.True(main.PnlFilter.Visible)
        For Each n As TreeNode In main.FilterTreeView.Nodes
            ' Only the 内科 node stays checked.
            n.Checked = (n.Text = "内科")
        Next
        main.BtnFilterDisp.PerformClick()
        ' Rows are sorted ordinally, so the result does not depend on the grid's row order.
        Assert.Equal({"中村 大輔/PHS", "井上 花子/PHS", "山田 誠/社給携帯", "青木 太郎/PHS"}, Rows().OrderBy(Function(r) r, StringComparer.Ordinal))
        RightClick(depart, -1)
        main.BtnFilterLift.PerformClick()
        Assert.Equal(13, Rows().Length)
        RightClick(depart, -1)
        main.BtnFilterClose.PerformClick()
        Assert.False(main.PnlFilter.Visible)
        ' In admin mode column 18 is a gap in the positions, with no value in its cells.
        TestSite.Query(site, "UPDATE M90_Config SET yobi18 = '19' WHERE configname = 'PhoneName' AND line = 118")
        EnterAdminMode("admin")
        Tab("全表示")
        ' GetCellDisplayRectangle gives an empty rectangle for a column that is scrolled out of
        ' view. Column 17 is scrolled in so the click lands on its header.
        main.GridPhone.FirstDisplayedScrollingColumnIndex = 17
        RightClick(17, -1)
        ' With no values in that column, the tree holds only the select-all node and the blank
        ' node.
        Assert.Equal({"（すべて選択）", "（空白）"}, main.FilterTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub SearchBoxOpensTheResultWindowAndCommandsOpenWhatTheyName()
        ' The user code must be passed on to the result window.
        main.R_UserCode = "U001"
        main.TxtSearch.Focus()
        main.TxtSearch.Text = "内科 医師"
        main.BtnSearch.PerformClick()
        Assert.Equal("U001", cPhoneDisp.R_UserCode)
        ' The two words typed with a space come back joined by "&" in the result window's title.
        Assert.Contains("内科 & 医師", cPhoneDisp.Text)
        ' Each command typed in the search box is paired with the MainProc field that should then
        ' hold the window it opens. For "#personal U002", PersonalID must also match.
        Dim opened As New Dictionary(Of String, Func(Of Form)) From {
            {"#personal U002", Function() If(cPhonePersonal?.PersonalID = "U002", cPhonePersonal, Nothing)},
            {"#special", Function() cPhoneSpecial}, {"#builder 2", Function() cDetailScreenBuilder},
            {"#phoneimport", Function() cPhoneImport}, {"#phoneiconsearch", Function() cPhoneIconSearch},
            {"#contactlist", Function() cPhoneContactList}, {"#contactanswer 1", Function() cPhoneContactAns},
            {"#migration 1", Function() cPhoneMigration}, {"#newrecord", Function() cPhoneDetail},
            {"#changedisp", Function() cPhoneChangeDisp}}
        For Each c In opened
            ' "admin" answers a password prompt if the command raises one. Commands that ask
            ' nothing leave the reply unused.
            Replying({"admin"}, Sub()
                                    main.TxtSearch.Text = c.Key
                                    main.BtnSearch.PerformClick()
                                End Sub)
            ' A field that is still Nothing gives Nothing, and the assert fails. The key is the
            ' message, so it names the command that failed.
            Assert.True(c.Value.Invoke()?.Visible, c.Key)
        Next
        main.TxtSearch.Text = "##b"
        main.BtnSearch.PerformClick()
        Assert.True(main.PnlBase.Visible AndAlso main.PnlButton2.Visible)
        main.TxtSearch.Text = "#fchange 本館1F.jpg"
        main.BtnSearch.PerformClick()
        Assert.True(main.BtnRoot.Visible)
    End Sub

    <Fact>
    Public Sub GridMenuOpensTheDetailWindowAfterThePasswordAndItsSaveRedisplaysAndHighlights()
        Tab("全表示")
        ' This right click is in the empty space below the rows, so no row is targeted. The added
        ' record then has an empty key.
        Raise(main.GridPhone, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 100, main.GridPhone.Height - 10, 0))
        Replying({"admin"}, Sub() Choose("レコード追加"))
        Assert.Equal("", cPhoneDetail.TargetPhone)
        EnterAdminMode("admin")
        ' Each of these items, chosen on 青木's row, opens the detail window on that row's key.
        For Each item In {"レコード削除", "レコード参照追加", "詳細入力"}
            RightClick(0, RowOf("青木 太郎"))
            Choose(item)
            Assert.Equal("P00000001", cPhoneDetail.TargetPhone)
        Next
        Find(Of TextBox)(cPhoneDetail, "TxtPost").Text = "院長"
        ' An empty reply list means the save must raise no input or select dialog. Any one would
        ' make Dequeue throw.
        Replying({}, Sub() Find(Of Button)(cPhoneDetail, "BtnSave").PerformClick())
        Assert.Equal("院長", TestSite.Query(site, "SELECT post FROM M01_Phone WHERE recordkey = 'P00000001'").Single())
        ' After the save, the grid is redisplayed with exactly the saved row selected, showing its
        ' new post.
        Dim sel = main.GridPhone.SelectedRows.Cast(Of DataGridViewRow).Single()
        Assert.Equal({"青木 太郎", "院長"}, {"氏名", "役職"}.Select(Function(h) CStr(sel.Cells(Col(h)).Value)))
        RightClick(0, RowOf("青木 太郎"))
        ' 一覧再表示 reloads the full list of 13 rows.
        Choose("一覧再表示")
        Assert.Equal(13, Rows().Length)
    End Sub

    ' Adding to the personal list writes every selected row, not only the right-clicked one, and shows no message.
    <Fact>
    Public Sub AddToPersonalListWritesEverySelectedRow()
        main.R_UserCode = "U001"
        Tab("全表示")
        ' Answered is cleared so the later Assert.Empty sees only messages from the menu command.
        Answered.Clear()
        main.GridPhone.Rows(RowOf("木村 さくら")).Selected = True
        main.GridPhone.Rows(RowOf("佐藤 健")).Selected = True
        ' The right click falls on a row that is already selected, and both selected rows must
        ' stay selected.
        RightClick(0, RowOf("佐藤 健"))
        Answering("OK", Sub() Choose("パーソナルに追加 1"))
        Assert.Empty(Answered)
        ' Each selected row is written into its own field of U001's P01 record, yobi4 and then
        ' yobi5.
        Assert.Equal("P00000004|1 P00000005|3", TestSite.Query(site, "SELECT yobi4 || ' ' || yobi5 FROM M09_Name WHERE namedivision = 'P01' AND namecode = 'U001'").Single())
    End Sub

    ' The personal list's delete button removes the selected entries from its tab and from the saved list.
    <Fact>
    Public Sub PersonalListDeleteRemovesTheSelectedEntriesOfItsTab()
        ' A left click on the user label asks for a user code. This logs in as U001 before the
        ' personal list opens.
        Replying({"U001"}, Sub() Raise(main.LblUser, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
        main.BtnPersonal.PerformClick()
        Dim grid = cPhonePersonal.GridPhone
        For Each r As DataGridViewRow In grid.Rows
            ' Rows are selected by the name in the first cell, and every other row is deselected.
            r.Selected = {"青木 太郎", "鈴木 次郎"}.Contains(CStr(r.Cells(0).Value))
        Next
        ' "Yes" confirms the delete.
        Answering("Yes", Sub() cPhonePersonal.BtnDelete.PerformClick())
        ' The double space is the empty yobi2. One entry is left, and updateid records U001.
        Assert.Equal("よく使う P00000007|1  U001", TestSite.Query(site, "SELECT shortname1 || ' ' || yobi1 || ' ' || yobi2 || ' ' || updateid FROM M09_Name WHERE namedivision = 'P01' AND namecode = 'U001'").Single())
        Assert.Equal({"田中 美咲"}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
    End Sub

    <Fact>
    Public Sub AdminPasswordEntersAdminModeStartsTheTrialAndReturns()
        ' Giving 青木 an IP extension lists him twice, once as PHS and once as IP.
        TestSite.Query(site, "UPDATE M01_Phone SET ipInPhone = '6001' WHERE recordkey = 'P00000001'")
        Tab("ア行")
        Assert.Equal({"青木 太郎/PHS", "青木 太郎/IP", "井上 花子/PHS"}, Rows())
        EnterAdminMode("admin")
        Assert.True(main.IsAdminMode AndAlso main.PnlSysMenu.Visible AndAlso cPhoneContactList.Visible)
        Assert.Equal(2, Rows().Length)
        ' This is the last day of next month. For example, on 15 March: 1 March plus two months is
        ' 1 May, minus one day is 30 April. That date is expected in yobi4 and today's date in
        ' yobi6.
        Dim last = New Date(Today.Year, Today.Month, 1).AddMonths(2).AddDays(-1)
        Assert.Equal({last.ToString("yyyy/MM/dd"), Today.ToString("yyyy/MM/dd")}, TestSite.Query(site, "SELECT yobi4 FROM M90_Config WHERE configname = 'DepartInfo' UNION ALL SELECT yobi6 FROM M90_Config WHERE configname = 'DepartInfo'"))
        RightClick(0, 0)
        ' The special-list add must run with no dialog. The row key is then stored in the admin
        ' user's yobi3.
        Replying({}, Sub() Choose("スペシャルに追加 1"))
        Assert.Equal("P00000001|", TestSite.Query(site, "SELECT yobi3 FROM M09_Name WHERE namedivision = 'P01' AND namecode = 'admin'").Single())
        RightClick(0, 0)
        Choose("全項目入力")
        Assert.Equal("P00000001", cPhoneRecEdit.TargetCode)
        ' Pressing the system-menu button again leaves admin mode, and ア行 goes back to three rows.
        main.BtnSysMenu.PerformClick()
        Assert.False(main.IsAdminMode OrElse main.PnlSysMenu.Visible)
        Assert.Equal(3, Rows().Length)
    End Sub

    ' With the database watch on, admin mode watches the database file (MdbPath is written with
    ' backslashes); a write from elsewhere reopens the inquiry list, once.
    <Fact>
    Public Sub DatabaseWatchReopensTheInquiryListOnAWrite()
        ' The watch setting is turned on before a second window is opened, because main was shown
        ' before the update.
        TestSite.Query(site, "UPDATE M90_Config SET yobi45 = '1' WHERE configname = 'PhoneKeySearch' AND number = 0")
        Dim watching = Shown(New PhoneKeySearch())
        Replying({"admin"}, Sub() watching.BtnSysMenu.PerformClick())
        ' Each round sleeps 50 ms and then pumps messages, so the watcher's events and timers can
        ' run on this UI thread.
        Dim wait = Sub(count As Integer)
                       For i = 1 To count
                           Threading.Thread.Sleep(50)
                           Application.DoEvents()
                       Next
                   End Sub
        ' The licence check writes the database while its box is up: one list is left open all the same.
        wait(20)
        Dim opened = Assert.Single(Application.OpenForms.OfType(Of PhoneContactList)())
        ' This write comes from outside the window, which is what should trigger the reopen.
        TestSite.Query(site, "UPDATE M01_Phone SET post = '主任' WHERE recordkey = 'P00000001'")
        wait(40)
        Dim reopened = Assert.Single(Application.OpenForms.OfType(Of PhoneContactList)())
        Assert.NotSame(opened, reopened)
        ' Its own reading of the database must not reopen it again.
        wait(20)
        ' After its own reads, the field must still hold the same list, so no second reopen
        ' happened.
        Assert.Same(reopened, cPhoneContactList)
    End Sub

    <Fact>
    Public Sub DepartmentPasswordOpensItsListAndPersonalPasswordEntersAdminMode()
        ' A department password opens that department's list without entering admin mode. A
        ' personal password, as in the next call, does enter it.
        EnterAdminMode("U001|naika")
        Assert.True(cPhoneRecListEdit.Visible)
        Assert.False(main.IsAdminMode)
        EnterAdminMode("U002|pass2")
        Assert.True(main.IsAdminMode)
    End Sub

    <Fact>
    Public Sub AdminPasswordChangeIsSaved()
        ' A right press on the system-menu button opens its menu. Replies: the current password,
        ' then the new one twice.
        Raise(main.BtnSysMenu, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Replying({"admin", "secret", "secret"}, Sub() Choose("管理者パスワード変更"))
        Assert.Equal("secret", TestSite.Query(site, "SELECT yobi8 FROM M90_Config WHERE configname = 'PhoneKeySearch'").Single())
    End Sub

    <Fact>
    Public Sub ClickOnTheUserChangesTheUser()
        Replying({"U002"}, Sub() Raise(main.LblUser, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
        Assert.EndsWith(" - U002", main.Text)
        Assert.Equal("U002", main.LblUser.Text)
    End Sub

    <Fact>
    Public Sub ExcelOutputSavesTheShownRowsOrOpensTheDetailedExport()
        Tab("ア行")
        ' "#1" saves the shown rows to an .xlsx named after the tab. "#2" opens the detailed
        ' export window.
        Replying({"#1"}, Sub() main.BtnExcelOutput.PerformClick())
        Assert.True(File.Exists(Path.Combine(site, "Data", "ExcelOut", "電話帳_ア行.xlsx")))
        Replying({"#2"}, Sub() main.BtnExcelOutput.PerformClick())
        Assert.True(cPhoneExport.Visible)
    End Sub

    <Fact>
    Public Sub HelpButtonOpensTheHelp()
        main.BtnHelp.PerformClick()
        Assert.True(cDevHelp.Visible)
    End Sub

    ' The window state goes to the per-host INI on close; the next start opens the change display when
    ' the saved flag is on and the journal has rows since the saved date.
    <Fact>
    Public Sub ChangeDisplayOpensAtStartWhenItsFlagWasSaved()
        ' The flag is written on close to the INI named after this host, and the new window reads
        ' it at start.
        main.Ini_ChangeDispAuto = True
        main.Close()
        Assert.Contains("ChangeDispShow|1", File.ReadAllText(Path.Combine(site, "Data", "Config", Net.Dns.GetHostName() & "-PhoneKeySearch.INI")))
        Shown(New PhoneKeySearch())
        Assert.True(cPhoneChangeDisp.Visible)
    End Sub

    <Fact>
    Public Sub KanaTabSavedOnCloseIsShownAtStart()
        Tab("サ行")
        main.Close()
        ' The reopened window starts on the saved tab, and its count shows that tab's two rows.
        Dim again = Shown(New PhoneKeySearch())
        Assert.Equal("サ行", again.TabName.SelectedTab?.Text)
        Assert.Equal("2 件", again.LblRecCnt.Text)
    End Sub

    <Fact>
    Public Sub ClosingAfterAdminUseBacksUpTheDatabase()
        EnterAdminMode("admin")
        ' "Yes" answers the backup question, and exactly one backup named with today's date must
        ' appear.
        Answering("Yes", Sub() main.Close())
        Assert.Single(Directory.GetFiles(Path.Combine(site, "Data", "Backup"), "PhoneSearch" & Now.ToString("yyyyMMdd") & "*.mdb"))
    End Sub

    ' After a column-name edit the search window reopens with its AND/OR option and the user code.
    <Fact>
    Public Sub ColumnNameEditReopensTheSearchWithItsOptionAndUser()
        main.R_UserCode = "U001"
        main.TxtSearch.Focus()
        main.TxtSearch.Text = "内科 医師"
        main.BtnSearch.PerformClick()
        EnterAdminMode("admin")
        main.BtnNameEdit.PerformClick()
        ' Setting ResultMode to "Update" before the close is what should make the main window
        ' reopen the search.
        cPhoneNameEdit.ResultMode = "Update"
        cPhoneNameEdit.Close()
        Assert.Equal("U001", cPhoneDisp.R_UserCode)
        Assert.Contains("内科 & 医師", cPhoneDisp.Text)
    End Sub
End Class
