' The change history (PhoneChangeDisp) opened from the main window, and the journal list (PhoneHisListEdit)
' opened from its row menu, on a copy of the sample site. The journal holds a new entry (5 days ago), an
' edit pair (2 days ago) and a deletion (yesterday); listed newest first.
Imports PhoneSearch
Imports PhoneSearch.MainProc

Public Class ChangeHistoryTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test has its own site for Query and the
    ''' output files.
    ''' </summary>
    Private ReadOnly site As String = NewSite()

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function OpenChanges() As PhoneChangeDisp
        MainWindow().BtnChangeDisp.PerformClick()
        Application.DoEvents()
        ' DoEvents lets the form finish opening; the form is read from the global it sets, not
        ' from the click.
        Return cPhoneChangeDisp
    End Function

    ' 氏名, 修正項目, 修正前 and 修正後 of the visible rows.
    Private Shared Function Changes(c As PhoneChangeDisp) As String()
        ' Columns 0, 2, 3 and 4 joined by "|", with hidden (filtered out) rows skipped; an empty
        ' value leaves nothing between the bars, as in "渡辺 愛|新規:氏名||渡辺 愛".
        Return c.GridPhone.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) String.Join("|", {r.Cells(0).Value, r.Cells(2).Value, r.Cells(3).Value, r.Cells(4).Value})).ToArray()
    End Function

    Private Shared Function OpenJournal() As PhoneHisListEdit
        Dim c = OpenChanges()
        RightClick(c.GridPhone, 0, 0)
        ' The admin password is given before the menu item is chosen, as the item for the detail
        ' view also needs it.
        EnterText("admin")
        Choose(c.MenuPhone, "ジャーナル一覧入力")
        Return cPhoneHisListEdit
    End Function

    <Fact>
    Public Sub ChangesAreListedFieldByField()
        Dim rows = Changes(OpenChanges())
        Assert.Contains("高橋 学|削除:氏名|高橋 学|", rows)
        Assert.Contains("木村 さくら|修正:PHS|5003|5004", rows)
        Assert.Contains("渡辺 愛|新規:氏名||渡辺 愛", rows)
    End Sub

    <Fact>
    Public Sub StartDateAndReloadReadTheJournalAgain()
        Dim c = OpenChanges()
        c.DateTimePicker1.Value = Today.AddDays(-1)
        Assert.All(Changes(c), Sub(r) Assert.StartsWith("高橋 学|削除:", r))
        ' Journal entry 00000004 is the deletion; once it is flagged 9, the reload finds nothing
        ' from yesterday on, so the list is read from the journal again rather than kept.
        Query(site, "UPDATE M20_MainJournal SET delflg = '9' WHERE jnlrecordkey = '00000004'")
        c.BtnRedisp.PerformClick()
        Assert.Empty(Changes(c))
    End Sub

    <Fact>
    Public Sub ZoomScalesTheColumns()
        Dim c = OpenChanges()
        c.Cmb_DispScaling.Text = "150%"
        ' 165 is 150% of a 110-pixel column.
        Assert.Equal(165, c.GridPhone.Columns(2).Width)
    End Sub

    ' Mono's grid threw on the reload when the filter hid rows above the clicked row.
    <Fact>
    Public Sub HeaderFilterShowsTheCheckedValuesAlsoAfterAReload()
        Dim c = OpenChanges()
        ' A right click on column 0's header (row -1) opens the value filter.
        RightClick(c.GridPhone, 0, -1)
        For Each n As TreeNode In c.FilterTreeView.Nodes
            n.Checked = n.Text = "木村 さくら"
        Next
        c.BtnFilterDisp.PerformClick()
        Assert.Equal({"木村 さくら|修正:PHS|5003|5004"}, Changes(c))
        ' A row is made current under the filter before the reload, the case the comment above
        ' names.
        Press(c.GridPhone, 0, RowOf(c.GridPhone, "木村 さくら"))
        c.BtnRedisp.PerformClick()
        Assert.Equal({"木村 さくら|修正:PHS|5003|5004"}, Changes(c))
    End Sub

    <Fact>
    Public Sub DetailViewShowsTheRecordAndClosingItKeepsTheOpenEditor()
        Dim d = Search("内科")
        ' Admin mode lets the list window's row menu open the detail editor.
        d.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        RightClick(d.GridPhone, 0, 0)
        Choose(d.MenuPhone, "詳細入力")
        Dim editor = cPhoneDetail
        Dim c = OpenChanges()
        RightClick(c.GridPhone, 0, 0)
        EnterText("admin")
        Choose(c.MenuPhone, "詳細情報表示")
        Assert.Equal("P00000000", cPhoneDetailRef.TargetPhone)
        Assert.Equal("高橋 学", Find(Of TextBox)(cPhoneDetailRef, "TxtPhoneBook").Text)
        cPhoneDetailRef.Close()
        ' Closing the reference view clears its own global while the editor opened earlier stays
        ' in cPhoneDetail.
        Assert.Null(cPhoneDetailRef)
        Assert.Same(editor, cPhoneDetail)
    End Sub

    <Fact>
    Public Sub ExcelOutputWritesTheListedChanges()
        Dim c = OpenChanges()
        ' The save dialog is accepted before the click, as the export asks for a file.
        AcceptNextFileDialog()
        Answering("OK", Sub() c.BtnExcelOutput.PerformClick())
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "ExcelOut", "電話帳_修正履歴.xlsx"))
            Dim ws = wb.Worksheet(1)
            Assert.Equal({"№", "氏名", "部署", "修正項目", "修正前", "修正後", "修正日"}, Enumerable.Range(1, 7).Select(Function(col) ws.Cell(2, col).GetString()))
            ' One title row, the header row 2, then one sheet row for each grid row.
            Assert.Equal(c.GridPhone.RowCount + 2, ws.LastRowUsed().RowNumber())
        End Using
    End Sub

    <Fact>
    Public Sub AutoShowIsSavedAndOpensTheHistoryAtTheNextStartWhenThereAreNewChanges()
        Dim c = OpenChanges()
        ' The box is saved when the form closes, and both windows are closed before the main
        ' window is started again.
        c.ChkChangeDisp.Checked = True
        c.Close()
        cPhoneKeySearch.Close()
        ' Dating the deletion now makes it a new change at the next start, so the history opens by
        ' itself and lists only that change.
        Query(site, "UPDATE M20_MainJournal SET adddate = strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime') WHERE jnlrecordkey = '00000004'")
        MainWindow()
        Assert.True(cPhoneChangeDisp.ChkChangeDisp.Checked)
        Assert.All(Changes(cPhoneChangeDisp), Sub(r) Assert.StartsWith("高橋 学|削除:", r))
    End Sub

    <Fact>
    Public Sub JournalListOpensFromTheMenuAndSavesAnEditedRowWithStamps()
        Dim h = OpenJournal()
        Dim g = h.MeisaiGridView
        ' Column 0 is № and column 6 the name; the edit pair shows as two rows of 木村 さくら.
        Assert.Equal({"14 高橋 学", "4 木村 さくら", "4 木村 さくら", "12 渡辺 愛"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & " " & r.Cells(6).Value))
        g.CurrentCell = g(5, 3)
        g.EditingControl.Text = "主任"
        ' Leaving the cell ends the edit and saves row 3, journal entry 00000001, with the user
        ' U001 as its stamp.
        g.CurrentCell = g(5, 0)
        Assert.Equal({"主任 U001"}, Query(site, "SELECT post || ' ' || updateid FROM M20_MainJournal WHERE jnlrecordkey = '00000001'"))
    End Sub

    <Fact>
    Public Sub JournalSearchCountsTheHitsInTheChosenColumn()
        Dim h = OpenJournal()
        ' Field 6 is 氏名; the edit pair gives the two hits.
        h.CmbField.SelectedIndex = 6
        h.TxtBefore.Text = "木村"
        h.BtnSearch.PerformClick()
        Assert.Equal("【氏名】検索結果「木村」：2件", h.StatusMessage.Text)
    End Sub

    ' Mono's grid threw when its columns were cleared for a new zoom while a cell was current.
    <Fact>
    Public Sub JournalZoomAfterAClickShowsTheListAgain()
        Dim g = OpenJournal().MeisaiGridView
        ' Cell (8, 3) is made current before the zoom, the case the comment above names.
        Press(g, 8, 3)
        cPhoneHisListEdit.Cmb_DispScaling.Text = "150%"
        Assert.Equal("4 木村 さくら", g(0, 1).Value & " " & g(6, 1).Value)
    End Sub

    <Fact>
    Public Sub JournalReplaceAllChangesOnlyTheFilteredRowsAndStampsThem()
        Query(site, "UPDATE M90_Config SET yobi46 = '19' WHERE configname = 'PhoneName' AND line = 118")
        Dim h = OpenJournal()
        ' Column 18 is a gap in the positions, with no value in its cells.
        h.MeisaiGridView.FirstDisplayedScrollingColumnIndex = 17
        ' The value filter of the empty column lists only select all and blank.
        RightClick(h.MeisaiGridView, 17, -1)
        Assert.Equal({"（すべて選択）", "（空白）"}, h.FilterTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        h.MeisaiGridView.FirstDisplayedScrollingColumnIndex = 0
        RightClick(h.MeisaiGridView, 6, -1)
        For Each n As TreeNode In h.FilterTreeView.Nodes
            n.Checked = n.Text = "木村 さくら"
        Next
        h.BtnFilterDisp.PerformClick()
        ' A click on this label shows the replace fields.
        Click(h.LblRepShow, 1, 1, MouseButtons.Left)
        h.CmbField.SelectedIndex = 3
        h.TxtBefore.Text = "外科"
        h.TxtAfter.Text = "形成外科"
        Answering("OK", Sub() h.BtnReplace.PerformClick())
        ' Only the filtered 木村 rows, 00000002 and 00000003, take 形成外科 and the U001 stamp; 00000004
        ' keeps 外科 and no updateid.
        Assert.Equal({"00000002 形成外科 U001", "00000003 形成外科 U001", "00000004 外科 "}, Query(site, "SELECT jnlrecordkey || ' ' || depart || ' ' || ifnull(updateid, '') FROM M20_MainJournal WHERE jnlrecordkey > '00000001' ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub JournalDeleteMarksBothHalvesOfAnEditPair()
        Dim h = OpenJournal()
        ' Row 1 is one half of the edit pair; a right click on its row header opens the row menu.
        RightClick(h.MeisaiGridView, -1, 1)
        Answering("OK", Sub() Choose(h.MenuPhone, "削除"))
        Assert.Equal({"00000002", "00000003"}, Query(site, "SELECT jnlrecordkey FROM M20_MainJournal WHERE delflg = '9' ORDER BY 1"))
        ' Four rows less the two flagged leave two.
        Assert.Equal(2, h.MeisaiGridView.RowCount)
    End Sub

    ' Mono's grid threw when the list was emptied for a reload while the filter hid rows above the current row.
    <Fact>
    Public Sub JournalDeleteInAFilteredListShowsTheListAgain()
        Dim h = OpenJournal()
        RightClick(h.MeisaiGridView, 6, -1)
        For Each n As TreeNode In h.FilterTreeView.Nodes
            n.Checked = n.Text = "高橋 学"
        Next
        h.BtnFilterDisp.PerformClick()
        RightClick(h.MeisaiGridView, -1, RowOf(h.MeisaiGridView, "14"))
        Answering("OK", Sub() Choose(h.MenuPhone, "削除"))
        Assert.Equal({"00000004"}, Query(site, "SELECT jnlrecordkey FROM M20_MainJournal WHERE delflg = '9'"))
        ' The grid counts hidden rows too: of the four rows, only the deleted one is gone after
        ' the reload.
        Assert.Equal(3, h.MeisaiGridView.RowCount)
    End Sub
End Class
