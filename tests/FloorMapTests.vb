' Tests of the floor map of the main window (PhoneKeySearch) on the sample site: the root floor レイアウト.jpg with
' the icons of Data\seed*.sql, icon links, admin editing and printing. Mouse and key events are raised on the
' controls whose handlers the program joins; menu choices go through MenuPhone's ItemClicked, as a click does.
Public Class FloorMapTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in declaration order, so the site exists before the window below is
    ''' created.
    ''' </summary>
    Private ReadOnly site As String = NewSite()
    Private ReadOnly f As New PhoneSearch.PhoneKeySearch()

    Public Sub New()
        ' Every test starts with the window shown, its messages answered OK, and the floor view
        ' switched on by BtnFloor.
        Ui.Answering("OK", Sub() Ui.Shown(f))
        f.BtnFloor.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms close newest first, and any question asked on closing is answered No.
        Ui.Answering("No", Sub() Application.OpenForms.Cast(Of Form)().Reverse().ToList().ForEach(Sub(x) x.Close()))
    End Sub

    Private Shared Function Mouse(button As MouseButtons, x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    ' Arrange codes of the icons shown, in order.
    Private Function Codes() As String()
        ' The first eight characters of each visible icon's Tag are its arrange code. Icons
        ' without a Tag are skipped, and the sort makes control order irrelevant.
        Return f.PicFloor.Controls.OfType(Of PictureBox)().Where(Function(p) p.Visible AndAlso p.Tag IsNot Nothing).Select(Function(p) p.Tag.ToString().Substring(0, 8)).OrderBy(Function(c) c).ToArray()
    End Function

    Private Function Icon(code As String) As PictureBox
        ' Convert.ToString turns a missing Tag into "", so such icons never match a code.
        Return f.PicFloor.Controls.OfType(Of PictureBox)().First(Function(p) p.Visible AndAlso Convert.ToString(p.Tag).StartsWith(code))
    End Function

    Private Sub Click(code As String, Optional button As MouseButtons = MouseButtons.Left)
        ' The click lands at 5,5 inside the icon, through OnMouseClick, so the program's
        ' MouseClick handler runs.
        Raise(Icon(code), "OnMouseClick", Mouse(button, 5, 5))
    End Sub

    Private Sub Choose(text As String)
        Ui.Choose(f.MenuPhone, text)
    End Sub

    Private Function Menu() As String()
        ' Each item becomes text|enabled. Separators appear with empty text.
        Return f.MenuPhone.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text & "|" & i.Enabled).ToArray()
    End Function

    Private Function Db(sql As String) As String
        ' Result rows are joined with commas, so a one-row query returns just its value.
        Return String.Join(",", Query(site, sql))
    End Function

    Private Function Spot(code As String) As String
        ' The icon's stored split left and top, separated by a space.
        Return Db("SELECT spliticonleft || ' ' || spliticontop FROM M01_DevArrange WHERE arrangecode = '" & code & "'")
    End Function

    ' The admin password typed into the sign-in dialog of the admin button (the licence check of the trial runs then).
    Private Sub EnterAdmin()
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d = Application.OpenForms.OfType(Of PhoneSearch.InputDialog)().FirstOrDefault()
                               If d Is Nothing Then Return
                               ' The timer stops once the dialog is found, so it fills the dialog
                               ' only once.
                               t.Stop()
                               d.TxtInput.Text = "admin"
                               d.BtnOK.PerformClick()
                           End Sub
        t.Start()
        ' Messages after sign-in are answered OK. The assertion confirms admin mode was really
        ' reached.
        Ui.Answering("OK", Sub() f.BtnSysMenu.PerformClick())
        Assert.True(f.IsAdminMode)
    End Sub

    ' Ctrl + drag on the floor (Ctrl held in Mono's keyboard state); returns the menu it opens.
    Private Function SelectArea(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer) As String()
        ' Reaches the keyboard state of Mono's X11 WinForms backend through reflection. This only
        ' works on that backend.
        Dim keyboard = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim keys = CType(keyboard.GetType().GetField("key_state_table", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(keyboard), Byte())
        ' The high bit marks the Ctrl key as down in the state table for as long as the drag
        ' events are raised.
        keys(Windows.Forms.Keys.ControlKey) = &H80
        Try
            Raise(f.PicFloor, "OnMouseDown", Mouse(MouseButtons.Left, x1, y1))
            Raise(f.PicFloor, "OnMouseMove", Mouse(MouseButtons.Left, x2, y2))
            Raise(f.PicFloor, "OnMouseUp", Mouse(MouseButtons.Left, x2, y2))
        Finally
            ' Cleared in Finally, so a failing raise cannot leave Ctrl held for later tests.
            keys(Windows.Forms.Keys.ControlKey) = 0
        End Try
        Return Menu()
    End Function

    <Fact>
    Public Sub FloorButtonShowsTheRootFloorWithItsIconsAndSwitchesBack()
        Assert.True(f.PnlBase.Visible)
        Assert.False(f.PnlNameList.Visible)
        ' At 100% the root image is 640×400.
        Assert.Equal(New Drawing.Size(640, 400), f.PicFloor.Image.Size)
        Assert.Equal({"00000001", "00000002", "00000003", "00000004", "00000005", "00000006", "00000007"}, Codes())
        ' Icon 00000004 sits at 500,300. At the 960×600 zoom below it must be at 750,450, the same
        ' factor of 1.5.
        Assert.Equal(New Drawing.Point(500, 300), Icon("00000004").Location)
        ' The tooltip gives location, link, icon type and parent, one per line.
        Assert.Equal("Location：別館1F" & vbNewLine & "Link：フロア切替(Excel) 別館1F.xlsx" & vbNewLine & "IconType：XLS-FLOOR" & vbNewLine & "Parent：FLOOR", f.ToolTip1.GetToolTip(Icon("00000004")))
        ' A second press switches back to the name list.
        f.BtnFloor.PerformClick()
        Assert.True(f.PnlNameList.Visible)
        Assert.False(f.PnlBase.Visible)
    End Sub

    <Fact>
    Public Sub ButtonHidingLeavesOnlyTheFloorUntilHashB()
        ' A right mouse-down on the floor button opens the menu that offers ボタン非表示.
        Raise(f.BtnFloor, "OnMouseDown", Mouse(MouseButtons.Right, 5, 5))
        Ui.Answering("OK", Sub() Choose("ボタン非表示"))
        Assert.False(f.PnlButton2.Visible)
        Assert.False(f.BtnPersonal.Visible)
        Assert.True(f.PnlBase.Visible)
        f.TxtSearch.Focus()
        ' Typing ##b as the search text must bring the hidden buttons back.
        f.TxtSearch.Text = "##b"
        f.BtnSearch.PerformClick()
        Assert.True(f.PnlButton2.Visible)
        Assert.True(f.BtnPersonal.Visible)
    End Sub

    <Fact>
    Public Sub IconSetComboShowsOnlyTheChosenSet()
        ' Index 1 shows only 00000009. Index 4 shows the seven root icons plus 00000009.
        f.Cmb_DeviceChange.SelectedIndex = 1
        Assert.Equal({"00000009"}, Codes())
        f.Cmb_DeviceChange.SelectedIndex = 4
        Assert.Equal({"00000001", "00000002", "00000003", "00000004", "00000005", "00000006", "00000007", "00000009"}, Codes())
    End Sub

    <Fact>
    Public Sub ZoomScalesTheFloorImageWithItsIcons()
        ' Index 14 scales by 1.5: 640×400 becomes 960×600 and 500,300 becomes 750,450.
        f.Cmb_DispScaling.SelectedIndex = 14
        Assert.Equal(New Drawing.Size(960, 600), f.PicFloor.Size)
        Assert.Equal(PictureBoxSizeMode.Zoom, f.PicFloor.SizeMode)
        Assert.Equal(New Drawing.Point(750, 450), Icon("00000004").Location)
    End Sub

    <Fact>
    Public Sub AFloorPhotoIsPaintedOnScreenAtOneHundredPercent()
        ' The sample floors are blank, so a photo with content is made here.
        Using photo As New Drawing.Bitmap(640, 400), g = Drawing.Graphics.FromImage(photo)
            g.Clear(Drawing.Color.Black)
            ' A black 640×400 JPEG replaces 本館1F's floor, so a painted pixel can be told apart
            ' from a blank one.
            photo.Save(Path.Combine(site, "Data", "DevArrangeJpegInput", "本館1F.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' Icon 00000003 leads to the 本館1F floor.
        Click("00000003")
        f.PicFloor.Refresh()
        Using screen As New Drawing.Bitmap(1, 1), g = Drawing.Graphics.FromImage(screen)
            ' One screen pixel at 100,300 of the floor must be black, showing the image is painted
            ' on screen, not just held in Image.
            g.CopyFromScreen(f.PicFloor.PointToScreen(New Drawing.Point(100, 300)), Drawing.Point.Empty, screen.Size)
            Assert.Equal(Drawing.Color.Black.ToArgb(), screen.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub IconClickSearchesOrChangesTheFloorAndRootReturns()
        ' 00000007 is a search icon. Its click puts 外科 into the search box and opens the result
        ' window, which lists 加藤 一郎.
        Click("00000007")
        Assert.Equal("外科", f.TxtSearch.Text)
        Assert.Contains("加藤 一郎", PhoneSearch.MainProc.cPhoneDisp.GridPhone.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))
        Click("00000003")
        ' 00000003 changes to a floor holding only 00000008 and shows the root button.
        Assert.Equal({"00000008"}, Codes())
        Assert.True(f.BtnRoot.Visible)
        f.BtnRoot.PerformClick()
        ' Returning to the root hides the button again. Only the icon count is checked here.
        Assert.Equal(8, Codes().Length)
        Assert.False(f.BtnRoot.Visible)
    End Sub

    <Fact>
    Public Sub IconLinksOpenTheExcelFloorTheWorkbookAndThePersonalList()
        Click("00000004")
        ' 00000004 links an Excel floor, which is then shown as a 595×842 image.
        Assert.Equal(New Drawing.Size(595, 842), f.PicFloor.Image.Size)
        f.BtnRoot.PerformClick()
        Click("00000005")
        ' 00000005 opens the workbook in a window titled with its file name. 00000006 opens the
        ' personal list of U001.
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(x) x.Text = "内線一覧.xlsx")
        Click("00000006")
        Assert.Equal("U001", PhoneSearch.MainProc.cPhonePersonal.PersonalID)
    End Sub

    <Fact>
    Public Sub IconMenuRunsItsLinkAndOffersEditingToAdminsOnly()
        Click("00000007", MouseButtons.Right)
        ' Without admin mode the editing items are disabled, and the first item names the icon's
        ' search word.
        Assert.Equal({"検索実行 (外科)|True", "|True", "アイコン移動|False", "削除|False", "|True", "検索設定|False"}, Menu())
        Choose("検索実行")
        Assert.Equal("外科", f.TxtSearch.Text)
        Assert.NotNull(PhoneSearch.MainProc.cPhoneDisp)
        EnterAdmin()
        Click("00000004", MouseButtons.Right)
        ' After sign-in, every item in 00000004's menu is enabled.
        Assert.All(Menu(), Sub(i) Assert.EndsWith("True", i))
    End Sub

    <Fact>
    Public Sub ExcelImageUpdateExportsTheWorkbookSheet()
        EnterAdmin()
        Click("00000004", MouseButtons.Right)
        Ui.Answering("OK", Sub() Choose("Excel画像更新"))
        ' Excel画像更新 exports the linked workbook's sheet as 別館1F.pdf into DevArrangeExcelInput.
        Assert.True(File.Exists(Path.Combine(site, "Data", "DevArrangeExcelInput", "別館1F.pdf")))
    End Sub

    <Fact>
    Public Sub AddedIconLandsUnderTheCursorAtAnyZoomAndAFullerFloorStillLoads()
        Click("00000003")
        EnterAdmin()
        f.Cmb_DispScaling.SelectedIndex = 14
        ' A double-click on the floor in admin mode opens the icon search. The mouse-down on row
        ' 0, cell 1 picks an icon, whose path the program puts in iconPath.
        Raise(f.PicFloor, "OnDoubleClick", EventArgs.Empty)
        Dim grid = PhoneSearch.MainProc.cPhoneIconSearch.GridView1
        Raise(grid, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(1, 0, 5, 5, Mouse(MouseButtons.Left, 5, 5)))
        ' The icon's object name comes from its file name, even where the folder has a "-" in it.
        Dim icon = Path.Combine(site, "Data", "Icon", Path.GetFileName(PhoneSearch.MainProc.iconPath.Replace("\", "/")))
        ' iconPath is pointed at the same file name under the site's Data\Icon, and the DevIcon
        ' row is later looked up by this path.
        PhoneSearch.MainProc.iconPath = icon
        ' The cursor is placed over 450,300 of the floor at the 1.5 zoom, and the next mouse move
        ' drops the icon there.
        Cursor.Position = f.PicFloor.PointToScreen(New Drawing.Point(450, 300))
        Raise(f.PicFloor, "OnMouseMove", Mouse(MouseButtons.None, 450, 300))
        ' The new icon gets code 00000011. Its stored position is checked, and yobi3 records the
        ' floor image it was placed on.
        Assert.Equal("291 264", Spot("00000011"))
        Assert.Equal("本館1F.jpg", Db("SELECT yobi3 FROM M01_DevArrange WHERE arrangecode = '00000011'"))
        Assert.Equal("フロア", Db("SELECT remarks FROM M90_Config WHERE configname = 'DevIcon' AND yobi20 = '" & icon & "'"))
        f.BtnRoot.PerformClick()
        ' The root still loads all 8 icons after the sub floor gained one.
        Assert.Equal(8, Codes().Length)
    End Sub

    <Fact>
    Public Sub APlacedIconShowsInTheSetShownOrInSetOneUnderAllIcons()
        EnterAdmin()
        ' One icon is placed while set 1 is shown and another while all icons are shown.
        For Each item In {1, 4}
            f.Cmb_DeviceChange.SelectedIndex = item
            Raise(f.PicFloor, "OnDoubleClick", EventArgs.Empty)
            Raise(PhoneSearch.MainProc.cPhoneIconSearch.GridView1, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(1, 0, 5, 5, Mouse(MouseButtons.Left, 5, 5)))
            Raise(f.PicFloor, "OnMouseMove", Mouse(MouseButtons.None, 450, 300))
        Next
        f.Cmb_DeviceChange.SelectedIndex = 1
        ' Set 1 lists its own 00000009 and the first placed icon. The one placed under all icons,
        ' 00000012, appears under index 0.
        Assert.Equal({"00000009", "00000011"}, Codes())
        f.Cmb_DeviceChange.SelectedIndex = 0
        Assert.Contains("00000012", Codes())
    End Sub

    <Fact>
    Public Sub IconMovesByDragAndByArrowKeysAtAnyZoom()
        EnterAdmin()
        Click("00000007")
        ' The drag runs from 5,5 to 35,15 inside the icon, a move of 30 right and 10 down.
        Raise(Icon("00000007"), "OnMouseDown", Mouse(MouseButtons.Left, 5, 5))
        Raise(Icon("00000007"), "OnMouseMove", Mouse(MouseButtons.Left, 35, 15))
        Raise(Icon("00000007"), "OnMouseUp", Mouse(MouseButtons.Left, 35, 15))
        Assert.Equal("236 289", Spot("00000007"))
        f.Cmb_DispScaling.SelectedIndex = 14
        Click("00000007")
        ' At the 1.5 zoom, three Right keys and Enter move the stored left from 236 to 238, and
        ' the top stays 289.
        For Each k In {Keys.Right, Keys.Right, Keys.Right, Keys.Enter}
            Raise(f, "OnKeyUp", New KeyEventArgs(k))
        Next
        Assert.Equal("238 289", Spot("00000007"))
    End Sub

    <Fact>
    Public Sub AreaSelectionSpacesIconsWithEqualTopsDownwards()
        EnterAdmin()
        ' The area from 50,250 to 350,350 holds two icons. Item 1 of the menu offers vertical
        ' equal spacing with that count.
        Assert.Equal("アイコン上下等間隔 (2個)|True", SelectArea(50, 250, 350, 350)(1))
        Choose("アイコン上下等間隔")
        ' After spacing, the two tops are 379 and 439.
        Assert.Equal("379,439", Db("SELECT spliticontop FROM M01_DevArrange WHERE arrangecode IN ('00000003', '00000005') ORDER BY spliticontop"))
    End Sub

    <Fact>
    Public Sub LeftRightSpacingLinesTheIconsUpAcrossAtAnyZoom()
        EnterAdmin()
        f.Cmb_DispScaling.SelectedIndex = 14
        ' At 1.5 zoom this screen area is the same as 50,250 to 350,350 at 100%: 50×1.5 = 75 and
        ' 350×1.5 = 525.
        SelectArea(75, 375, 525, 525)
        Ui.Answering("Yes", Sub() Choose("アイコン左右等間隔"))
        ' Both icons end on top 379, with lefts 106 and 146.
        Assert.Equal("106 379", Spot("00000005"))
        Assert.Equal("146 379", Spot("00000003"))
    End Sub

    <Fact>
    Public Sub EmptySelectionAlignsNothing()
        EnterAdmin()
        ' This area holds no icon, so left-aligning it changes nothing.
        SelectArea(300, 20, 350, 60)
        Choose("アイコン左揃え")
        SelectArea(50, 250, 350, 350)
        ' A selection of both icons is cancelled, so it must not carry over to the next choice.
        Choose("キャンセル")
        ' The empty area again reports 0 icons. Aligning it leaves both icons where the earlier
        ' spacing put them.
        Assert.Equal("アイコン左揃え (0個)|True", SelectArea(300, 20, 350, 60)(2))
        Choose("アイコン左揃え")
        Assert.Equal("306 379", Spot("00000003"))
        Assert.Equal("106 379", Spot("00000005"))
    End Sub

    <Fact>
    Public Sub DeleteMarksTheIconDeleted()
        EnterAdmin()
        Click("00000007", MouseButtons.Right)
        ' Deleting after Yes sets delflg to 9, and the icon disappears from the floor.
        Ui.Answering("Yes", Sub() Choose("削除"))
        Assert.Equal("9", Db("SELECT delflg FROM M01_DevArrange WHERE arrangecode = '00000007'"))
        Assert.DoesNotContain("00000007", Codes())
    End Sub

    <Fact>
    Public Sub LinkSettingsSaveExactSearchWordsAsTyped()
        EnterAdmin()
        Click("00000007", MouseButtons.Right)
        Choose("検索設定")
        Assert.Equal("検索設定 【外科】", f.LblLinkTitle.Text)
        Assert.Equal("外科", f.TxtLinkName.Text)
        ' Exact matching stores the word in yobi25 with an #Exact prefix, while the text box keeps
        ' the word as typed.
        f.ChkExactMatching2.Checked = True
        f.TxtLinkName.Text = "Geka Ward"
        Ui.Answering("OK", Sub() f.BtnLinkOK.PerformClick())
        Assert.Equal("#Exact Geka Ward", Db("SELECT yobi25 FROM M90_Config WHERE configname = 'DevIcon2' AND yobi3 = 'TEL-GEKA'"))
        Assert.Equal("Geka Ward", f.TxtLinkName.Text)
        f.BtnLinkPreview.PerformClick()
        ' The preview puts the stored form, prefix included, into the search box.
        Assert.Equal("#Exact Geka Ward", f.TxtSearch.Text)
    End Sub

    <Fact>
    Public Sub BaseFloorReplacementPreviewsAndSavesTheNewRootImage()
        EnterAdmin()
        ' A right click on the floor away from any icon opens the floor menu with 図面差し替え.
        Raise(f.PicFloor, "OnMouseClick", Mouse(MouseButtons.Right, 700, 380))
        Choose("図面差し替え")
        ' The relative path is stored in yobi7 exactly as typed.
        f.CmbLinkPic.Text = "..\..\..\..\Data\DevArrangeJpegInput\本館1F.jpg"
        f.BtnLinkPreview.PerformClick()
        Assert.EndsWith("本館1F.jpg", PhoneSearch.MainProc.cImageViewer.Text)
        f.BtnLinkOK.PerformClick()
        Assert.Equal("..\..\..\..\Data\DevArrangeJpegInput\本館1F.jpg", Db("SELECT yobi7 FROM M90_Config WHERE configname = 'PhoneKeySearch'"))
        ' The new root is 本館1F's image, and only its icon 00000008 is shown.
        Assert.Equal({"00000008"}, Codes())
    End Sub

    <Fact>
    Public Sub PrintPutsTheFloorIntoTheA4Template()
        ' Printing writes FloorImageTmp.png and FloorImageTmp.xlsx into DevArrangeJpegOutput and
        ' opens the A4 template.
        Ui.Answering("OK", Sub() f.BtnPrint.PerformClick())
        ' The icons are printed too: 00000004's grey image at its place.
        Using png As New Drawing.Bitmap(Path.Combine(site, "Data", "DevArrangeJpegOutput", "FloorImageTmp.png"))
            ' The pixel 5,5 inside 00000004's place in the PNG is grey 208,208,208.
            Assert.Equal(Drawing.Color.FromArgb(208, 208, 208).ToArgb(), png.GetPixel(Icon("00000004").Left + 5, Icon("00000004").Top + 5).ToArgb())
        End Using
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "DevArrangeJpegOutput", "FloorImageTmp.xlsx"))
            ' The フロア図面 sheet holds exactly one picture.
            Assert.Equal(1, wb.Worksheet("フロア図面").Pictures.Count)
        End Using
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(x) x.Text = "無地A4横.xlsx")
    End Sub
End Class
