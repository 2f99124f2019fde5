' A fresh copy of the sample site for each test: the Data folder and the settings file of
' 002_PhoneSearch, with the database built from its SQL, entered the way the program is started
' (from a folder four levels below the settings file).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSite
    Public ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(TestSite).Assembly.CodeBase).LocalPath), "..", "..", "..", ".."))

    ''' <summary>Copies the site into a new temporary folder, makes its run folder current and reads its settings.</summary>
    Public Function NewSite() As String
        Dim root = Path.Combine(Path.GetTempPath(), "phonesearch-" & Guid.NewGuid().ToString("N"))
        Dim source = Path.Combine(RepoRoot, "002_PhoneSearch")
        For Each f In Directory.GetFiles(Path.Combine(source, "Data"), "*", SearchOption.AllDirectories)
            If f.EndsWith(".db") Then Continue For
            Dim target = Path.Combine(root, "Data", f.Substring(Path.Combine(source, "Data").Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        File.Copy(Path.Combine(source, "DEFAULT_P.ini"), Path.Combine(root, "DEFAULT_P.ini"))
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(root, "Data", "PhoneSearch.db"))
            db.Open()
            For Each script In {"schema.sql"}.Concat(Directory.GetFiles(Path.Combine(source, "Data"), "seed*.sql").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n <> "seed.sql").ThenBy(Function(n) n, StringComparer.Ordinal))
                Using cmd As New Mono.Data.Sqlite.SqliteCommand(File.ReadAllText(Path.Combine(source, "Data", script)), db)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim run = Directory.CreateDirectory(Path.Combine(root, "src", "bin", "Debug", "net48")).FullName
        Directory.SetCurrentDirectory(run)
        Assert.Equal("OK", New DevClassLib.ClassCommon().Get_Defalut_Read("..\..\..\..\DEFAULT_P.ini"))
        Return root
    End Function

    ''' <summary>Runs a query on the site's database and returns the first column of each row.</summary>
    Public Function Query(root As String, sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(root, "Data", "PhoneSearch.db"))
            db.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, db), reader = cmd.ExecuteReader()
                While reader.Read()
                    result.Add(Convert.ToString(reader.GetValue(0)))
                End While
            End Using
        End Using
        Return result
    End Function
End Module
