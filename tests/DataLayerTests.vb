' DevClassLib's data classes on the sample database, through the ADODB stand-in.
Public Class DataLayerTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so NewSite runs once per test, and site is the
    ''' folder that Query reads the database from.
    ''' </summary>
    Private ReadOnly site As String = NewSite()

    <Fact>
    Public Sub ScreenConfigIsRead()
        Dim config As New DevClassLib.ClassConfig
        config.KeyD_Config.M90_configname = "PhoneKeySearch"
        ' Only an "NG" result counts as failure here. The loaded row is then read from the first
        ' entry of Get_Back_Config, whose yobi41 must hold the two states joined by "|".
        Assert.NotEqual("NG", config.ConfigSelect(14, config.KeyD_Config, ""))
        Assert.Equal("使用中|公開", config.Get_Back_Config(0).M90_yobi41.Trim())
    End Sub

    <Fact>
    Public Sub KanaRangeListsThatRowOnly()
        Dim phone As New DevClassLib.ClassPhone
        ' A bracketed kana range is the search key. Exactly the two sample readings that begin
        ' between カ and コ must come back, in this order.
        phone.KeyD_Phone.M01_KanaName = "[カ-コ]"
        Assert.Equal("OK", phone.PhoneGetRows(15))
        Assert.Equal({"カトウ イチロウ", "キムラ サクラ"}, phone.Back_Phone.Select(Function(p) p.M01_KanaName.Trim()).ToArray())
    End Sub

    <Fact>
    Public Sub InsertedPhoneIsUpdatedAndReadBack()
        Dim phone As New DevClassLib.ClassPhone
        Dim rec = phone.KeyD_Phone
        ' rec is cleared before only the record key, delete flag, serial number, name, reading and
        ' department are filled in for the insert.
        phone.PhoneClear(rec)
        rec.M01_RecordKey = "P00000100" : rec.M01_DelFlg = "0" : rec.M01_SerialNo = "100"
        rec.M01_PhoneBook = "新規 太郎" : rec.M01_KanaName = "シンキ タロウ" : rec.M01_Depart = "内科"
        phone.PhoneInsert(rec)
        Dim rs As New ADODB.Recordset
        ' PhoneUpdate_Open must return OK and fill rs before PhoneUpdate writes the changed
        ' department through it. The check then reads the table directly with Query rather than
        ' through the class.
        Assert.Equal("OK", phone.PhoneUpdate_Open("P00000100", rs))
        rec.M01_Depart = "外科"
        phone.PhoneUpdate(rec, rs)
        Assert.Equal({"外科"}, Query(site, "SELECT depart FROM M01_Phone WHERE recordkey = 'P00000100'"))
    End Sub

    ' With SQL Server settings in the ini file, the connection opens and the screen config can be read.
    <Fact>
    Public Sub SqlServerSettingsConnectToTheNamedCatalog()
        ' The ini selects SQL Server settings, but its catalog is the sample database path,
        ' relative to the test's working folder.
        File.WriteAllLines(Path.Combine(site, "DEFAULT_P.ini"), {"DBNAME=SQLSV", "ConnecProvider=SQLOLEDB;", "ConnecDataTypeCompatibility=80;", "ConnecDataSource=localhost;", "ConnecInitialCatalog=..\..\..\..\Data\PhoneSearch.db;", "ConnecUserID=sa;", "ConnecPassword=;"})
        ' The same relative path is passed, so the ini just written is the one loaded before the
        ' config read is repeated.
        Assert.Equal("OK", New DevClassLib.ClassCommon().Get_Defalut_Read("..\..\..\..\DEFAULT_P.ini"))
        ScreenConfigIsRead()
    End Sub

    <Fact>
    Public Sub UserIsFoundByCodeAndDivision()
        Dim names As New DevClassLib.ClassName
        names.KeyD_Name.M09_namecode = "U001"
        names.KeyD_Name.M09_namedivision = "K01"
        ' The lookup needs both code and division. The first result's M09_linkdivision1 must then
        ' be pass1 once padding is trimmed.
        Assert.Equal("OK", names.NameSelect(13))
        Assert.Equal("pass1", names.Get_Back_Name(0).M09_linkdivision1.Trim())
    End Sub
End Class
