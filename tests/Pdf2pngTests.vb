' Tests of pdf2png (003_pdf2png): its own Main, on small PDFs written here (pages 200 x 100 points, a blue box).
Public Class Pdf2pngTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance works in its own new folder under the temp path. Dispose deletes the
    ''' folder and everything in it.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "pdf2png-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Writes a minimal PDF by hand. Object 1 is the catalog and object 2 the page tree, which is
    ''' filled in after the loop once the page objects are known. Each page adds a content stream
    ''' and then a page object. With one page, the stream is object 3 and the page is object 4:
    ''' /Contents 3 0 R, Kids [4 0 R].
    ''' </summary>
    Private Function MakePdf(name As String, pages As Integer) As String
        Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", ""}
        Dim kids As New List(Of String)
        ' This sets the fill colour to blue and fills x 10–90, y 10–40 in PDF space, measured up
        ' from the bottom. In a 200 x 100 image that covers rows 60–90 from the top, so pixel (50,
        ' 75) is blue and (150, 20) is white.
        Dim box = "0 0 1 rg 10 10 80 30 re f"
        For i = 1 To pages
            objs.Add("<< /Length " & box.Length & " >>" & vbLf & "stream" & vbLf & box & vbLf & "endstream")
            objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 200 100] /Contents " & objs.Count & " 0 R >>")
            kids.Add(objs.Count & " 0 R")
        Next
        objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & pages & " >>"
        Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
        ' The xref table has the free entry 0 and then one entry per object. Each offset is taken
        ' before that object is appended, as ten digits.
        Dim xref As New Text.StringBuilder("xref" & vbLf & "0 " & objs.Count + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For i = 0 To objs.Count - 1
            xref.Append(pdf.Length.ToString("D10") & " 00000 n " & vbLf)
            pdf.Append(i + 1 & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
        Next
        ' pdf.Length is read before this Append, so startxref points at the start of the xref
        ' table.
        pdf.Append(xref.ToString() & "trailer << /Size " & objs.Count + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & pdf.Length & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(Path.Combine(dir, name), pdf.ToString())
        Return Path.Combine(dir, name)
    End Function

    ' Runs pdf2png's Main in the output folder (it writes into the current directory) and returns what it printed.
    Private Function RunMain(ParamArray args As String()) As String
        ' Main is static and not public, so it is found by reflection in the pdf2png assembly.
        Dim main = Reflection.Assembly.Load("pdf2png").GetType("pdf2png.Program").GetMethod("Main", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim oldDir = Environment.CurrentDirectory, oldOut = Console.Out, out As New StringWriter
        Environment.CurrentDirectory = dir
        Console.SetOut(out)
        ' The console and the current directory are restored in Finally, even when Main throws.
        Try
            main.Invoke(Nothing, New Object() {args})
        Finally
            Console.SetOut(oldOut)
            Environment.CurrentDirectory = oldDir
        End Try
        Return out.ToString()
    End Function

    <Fact>
    Public Sub NoArgumentPrintsUsage()
        Assert.StartsWith("Usage : pdf2png <option> <pdf file name>", RunMain())
    End Sub

    <Fact>
    Public Sub OnePagePdfRendersToNamePng()
        RunMain(MakePdf("plan.pdf", 1))
        Using img As New System.Drawing.Bitmap(Path.Combine(dir, "plan.png"))
            Assert.Equal(New System.Drawing.Size(200, 100), img.Size)
            Assert.Equal(System.Drawing.Color.Blue.ToArgb(), img.GetPixel(50, 75).ToArgb())
            Assert.Equal(System.Drawing.Color.White.ToArgb(), img.GetPixel(150, 20).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ThreePagePdfWritesNumberedPngs()
        RunMain(MakePdf("plan.pdf", 3))
        ' A multi-page PDF gives one file per page, numbered from _000. Names are sorted
        ' ordinally.
        Assert.Equal({"plan.pdf", "plan_000.png", "plan_001.png", "plan_002.png"}, Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub FormatOneWritesJpeg()
        RunMain("-f", "1", MakePdf("plan.pdf", 1))
        Using img = System.Drawing.Image.FromFile(Path.Combine(dir, "plan.jpg"))
            Assert.Equal(System.Drawing.Imaging.ImageFormat.Jpeg, img.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub RatioScalesSize()
        RunMain("-r", "2", MakePdf("plan.pdf", 1))
        Using img = System.Drawing.Image.FromFile(Path.Combine(dir, "plan.png"))
            Assert.Equal(New System.Drawing.Size(400, 200), img.Size)
        End Using
        ' The ratio is written with a dot (as the usage says) also where the machine's locale uses a comma.
        Dim oldCulture = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, so "0.5" must still halve 200 x 100 to 100 x 50.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            RunMain("-r", "0.5", MakePdf("half.pdf", 1))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        End Try
        Using img = System.Drawing.Image.FromFile(Path.Combine(dir, "half.png"))
            Assert.Equal(New System.Drawing.Size(100, 50), img.Size)
        End Using
    End Sub
End Class
