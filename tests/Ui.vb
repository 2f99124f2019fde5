' Drives the program's windows in tests: shows a form and answers the message boxes it opens.
Public Module Ui
    ''' <summary>Texts of the message boxes answered so far (caption and message).</summary>
    Public ReadOnly Answered As New List(Of String)

    ''' <summary>Runs action; each message box it opens is answered with the named button (OK, Yes, No, Cancel).</summary>
    Public Sub Answering(button As String, action As Action)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub() AnswerOpenBoxes(button)
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
    End Sub

    Private Sub AnswerOpenBoxes(button As String)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Answered.Add(f.Text & ": " & If(msg Is Nothing, "", CStr(msg.GetValue(f))))
            For Each c In f.Controls.OfType(Of Button)()
                If c.Text.Replace("&", "") = button Then c.PerformClick()
            Next
        Next
    End Sub

    ''' <summary>Calls the target's protected On... method, as a real event does, and lets it run.</summary>
    Public Sub Raise(target As Object, onEvent As String, e As EventArgs)
        target.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the menu item with that text, or else the first one starting with it (Mono's PerformClick raises no ItemClicked).</summary>
    Public Sub Choose(menu As ToolStrip, text As String)
        Dim items = menu.Items.Cast(Of ToolStripItem)()
        Raise(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(If(items.FirstOrDefault(Function(i) i.Text = text), items.First(Function(i) i.Text.StartsWith(text)))))
    End Sub

    ''' <summary>A left press on the grid's cell, which makes it the current cell.</summary>
    Public Sub Press(grid As DataGridView, col As Integer, row As Integer)
        Dim r = grid.GetCellDisplayRectangle(col, row, False)
        Raise(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 3, r.Y + 3, 0))
    End Sub

    ''' <summary>Shows the form and lets it finish loading.</summary>
    Public Function Shown(Of T As Form)(form As T) As T
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Whether the control, painted into a bitmap, shows ink (a dark pixel) inside area, 2 pixels in from its edges.</summary>
    Public Function InkIn(control As Control, area As Drawing.Rectangle) As Boolean
        Using bmp As New Drawing.Bitmap(control.Width, control.Height)
            control.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, control.Width, control.Height))
            Return Enumerable.Range(area.Left + 2, area.Width - 4).Any(Function(x) Enumerable.Range(area.Top + 2, area.Height - 4).Any(Function(y) bmp.GetPixel(x, y).GetBrightness() < 0.5))
        End Using
    End Function

    ''' <summary>A grid with these column headers and rows, as the Excel outputs are handed one.</summary>
    Public Function Grid(headers As String(), ParamArray rows As String()()) As DataGridView
        Dim g As New DataGridView With {.AllowUserToAddRows = False}
        For Each h In headers
            g.Columns.Add(h, h)
        Next
        For Each r In rows
            g.Rows.Add(r)
        Next
        Return g
    End Function

    ''' <summary>The control of that name anywhere on the form.</summary>
    Public Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function
End Module
