Imports System.Reflection
Imports PhoneSearch
Imports PhoneSearch.MainProc

' Screen builder, help, icon picker, image viewer and the small dialogs, opened as the program opens them.
Public Class BuilderHelpTests
    Implements IDisposable
    Private ReadOnly site As String = NewSite()

    ''' <summary>
    ''' Forms are closed newest first, from a list taken before any close because closing removes a
    ''' form from OpenForms; any question a closing form asks is answered No, and the cleared
    ''' cPhoneKeySearch makes the next Main build a fresh window.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Answering("No", Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                   f.Close()
                               Next
                           End Sub)
        cPhoneKeySearch = Nothing
    End Sub

    ''' <summary>
    ''' Returns the global rather than the new form, so it relies on PhoneKeySearch setting
    ''' cPhoneKeySearch itself when it is built and shown.
    ''' </summary>
    Private Shared Function Main() As PhoneKeySearch
        If cPhoneKeySearch Is Nothing Then Shown(New PhoneKeySearch())
        Return cPhoneKeySearch
    End Function
    ' Types a command into the main window's search box and searches.
    Private Shared Function Command(text As String) As PhoneKeySearch
        Main()
        cPhoneKeySearch.TxtSearch.ForeColor = Drawing.Color.Black
        cPhoneKeySearch.TxtSearch.Text = text
        ' The search runs with "OK" as the answer, since a command can open forms or messages.
        Ui.Answering("OK", Sub() cPhoneKeySearch.BtnSearch.PerformClick())
        Return cPhoneKeySearch
    End Function

    ' A mouse event (MouseDown, MouseMove, MouseUp, MouseClick) as the control gets it from the mouse.
    Private Shared Sub Mouse(c As Control, kind As String, x As Integer, y As Integer, Optional b As MouseButtons = MouseButtons.Left)
        ' The protected On... method is called by reflection because it raises the control's own
        ' handlers, which a plain event cannot be made to do from outside; DoEvents then lets any
        ' work the handler posted run before the test goes on.
        GetType(Control).GetMethod("On" & kind, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(b, 1, x, y, 0)})
        Application.DoEvents()
    End Sub
    Private Shared Sub Drag(c As Control, dx As Integer, dy As Integer)
        ' The press is at (2, 2) inside the control and the release at (2 + dx, 2 + dy), so the
        ' control sees a movement of exactly (dx, dy); Drag(c, 100, 30), for example, releases at
        ' (102, 32).
        Mouse(c, "MouseDown", 2, 2) : Mouse(c, "MouseMove", 2 + dx, 2 + dy) : Mouse(c, "MouseUp", 2 + dx, 2 + dy)
    End Sub
    ' Types value into a property grid row and ends the edit, as the grid does.
    Private Shared Sub EditCell(g As DataGridView, row As Integer, value As String)
        g.Item(1, row).Value = value
        ' Setting Value alone raises no CellEndEdit, so the grid's end-of-edit handler, which
        ' applies the edit, is called directly for column 1 of that row.
        GetType(DataGridView).GetMethod("OnCellEndEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(1, row)})
    End Sub
    ' Runs action; each modal dialog of type T it opens is handled by the next of acts.
    Private Shared Sub Answer(Of T As Form)(action As Action, ParamArray acts As Action(Of T)())
        ' A Forms timer ticks on the UI thread, and the modal loop of ShowDialog keeps dispatching
        ' its ticks, so each tick can find a dialog that action has opened and is waiting on.
        Dim done As New List(Of Form), timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' A dialog is added to done before its act runs, so it is
                                   ' handled only once and the n-th dialog found gets acts(n - 1);
                                   ' a dialog beyond the last act makes the index fail inside the
                                   ' tick.
                                   For Each f In Application.OpenForms.OfType(Of T).Where(Function(d) d.Visible AndAlso Not done.Contains(d)).ToArray()
                                       done.Add(f)
                                       acts(done.Count - 1)(f)
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' The timer is disposed even if action throws, so it cannot act on forms of a later
            ' test.
            timer.Dispose()
        End Try
    End Sub
    Private Shared Function Typing(user As String, text As String) As Action(Of InputDialog)
        Return Sub(d)
                   ' Nothing as the user leaves TxtUser untouched, for the dialog modes that only
                   ' ask for one value.
                   If user IsNot Nothing Then d.TxtUser.Text = user
                   d.TxtInput.Text = text
                   d.BtnOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub Builder_EditsAndSaves_DetailScreenOpensWithNewLayout()
        ' The builder opened by "#builder 1" saves under configname PhoneDetail1, the rows the
        ' asserts read.
        Command("#builder 1")
        Dim sb = cDetailScreenBuilder
        Dim serial = Find(Of Control)(sb, "TxtSerialNo")
        Drag(serial, 100, 30)                                              ' move (120,20) -> (220,50)
        Drag(sb.ShapeHandleR, 50, 0)                                       ' width 100 -> 150
        sb.BtnAdd1.PerformClick()                                          ' new label Lbl101
        ' Row 8 of the property grid is the text of the new label, as the saved Lbl101:新ラベル shows.
        EditCell(sb.GridProperty, 8, "新ラベル")
        For Each cmd In {"LblPhoneBook|複製", "LblPost|削除"}
            Dim c = Find(Of Control)(sb, cmd.Split("|"c)(0))
            ' The right press and release open MenuCtrl on that control; duplicating LblPhoneBook
            ' adds Lbl102 with its text 氏名, and deleting LblPost leaves it with no saved row even
            ' though the query asks for it.
            Mouse(c, "MouseDown", 2, 2, MouseButtons.Right) : Mouse(c, "MouseUp", 2, 2, MouseButtons.Right)
            Choose(sb.MenuCtrl, cmd.Split("|"c)(1))
        Next
        Ui.Answering("OK", Sub() sb.Pf_OK.PerformClick())
        ' yobi3 holds the control name and yobi4 its text.
        Assert.Equal({"Lbl101:新ラベル", "Lbl102:氏名"}, Query(site, "SELECT yobi3||':'||yobi4 FROM M90_Config WHERE configname='PhoneDetail1' AND yobi3 IN ('Lbl101','Lbl102','LblPost') ORDER BY yobi3"))
        Dim d = Shown(New PhoneDetail("Add", "U001", "", ""))
        Dim box = Find(Of Control)(d, "TxtSerialNo")                        ' a text box's height follows its font
        Assert.Equal({220, 50, 150}, {box.Left, box.Top, box.Width})
        Assert.Equal("新ラベル", Find(Of Control)(d, "Lbl101").Text)
        Assert.Empty(d.Controls.Find("LblPost", True))
    End Sub

    <Fact>
    Public Sub Builder_AreaSelection_MovesTheGroup_TemporarySave()
        Command("#builder 1")
        Dim sb = cDetailScreenBuilder
        ' The area dragged on the tab page runs from (10, 145) to (340, 220); dragging one
        ' selected control down 60 moves the whole group, while LblDepart, at 125 above the area's
        ' top, keeps its place.
        Mouse(sb.TabPage1, "MouseDown", 10, 145) : Mouse(sb.TabPage1, "MouseMove", 340, 220) : Mouse(sb.TabPage1, "MouseUp", 340, 220)
        Drag(Find(Of Control)(sb, "LblOccupation"), 0, 60)
        sb.btnSave.PerformClick()
        Assert.Equal({"LblDepart:125", "LblOccupation:220", "LblPost:255", "TxtOccupation:220", "TxtPost:255"},
                     Query(site, "SELECT yobi3||':'||yobi6 FROM M90_Config WHERE configname='PhoneDetail1' AND yobi3 IN ('LblDepart','LblOccupation','TxtOccupation','LblPost','TxtPost') ORDER BY yobi3"))
    End Sub

    <Fact>
    Public Sub Builder_SaveKeepsColumnsItDoesNotEdit()
        Command("#builder BuilderSample")
        ' A save that fails on a row leaves the form open, and saving again writes the layout.
        Query(site, "CREATE TRIGGER fail BEFORE INSERT ON M90_Config WHEN NEW.number = 2 BEGIN SELECT RAISE(ABORT, 'busy'); END")
        Ui.Answering("OK", Sub() cDetailScreenBuilder.Pf_OK.PerformClick())
        Assert.Single(Application.OpenForms.OfType(Of DetailScreenBuilder)())
        Query(site, "DROP TRIGGER fail")
        Ui.Answering("OK", Sub() cDetailScreenBuilder.Pf_OK.PerformClick())
        ' Columns the builder does not edit (devicechange, addid, yobi24 to yobi26) come back as
        ' they were, including the third row's PHS内線外線.
        Assert.Equal({"0:MANAGER:", "0:MANAGER:", "0:MANAGER:PHS内線外線"}, Query(site, "SELECT devicechange||':'||addid||':'||trim(yobi24||yobi25||yobi26) FROM M90_Config WHERE configname='BuilderSample1' ORDER BY number"))
    End Sub

    <Fact>
    Public Sub Builder_PropertyGrid_ShowsFontDetail_RenamesThePickedTab()
        Command("#builder 1")
        Dim sb = cDetailScreenBuilder
        ' Picking (Tab2) loads the second tab's properties, and row 2 of the grid is its caption,
        ' so only page 2 is renamed.
        sb.CmbControls.Text = "(Tab2)"                                    ' picked from the list while tab 1 shows
        EditCell(sb.GridProperty, 2, "番号")
        Assert.Equal({"基本情報", "番号"}, {sb.TabControl1.TabPages(0).Text, sb.TabControl1.TabPages(1).Text})
        sb.Close()
        Command("#builder BuilderSample")
        cDetailScreenBuilder.CmbControls.Text = "LblKind"
        ' Row 19 of the grid shows the font style of the picked control.
        Assert.Equal("Bold", cDetailScreenBuilder.GridProperty.Item(1, 19).Value)
    End Sub

    <Fact>
    Public Sub Help_SectionButtonsBuildTabs_ManualOpensItsPdf()
        Main().BtnHelp.PerformClick()
        Dim h = cDevHelp
        h.Pf_Manual2.PerformClick()
        h.TabControl.SelectedIndex = 1
        Assert.Equal({" 検索 ", " 一覧 "}, h.TabControl.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
        Assert.Equal("一覧を印刷する", h.DataGridView1(0, 0).Value)
        h.Pf_Manual3.PerformClick()
        Assert.Equal({"内線番号で探す", "利用手順"}, {h.DataGridView1(0, 0).Value, h.DataGridView1(2, 0).Value})
        ' Cleared so that only the messages raised by the double-click are checked.
        Ui.Answered.Clear()
        ' No PDF viewer here: Mono then reports the found file as not executable ("Access denied").
        Ui.Answering("OK", Sub() GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.DataGridView1, {New DataGridViewCellEventArgs(2, 0)}))
        ' Any message is accepted except one saying the file cannot be found.
        Assert.DoesNotContain(Ui.Answered, Function(a) a.Contains("Cannot find"))
    End Sub

    <Fact>
    Public Sub IconPicker_TabsByGroup_PickSetsIconPath()
        Command("#phoneiconsearch")
        Dim p = cPhoneIconSearch
        Assert.Equal({"案内", "電話"}, p.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        p.TabControl1.SelectedIndex = 1
        Dim r = p.GridView1.GetCellDisplayRectangle(1, 1, False)
        ' The press lands 3 pixels inside cell (1, 1), with the event arguments giving the
        ' cell-relative and the grid-relative point.
        GetType(DataGridView).GetMethod("OnCellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p.GridView1, {New DataGridViewCellMouseEventArgs(1, 1, 3, 3, New MouseEventArgs(MouseButtons.Left, 1, r.X + 3, r.Y + 3, 0))})
        Assert.Equal("..\..\..\..\Data\Icon\\電話-内線(標準).png", iconPath)
        ' A folder entered in the box stays after a resize, and a pick takes its icon from there.
        Directory.CreateDirectory(Path.Combine(site, "Data", "Icon2"))
        File.Copy(Path.Combine(site, "Data", "Icon", "電話-内線(標準).png"), Path.Combine(site, "Data", "Icon2", "電話-内線(標準).png"))
        p.TextDir.Text = "..\..\..\..\Data\Icon2"
        ' Enter in the folder box reads the new folder, and the resize end rebuilds the grid;
        ' Icon2 holds only the one copied file, so the pick is at row 0.
        Raise(p.TextDir, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Raise(p, "OnResizeEnd", EventArgs.Empty)
        GetType(DataGridView).GetMethod("OnCellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p.GridView1, {New DataGridViewCellMouseEventArgs(1, 0, 3, 3, New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))})
        Assert.Equal("..\..\..\..\Data\Icon2\電話-内線(標準).png", iconPath)
    End Sub

    <Fact>
    Public Sub ImageViewer_PreviewsTheFloorImageOfTheLinkPanel()
        Dim k = Main()
        ' The floor image menu is used in admin mode.
        k.IsAdminMode = True
        k.BtnFloor.PerformClick()
        Mouse(k.PicFloor, "MouseClick", 5, 5, MouseButtons.Right)
        Choose(k.MenuPhone, "図面差し替え")
        k.BtnLinkPreview.PerformClick()
        Application.DoEvents()
        Dim v = cImageViewer
        Assert.Equal(Path.GetFullPath("..\..\..\..\Data\DevArrangeJpegInput\レイアウト.jpg"), v.Text)
        ' Drawing the form to a bitmap makes its paint code run once.
        Assert.Equal(Drawing.Image.FromFile(Path.Combine(site, "Data", "DevArrangeJpegInput", "レイアウト.jpg")).Size, v.PicImage.Image.Size)
        Using bmp As New Drawing.Bitmap(v.Width, v.Height)
            v.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, v.Width, v.Height))
        End Using
    End Sub

    <Fact>
    Public Sub InputDialog_PlainMode_SwitchesTheUser()
        Dim k = Main()
        ' A click on the user label opens one InputDialog, and the typed code becomes the current
        ' user.
        Answer(Of InputDialog)(Sub() Mouse(k.LblUser, "MouseClick", 2, 2), Typing(Nothing, "U002"))
        Assert.Equal("U002", k.R_UserCode)
    End Sub

    <Fact>
    Public Sub InputDialog_PassMode_ChangesTheAdminPassword()
        Dim k = Main()
        Mouse(k.BtnSysMenu, "MouseDown", 2, 2, MouseButtons.Right)
        ' Three dialogs follow in turn: the current password, the new one, and the new one again;
        ' the new password is stored in yobi8 of the main window's config row.
        Ui.Answering("OK", Sub() Answer(Of InputDialog)(Sub() Choose(k.MenuPhone, "管理者パスワード変更"), Typing(Nothing, "admin"), Typing(Nothing, "newpw"), Typing(Nothing, "newpw")))
        Assert.Equal({"newpw"}, Query(site, "SELECT yobi8 FROM M90_Config WHERE configname='PhoneKeySearch'"))
    End Sub

    <Fact>
    Public Sub InputDialog_UserMode_LogsInWithUserAndPassword()
        Dim k = Main()
        ' A left click on the system menu button asks for a user and password, and a valid pair
        ' turns on admin mode.
        Ui.Answering("OK", Sub() Answer(Of InputDialog)(Sub() k.BtnSysMenu.PerformClick(), Typing("U002", "pass2")))
        Assert.True(k.IsAdminMode)
    End Sub

    <Fact>
    Public Sub SelectDialog_SecondChoice_OpensTheExportSettings()
        Dim k = Main()
        ' The second button of the choice dialog opens the export settings form.
        Answer(Of SelectDialog)(Sub() k.BtnExcelOutput.PerformClick(), Sub(d) d.BtnFunc2.PerformClick())
        Assert.NotNull(cPhoneExport)
    End Sub

    <Fact>
    Public Sub TimeSelector_ReturnsThePickedTime()
        Using t As New TimeSelector("09:30")
            ' ShowDialog blocks until the timer's act picks 45 minutes and presses OK; the hour 09
            ' comes from the value the selector was built with.
            Answer(Of TimeSelector)(Sub() t.ShowDialog(), Sub(d)
                                                               d.CmbMM.SelectedItem = "45"
                                                               d.Pf_OK.PerformClick()
                                                           End Sub)
            Assert.Equal("09:45", t.ResultTime)
        End Using
    End Sub
End Class
