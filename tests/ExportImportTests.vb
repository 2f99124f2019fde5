' Tests of the Excel export (PhoneExport, PhoneExpPreview), the Excel import (PhoneImport, PhoneImpPreview),
' the data migration (PhoneMigration) and the Dialog1 jobs they use, on a copy of the sample site. The forms
' are opened from the main window as a user opens them; Excel is the stand-in, files are read with ClosedXML.
Imports PhoneSearch
Imports PhoneSearch.MainProc

Public Class ExportImportTests
    Implements IDisposable
    Private ReadOnly site As String = NewSite()
    ''' <summary>
    ''' Dialog1 texts are kept in the order they appear, so a test can check the last one, as the
    ''' import count check does.
    ''' </summary>
    Private ReadOnly infos As New List(Of String)
    ''' <summary>
    ''' Joins the column letters of every PhoneName config row with commas, in the order the query
    ''' returns them.
    ''' </summary>
    Private Const Names As String = "SELECT group_concat(yobi28) FROM M90_Config WHERE configname='PhoneName'"

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms close newest first, so forms opened from another one close before their opener.
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Close()
        Next
    End Sub

    ' Runs action answering what it opens as a user would: OK in message boxes and in Dialog1 (its text is
    ' kept in infos), 詳細設定画面 in the Excel choice, the admin password, the proposed name in save dialogs.
    Private Sub Answering(action As Action)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The list is copied before the loop because clicking a button
                               ' closes the form and changes OpenForms.
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   If TypeOf f Is Dialog1 Then
                                       ' The text is read before the click, because the click
                                       ' closes the dialog.
                                       infos.Add(CType(f, Dialog1).LblInfo.Text) : CType(f, Dialog1).BtnInfoOK.PerformClick()
                                   ElseIf TypeOf f Is SelectDialog Then
                                       CType(f, SelectDialog).BtnFunc2.PerformClick()
                                   ElseIf TypeOf f Is InputDialog Then
                                       CType(f, InputDialog).TxtInput.Text = "admin" : CType(f, InputDialog).BtnOK.PerformClick()
                                   ElseIf f.GetType().Name <> "MessageBoxForm" Then
                                       ' Any other modal form, such as the save dialog, is
                                       ' accepted with what it proposes.
                                       f.AcceptButton?.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Ui.Answering("OK", action)
        Finally
            t.Dispose()
        End Try
    End Sub

    ' A left click as the control gets it from the mouse: on a grid cell, or on a picker label.
    Private Shared Sub Click(c As Control, Optional col As Integer = 0, Optional row As Integer = 0)
        ' A grid needs cell mouse arguments that carry the column, the row and the left button.
        ' Other controls get plain EventArgs.
        Dim args As EventArgs = If(TypeOf c Is DataGridView, New DataGridViewCellMouseEventArgs(col, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)), EventArgs.Empty)
        ' The protected On method is called through reflection so the control raises its event to
        ' the program's handlers as a real click would, which PerformClick cannot do for grid
        ' cells or labels.
        c.GetType().GetMethod(If(TypeOf c Is DataGridView, "OnCellMouseClick", "OnClick"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {args})
        ' DoEvents runs whatever the click posted before the test reads the result.
        Application.DoEvents()
    End Sub

    Private Shared Function Picker() As Dialog1
        ' Single fails the test unless exactly one Dialog1 picker is open.
        Return Application.OpenForms.OfType(Of Dialog1)().Single()
    End Function

    ' Types a command or search text into the main window, opened on its first tab (ア行).
    Private Shared Sub Command(text As String)
        ' The main window is opened only when it is missing or disposed, so several commands in
        ' one test reuse it.
        If cPhoneKeySearch Is Nothing OrElse cPhoneKeySearch.IsDisposed Then Shown(New PhoneKeySearch())
        cPhoneKeySearch.TxtSearch.ForeColor = Drawing.Color.Black
        cPhoneKeySearch.TxtSearch.Text = text
        ' An empty text only makes sure the window exists. Any other text presses search, with
        ' message boxes answered OK.
        If text <> "" Then Ui.Answering("OK", Sub() cPhoneKeySearch.BtnSearch.PerformClick())
        Application.DoEvents()
    End Sub

    ' Excel出力 on the main window, 詳細設定画面: the export settings open and show their preview.
    Private Function OpenExport() As PhoneExport
        Command("")
        ' Tab 0 is ア行, which the export uses for its sheet and file names, as in 電話帳50音_ア行.
        cPhoneKeySearch.TabName.SelectedIndex = 0
        ' Answering picks 詳細設定画面 in the Excel choice. The form returned is whatever the program
        ' stored in cPhoneExport.
        Answering(Sub() cPhoneKeySearch.BtnExcelOutput.PerformClick())
        Application.DoEvents()
        Return cPhoneExport
    End Function

    ' A workbook of sheets Sheet1, Sheet2 ..., each given as rows split by ";" and cells by ",".
    Private Function Book(ParamArray sheets As String()) As String
        Dim file = Path.Combine(site, "import.xlsx")
        Using wb As New ClosedXML.Excel.XLWorkbook()
            For Each rows In sheets
                ' The name uses the count before the sheet is added, so the n-th argument becomes
                ' sheet Sheetn.
                Dim ws = wb.AddWorksheet("Sheet" & wb.Worksheets.Count + 1)
                ' Each row keeps its index. An empty argument writes no rows, which leaves a sheet
                ' with no data.
                For Each r In rows.Split(";"c).Select(Function(row, i) New With {i, .cells = row.Split(","c)}).Where(Function(x) rows <> "")
                    For c = 0 To r.cells.Length - 1
                        ' Values are written as text, so numbers such as 1999 arrive in the
                        ' workbook as strings.
                        ws.Cell(r.i + 1, c + 1).Value = r.cells(c)
                    Next
                Next
            Next
            ' The path is the same for every call, so each call overwrites the previous workbook.
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ' #phoneimport, then the workbook and sheet chosen and Excelプレビュー clicked.
    Private Function OpenImport(file As String, Optional sheet As String = "1") As PhoneImport
        Command("#phoneimport")
        cPhoneImport.TxtFile.Text = file
        ' The sheet is chosen by its number, given as text.
        cPhoneImport.TxtSheet.Text = sheet
        Ui.Answering("OK", Sub() cPhoneImport.BtnPreview.PerformClick())
        Application.DoEvents()
        Return cPhoneImport
    End Function

    <Fact>
    Public Sub ExportPickerPutsTheChosenColumnIntoTheMapping()
        Dim ex = OpenExport()
        Answering(Sub() ex.BtnSetting.PerformClick())
        Dim grid = ex.flpDialogList.Controls.OfType(Of DataGridView)().First()
        ' A click on column 4 of the first mapping row opens the picker.
        Click(grid, 4, 0)
        ' Picking the tenth label puts J into the mapping cell and sets column 1 to あり. The choice
        ' is saved straight away to yobi28 of PhoneName row 1.
        Click(Picker().flpLbl.Controls(9))
        Assert.Equal("J", grid(4, 0).Value)
        Assert.Equal("あり", grid(1, 0).Value)
        Assert.Equal({"J"}, Query(site, "SELECT yobi28 FROM M90_Config WHERE configname='PhoneName' AND number=1"))
    End Sub

    <Fact>
    Public Sub ExportAdjustsDuplicateColumnsUntilEachIsUsedOnce()
        ' 連番 onto B (used by フリガナ) pushes the later columns along C..I, and 外線's H onto フロア's I.
        Dim ex = OpenExport()
        Answering(Sub() ex.BtnSetting.PerformClick())
        Click(ex.flpDialogList.Controls.OfType(Of DataGridView)().First(), 4, 0)
        ' Choosing label 1 (B) for the first row clashes with the column that already uses B, and
        ' the click sits inside Answering to take whatever that opens.
        Answering(Sub() Click(Picker().flpLbl.Controls(1)))
        ' The clash is resolved when the preview runs. Each letter then appears once in the stored
        ' mapping.
        Answering(Sub() ex.BtnPreview.PerformClick())
        Assert.Equal({"B,,I,C,D,E,A,F,G,H,J,,,,,,,"}, Query(site, Names))
    End Sub

    <Fact>
    Public Sub ExportKeepsTheCaptionOfASearchResultWhenAdminModeChanges()
        ' Searching 内科 opens the result window. Its Excel button opens the export for search
        ' results rather than for a tab.
        Command("内科")
        Answering(Sub() cPhoneDisp.BtnExcelOutput.PerformClick())
        ' The notice is sent the way the main window sends an admin mode change. The caption must
        ' still say 検索結果.
        cPhoneExport.NotifyProcess("PhoneKeySearch", "AdminMode", 1)
        Assert.Equal("電話帳 Excel出力 (検索結果)", cPhoneExport.Text)
    End Sub

    <Fact>
    Public Sub PreviewShowsARowPerPhoneTypeAndWritesItToExcelAndCsv()
        ' 青木 gets a 社給 number and a post with a comma, so the preview should show two rows for him
        ' and the CSV must quote the post.
        Query(site, "UPDATE M01_Phone SET companyInPhone='7100', post='部長,代理' WHERE recordkey='P00000001'")
        OpenExport()
        Dim p = cPhoneExpPreview
        Dim rows = {"青木 太郎 PHS 5001", "青木 太郎 社給 7100", "井上 花子 PHS 5002"}
        ' Cells 0, 5 and 6 give name, type and number, one preview row per phone type.
        Assert.Equal(rows, p.MeisaiGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & " " & r.Cells(5).Value & " " & r.Cells(6).Value))
        Assert.True(InkIn(p.MeisaiGridView, p.MeisaiGridView.GetCellDisplayRectangle(-1, 1, False)))
        Answering(Sub() p.BtnExcelOutput.PerformClick())
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "ExcelOut", "電話帳50音_ア行.xlsx"))
            ' In the workbook the same values are in columns 2, 7 and 8 of rows 3 to 5, after the
            ' № column and below the title and header rows.
            Assert.Equal(rows, {3, 4, 5}.Select(Function(r) String.Join(" ", {2, 7, 8}.Select(Function(c) wb.Worksheet("ア行").Cell(r, c).GetString()))))
        End Using
        p.ChkNoHeader.Checked = True
        Answering(Sub() p.BtnCSVOutput.PerformClick())
        Dim csv = File.ReadAllLines(Path.Combine(site, "Data", "ExcelOut", "電話帳50音_ア行.csv"), Text.Encoding.GetEncoding("Shift_JIS"))
        ' The post 部長,代理 is wrapped in quotes, so its comma stays inside one field.
        Assert.Equal({"青木 太郎,アオキ タロウ,内科,医師,""部長,代理"",PHS,5001,,1F", "青木 太郎", "井上 花子"}, {csv(0), csv(1).Split(","c)(0), csv(2).Split(","c)(0)})
    End Sub

    <Fact>
    Public Sub MobilePreviewLinksItsTelColumns()
        ' Setting yobi31 of the extnumber column gives its values a TEL: prefix in the mobile
        ' output.
        Query(site, "UPDATE M90_Config SET yobi31='Prefix|TEL:' WHERE configname='PhoneName' AND value='extnumber'")
        Dim ex = OpenExport()
        ' Mobile mode saves under a name that starts with 電話帳50音Mobile and has more after it, so
        ' the file is found by pattern.
        ex.RBtnOutMode2.PerformClick()
        Answering(Sub() ex.BtnPreview.PerformClick())
        Answering(Sub() cPhoneExpPreview.BtnExcelOutput.PerformClick())
        Using wb As New ClosedXML.Excel.XLWorkbook(Directory.GetFiles(Path.Combine(site, "Data", "ExcelOut"), "電話帳50音Mobile*.xlsx").Single())
            Dim cell = wb.Worksheet(1).Cell(3, 4)
            ' The cell shows TEL:5001, while its link is the lowercase tel:5001.
            Assert.Equal({"TEL:5001", "tel:5001"}, {cell.GetString(), cell.GetHyperlink().ExternalAddress.ToString()})
        End Using
    End Sub

    <Fact>
    Public Sub AllTabsExportDropsTheMainWindowsFilterOnTheCurrentTabToo()
        Command("")
        cPhoneKeySearch.TabName.SelectedIndex = 0
        Application.DoEvents()
        ' A sub tab on ア行 narrows the main window to one row, and the preview shows just that row.
        cPhoneKeySearch.TabNameSub.SelectedIndex = 1
        OpenExport()
        Assert.Equal(1, cPhoneExpPreview.MeisaiGridView.RowCount)
        ' Target 0 exports every tab to 電話帳50音.xlsx with no tab suffix. Its ア行 sheet lists both
        ' names, so the sub-tab filter was not applied.
        cPhoneExpPreview.CmbTarget.SelectedIndex = 0
        Answering(Sub() cPhoneExpPreview.BtnExcelOutput.PerformClick())
        Using wb As New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "ExcelOut", "電話帳50音.xlsx"))
            Assert.Equal({"氏名", "青木 太郎", "井上 花子"}, wb.Worksheet("ア行").Column(2).CellsUsed().Select(Function(c) c.GetString()))
        End Using
    End Sub

    <Fact>
    Public Sub ImportUpdatesAndAddsRowsAndShowsTheCounts()
        ' Under the header row, serial 1 updates 青木 and serial 100 adds a new row. #END and the
        ' row after it are counted as 対象外, so serial 101 is never added.
        Dim im = OpenImport(Book("連番,建物,フロア,部署,職種,役職,氏名,フリガナ,種別,内線,外線,PHS,社給,IP,アナログ,日病,状態,備考;" &
                                 "1,本館,1F,外科,医師,部長,青木 太郎,,PHS,1999;100,,,,,,新人 一郎;#END;101,,,,,,後 次郎"))
        ' 部署 is taken off the import in the picker; the preview then colours only the mapped columns and the key.
        Click(im.flpDialogList.Controls.OfType(Of DataGridView)().First(), 2, 3)
        ' Clearing the mapping of 部署 keeps the sheet's 外科 out of the import, so 青木 keeps 内科.
        Picker().BtnClear.PerformClick()
        Dim headers = cPhoneImpPreview.MeisaiGridView.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderCell.Style.BackColor.Name)
        ' The key column's header is Gold and mapped columns are LightCyan. The unmapped 部署 at
        ' index 3 stays Control.
        Assert.Equal({"Gold", "LightCyan", "Control"}, {headers(0), headers(1), headers(3)})
        Assert.True(InkIn(cPhoneImpPreview.MeisaiGridView, cPhoneImpPreview.MeisaiGridView.GetCellDisplayRectangle(-1, 1, False)))
        Answering(Sub() im.BtnStart.PerformClick())
        ' 4 rows read: 1 added, 1 updated and 2 left out.
        Assert.Equal("取込が完了しました。" & vbCrLf & "取込対象件数：　4 件" & vbCrLf & "追加件数：　1 件" & vbCrLf & "更新件数：　1 件" & vbCrLf & "対象外件数：　2 件", infos.Last())
        ' The added row gets record key 10000001 with an empty department and extension. The
        ' updated row takes extension 1999.
        Assert.Equal({"P00000001 内科 青木 太郎 1999", "10000001  新人 一郎 "}, Query(site, "SELECT recordkey||' '||depart||' '||phonebook||' '||extnumber FROM M01_Phone WHERE serialno IN (1,100,101) ORDER BY serialno"))
        ' After the import, yobi1 of the PhoneImport row holds 1001.
        Assert.Equal({"1001"}, Query(site, "SELECT yobi1 FROM M90_Config WHERE configname='PhoneImport'"))
    End Sub

    <Fact>
    Public Sub ImportShowsEveryFieldWhenTheLastGridHoldsOne()
        ' With yobi1 of PhoneImportList row 0 raised to 17, the grids together must still list 18
        ' rows.
        Query(site, "UPDATE M90_Config SET yobi1='17' WHERE configname='PhoneImportList' AND number=0")
        Command("#phoneimport")
        Assert.Equal(18, cPhoneImport.flpDialogList.Controls.OfType(Of DataGridView)().Sum(Function(g) g.RowCount))
    End Sub

    <Fact>
    Public Sub ImportPreviewOfAnEmptySheetCloses()
        ' Sheet1 has one cell and Sheet2 none. Choosing sheet 2 must bring the no-data message and
        ' leave the preview hidden.
        OpenImport(Book("x", ""), "2")
        Application.DoEvents()
        Assert.Contains(Ui.Answered, Function(a) a.EndsWith("シート「Sheet2」には取り込みデータがありません。処理を終了します。"))
        Assert.False(cPhoneImpPreview.Visible)
    End Sub

    ' #migration 1 on a J-CODE group of the old model: a PHS row, a FAX row and a 社給携帯 row of 内科.
    Private Function Migration() As PhoneMigration
        ' Clearing the phone columns and setting one jcode puts these three rows into one group
        ' for the migration.
        Query(site, "UPDATE M01_Phone SET jcode='1001', phsInPhone='', companyInPhone='' WHERE recordkey IN ('P00000001','P00000002','P00000011')")
        ' Only P00000002 becomes a FAX row.
        Query(site, "UPDATE M01_Phone SET syurui='FAX' WHERE recordkey='P00000002'")
        Command("#migration 1")
        Return cPhoneMigration
    End Function

    Private Function Group() As List(Of String)
        Return Query(site, "SELECT recordkey||' '||delflg||' '||coalesce(phsInPhone,'')||' '||coalesce(companyInPhone,'') FROM M01_Phone WHERE jcode='1001' ORDER BY recordkey")
    End Function

    <Fact>
    Public Sub MigrationMergesTheGroupAfterATestRunThatWritesNothingAndBacksUp()
        Dim m = Migration()
        Dim before = Group()
        ' The test run must leave every row of the group unchanged. It still colours a cell of
        ' GridPhone #FF9090.
        m.BtnTest.PerformClick()
        Assert.Equal(before, Group())
        Assert.Equal(Drawing.ColorTranslator.FromHtml("#FF9090"), m.GridPhone(0, 2).Style.BackColor)
        Ui.Answering("OK", Sub() m.BtnStart.PerformClick())
        ' After the run, P00000001 carries both numbers, and P00000011 is marked 9 with its
        ' numbers emptied.
        Assert.Equal({"P00000001 0 1001 2003", "P00000011 9  "}, Group().Where(Function(g) g.StartsWith("P00000001") OrElse g.StartsWith("P00000011")))
        ' The backup asks for confirmation and is answered Yes. It must leave exactly one
        ' PhoneSearch*.mdb in Data\Backup.
        Ui.Answering("Yes", Sub() m.BtnBackup.PerformClick())
        Assert.Single(Directory.GetFiles(Path.Combine(site, "Data", "Backup"), "PhoneSearch*.mdb"))
    End Sub

    <Fact>
    Public Sub MigrationKeepsARowWhoseNumbersMoveNowhere()
        Ui.Answering("OK", Sub() Migration().BtnStart.PerformClick())
        ' The FAX row P00000002, second in record key order, stays at delete flag 0 with empty
        ' numbers.
        Assert.Equal("P00000002 0  ", Group()(1))
    End Sub
End Class
