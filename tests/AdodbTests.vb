' The ADODB stand-in's own rules that the data classes rely on.
Public Class AdodbTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own site from
    ''' NewSite, and Query reads the database back through it.
    ''' </summary>
    Private ReadOnly site As String = NewSite()

    Private Function Open() As ADODB.Connection
        Dim cnn As New ADODB.Connection
        cnn.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=..\..\..\..\Data\PhoneSearch.db;"
        cnn.Open()
        Return cnn
    End Function

    <Fact>
    Public Sub GetRowsGivesFieldByRowAndThrowsWhenEmpty()
        Dim cnn = Open()
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM M01_Phone WHERE kananame LIKE '[ア-イ]%' ORDER BY serialno", cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' Rows -1 takes every remaining row, and the array is indexed (field, row) in the order
        ' the names are given, with KanaName matching the kananame column: an upper bound of 1
        ' means two rows, and rows(1, 1) is the second row's serialno.
        Dim rows = rs.GetRows(-1, Type.Missing, New Object() {"KanaName", "serialno"})
        Assert.Equal(1, rows.GetUpperBound(1))
        Assert.Equal("イノウエ ハナコ", rows(0, 1))
        Assert.Equal(2D, CDec(rows(1, 1)))
        ' The first call left the recordset at its end, so this call finds no rows and throws.
        Assert.ThrowsAny(Of Exception)(Function() rs.GetRows(-1, Type.Missing, New Object() {"kananame"}))
        cnn.Close()
        Assert.ThrowsAny(Of Exception)(Sub() cnn.Close())
    End Sub

    <Fact>
    Public Sub UpdateWritesTheCurrentRowOnly()
        Dim cnn = Open()
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM M01_Phone WHERE delflg = '0' ORDER BY serialno", cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' MoveNext puts the cursor on the second row, so Update writes only that row's Depart and
        ' the first row keeps 内科.
        rs.MoveNext()
        rs.Fields("Depart").Value = "眼科"
        rs.Update()
        cnn.Close()
        Assert.Equal({"内科", "眼科"}, Query(site, "SELECT depart FROM M01_Phone WHERE serialno <= 2 ORDER BY serialno"))
    End Sub

    <Fact>
    Public Sub MissingDatabaseSaysNotFound()
        Dim cnn As New ADODB.Connection
        cnn.ConnectionString = "Data Source=..\..\..\..\Data\none.db;"
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() cnn.Open())
        Assert.Contains("見つかりません", ex.Message)
    End Sub
End Class
