' Tests of the inquiry jobs (PhoneContact, PhoneContactList, PhoneContactAns) on a copy of the sample site,
' each form opened as the program opens it; mail goes through the Outlook stand-in into a temp pickup folder.
Public Class InquiryTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own copy of the site from NewSite, and field initialisers run
    ''' before the constructor body, so the pickup folder already exists when New points
    ''' OUTLOOK_PICKUP_DIR at it.
    ''' </summary>
    Private ReadOnly site As String = NewSite()
    ''' <summary>
    ''' Directory.CreateDirectory returns the folder's DirectoryInfo even when it already exists,
    ''' and FullName gives the absolute path that the environment variable and Mails both use.
    ''' </summary>
    Private ReadOnly pickup As String = Directory.CreateDirectory(Path.Combine(site, "MailPickup")).FullName

    ''' <summary>
    ''' xUnit builds a new instance for every test. Ui.Answered is reached through the type, not an
    ''' instance, so it outlives the instance and is emptied here; assertions on it then see only
    ''' this test's messages.
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("OUTLOOK_PICKUP_DIR", pickup)
        Ui.Answered.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms stay in Application.OpenForms after a test, so each one is closed here. ToList
        ' copies the collection first, because closing a form removes it from OpenForms while the
        ' loop runs.
        Environment.SetEnvironmentVariable("OUTLOOK_PICKUP_DIR", Nothing)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ' Each mail in the pickup folder with its base64 parts (text and attachments) decoded.
    Private Function Mails() As String()
        ' Each .eml file is split at blank lines (CRLF CRLF). A block whose trimmed text holds
        ' only base64 characters and line breaks is decoded as UTF-8; any other block, such as
        ' headers with colons and spaces, is kept as it is. The blocks are joined with no
        ' separator, so Assert.Contains can find Japanese body text and attachment contents in the
        ' result.
        Return Directory.GetFiles(pickup, "*.eml").Select(Function(f) String.Concat(File.ReadAllText(f).Split({vbCrLf & vbCrLf}, StringSplitOptions.None).Select(
            Function(p) If(Text.RegularExpressions.Regex.IsMatch(p.Trim(), "^[A-Za-z0-9+/=\r\n]+$"), Text.Encoding.UTF8.GetString(Convert.FromBase64String(p.Trim())), p)))).ToArray()
    End Function

    ' The inquiry form as BtnContact opens it, filled in; file is the attachment.
    Private Function Contact(file As String, Optional question As String = "電話が鳴らない。") As PhoneSearch.PhoneContact
        ' The form is stored in MainProc.cPhoneContact before it is filled, as the button stores
        ' it. A successful send sets that field back to Nothing, which the send test checks.
        PhoneSearch.MainProc.cPhoneContact = Ui.Shown(New PhoneSearch.PhoneContact)
        Dim f = PhoneSearch.MainProc.cPhoneContact
        Ui.Find(Of ComboBox)(f, "CmbDepart").Text = "総務課"
        ' Txt119 is the name field, because emptying it gives the 氏名 required message. Txt104 is
        ' joined to it as "山田 太郎(3001)" in the saved journal row.
        Ui.Find(Of TextBox)(f, "Txt119").Text = "山田 太郎"
        Ui.Find(Of TextBox)(f, "Txt104").Text = "3001"
        Ui.Find(Of ComboBox)(f, "CmbContactDiv").Text = "故障"
        Ui.Find(Of TextBox)(f, "Txt103").Text = question
        Ui.Find(Of TextBox)(f, "TxtFilePath").Text = file
        Return f
    End Function

    Private Function List() As PhoneSearch.PhoneContactList
        ' "U001" is the user the list writes under; it comes back as updateid after cell edits and
        ' answer saves.
        PhoneSearch.MainProc.cPhoneContactList = Ui.Shown(New PhoneSearch.PhoneContactList("U001"))
        Return PhoneSearch.MainProc.cPhoneContactList
    End Function

    ' Under the project's fonts.conf a button in the default font (as a message box's) and the form's 参照
    ' button show their captions: inside the border, not only the face colour.
    <Fact>
    Public Sub ButtonsShowTheirCaptions()
        ' Two buttons are checked: a new Button in the default font and BtnFile on the inquiry
        ' form. InkIn looks only inside the client rectangle shrunk by 3 px on each side, so a
        ' drawn border alone cannot pass; b.Text names the button that fails.
        For Each b In {New Button With {.Text = "OK"}, Ui.Find(Of Button)(Contact(""), "BtnFile")}
            Assert.True(Ui.InkIn(b, Drawing.Rectangle.Inflate(b.ClientRectangle, -3, -3)), b.Text)
        Next
    End Sub

    <Fact>
    Public Sub ContactPreviewAndSendSavesMailsAndCopiesTheAttachment()
        ' The attachment is written inside the site. Its content is then checked twice: in the
        ' copy under Data\DevArrangeAttachment and in the decoded mail.
        Dim doc = Path.Combine(site, "図面.txt")
        File.WriteAllText(doc, "添付の中身")
        Dim f = Contact(doc)
        Assert.Equal({"問い合わせ"}, f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        ' The preview fills LblAddress and LblTitle. The title appends the contact division 故障 in
        ' full-width brackets.
        f.Pf_OK.PerformClick()
        Assert.Equal("helpdesk@localhost", f.LblAddress.Text)
        Assert.Equal("電話問い合わせ（故障）", f.LblTitle.Text)
        ' The send shows a message box. Answering is given the button to press and the click to
        ' run, and each shown message lands in Ui.Answered as "caption: text", as the assertion
        ' further down shows.
        Ui.Answering("OK", Sub() f.Pf_send.PerformClick())
        ' The site starts with journal records 1 to 3, so recordkey > 3 selects only the new row,
        ' numbered 4. yobi10 holds the send state 送信 and yobi11 holds the attachment's file name
        ' without its folder.
        Assert.Equal({"4|送信|図面.txt|総務課|山田 太郎(3001)|phone@localhost"},
                     Query(site, "SELECT recordkey||'|'||yobi10||'|'||yobi11||'|'||iraidepart||'|'||iraimanager||'|'||mailaddress FROM M60_PhJournal WHERE recordkey > 3"))
        Assert.Equal("添付の中身", File.ReadAllText(Path.Combine(site, "Data", "DevArrangeAttachment", "図面.txt")))
        Dim mail = Assert.Single(Mails())
        Assert.Contains("To: helpdesk@localhost", mail)
        Assert.Contains("【問合せ内容】" & vbCrLf & "電話が鳴らない。", mail)
        Assert.Contains("添付の中身", mail)
        Assert.Contains("送信処理: 正常に送信されました。終了します。", Ui.Answered)
        ' After a successful send the form clears its own MainProc field.
        Assert.Null(PhoneSearch.MainProc.cPhoneContact)
    End Sub

    <Fact>
    Public Sub ContactPreviewStopsOnAMissingRequiredFieldOrATooLongQuestion()
        ' The question has 501 characters, one over the 500 limit. The first click, with Txt119
        ' empty, stops on the name alone. The second click stops on the length, and the message
        ' reports the current count.
        Dim f = Contact("", New String("あ"c, 501))
        Ui.Find(Of TextBox)(f, "Txt119").Text = ""
        Ui.Answering("OK", Sub() f.Pf_OK.PerformClick())
        Ui.Find(Of TextBox)(f, "Txt119").Text = "山田"
        Ui.Answering("OK", Sub() f.Pf_OK.PerformClick())
        Assert.Equal({"入力チェック: 氏名は必須入力項目です。", "入力チェック: 問合せ内容の文字数は500文字以下です。文字数を減らして下さい。" & vbCrLf & "（現在 501 文字）"}, Ui.Answered)
        ' Neither click gets past the checks, so the preview panel never opens.
        Assert.False(f.Pnl_Contact.Visible)
    End Sub

    <Fact>
    Public Sub ContactNamesNoStoredCopyWhenTheCopyFails()
        ' yobi13 of the PhoneContact config names the attachment folder. Here it is "blocked", and
        ' a plain file already holds that name under Data, so the copy cannot be made.
        Query(site, "UPDATE M90_Config SET yobi13 = 'blocked' WHERE configname = 'PhoneContact'")
        File.WriteAllText(Path.Combine(site, "Data", "blocked"), "")   ' a file where the attachment folder goes
        Dim doc = Path.Combine(site, "a.txt")
        File.WriteAllText(doc, "x")
        Dim f = Contact(doc)
        f.Pf_OK.PerformClick()
        Ui.Answering("OK", Sub() f.Pf_send.PerformClick())
        ' The record is still saved as 送信, but yobi11 stays empty, so it names no stored copy.
        Assert.Equal({"送信|"}, Query(site, "SELECT yobi10||'|'||yobi11 FROM M60_PhJournal WHERE recordkey = 4"))
    End Sub

    <Fact>
    Public Sub ListSendsUnsentInquiriesForTheirSenders()
        ' Once the list is open, records 1 to 3 all read 送信. Any mail that opening the list
        ' produced is deleted, so the later counts start from zero.
        Dim l = List()
        Assert.Equal({"1|送信", "2|送信", "3|送信"}, Query(site, "SELECT recordkey||'|'||yobi10 FROM M60_PhJournal ORDER BY recordkey"))
        For Each m In Directory.GetFiles(pickup)
            File.Delete(m)
        Next
        ' Record 9 puts a path in yobi2 that is not there in this site, and names the stored copy
        ' a.txt in yobi11. The mail containing 写し shows that the stored copy is the file attached.
        File.WriteAllText(Path.Combine(site, "Data", "DevArrangeAttachment", "a.txt"), "写し")
        Query(site, "INSERT INTO M60_PhJournal (delflg, recordkey, iraidepart, question, yobi1, yobi2, yobi10, yobi11, adddate) VALUES ('0', 9, '外科', '鳴らない', '故障', 'C:\a.txt', '未送信', 'a.txt', '2020/01/01')")
        ' The run sends each row still marked 未送信. It adds the proxy-send note, flips the row to
        ' 送信 and reports the success count in TxtMsg.
        l.BtnAutoSend.PerformClick()
        Dim mail = Assert.Single(Mails())
        Assert.Contains("※管理者による代理送信", mail)
        Assert.Contains("写し", mail)
        Assert.Equal({"送信"}, Query(site, "SELECT yobi10 FROM M60_PhJournal WHERE recordkey = 9"))
        Assert.Contains("送信成功： 1 件", l.TxtMsg.Text)
        ' A click that the run's DoEvents lets in while it sends sends nothing a second time.
        Query(site, "INSERT INTO M60_PhJournal (delflg, recordkey, iraidepart, question, yobi1, yobi10, adddate) VALUES ('0', 10, '外科', 'a', '故障', '未送信', '2020/01/01'), ('0', 11, '外科', 'b', '故障', '未送信', '2020/01/01'), ('0', 12, '外科', 'c', '故障', '未送信', '2020/01/01')")
        ' BeginInvoke queues a second click that runs only when messages are pumped, which happens
        ' inside the first run's DoEvents. With records 10 to 12 unsent, 4 mails in all (one
        ' earlier, three now) means none was sent twice.
        l.BeginInvoke(Sub() l.BtnAutoSend.PerformClick())
        Ui.Answering("OK", Sub() l.BtnAutoSend.PerformClick())
        Assert.Equal(4, Mails().Length)
    End Sub

    <Fact>
    Public Sub ListShowsInquiriesSinceTheDateHidesDoneOnesAndSavesCellEdits()
        Query(site, "UPDATE M90_Config SET yobi2 = '8' WHERE configname = 'PhoneContactList' AND line = 401")
        Dim g = List().GridView1
        ' Rows come newest key first: 3, 2, 1.
        Assert.Equal({"3", "2", "1"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
        ' Ticking the unprocessed-only box hides record 1, which the sample marks done.
        PhoneSearch.MainProc.cPhoneContactList.CheckBox1.Checked = True
        Assert.Equal({"3", "2"}, g.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(0).Value)))
        ' Moving the date two days back reloads the grid, leaving only record 3 on or after that
        ' date.
        PhoneSearch.MainProc.cPhoneContactList.DateTimePicker1.Value = Today.AddDays(-2)
        Assert.Equal({"3"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
        ' Leaving column 7 commits the edit. The answer is saved at once with the list's user as
        ' updateid.
        g.CurrentCell = g(7, 0)
        g.EditingControl.Text = "対応済み"
        g.CurrentCell = g(8, 0)
        Assert.Equal({"対応済み|U001"}, Query(site, "SELECT answer||'|'||updateid FROM M60_PhJournal WHERE recordkey = 3"))
        ' A failed update is reported.
        Query(site, "CREATE TRIGGER fail BEFORE UPDATE ON M60_PhJournal BEGIN SELECT RAISE(ABORT, 'busy'); END")
        g.CurrentCell = g(7, 0)
        g.EditingControl.Text = "再確認"
        Ui.Answering("OK", Sub() g.CurrentCell = g(8, 0))
        Assert.Contains(Ui.Answered, Function(a) a.Contains("問合せデータの更新に失敗しました"))
        ' At 50% the 8 px No column is below the minimum width: the failure is shown, and so is the list.
        Ui.Answering("OK", Sub() PhoneSearch.MainProc.cPhoneContactList.Cmb_DispScaling.SelectedItem = "50%")
        Assert.Contains(Ui.Answered, Function(a) a.Contains("表示倍率の変更に失敗しました"))
        ' The grid stays visible after the failed rescale.
        Assert.True(g.Visible)
    End Sub

    <Fact>
    Public Sub ListFiltersAColumnFromARightClickOnItsHeader()
        Query(site, "UPDATE M60_PhJournal SET yobi3 = '済' WHERE recordkey = 3")
        Query(site, "UPDATE M90_Config SET yobi1 = '11' WHERE configname = 'PhoneContactList' AND line = 410")
        Dim l = List()
        ' Column 10 is a gap in the positions, with no value in its cells: its items are select-all and blank.
        Dim r = l.GridView1.GetCellDisplayRectangle(9, -1, False)
        ' Row -1 is the header, so the click lands 5 px inside column index 9's header.
        ' OnMouseClick is protected, so Ui.Raise is used to call it.
        Ui.Raise(l.GridView1, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + 5, 0))
        Assert.Equal({"（すべて選択）", "（空白）"}, l.FilterTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        r = l.GridView1.GetCellDisplayRectangle(5, -1, False)
        ' A right click on column index 5's header opens PnlFilter with that column's values.
        ' Unticking 故障 and applying leaves records 1 and 2; they are sorted because display order
        ' is not fixed here.
        Ui.Raise(l.GridView1, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + 5, 0))
        Assert.True(l.PnlFilter.Visible)
        l.FilterTreeView.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "故障").Checked = False
        l.BtnFilterDisp.PerformClick()
        Assert.Equal({"1", "2"}, l.GridView1.Rows.Cast(Of DataGridViewRow).Where(Function(x) x.Visible).Select(Function(x) CStr(x.Cells(0).Value)).OrderBy(Function(x) x))
        ' The filter still holds after the unprocessed-only box drops the done rows 3 and 1.
        l.CheckBox1.Checked = True
        Assert.Equal({"2"}, l.GridView1.Rows.Cast(Of DataGridViewRow).Where(Function(x) x.Visible).Select(Function(x) CStr(x.Cells(0).Value)))
    End Sub

    <Fact>
    Public Sub ListSavesTheEditedRecipientWhenClosing()
        Dim l = List()
        ' The address is edited only after BtnEditAddress. On close a Yes/No question appears, and
        ' Yes writes the address to yobi11 of the PhoneContact config.
        l.BtnEditAddress.PerformClick()
        l.TxtAddress.Text = "desk@localhost"
        Ui.Answering("Yes", Sub() l.Close())
        Assert.Equal({"desk@localhost"}, Query(site, "SELECT yobi11 FROM M90_Config WHERE configname = 'PhoneContact'"))
    End Sub

    ' A double-click on a list row opens the answer form on that inquiry.
    Private Function Answer(row As Integer) As PhoneSearch.PhoneContactAns
        ' OnCellMouseDoubleClick is protected, so it is invoked through reflection: column 2, the
        ' given row, a left button with two clicks. The list then sets MainProc.cPhoneContactAns,
        ' which is shown and returned.
        Dim g = List().GridView1
        GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g,
            {New DataGridViewCellMouseEventArgs(2, row, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})
        Return Ui.Shown(PhoneSearch.MainProc.cPhoneContactAns)
    End Function

    <Fact>
    Public Sub AnswerSavesTheRecordAsTheUserAndRefreshesTheList()
        ' Rows are newest first, so row 1 is record 2.
        Dim a = Answer(1)
        Assert.Equal("PHSの番号を変更したい。", Ui.Find(Of TextBox)(a, "TxtQuestion").Text)
        Ui.Find(Of TextBox)(a, "TxtAnswer").Text = "変更しました。"
        Ui.Answering("OK", Sub() a.BtnSave.PerformClick())
        ' Saving writes the answer and the list's user and leaves the send state 送信. It also
        ' refreshes the grid cell, and closing the form clears cPhoneContactAns.
        Assert.Equal({"変更しました。|U001|送信"}, Query(site, "SELECT answer||'|'||updateid||'|'||yobi10 FROM M60_PhJournal WHERE recordkey = 2"))
        Assert.Equal("変更しました。", PhoneSearch.MainProc.cPhoneContactList.GridView1(7, 1).Value)
        Assert.Null(PhoneSearch.MainProc.cPhoneContactAns)
    End Sub

    <Fact>
    Public Sub AnswerAddsTheRecordAgainWhenItHasGone()
        Dim a = Answer(1)
        ' While the form is open, record 2 is marked deleted and its addid is blanked. The save
        ' then adds a fresh row with the same key, delflg 0 and addid U001, and keeps the deleted
        ' row.
        Query(site, "UPDATE M60_PhJournal SET delflg = '1', addid = '' WHERE recordkey = 2")
        Ui.Answering("OK", Sub() a.BtnSave.PerformClick())
        Assert.Equal({"1|", "0|U001"}, Query(site, "SELECT delflg||'|'||ifnull(addid, '') FROM M60_PhJournal WHERE recordkey = 2 ORDER BY delflg DESC"))
    End Sub

    <Fact>
    Public Sub AnswerFileButtonStartsInTheDocumentsFolder()
        ' This config row adds a BtnFile button to the answer form with 連携:FILESEARCH and the
        ' target TxtAnswer.
        Query(site, "INSERT INTO M90_Config (devicechange, configname, number, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi21, yobi22) VALUES ('0', 'PhoneContactAns1', 15, 35160, 'Button', 'BtnFile', '参照', '20', '430', '90', '25', '連携:FILESEARCH', 'TxtAnswer')")
        Dim a = Answer(1)
        ' The WinForms timer ticks on the UI thread while the dialog runs its modal loop. It
        ' presses Cancel on the first modal form, so PerformClick can return.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(d) d.Modal)?.CancelButton?.PerformClick()
        t.Start()
        Ui.Find(Of Button)(a, "BtnFile").PerformClick()
        t.Stop()
        ' The dialog's initial folder must be the user's Documents folder.
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), a.OpenFileDialog1.InitialDirectory)
    End Sub

    <Fact>
    Public Sub ListTakesTheInputModeFromTheConfigOfTheColumnEntered()
        ' The config rows numbered 1 and 8 get different yobi1 values, so the IME mode set on
        ' entering column 0 shows which row was read.
        Query(site, "UPDATE M90_Config SET yobi1 = CASE number WHEN 1 THEN '8' ELSE '1' END WHERE configname = 'PhoneContactList' AND number IN (1, 8)")
        Dim g = List().GridView1
        g.CurrentCell = g(0, 1)
        Assert.Equal(ImeMode.On, g.ImeMode)
    End Sub

End Class
