' DevClassLib's public calls that no screen makes, on a copy of the sample site (TestSite): the mail address
' book, the masters' reads and writes, the config lookups, the common helpers, the Excel prints (through the
' Excel stand-in, read back from the saved file or from the print preview) and the progress form.

Public Class LibraryTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance works on its own copy of the site.
    ''' </summary>
    Private ReadOnly site As String = NewSite()
    ''' <summary>
    ''' Collects the non-empty cell texts of every preview closed during a test, in reading order,
    ''' across all previews in that test.
    ''' </summary>
    Private ReadOnly Previewed As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ' Runs action, going ahead in each dialog it opens as a user would (OK, or Save with the name offered);
    ' a print preview is read (its cells, row by row) into Previewed and closed.
    Private Function Accepting(Of T)(action As Func(Of T)) As T
        ' Every 100 ms the timer, on the UI thread, visits each open modal form. A form without a
        ' DataGridView gets its AcceptButton pressed. A form with one is read as a print preview
        ' and then closed. The timer is disposed in Finally, so ticks stop even when the action
        ' throws.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' ToList copies the open forms first, because closing one
                                   ' changes OpenForms.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       Dim g = f.Controls.OfType(Of DataGridView)().FirstOrDefault()
                                       If g Is Nothing Then
                                           f.AcceptButton.PerformClick()
                                           Continue For
                                       End If
                                       ' SelectMany reads row by row, left to right. In VB,
                                       ' CStr(Nothing) compares equal to "", so both empty and
                                       ' Nothing cells are dropped.
                                       Previewed.AddRange(g.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)()).Select(Function(c) CStr(c.Value)).Where(Function(s) s <> ""))
                                       f.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            Return action()
        Finally
            timer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Opens a workbook the prints saved under Data\ExcelOut; callers dispose it with Using.
    ''' </summary>
    Private Function Saved(name As String) As ClosedXML.Excel.XLWorkbook
        Return New ClosedXML.Excel.XLWorkbook(Path.Combine(site, "Data", "ExcelOut", name))
    End Function

    Private Shared Function Rows(config As DevClassLib.ClassConfig) As DevClassLib.ClassConfig.TYPE_Config()
        ' Reads back rows 0 to GetRecordCount()-1 by index. CShort limits this to 32767 rows.
        Return Enumerable.Range(0, config.GetRecordCount()).Select(Function(i) config.Get_Back_Config(CShort(i))).ToArray()
    End Function

    ' ---- M01_Mail address book ----

    <Fact>
    Public Sub AddressBookEntryIsAddedChangedAndFoundByAnyWord()
        Dim mail As New DevClassLib.ClassMail
        Dim rec = mail.KeyD_Phone
        ' The record is cleared before its fields are set, then inserted under key M00000003.
        mail.PhoneClear(rec)
        rec.M01_RecordKey = "M00000003" : rec.M01_DelFlg = "0" : rec.M01_SerialNo = "3" : rec.M01_OfficeName = "南海電設"
        rec.M01_Tantou(0) = "森 健" : rec.M01_Mail(0) = "mori@localhost"
        mail.PhoneInsert(rec)
        Dim rs As New ADODB.Recordset
        ' PhoneUpdate_Open returns "OK" and opens rs on the row; PhoneUpdate then writes the
        ' changed record through it.
        Assert.Equal("OK", mail.PhoneUpdate_Open("M00000003", rs))
        rec.M01_Tantou(1) = "川口 進"
        mail.PhoneUpdate(rec, rs)
        mail.KeyTbl_Phone = {"川口"}
        ' Mode 17 with the word 川口 finds the office through its second contact person. The first
        ' person's mail is left unchanged by the update.
        mail.PhoneGetRows(17)
        Assert.Equal({"南海電設"}, mail.Back_Phone.Select(Function(p) p.M01_OfficeName.Trim()))
        Assert.Equal("mori@localhost", mail.Back_Phone(0).M01_Mail(0))
    End Sub

    <Fact>
    Public Sub AddressBookIsListedByReading()
        Dim mail As New DevClassLib.ClassMail
        ' Reading in mode 103 can show a message box, answered OK. The two people come back in
        ' this order.
        Ui.Answering("OK", Sub() mail.PhoneGetRows(103))
        Assert.Equal({"青山 恵", "高田 修"}, mail.Back_Phone.Select(Function(p) p.M01_TantouName.Trim()))
    End Sub

    ' ---- Masters ----

    <Fact>
    Public Sub DepartmentIsAddedListedOnItsFloorChangedAndRemoved()
        Dim dep As New DevClassLib.ClassDepart
        Dim d = dep.KeyD_Depart
        dep.DepartClear(d)
        d.M10_DepartCode = "0301" : d.M10_DepartName = "薬剤部" : d.M10_Line = 9 : d.M10_yobi1 = "1" : d.M10_DiagramAddress = "3F"
        dep.DepartInsert(d)
        ' codes is passed ByRef and filled by the call. With "0301" only the new department is
        ' listed in the combo, and the grid gets its headers.
        Dim combo As New ComboBox, grid As New DataGridView, codes As String() = Nothing
        Assert.Equal("OK", dep.Cmb_DepartSet(combo, grid, codes, "0301"))
        Assert.Equal({"薬剤部"}, combo.Items.Cast(Of Object)().Select(Function(x) CStr(x)))
        Assert.Equal("部署名", grid.Columns(1).HeaderText)
        Dim rs As New ADODB.Recordset
        Assert.Equal("OK", dep.DepartUpdate_Open("0301", rs))
        d.M10_DepartName = "薬局"
        dep.DepartUpdate(d, rs)
        Assert.Equal({"薬局"}, Query(site, "SELECT departname FROM M10_Depart WHERE departcode = '0301'"))
        Dim lock = "", address = ""
        ' lock and address are passed ByRef; address receives the diagram address 3F stored on
        ' insert.
        dep.diagramaddressGet("0301", lock, address)
        Assert.Equal("3F", address)
        ' After DepartDelete and DepartCompDelete only the three sample departments remain.
        Assert.Equal("OK", dep.DepartDelete("0301"))
        Assert.Equal("OK", dep.DepartCompDelete(3))
        Assert.Equal({"0000", "0101", "0102"}, Query(site, "SELECT departcode FROM M10_Depart ORDER BY departcode"))
    End Sub

    <Fact>
    Public Sub NewArrangeCodeFollowsTheCounter()
        ' The counter is kept in yobi2 of department 0000. The first call hands out 00000011 and
        ' stores it back as the last code issued.
        Assert.Equal("00000011", New DevClassLib.ClassDepart().GetNewArrangeCode())
        Assert.Equal({"00000011"}, Query(site, "SELECT yobi2 FROM M10_Depart WHERE departcode = '0000'"))
        ' Two terminals asking while a third writes get a code each.
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(site, "Data", "PhoneSearch.db"))
            db.Open()
            Call New Mono.Data.Sqlite.SqliteCommand("BEGIN IMMEDIATE", db).ExecuteNonQuery()
            ' ToArray runs the Select at once, so both tasks start while the lock is held.
            Dim asks = {1, 2}.Select(Function(i) Task.Run(Function() New DevClassLib.ClassDepart().GetNewArrangeCode())).ToArray()
            Threading.Thread.Sleep(1000)
            Call New Mono.Data.Sqlite.SqliteCommand("ROLLBACK", db).ExecuteNonQuery()
            Assert.True(Task.WaitAll(asks, 60000))
            Assert.Equal({"00000012", "00000013"}, asks.Select(Function(t) t.Result).OrderBy(Function(c) c))
        End Using
    End Sub

    <Fact>
    Public Sub RoomIsAddedChangedListedByFloorAndRemoved()
        Dim room As New DevClassLib.ClassRoom
        Dim r = room.KeyD_Room
        r.M02_delflg = "0" : r.M02_DepartCode = "0102" : r.M02_RoomCode = "R05" : r.M02_RoomName = "手術室"
        room.RoomInsert(r)
        Dim rs As New ADODB.Recordset
        Assert.Equal("OK", room.RoomUpdate_Open("0102", "R05", rs))
        r.M02_RoomName = "第1手術室" : r.M02_line = 4
        ' The yobi array is given 21 entries before the record is written back.
        ReDim r.M02_yobi(20)
        room.RoomUpdate(r, rs)
        room.RoomSelect(15, r)
        Assert.Equal({"第1診察室", "処置室", "第1手術室"}, room.Back_Room.Select(Function(x) x.M02_RoomName.Trim()))
        ' Mode 16 takes several departments as a quoted, comma-separated list in M02_DepartCode.
        r.M02_DepartCode = "'0102','0201'"
        room.RoomSelect(16, r)
        Assert.Equal({"第1手術室", "事務室"}, room.Back_Room.Select(Function(x) x.M02_RoomName.Trim()))
        Assert.Equal("OK", room.RoomDelete("0101"))
        ' After RoomDelete("0101") two rooms remain, listed by department code.
        Assert.Equal({"R05", "R01"}, Query(site, "SELECT Roomcode FROM M02_Room ORDER BY departcode"))
    End Sub

    ' Devices as an import or a device list makes them: a cleared record filled by column name.
    Private Shared Sub AddDevice(dev As DevClassLib.ClassDevArrange, code As String, depart As String, type As String, asset As String, address As String, Optional delflg As String = "0")
        ' Each "Name=value" is split at '=' and passed to DataGridView_DataSet, which sets the
        ' field named by the column. Only the text before a second '=' would be kept. All devices
        ' share Yobi3 本館3F.jpg, which IconCount_Floor counts.
        Dim d As DevClassLib.ClassDevArrange.Type_DevArrange = Nothing
        dev.DevArrangeClear(d)
        For Each f In {"ArrangeCode=" & code, "DepartCode=" & depart, "DeviceType=" & type, "DeviceCode=" & type & "01", "Assetno=" & asset, "Yobi5=" & address, "Yobi3=本館3F.jpg", "delflg=" & delflg}
            dev.DataGridView_DataSet(f.Split("="c)(0), f.Split("="c)(1), d)
        Next
        dev.DeviceInsert(d)
    End Sub

    <Fact>
    Public Sub FloorDevicesAreListedFilteredSortedAndTabled()
        Dim dev As New DevClassLib.ClassDevArrange
        AddDevice(dev, "00000021", "0301", "TL", "A-300", "10.0.3.2")
        AddDevice(dev, "00000022", "0302", "PC", "A-100", "10.0.3.1")
        AddDevice(dev, "00000023", "0302", "TL", "A-200", "10.0.4.1")
        Dim floor As DevClassLib.ClassDevArrange.Type_DevArrange() = Nothing, cnt As Short
        ' Reading for 0301 returns both TL devices, including the one under 0302. ExtractData
        ' keeps only type TL and passes telCnt and tel out ByRef.
        Assert.Equal("OK", dev.DevArrange_Mach("0301", Nothing, cnt, floor))
        Dim tel As DevClassLib.ClassDevArrange.Type_DevArrange() = Nothing, telCnt As Short
        dev.ExtractData(-1, {}, 0, {"TL"}, -1, {}, 0, cnt, floor, telCnt, tel)
        Dim sorted As DevClassLib.ClassDevArrange.Type_DevArrange() = Nothing
        ' Sort mode 1 puts A-200 ahead of A-300, and DataTable_Create keeps that order, with Yobi5
        ' as a column.
        dev.Data_Sort(1, telCnt, tel, sorted)
        Dim table = dev.DataTable_Create(sorted, telCnt)
        Assert.Equal({"A-200", "A-300"}, table.Rows.Cast(Of Data.DataRow)().Select(Function(x) CStr(x("assetno"))))
        Assert.Equal("10.0.4.1", table.Rows(0)("Yobi5"))
        Assert.Equal("OK", dev.DeviceGetRows(12, New DevClassLib.ClassDevArrange.Type_DevArrange With {.M01_DepartCode = "0302"}))
        Assert.Equal(2, dev.GetRecordCount())
        ' IpAddressGroup lists the addresses in ascending order. Empty ones are filtered out
        ' before the comparison.
        Assert.Equal("OK", dev.IpAddressGroup(10, Nothing))
        Assert.Equal({"10.0.3.1", "10.0.3.2", "10.0.4.1"}, dev.Back_DevArrange.Select(Function(x) x.M01_yobi(5).Trim()).Where(Function(a) a <> ""))
        ' Three devices are counted on 本館3F.jpg: the three just added.
        Assert.Equal(3, dev.IconCount_Floor("本館3F.jpg"))
    End Sub

    <Fact>
    Public Sub ImportedDeviceIsFoundByAssetOrAddressAndUpdated()
        Dim dev As New DevClassLib.ClassDevArrange
        AddDevice(dev, "00000021", "0301", "TL", "A-300", "10.0.3.2")
        Dim rs As New ADODB.Recordset
        ' The device is looked up by asset number and address. The row found becomes
        ' Back_DevArrange(0); it is edited by column name and written through rs.
        Assert.Equal("OK", dev.DeviceUpdate_Import_Open("A-300", "10.0.3.2", rs))
        Dim d = dev.Back_DevArrange(0)
        dev.DataGridView_DataSet("DeviceName", "受付電話", d)
        dev.DeviceUpdate(d, rs)
        Assert.Equal({"受付電話"}, Query(site, "SELECT devicename FROM M01_DevArrange WHERE arrangecode = '00000021'"))
    End Sub

    <Fact>
    Public Sub ImportLookupLeavesDeletedDevicesOut()
        Dim dev As New DevClassLib.ClassDevArrange
        AddDevice(dev, "00000024", "0301", "TL", "A-400", "10.0.3.9", "9")
        ' The address matches the deleted device but the asset does not, and the lookup returns
        ' NG.
        Assert.Equal("NG", dev.DeviceUpdate_Import_Open("A-999", "10.0.3.9", New ADODB.Recordset))
    End Sub

    <Fact>
    Public Sub DevicesAreMarkedDeletedAndRemoved()
        Dim dev As New DevClassLib.ClassDevArrange
        AddDevice(dev, "00000021", "0301", "TL", "A-300", "10.0.3.2")
        AddDevice(dev, "00000022", "0302", "PC", "A-100", "10.0.3.1")
        ' The flag becomes "9" first. DeviceDelete then removes the row, and DepartDeviceDelete
        ' removes what is left under 0302.
        Assert.Equal("OK", dev.DeviceDelflgUpdate("00000021", "9"))
        Assert.Equal({"9"}, Query(site, "SELECT delflg FROM M01_DevArrange WHERE arrangecode = '00000021'"))
        Assert.Equal("OK", dev.DeviceDelete("00000021"))
        Assert.Equal("OK", dev.DepartDeviceDelete("0302"))
        Assert.Equal({"0"}, Query(site, "SELECT count(*) FROM M01_DevArrange WHERE departcode LIKE '03%'"))
    End Sub

    <Fact>
    Public Sub NameIsAddedChangedAndDeleted()
        Dim names As New DevClassLib.ClassName
        Dim n = names.KeyD_Name
        names.NameClear(n)
        n.M09_namecode = "U003" : n.M09_namename = "鈴木 一" : n.M09_linkdivision1 = "pass3" : n.M09_namedivision = "K01" : n.M09_line = 3
        names.NameInsert(n)
        Dim rs As New ADODB.Recordset
        Assert.Equal("OK", names.NameUpdate_Open("U003", rs, "K01"))
        n.M09_namename = "鈴木 一郎"
        names.NameUpdate(n, rs)
        ' NameSelect(12) reads the division set on KeyD_Name and lists the three K01 names in line
        ' order.
        names.KeyD_Name.M09_namedivision = "K01"
        names.NameSelect(12)
        Assert.Equal({"山田 太郎", "佐藤 花子", "鈴木 一郎"}, names.Back_Name.Select(Function(x) x.M09_namename.Trim()))
        Assert.Equal("OK", names.NameDelete(3))
        Assert.Equal({"U001", "U002"}, Query(site, "SELECT namecode FROM M09_Name WHERE namedivision = 'K01'"))
    End Sub

    <Fact>
    Public Sub PhoneBookIsReadByDepartmentNamePostOccupationFloorAndType()
        Dim phone As New DevClassLib.ClassPhone
        phone.PhoneClear(phone.KeyD_Phone)
        ' Sets the search words, reads in the given mode and returns the trimmed PhoneBook values.
        ' Modes given Nothing read the KeyD_Phone fields set before them instead, and those
        ' settings stay for later reads.
        Dim read = Function(mode As Integer, keys As String()) As String()
                       phone.KeyTbl_Phone = keys
                       phone.PhoneGetRows(mode)
                       Return phone.Back_Phone.Select(Function(p) p.M01_PhoneBook.Trim()).ToArray()
                   End Function
        Assert.Equal({"林 由美", "鈴木 次郎", "渡辺 愛"}, read(111, {"総務"}))
        Assert.Equal({"松本 翔", "木村 さくら"}, read(121, {"松本", "木村"}))
        Assert.Equal({"佐藤 健"}, read(131, {"主任"}))
        phone.KeyD_Phone.M01_Occupation = "コメディカル"
        Assert.Equal({"佐藤 健", "田中 美咲"}, read(142, Nothing))
        phone.KeyD_Phone.M01_Syurui = "IP"
        Assert.Equal({"林 由美", "佐藤 健"}, read(24, Nothing))
        ' After the two-row read, GetPhone_UBound returns 1, the upper index.
        Assert.Equal(1, phone.GetPhone_UBound())
    End Sub

    <Fact>
    Public Sub JournalEntryIsCorrectedAndJournalFieldsAreChecked()
        Dim journal As New DevClassLib.ClassMainJournal
        journal.KeyD_Phone.M20_RecordKey = "P00000004"
        ' Mode 4 reads the entries for record P00000004. The second one, index 1, has journal key
        ' 00000003.
        Assert.Equal("OK", journal.PhoneGetRows(4))
        Dim entry = journal.Back_Phone(1)
        ' SetFieldData sets the field named "remarks" on the entry before it is written through
        ' rs.
        journal.SetFieldData("remarks", entry, "番号変更の依頼による")
        Dim rs As New ADODB.Recordset
        Assert.Equal("OK", journal.PhoneUpdate_Open(entry.M20_JnlRecordKey, rs))
        journal.PhoneUpdate(entry, rs)
        Assert.Equal({"番号変更の依頼による"}, Query(site, "SELECT remarks FROM M20_MainJournal WHERE jnlrecordkey = '00000003'"))
        ' ExistField reports whether the journal table has the named column.
        Assert.True(New DevClassLib.ClassPhJournal().ExistField("question"))
        Assert.False(New DevClassLib.ClassPhJournal().ExistField("kananame2"))
    End Sub

    ' ---- Config ----

    <Fact>
    Public Sub ConfigRowIsAddedNamedAndDeleted()
        Dim config As New DevClassLib.ClassConfig
        Dim row = config.KeyD_Config
        config.ConfigClear(row)
        row.M90_devicechange = "0" : row.M90_configname = "NewScreen" : row.M90_value = "設定" : row.M90_line = 80099
        config.ConfigInsert(row)
        ' ConfignameGroup loads the distinct config names, which Rows reads back.
        Assert.Equal("OK", config.ConfignameGroup())
        Assert.Contains("NewScreen", Rows(config).Select(Function(x) x.M90_configname))
        Assert.Equal("OK", config.ConfigDelete(80099))
        Assert.Empty(Query(site, "SELECT line FROM M90_Config WHERE configname = 'NewScreen'"))
    End Sub

    <Fact>
    Public Sub LayoutRowsAreSortedAndLookedUpByColumn()
        Dim config As New DevClassLib.ClassConfig
        config.KeyD_Config.M90_configname = "PhoneExportList"
        config.ConfigSelect(14, config.KeyD_Config)
        ' GetConfig_Cnt is used as an upper index. Dim sorted(cnt) has cnt+1 slots, and the six
        ' numbers asserted mean cnt is 5 here.
        Dim layout = Rows(config), cnt = config.GetConfig_Cnt()
        Dim sorted(cnt) As DevClassLib.ClassConfig.TYPE_Config
        ' Sorting positions 0 to cnt by Wid ascending gives the numbers in the order 0, 4, 1, 2,
        ' 5, 3.
        config.Data_Sort("Wid", SortOrder.Ascending, 0, cnt, layout, sorted)
        Assert.Equal({0D, 4D, 1D, 2D, 5D, 3D}, sorted.Select(Function(x) x.M90_number))
        Assert.Equal("項目名", config.Dat_Defalut("PhoneExportList", cnt, layout, 3))
        Assert.Equal("1", config.Dat_Defalut_SQL("PhoneExportList", 1, "SqlA", cnt, layout))
        Dim widths As Integer() = Nothing
        ' Widths are read from Wd in the column order given. Skip(1).Take(5).Reverse() compares
        ' widths(5) down to widths(1): 35, 45, 150, 30, 60.
        config.Row_ConfigIntCol("PhoneExportList", cnt, layout, "Wd", {0, 5, 4, 3, 2, 1}, widths)
        Assert.Equal({35, 45, 150, 30, 60}, widths.Skip(1).Take(5).Reverse())
        Assert.Equal("Excel列", config.DataGridView_Config("5", 5, cnt, layout, ""))
    End Sub

    <Fact>
    Public Sub ScreenSettingIsReadFromItsRowZeroOrDefaults()
        Dim config As New DevClassLib.ClassConfig
        config.KeyD_Config.M90_configname = "Phone"
        ' Mode 16 reads the Phone rows, so a screen's value comes from its own row. A screen with
        ' no row gets the default passed in, 9.75 for NoSuchScreen.
        config.ConfigSelect(16, config.KeyD_Config)
        Dim layout = Rows(config), cnt = config.GetConfig_Cnt()
        Dim text = "", size = 0, rate = 0D
        config.ConfigStr("PhoneExportList", cnt, layout, "値", "", text)
        Assert.Equal("設定", text)
        config.ConfigInt("PhoneKeySearch", cnt, layout, "Wd", 0, size)
        Assert.Equal(21, size)
        config.ConfigDec("NoSuchScreen", cnt, layout, "FontSize", 9.75D, rate)
        Assert.Equal(9.75D, rate)
    End Sub

    ' ---- Common helpers ----

    <Fact>
    Public Sub TextIsEncryptedDecryptedAndFormSettingsReadBack()
        Dim common As New DevClassLib.ClassCommon
        ' The encrypted text differs from the input and decrypts with the same key back to the
        ' original.
        Dim secret = common.EncryptString("内線1001", "key")
        Assert.NotEqual("内線1001", secret)
        Assert.Equal("内線1001", common.DecryptString(secret, "key"))
        Using f As New Form With {.Name = "LibraryForm", .Width = 640}
            ' All_UNload with "Close" stores the form's settings; Get_IniItem returns the width as
            ' the string "640".
            common.All_UNload(f, "Close")
            Assert.Equal("640", common.Get_IniItem("LibraryForm", "Width"))
        End Using
    End Sub

    <Fact>
    Public Sub CobolPicturesFormatNumbersAndCutText()
        Dim common As New DevClassLib.ClassCommon
        ' Z turns leading zeros into spaces and keeps the comma: 1234 in ZZ,ZZ9 gives " 1,234". S
        ' places the sign and 9 pads with zeros. Floating minus signs in ---9 put "-" next to the
        ' 5. A trailing "-" becomes a space for a positive value, and XX cuts text to two
        ' characters.
        Assert.Equal(" 1,234", common.Cobol_Format("1234", "ZZ,ZZ9"))
        Assert.Equal("-0012.50", common.Cobol_Format("-12.5", "S9999.99"))
        Assert.Equal("  -5", common.Cobol_Format("-5", "---9"))
        Assert.Equal("123 ", common.Cobol_Format("123", "999-"))
        Assert.Equal("電話", common.Cobol_Format("電話帳", "XX"))
    End Sub

    <Fact>
    Public Sub ProgressFormShowsTitleAndCount()
        ' With Proc_cnt2 and Proc_Max both 5, setting the value to 3 shows 3 in Lbl_Progress2 and
        ' 5 in Lbl_Progress4. Both properties read back what was set.
        Using p As New DevClassLib.Progress With {.Proc_cnt2 = 5, .Proc_Max = 5}
            Ui.Shown(p)
            p.TitleText = "出力中"
            p.ProgressValue = 3
            Assert.Equal("3", Ui.Find(Of Label)(p, "Lbl_Progress2").Text)
            Assert.Equal("5", Ui.Find(Of Label)(p, "Lbl_Progress4").Text)
            p.ProgressCountText = "3件"
            Assert.Equal("3件", p.ProgressCountText)
            Assert.Equal(3, p.ProgressValue)
        End Using
    End Sub

    ' ---- Excel prints ----

    <Fact>
    Public Sub DeviceLabelIsPreviewedWithTheConfiguredFields()
        Dim dev As New DevClassLib.ClassDevArrange
        dev.KeyD_DevArrange.M01_ArrangeCode = "00000001"
        dev.DeviceSelect(13, dev.KeyD_DevArrange)
        Dim config As New DevClassLib.ClassConfig
        config.KeyD_Config.M90_configname = "DevArrangeLabelPrint"
        config.ConfigSelect(14, config.KeyD_Config)
        ' Device 00000001 is printed with the DevArrangeLabelPrint layout. The preview grid lists
        ' heading and value pairs in layout order.
        Assert.Equal("OK", Accepting(Function() New DevClassLib.ClassExcel().Excel_LabelPrint("", dev.Back_DevArrange(0), config.GetConfig_Cnt(), Rows(config))))
        Assert.Equal({"配置コード", "00000001", "部署コード", "0101", "部屋コード", "R01", "機器コード", "TL01", "機器名", "内科"}, Previewed)
    End Sub

    <Fact>
    Public Sub IconLegendIsPreviewedWithGroupsUnderTheirHeading()
        ' The legend preview lists the headings first, then the grouped entries.
        Assert.Equal("OK", Accepting(Function() New DevClassLib.ClassExcel().Excel_UsageGuidePrint("", "0")))
        Assert.Equal({"電話", "TEL", "フロア", "FLOOR", "内線電話", "TEL", "内科", "総務課"}, Previewed)
    End Sub

    <Fact>
    Public Sub IconLegendGoesOnToNewPagesWithoutLosingIcons()
        ' The recursive CTE counts 1 to 71. It adds 71 rows I1..I71, one K1 heading row and 40
        ' rows M1..M40 under K1, which is more than one page holds.
        Query(site, "WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 71) " &
              "INSERT INTO M90_Config (devicechange, configname, number, value, remarks, line, yobi1, yobi3) " &
              "SELECT '1', 'DevIconLegend', 10 + i, '', 'I' || i, 81000 + i, '1', '' FROM n UNION ALL " &
              "SELECT '4', 'DevIconLegend', 100, '', 'K1', 81100, '2', 'K1' UNION ALL " &
              "SELECT '4', 'DevIconLegend', 100 + i, 'K1', 'M' || i, 81100 + i, '3', '' FROM n WHERE i <= 40")
        Accepting(Function() New DevClassLib.ClassExcel().Excel_UsageGuidePrint("", "0"))
        ' Except returning nothing means every remarks value, I, K and M rows alike, appears
        ' somewhere in the previews.
        Assert.Empty(Query(site, "SELECT remarks FROM M90_Config WHERE configname = 'DevIconLegend'").Except(Previewed))
    End Sub

    <Fact>
    Public Sub CountSheetIsSavedWithTotalsAsFormattedNumbers()
        Dim g = Grid({"部署", "合計", "PHS"}, {"内科", "3", "2"}, {"外科", "5", "4"}, {"計", "8", "6"})
        ' template_Cheack finds the template in Data\Excel by its wildcard name.
        Assert.EndsWith("集計表.xlsx", New DevClassLib.ClassExcel().template_Cheack(Path.Combine(site, "Data", "Excel"), "集計表.*"))
        ' The sheet is named 1F, with the title in row 1, № and the headers in row 2, and data
        ' from row 3. So 外科's total 5 is at (4,3), and the range A1:D5 spans title, header, three
        ' rows, № and three columns.
        Assert.Equal("OK", Accepting(Function() New DevClassLib.ClassExcel().Excel_Print("Cnt", "XslPath", "MS Gothic", 10, "1F", "", g, 2)))
        Using wb = Saved("(集計).xlsx")
            Dim ws = wb.Worksheet("1F")
            Assert.Equal({"1F", "№", "部署", "合計", "PHS"}, {ws.Cell(1, 1), ws.Cell(2, 1), ws.Cell(2, 2), ws.Cell(2, 3), ws.Cell(2, 4)}.Select(Function(c) c.GetString()))
            Assert.Equal(5.0, ws.Cell(4, 3).GetDouble())
            ' The total column and the PHS column get different number formats.
            Assert.Equal("0_);(0)", ws.Cell(4, 3).Style.NumberFormat.Format)
            Assert.Equal("#_);(0)", ws.Cell(3, 4).Style.NumberFormat.Format)
            Assert.Equal("A1:D5", ws.RangeUsed().RangeAddress.ToStringRelative())
        End Using
    End Sub

    <Fact>
    Public Sub ListWithDrawingIsSavedWithTheDrawingAndItsIcons()
        Dim g = Grid({"氏名", "内線"}, {"青木 太郎", "1001"})
        Dim config As New DevClassLib.ClassConfig
        config.KeyD_Config.M90_configname = "DevIconLegend"
        config.ConfigSelect(14, config.KeyD_Config)
        Dim drawing = Path.Combine(site, "Data", "DevArrangeJpegInput", "レイアウト.jpg")
        ' A drawing is given, so besides the 1F-内科 list the workbook gets a 1F-内科図面 sheet holding
        ' three pictures, with the legend labels in row 32.
        Assert.Equal("OK", Accepting(Function() New DevClassLib.ClassExcel().Excel_Print("Meisai", "XslPath", "MS Gothic", 10, "1F", "内科", g, 2, 1, drawing, "1", 0.5D, 0, 0, Rows(config), 1)))
        Using wb = Saved("(図面付一覧).xlsx")
            Dim draw = wb.Worksheet("1F-内科図面")
            Assert.Equal(3, draw.Pictures.Count)
            Assert.Equal(320, draw.Pictures.First().Width)
            Assert.Equal({"電話", "フロア"}, {draw.Cell("B32").GetString(), draw.Cell("G32").GetString()})
            Assert.Equal("青木 太郎", wb.Worksheet("1F-内科").Cell(3, 2).GetString())
        End Using
    End Sub

    <Fact>
    Public Sub FacilityAssetsListIsSavedWithAmountsFormatted()
        Dim g = Grid({"品名", "数量", "金額"}, {"電話機", "2", "24000"}, {"PHS", "3", "45000"})
        ' FacilityAssetsMeisai saves to 資産管理詳細一覧1.xlsx. Amounts get #,### and the used range A1:D4
        ' covers title, header and two rows.
        Assert.Equal("OK", Accepting(Function() New DevClassLib.ClassExcel().Excel_Print("FacilityAssetsMeisai", "XslPath", "MS Gothic", 10, "", "資産一覧", g, 2)))
        Using wb = Saved("資産管理詳細一覧1.xlsx")
            Dim ws = wb.Worksheet(1)
            Assert.Equal({"資産一覧", "№", "品名", "数量", "金額"}, {ws.Cell(1, 1), ws.Cell(2, 1), ws.Cell(2, 2), ws.Cell(2, 3), ws.Cell(2, 4)}.Select(Function(c) c.GetString()))
            Assert.Equal(45000.0, ws.Cell(4, 4).GetDouble())
            Assert.Equal("#,###", ws.Cell(4, 4).Style.NumberFormat.Format)
            Assert.Equal("A1:D4", ws.RangeUsed().RangeAddress.ToStringRelative())
        End Using
    End Sub
End Class
