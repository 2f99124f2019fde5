' Shows a settings window for exporting the phone book to Excel, where each phone-book item (a
' PhoneName config record) is mapped to an Excel column letter, and opens a PhoneExpPreview window
' for the requested view and output mode. On load, the configuration is read into PhoneNameInfo
' and the MeisaiCol layout arrays. Floor_Disp then splits the items across several DataGridViews
' of MeisaiGrid_Items rows each, laid side by side in flpDialogList. Clicking a name or column
' cell edits that item, writes the change straight back to M90_Config through DataUpdate and
' redraws the row. The Excel column field that is read and written depends on R_Proc, the
' output-mode radio buttons and admin mode. Before every preview, duplicate letters are detected
' and, if the user agrees, shifted apart; state is shared with other windows through
' cPhoneKeySearch, cPhoneExpPreview and cPhoneExport.
Imports System.Windows.Forms.DataGridView

Public Class PhoneExport

    Private HiKg As String
    Private HiKan As String
    'DB
    Private cnn As ADODB.Connection
    Private lstrSQL As String       'SQL文 

    ''' <summary>
    ''' Flg_Shown gates OutModeChange until the form is on screen; Flg_ShowSetting tells whether the
    ''' settings grids are shown and the form is at its expanded size.
    ''' </summary>
    Private Flg_Shown As Boolean = False
    Private Flg_ShowSetting As Boolean = False
    Public IsAdminMode As Boolean = False

    ''' <summary>
    ''' Per-item working copy: Number is the record number used in the UPDATE's WHERE clause, Title
    ''' the item name, and ExcelCol the column letter, where an empty letter means the item is not
    ''' output.
    ''' </summary>
    Private Structure PhoneNameInfo_Type
        Public Number As Integer
        Public Title As String
        Public ExcelCol As String
    End Structure

    ''' <summary>
    ''' Captured once from the primary screen's working area when the form is created; only the
    ''' width is used, to cap the form's maximum size.
    ''' </summary>
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Letter list built in InitForm with PhoneName_Cnt + 10 entries, starting at A.
    ''' </summary>
    Public TargetColumnCount As Integer = 0
    Public TargetColumnName() As String

    ''' <summary>
    ''' True while a Dialog1 column picker is open; it blocks opening a second one, is cleared when
    ''' the picker closes, and makes form close shut the picker.
    ''' </summary>
    Private TargetColumnDsp As Boolean

    Private MyDialog As Dialog1

    ''' <summary>
    ''' Zero-based content numbers; MeisaiGrid_Meisai compares each column's configured No minus one
    ''' against these, so No 1 shows the row number and No 5 the Excel column.
    ''' </summary>
    Private Col_Number As Integer = 0
    Private Col_OutputFlg As Integer = 1
    Private Col_Name As Integer = 2
    Private Col_Arrow As Integer = 3
    Private Col_ExcelCol As Integer = 4

    ''' <summary>
    ''' Grids are stored from index 1 to GridCnt with index 0 left empty, and each grid's TabIndex
    ''' equals its index, which the picker close handler uses to find it again.
    ''' </summary>
    Private GridView() As DataGridView
    Private GridCnt As Integer
    ''' <summary>
    ''' PhoneName_Cnt and ExportList_Cnt hold the highest index (record count minus one); -1 means
    ''' the config could not be read.
    ''' </summary>
    Private PhoneName() As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneName_Cnt As Integer
    ''' <summary>
    ''' Field names for the SET part of DataUpdate: TitleField for item names, ExcelColField for
    ''' column letters, the latter set in Select_Config_PhoneName to the same field the ExcelCol
    ''' values were read from.
    ''' </summary>
    Private TitleField As String = "yobi1"
    Private ExcelColField As String = ""
    Private PhoneNameInfo() As PhoneNameInfo_Type
    Private ExportList() As DevClassLib.ClassConfig.TYPE_Config
    Private ExportList_Cnt As Integer
    Private PhoneExportConfig As DevClassLib.ClassConfig.TYPE_Config
    Public ExportConfig As DevClassLib.ClassConfig.TYPE_Config     '列選択ダイアログ(Dialog1)の設定
    Private PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config

    Private AdminPassword As String = ""
    Private Authenticated As Boolean = False

    'グリッド関連
    Private MeisaiCol_Num() As Integer
    ''' <summary>
    ''' Per-column layout read from the PhoneExportList records, indexed 1 to ExportList_Cnt:
    ''' content number, one-based grid column position, use flag (1 shows the column), header title,
    ''' width and alignment code.
    ''' </summary>
    Private MeisaiCol_Pos() As Integer
    Private MeisaiCol_Use() As Integer
    Private MeisaiCol_Title() As String
    Private MeisaiCol_Width() As Integer
    Private MeisaiCol_Alignment() As Integer
    Private MeisaiGrid_Col As Integer
    Private MeisaiGrid_Items As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Single
    ''' <summary>
    ''' Number shown in row 0 of the grid being filled; it must be set before MeisaiGrid_Meisai
    ''' writes the No column.
    ''' </summary>
    Private MeisaiGrid_RowNo As Integer


    ''' <summary>
    ''' Form_Width and Form_Height are the expanded size shown with the settings grids;
    ''' Form_MinWidth and Form_MinHeight are the collapsed size and the form's minimum size.
    ''' </summary>
    Private GridWidth As Integer
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    Private Form_Width As Integer
    Private Form_Height As Integer

    ''' <summary>
    ''' Cell and grid of the pending column-picker edit, saved on click and read back when the
    ''' picker closes.
    ''' </summary>
    Private RowIndex As Integer
    Private ColIndex As Integer
    Private TargetGridView As DataGridView

    Public R_Proc As String 'requested processing
    Public R_UserCode As String 'Requested userCode
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""


    ''' <summary>
    ''' Only stores the request; everything is read and built in the Load handler, and optMode and
    ''' optData are passed unchanged to the preview.
    ''' </summary>
    Public Sub New(ByVal proc As String, ByVal userCode As String, Optional optMode As String = "", Optional optData As String = "")
        MyBase.New()

        InitializeComponent()
        R_Proc = proc
        R_UserCode = userCode
        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitForm()

    End Sub
    ''' <summary>
    ''' Flg_Shown is set before the automatic preview click, so radio-button clicks earlier in
    ''' loading do not rebuild the grids.
    ''' </summary>
    Private Sub Me_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Refresh()
        Flg_Shown = True
        Me.BtnPreview.PerformClick()
    End Sub

    ''' <summary>
    ''' Closes the open picker and preview, sets the form back to its expanded size before the
    ''' common unload call, then clears the shared cPhoneExport reference.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If TargetColumnDsp = True Then
            MyDialog.Close()
        End If

        If cPhoneExpPreview IsNot Nothing Then cPhoneExpPreview.Close()
        Me.Hide()

        Me.Width = Form_Width
        Me.Height = Form_Height

        '共通終了処理 Start
        Dim cClsCom As Global.DevClassLib.ClassCommon
        cClsCom = New Global.DevClassLib.ClassCommon
        cClsCom.All_UNload(Me, "", "", "", 0, 0, 0, 0, 0, 0, "")
        '共通終了処理 End
        cPhoneExport = Nothing
    End Sub

    ''' <summary>
    ''' Steps run in order: caption, common load, configuration, size limits, then the grids.
    ''' cPhoneKeySearch must be set, because Select_Config_Phone reads its configuration without a
    ''' check.
    ''' </summary>
    Private Sub InitForm()
        Cursor.Current = Cursors.WaitCursor
        Me.Visible = False

        'Form Caption
        Me.Text = "電話帳 Excel出力"
        ' Admin mode is taken from the search window once at load; later changes arrive through
        ' NotifyProcess.
        If cPhoneKeySearch IsNot Nothing AndAlso cPhoneKeySearch.IsAdminMode = True Then
            IsAdminMode = True
        End If
        ' Views not listed keep the plain caption set above.
        Select Case R_Proc
            Case "パーソナル"
                Me.Text = "電話帳 Excel出力 (パーソナル)"
            Case "スペシャル"
                Me.Text = "電話帳 Excel出力 (スペシャル)"
            Case "50音"
                Me.Text = If(IsAdminMode = True, "電話帳 Excel出力 (50音 ※管理者)", "電話帳 Excel出力 (50音)")
            Case "検索"
                Me.Text = "電話帳 Excel出力 (検索結果)"
            Case "履歴"
                Me.Text = "電話帳 Excel出力 (修正履歴)"
        End Select

        'MDI LOAD
        Dim cClsCom As Global.DevClassLib.ClassCommon
        cClsCom = New Global.DevClassLib.ClassCommon
        cClsCom.All_load(Me, Nothing, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")

        ' A position of -1,-1 after the common load is replaced with 2,2 near the top-left corner.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
        End If

        Select_Config()

        Me.MaximumSize = New Size(SagyouWidth - 2, SagyouHeight)
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        ' The size after the common load is kept as the expanded size, and the form starts
        ' collapsed to its minimum size with the settings hidden.
        Form_Width = Me.Width
        Form_Height = Me.Height
        Me.Width = Form_MinWidth
        Me.Height = Form_MinHeight

        ' With no item records or no list records the form closes itself, since the later steps
        ' index those arrays.
        If PhoneName_Cnt < 0 Then
            MessageBox.Show("設定データ(PhoneName)がありません。処理を終了します。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            cPhoneExport = Nothing
            Exit Sub
        End If

        If ExportList_Cnt < 0 Then
            MessageBox.Show("設定データ(PhoneExportList)がありません。処理を終了します。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            cPhoneExport = Nothing
            Exit Sub
        End If

        ' Example: PhoneName_Cnt 29 (30 items) gives 39 names, A through AM, because
        ' ConvertToLetter(39) returns "AM".
        TargetColumnCount = PhoneName_Cnt + 10
        ReDim TargetColumnName(TargetColumnCount - 1)
        For I = 0 To TargetColumnCount - 1
            TargetColumnName(I) = Me.ConvertToLetter(1 + I)
        Next

        Floor_Disp()

        Me.flpDialogList.Hide()
        Me.Visible = True
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Stretches every grid to the panel height less 28 pixels. The new size is recorded as the
    ''' expanded size only while the settings are shown, so resizing the collapsed form does not
    ''' change it.
    ''' </summary>
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        For I = 0 To Me.GridView.Length - 1
            If GridView(I) IsNot Nothing Then
                GridView(I).Height = Me.flpDialogList.Height - 28
            End If
        Next

        If Me.Flg_ShowSetting = True Then
            Me.Form_Width = Me.Width
            Me.Form_Height = Me.Height
        End If

    End Sub

    ''' <summary>
    ''' Duplicate columns are checked first; if the user declines the adjustment, no preview opens.
    ''' Output mode is 2 for the second radio button and 1 otherwise. Any open preview is closed
    ''' first, so only one exists, held in the shared cPhoneExpPreview.
    ''' </summary>
    Private Sub BtnPreview_Click(sender As Object, e As EventArgs) Handles BtnPreview.Click
        If ExcelColSetting_Check() = True Then
            Dim outMode As Integer = If(Me.RBtnOutMode2.Checked = True, 2, 1)
            Dim optMode As String = ""
            Dim optData As String = ""
            ' Each listed view passes the stored option mode and data; any other view passes empty
            ' strings.
            Select Case R_Proc
                Case "50音"
                    optMode = R_DisplayOptionMode
                    optData = R_DisplayOptionData
                Case "検索"
                    optMode = R_DisplayOptionMode
                    optData = R_DisplayOptionData
                Case "履歴"
                    optMode = R_DisplayOptionMode
                    optData = R_DisplayOptionData
                Case "パーソナル", "スペシャル"
                    optMode = R_DisplayOptionMode
                    optData = R_DisplayOptionData
            End Select

            If cPhoneExpPreview IsNot Nothing Then cPhoneExpPreview.Close()
            cPhoneExpPreview = New PhoneExpPreview(R_Proc, outMode, R_UserCode, optMode, optData)
            cPhoneExpPreview.Show()

        End If
    End Sub

    ''' <summary>
    ''' Compares every pair of items that have a column; each matching pair adds
    ''' "letter：title,title," to the message, so three items on A produce three pairs. Returns True
    ''' when there are no duplicates, or after the user accepts the automatic adjustment, which
    ''' rewrites the letters and redraws the grids. Returns False on Cancel.
    ''' </summary>
    Private Function ExcelColSetting_Check() As Boolean
        Dim checkMsg As String = ""
        For I As Integer = 0 To PhoneNameInfo.Length - 2
            Dim ExcelCol As String = PhoneNameInfo(I).ExcelCol
            If ExcelCol <> "" Then
                Dim otherCol As String
                For J As Integer = I + 1 To PhoneNameInfo.Length - 1
                    otherCol = PhoneNameInfo(J).ExcelCol
                    If ExcelCol = otherCol Then
                        checkMsg = checkMsg & ExcelCol & "：" & PhoneNameInfo(I).Title & "," & PhoneNameInfo(J).Title & ","
                    End If
                Next
            End If
        Next
        checkMsg = checkMsg.TrimEnd(","c)

        If checkMsg = "" Then
            Return True
        End If

        If MessageBox.Show("重複した列があります。自動調整して続行するには「OK」をクリックしてください" & vbNewLine &
                "（" & checkMsg & "）",
                "Excel列チェック", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) = DialogResult.OK Then
            Me.ExcelColSetting_Sort()
            Me.MeisaiGrid_ReDisp()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves duplicate columns rightward. For each column, every other entry holding the same
    ''' number is pushed one place right, and this can cascade into later columns. For example,
    ''' A,A,B becomes 1,1,2, then 1,2,2, then 1,2,3, so the result is A,B,C, and B,A,A becomes
    ''' B,A,B and then B,A,C. The earliest entry keeps its column. Empty entries (0) are never moved.
    ''' </summary>
    Private Sub ExcelColSetting_Sort()
        ' Works on numbers from AlphaToNum, so an empty letter becomes 0 and is skipped by the
        ' duplicate loop.
        Dim cnt As Integer = PhoneNameInfo.Length
        Dim colNumber(cnt - 1) As Integer
        Dim colStr(cnt - 1) As String

        Dim otherColNumber, targetColNumber As Integer

        '文字列を数字に変換
        For I As Integer = 0 To cnt - 1
            colStr(I) = PhoneNameInfo(I).ExcelCol
            colNumber(I) = Me.AlphaToNum(colStr(I))
        Next

        'チェック
        Dim moved As Boolean
Recheck:
        moved = False
        For I As Integer = 0 To cnt - 2
            targetColNumber = colNumber(I)
            If targetColNumber = 0 Then
                Continue For
            End If

            For J As Integer = I + 1 To cnt - 1
                otherColNumber = colNumber(J)
                If targetColNumber = otherColNumber Then
                    'ダブっている場合の処理
                    moved = True
                    For K As Integer = 0 To cnt - 1
                        If K <> I Then
                            If colNumber(K) = targetColNumber Then
                                colNumber(K) += 1
                            End If
                        End If
                    Next
                End If
            Next
        Next
        ' A moved entry can land on an earlier entry's column, so the check runs again until
        ' nothing moves.
        If moved Then GoTo Recheck

        '文字列に戻す。
        For I As Integer = 0 To cnt - 1
            colStr(I) = If(colNumber(I) = 0, "", Me.ConvertToLetter(colNumber(I)))

            ' Only entries whose letter changed are written back, each with its own UPDATE;
            ' entries with no column stay as they are.
            If colStr(I).Trim <> "" AndAlso colStr(I).Trim <> PhoneNameInfo(I).ExcelCol Then
                'DB Update
                PhoneNameInfo(I).ExcelCol = colStr(I).Trim
                DataUpdate(PhoneNameInfo(I).Number, Me.ExcelColField & " = '" & PhoneNameInfo(I).ExcelCol & "'")
            End If
        Next

    End Sub
    ''' <summary>
    ''' Handles left clicks only. A name cell opens a text prompt; a column cell opens a non-modal
    ''' Dialog1 picker whose result is handled in DialogC_Pf_Close_Click. The item index comes from
    ''' the row's first cell, read as the one-based number shown in the No column.
    ''' </summary>
    Private Sub MeisaiGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        Dim dGrid As DataGridView = DirectCast(sender, DataGridView)
        Dim pPosX As Integer = Cursor.Position.X
        Dim pPosY As Integer = Cursor.Position.Y

        If e.Button = MouseButtons.Left AndAlso e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            Dim target As DataGridViewCell = dGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            Dim titleIdx As Integer = CInt(dGrid.Rows(e.RowIndex).Cells(0).Value) - 1
            Dim newData As String = ""
            Select Case e.ColumnIndex
                Case Col_Name
                    Dim posX As Integer = pPosX
                    Dim posY As Integer = pPosY
                    ' Moves the prompt up so its 180 pixels stay above the form's bottom edge.
                    If posY + 180 > Me.Bottom Then posY = Me.Bottom - 180
                    Dim w_DialogInput As New InputDialog("電話帳項目名を入力してください。", "電話帳項目名入力", target.Value.ToString, posX, posY, "", "")
                    w_DialogInput.ShowDialog()
                    ' Blank input or Cancel leaves the name as it is, and an unchanged name skips
                    ' the update. Single quotes are doubled before the text goes into the SQL.
                    If w_DialogInput.Result = "OK" AndAlso w_DialogInput.ResponseText.Trim <> "" Then
                        newData = w_DialogInput.ResponseText.Trim
                        w_DialogInput.Dispose()
                        If newData <> PhoneNameInfo(titleIdx).Title Then
                            target.Value = newData
                            'DB Update
                            PhoneNameInfo(titleIdx).Title = newData
                            DataUpdate(PhoneNameInfo(titleIdx).Number, Me.TitleField & " = '" & Replace(PhoneNameInfo(titleIdx).Title, "'", "''") & "'")

                        End If
                    End If
                Case Col_ExcelCol
                    ' Only one picker at a time; the click is ignored while one is open.
                    If Me.TargetColumnDsp = True Then Exit Sub
                    Me.RowIndex = e.RowIndex
                    Me.ColIndex = e.ColumnIndex
                    Me.TargetColumnDsp = True
                    Me.TargetGridView = dGrid
                    ' The picker is an independent window, so the target row, column and grid are
                    ' kept in fields for the close handler.
                    If pPosY + 380 > Me.Bottom Then pPosY = Me.Bottom - 380
                    Me.MyDialog = New Dialog1("COLUMN_PhoneEXP", False, "", pPosX, pPosY)
                    AddHandler MyDialog.FormClosed, AddressOf DialogC_Pf_Close_Click
                    MyDialog.Show()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Cancel, or any result other than OK or Yes, only clears the grid's selection. OK clears the
    ''' item's column, so the item is not output; Yes sets the letter for the number in ResultTxt,
    ''' and picking the letter already there changes nothing. A letter used by another item only
    ''' raises a warning: it is still assigned, and ExcelColSetting_Check catches the duplicate at
    ''' the next preview.
    ''' </summary>
    Private Sub DialogC_Pf_Close_Click(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
        Dim gridIdx As Integer = Me.TargetGridView.TabIndex
        Dim MyDialog As Dialog1 = CType(sender, Dialog1)
        Me.Enabled = True
        Me.TargetColumnDsp = False
        If MyDialog.DialogResult = Windows.Forms.DialogResult.Cancel Then
            MyDialog.Dispose()
            Me.GridView(gridIdx).CurrentCell = Nothing
            Exit Sub
        ElseIf MyDialog.DialogResult = Windows.Forms.DialogResult.OK Then
            'クリア
            Me.TargetGridView.Item(Me.ColIndex, Me.RowIndex).Value = ""
            Me.TargetGridView.Item(Col_OutputFlg, Me.RowIndex).Value = "なし"
        ElseIf MyDialog.DialogResult = Windows.Forms.DialogResult.Yes Then
            Dim newStr As String = Me.ConvertToLetter(MyDialog.ResultTxt)
            If Me.TargetGridView.Item(Me.ColIndex, Me.RowIndex).Value = newStr Then
                MyDialog.Dispose()
                Me.GridView(gridIdx).CurrentCell = Nothing
                Exit Sub
            End If
            For I As Integer = 0 To PhoneNameInfo.Length - 1
                If PhoneNameInfo(I).ExcelCol = newStr Then
                    MyDialog.Hide()
                    MessageBox.Show(newStr & " は No." & 1 + I & "「" & PhoneNameInfo(I).Title & "」で既に使用されています。", "設定確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit For
                End If
            Next
            Me.TargetGridView.Item(Me.ColIndex, Me.RowIndex).Value = newStr
            Me.TargetGridView.Item(Col_OutputFlg, Me.RowIndex).Value = "あり"
        Else
            MyDialog.Dispose()
            Me.GridView(gridIdx).CurrentCell = Nothing
            Exit Sub
        End If

        Me.Refresh()
        MyDialog.Dispose()


        ' The grid cell written above is the source for the new value, so the item, the database
        ' row and later duplicate checks all get the same letter.
        Dim titleIdx As Integer = CInt(Me.TargetGridView.Rows(Me.RowIndex).Cells(0).Value) - 1
        PhoneNameInfo(titleIdx).ExcelCol = CStr(Me.TargetGridView.Item(Me.ColIndex, Me.RowIndex).Value)

        'DB Update
        ' Only Excel letters reach this value, so it is not quote-escaped.
        Me.DataUpdate(PhoneNameInfo(titleIdx).Number, Me.ExcelColField & " = '" & PhoneNameInfo(titleIdx).ExcelCol & "'")

        'Grid再表示
        If gridIdx = 1 Then
            ' Recomputes the number offset of grid gridIdx the same way Floor_Disp does: with 40
            ' items per grid, grid 3 starts at (3 - 1) * 40 + 1 = 81. Only the edited row is then
            ' redrawn, for every used column.
            Me.MeisaiGrid_RowNo = gridIdx
        Else
            Me.MeisaiGrid_RowNo = (gridIdx - 1) * Me.MeisaiGrid_Items + 1
        End If
        ' Column definitions start at index 1; list record 0 supplies the grid settings read in
        ' Select_Config.
        For I As Integer = 1 To ExportList_Cnt
            If MeisaiCol_Use(I) = 1 Then
                Me.MeisaiGrid_Meisai(Me.RowIndex, MeisaiCol_Pos(I), MeisaiCol_Num(I), titleIdx, Me.TargetGridView)
            End If
        Next

        Me.GridView(gridIdx).CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Converts a one-based column number to Excel letters, at most three. Up to 702 (ZZ) there is
    ''' no third letter. Examples: 26 gives quotient2 0 and mod1 26, "Z"; 52 gives 1 and 26, "AZ";
    ''' 703 gives quotient1 1, quotient2 1, mod1 1, "AAA".
    ''' </summary>
    Private Function ConvertToLetter(ByVal colNumber As Integer) As String
        Dim result As String = String.Empty
        Dim quotient1, quotient2, mod1 As Integer
        Try
            If colNumber <= 702 Then
                quotient1 = 0
            Else
                quotient1 = Int((colNumber - 26 - 1) / (26 * 26))
            End If
            quotient2 = Int((colNumber - (quotient1 * 26 * 26) - 1) / 26)
            mod1 = colNumber - (quotient1 * 26 * 26) - (quotient2 * 26)

            If quotient1 > 0 Then
                result = Chr(quotient1 + 64)
            End If
            If quotient2 > 0 Then
                result += Chr(quotient2 + 64)
            End If
            If mod1 > 0 Then
                result += Chr(mod1 + 64)
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return result
    End Function

    ''' <summary>
    ''' The sender is late-bound as Object. If a cell or row header is clicked on a row that is
    ''' already selected, its index goes into Tag; otherwise Tag is cleared. MouseUp uses this so
    ''' that clicking a selected row unselects it.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs)
        'From MSDN (system.windows.forms.datagridview.multiselect)
        'If the System.Windows.Forms.DataGridView.MultiSelect property is set to false
        'and the row header cell is clicked, the user can select multiple rows
        'by holding down the CTRL key and clicking additional row header cells.

        'row header clicked then assign row num to the Tag
        Dim hti As Object
        hti = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing

        If hti.Type = DataGridViewHitTestType.RowHeader OrElse hti.Type = DataGridViewHitTestType.Cell Then
            If sender.Rows(hti.RowIndex).Selected Then
                sender.Tag = hti.RowIndex
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any button except the right one deselects the row recorded in Tag and clears the current
    ''' cell; a right click keeps the selection.
    ''' </summary>
    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs)
        'If exist only one selected row then clear selection,
        'else maintain selection of the most selected prior
        'right button mouse down selected row

        Dim targetGrid As DataGridView = DirectCast(sender, DataGridView)

        If TypeOf sender.Tag Is Integer Then
            If e.Button <> Windows.Forms.MouseButtons.Right Then
                sender.Rows(CInt(sender.Tag)).Selected = False
                targetGrid.CurrentCell = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' P_Sql is a ready-made "field = 'value'" fragment, so callers must escape quotes in it. The
    ''' method adds the update time, the user code with quotes doubled and this machine's host name,
    ''' targets the PhoneName record with number P_Number, and opens and closes its own connection
    ''' for each call.
    ''' </summary>
    Private Sub DataUpdate(ByVal P_Number As Integer, ByVal P_Sql As String)
        Dim cClsDB As Global.DevClassLib.ClassDB
        cClsDB = New Global.DevClassLib.ClassDB
        cClsDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "UPDATE M90_Config SET "
        lstrSQL += P_Sql
        lstrSQL += ",updatedate       = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL += ",updateid         = '" & Replace(Me.R_UserCode, "'", "''") & "'"
        lstrSQL += ",updateterminal   = '" & System.Net.Dns.GetHostName() & "'"
        lstrSQL += " WHERE configName = 'PhoneName'"
        lstrSQL += " AND   number     = " & P_Number
        'SQL実行
        cnn.Execute(lstrSQL)
        cClsDB.DB_Disconnect(cnn)
    End Sub

    ''' <summary>
    ''' Reloads the items and picks the Excel column field for the current output mode, view and
    ''' admin mode. The first Select reads ExcelCol from a field and the second names that same
    ''' field for writes, so the two must stay in step. The second radio button uses yobi32 for
    ''' every view.
    ''' </summary>
    Private Sub Select_Config_PhoneName()
        'PhoneName
        Dim p_ClassConfig As Global.DevClassLib.ClassConfig
        p_ClassConfig = New Global.DevClassLib.ClassConfig()

        ' Stays -1 when the select fails; InitForm treats that as missing data and leaves the
        ' arrays unbuilt.
        PhoneName_Cnt = -1       'DBレコード数
        p_ClassConfig.KeyD_Config.M90_configname = "PhoneName"
        If p_ClassConfig.ConfigSelect(14, p_ClassConfig.KeyD_Config, "") = "NG" Then
            p_ClassConfig = Nothing
            Exit Sub
        End If
        PhoneName_Cnt = p_ClassConfig.GetConfig_Cnt

        'PhoneName クラス代入
        ReDim PhoneName(PhoneName_Cnt)
        ReDim PhoneNameInfo(PhoneName_Cnt)

        For I As Integer = 0 To PhoneName_Cnt
            PhoneName(I) = p_ClassConfig.Get_Back_Config(I)
            With PhoneNameInfo(I)
                .Number = Convert.ToInt32(PhoneName(I).M90_number)
                .Title = PhoneName(I).M90_yobi1.Trim
                '通常表示時
                If Me.RBtnOutMode1.Checked = True Then
                    Select Case Me.R_Proc
                        Case "パーソナル", "スペシャル"
                            .ExcelCol = PhoneName(I).M90_yobi24.Trim
                        Case "50音"
                            If IsAdminMode = True Then
                                .ExcelCol = PhoneName(I).M90_yobi20.Trim
                            Else
                                .ExcelCol = PhoneName(I).M90_yobi28.Trim
                            End If
                        Case "検索"
                            .ExcelCol = PhoneName(I).M90_yobi12.Trim
                        Case "履歴"
                            .ExcelCol = PhoneName(I).M90_yobi45.Trim
                        Case Else
                            .ExcelCol = PhoneName(I).M90_yobi28.Trim
                    End Select
                Else 'モバイル用 
                    .ExcelCol = PhoneName(I).M90_yobi32.Trim
                End If
            End With
        Next

        If Me.RBtnOutMode1.Checked = True Then
            Select Case Me.R_Proc
                Case "パーソナル", "スペシャル"
                    Me.ExcelColField = "yobi24"
                Case "50音"
                    If IsAdminMode = True Then
                        Me.ExcelColField = "yobi20"
                    Else
                        Me.ExcelColField = "yobi28"
                    End If
                Case "検索"
                    Me.ExcelColField = "yobi12"
                Case "履歴"
                    Me.ExcelColField = "yobi45"
                Case Else
                    Me.ExcelColField = "yobi28"
            End Select
        Else
            Me.ExcelColField = "yobi32"
        End If

        p_ClassConfig = Nothing
    End Sub

    ''' <summary>
    ''' Loads in a fixed order: admin password, items, list records, then export settings. If the
    ''' list cannot be read, it returns early and leaves ExportConfig unset, and InitForm then
    ''' closes the form.
    ''' </summary>
    Private Sub Select_Config()
        Select_Config_Phone()

        'PhoneName
        Select_Config_PhoneName()

        'PhoneExportList
        Dim p_ClassConfig As Global.DevClassLib.ClassConfig
        p_ClassConfig = New Global.DevClassLib.ClassConfig()
        Dim wfldname As String  'DBレコードフィールド名 領域

        ExportList_Cnt = -1       'DBレコード数
        p_ClassConfig.KeyD_Config.M90_configname = "PhoneExportList"
        If p_ClassConfig.ConfigSelect(14, p_ClassConfig.KeyD_Config, "") = "NG" Then
            p_ClassConfig = Nothing
            Exit Sub
        End If
        ExportList_Cnt = p_ClassConfig.GetConfig_Cnt

        ReDim ExportList(ExportList_Cnt)
        For I As Integer = 0 To ExportList_Cnt
            ExportList(I) = p_ClassConfig.Get_Back_Config(I)
        Next

        If ExportList_Cnt >= 0 Then
            ' Record 0 holds the grid settings. Blank, non-numeric or non-positive values fall
            ' back to defaults (40 items per grid, a default font at 9.75 pt, a 150 by 600 minimum
            ' size, grid width 380), and the defaults are also written into the record.
            With ExportList(0)
                If Not IsNumeric(.M90_yobi1) OrElse CInt(.M90_yobi1) <= 0 Then
                    .M90_yobi1 = "40"
                End If
                Me.MeisaiGrid_Items = CInt(.M90_yobi1) '１ブロック当たりの出力件数
                If .M90_yobi3.Trim = "" Then .M90_yobi3 = "Meiryo UI"
                Me.MeisaiGrid_FontName = .M90_yobi3.Trim
                If Not IsNumeric(.M90_yobi4) OrElse CSng(.M90_yobi4) <= 0.0 Then
                    .M90_yobi4 = "9.75"
                End If
                Me.MeisaiGrid_FontSize = CSng(.M90_yobi4)
                If Not IsNumeric(.M90_yobi5) OrElse CInt(.M90_yobi5) <= 0 Then
                    .M90_yobi5 = "150"
                End If
                Me.Form_MinHeight = CInt(.M90_yobi5)
                If Not IsNumeric(.M90_yobi6) OrElse CInt(.M90_yobi6) <= 0 Then
                    .M90_yobi6 = "600"
                End If
                Me.Form_MinWidth = CInt(.M90_yobi6)

                ' A minimum height over 150 resets both height and width to 150 and 600, so the
                ' collapsed form is never taller than 150.
                If Me.Form_MinHeight > 150 Then
                    Me.Form_MinHeight = 150
                    Me.Form_MinWidth = 600
                End If

                If Not IsNumeric(.M90_yobi7) OrElse CInt(.M90_yobi7) <= 0 Then
                    .M90_yobi7 = "380"
                End If
                Me.GridWidth = CInt(.M90_yobi7)
            End With

            wfldname = "PhoneExportList"

            '数値フィールド
            p_ClassConfig.Row_ConfigInt(wfldname, ExportList_Cnt, ExportList, "No", MeisaiCol_Num, 0)
            ' Each call fills one MeisaiCol array from the list records under the given key.
            ' MeisaiGrid_Col, computed from the use flags and positions, then becomes every grid's
            ' column count.
            p_ClassConfig.Row_ConfigInt(wfldname, ExportList_Cnt, ExportList, "Col", MeisaiCol_Pos, 0)
            p_ClassConfig.Row_ConfigInt(wfldname, ExportList_Cnt, ExportList, "Wd", MeisaiCol_Width, 0)
            p_ClassConfig.Row_ConfigInt(wfldname, ExportList_Cnt, ExportList, "使用", MeisaiCol_Use, 0)
            '文字フィールド
            p_ClassConfig.Row_ConfigStr(wfldname, ExportList_Cnt, ExportList, "Ttl", MeisaiCol_Title, 0)
            p_ClassConfig.Row_ConfigInt(wfldname, ExportList_Cnt, ExportList, "配置", MeisaiCol_Alignment, 0)

            '列数
            MeisaiGrid_Col = p_ClassConfig.GetMaxColNumber(MeisaiCol_Use, MeisaiCol_Pos, ExportList_Cnt + 1)
        End If

        'PhoneExport
        p_ClassConfig.KeyD_Config.M90_configname = "PhoneExport"
        ' Without a PhoneExport record the structure is cleared. Blank or non-numeric yobi20 to
        ' yobi25 then get defaults before the copy is published as ExportConfig.
        If p_ClassConfig.ConfigSelect(14, p_ClassConfig.KeyD_Config, "") = "NG" Then
            p_ClassConfig.ConfigClear(PhoneExportConfig) '構造体クリア
        Else
            PhoneExportConfig = p_ClassConfig.Get_Back_Config(0)
        End If
        With PhoneExportConfig
            If .M90_yobi20.Trim = "" OrElse Not IsNumeric(.M90_yobi20) Then .M90_yobi20 = "35"
            If .M90_yobi21.Trim = "" OrElse Not IsNumeric(.M90_yobi21) Then .M90_yobi21 = "35"
            If .M90_yobi22.Trim = "" OrElse Not IsNumeric(.M90_yobi22) Then .M90_yobi22 = "80"
            If .M90_yobi23.Trim = "" OrElse Not IsNumeric(.M90_yobi23) Then .M90_yobi23 = "35"
            If .M90_yobi24.Trim = "" OrElse Not IsNumeric(.M90_yobi24) Then .M90_yobi24 = "550"
            If .M90_yobi25.Trim = "" OrElse Not IsNumeric(.M90_yobi25) Then .M90_yobi25 = "450"
        End With
        ExportConfig = PhoneExportConfig

        p_ClassConfig = Nothing

    End Sub

    ''' <summary>
    ''' Reads the search window's configuration; an empty admin password marks the form as
    ''' authenticated.
    ''' </summary>
    Private Sub Select_Config_Phone()
        PhoneKeySearchConfig = cPhoneKeySearch.PhoneKeySearchConfig
        'admin password
        AdminPassword = PhoneKeySearchConfig.M90_yobi8.Trim   '管理者パスワード
        If AdminPassword = "" Then
            Me.Authenticated = True
        End If

    End Sub

    ''' <summary>
    ''' Converts letters to a one-based column number by base-26 place value: "AB" is 1 × 26 + 2 =
    ''' 28. Characters outside A to Z count as 0, and an empty string returns 0.
    ''' </summary>
    Private Function AlphaToNum(ByVal str As String) As Integer
        Dim ConvertNumber As Long
        Try
            Dim Len_Str As Long
            Len_Str = Len(str)
            For I As Long = 1 To Len_Str
                ConvertNumber += (InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(str, I, 1)) * 26 ^ (Len_Str - I))
            Next
        Catch ex As Exception
            Throw ex
        End Try

        Return CInt(ConvertNumber)
    End Function

    ''' <summary>
    ''' Builds the grids from scratch. The items are split into GridCnt blocks of MeisaiGrid_Items,
    ''' rounding up, each in its own grid added left to right without wrapping. Example: 95 items at
    ''' 40 per grid give 3 grids holding items 0–39, 40–79 and 80–94, numbered from 1, 41 and 81.
    ''' Layout is suspended while adding, and the panel's visibility follows the settings state.
    ''' </summary>
    Private Sub Floor_Disp()
        Me.flpDialogList.Visible = False
        Me.flpDialogList.FlowDirection = FlowDirection.LeftToRight
        Me.flpDialogList.AutoScroll = True
        Me.flpDialogList.WrapContents = False
        Me.flpDialogList.SuspendLayout()
        Dim S_DataPos As Integer = 0
        Dim E_DataPos As Integer = -1

        Me.GridCnt = (UBound(Me.PhoneNameInfo) + 1) \ Me.MeisaiGrid_Items
        If (UBound(Me.PhoneNameInfo) + 1) Mod Me.MeisaiGrid_Items > 0 Then
            Me.GridCnt += 1
        End If
        Me.MeisaiGrid_RowNo = 0

        ' Index 0 stays empty, so loops over GridView must skip Nothing.
        ReDim Me.GridView(Me.GridCnt)
        For I = 1 To Me.GridCnt
            S_DataPos = E_DataPos + 1
            E_DataPos = Me.MeisaiGrid_Items * I - 1

            ' The last block is cut at the final item.
            If E_DataPos > UBound(Me.PhoneNameInfo) Then
                E_DataPos = UBound(Me.PhoneNameInfo)
            End If

            If I = 1 Then
                Me.MeisaiGrid_RowNo = I
            Else    '連番
                Me.MeisaiGrid_RowNo = S_DataPos + 1
            End If
            Dim mGrid As DataGridView = New DataGridView With {
                .Top = 2,
                .Height = Me.flpDialogList.Height - 28,
                .Width = Me.GridWidth,
                .Left = 5,
                .TabIndex = I
            }

            Me.MeisaiGrid_Disp(S_DataPos, E_DataPos, mGrid)
            AddHandler mGrid.CellMouseClick, AddressOf MeisaiGridView_CellMouseClick
            AddHandler mGrid.MouseDown, AddressOf MeisaiGridView_MouseDown
            AddHandler mGrid.MouseUp, AddressOf MeisaiGridView_MouseUp
            Me.flpDialogList.Controls.Add(mGrid)
            Me.GridView(I) = mGrid

        Next

        Me.flpDialogList.ResumeLayout()
        Me.flpDialogList.Visible = Me.Flg_ShowSetting
    End Sub
    ''' <summary>
    ''' Rewrites cell values into the existing grids without rebuilding them, used after only column
    ''' letters changed. It relies on the item count and grid count still matching the grids on
    ''' screen.
    ''' </summary>
    Private Sub MeisaiGrid_ReDisp()
        Dim S_DataPos As Integer
        Dim E_DataPos As Integer = -1

        Me.GridCnt = (UBound(Me.PhoneNameInfo) + 1) \ Me.MeisaiGrid_Items
        If (UBound(Me.PhoneNameInfo) + 1) Mod Me.MeisaiGrid_Items > 0 Then
            Me.GridCnt += 1
        End If
        Me.MeisaiGrid_RowNo = 0

        For I = 1 To Me.GridCnt
            S_DataPos = E_DataPos + 1
            E_DataPos = Me.MeisaiGrid_Items * I - 1

            If E_DataPos > UBound(Me.PhoneNameInfo) Then
                E_DataPos = UBound(Me.PhoneNameInfo)
            End If

            If I = 1 Then
                Me.MeisaiGrid_RowNo = I
            Else    '連番
                Me.MeisaiGrid_RowNo = S_DataPos + 1
            End If

            Dim RowNo As Integer = 0
            For SW As Integer = S_DataPos To E_DataPos
                For J As Integer = 1 To ExportList_Cnt
                    If MeisaiCol_Use(J) = 1 Then
                        Me.MeisaiGrid_Meisai(RowNo, MeisaiCol_Pos(J), MeisaiCol_Num(J), SW, Me.GridView(I))
                    End If
                Next
                RowNo += 1
            Next

        Next

    End Sub

    ''' <summary>
    ''' Sets up one grid with a column per configured position: width, header, alignment (16 left,
    ''' 32 center, other codes keep the default) and read-only cells. Rows are first set to 999 so
    ''' the cells exist while filling, then cut back to the number of items written.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal S_DataPos As Integer, ByVal E_DataPos As Integer, ByRef targetGrid As DataGridView)
        With targetGrid
            .Visible = False
            .AllowUserToDeleteRows = False
            .Columns.Clear()
            .Rows.Clear()
            .RowHeadersVisible = False
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .EnableHeadersVisualStyles = False

            .ColumnCount = MeisaiGrid_Col
            For I As Integer = 1 To ExportList_Cnt
                If MeisaiCol_Use(I) = 1 Then
                    .Columns(MeisaiCol_Pos(I) - 1).Width = MeisaiCol_Width(I)
                    .Columns(MeisaiCol_Pos(I) - 1).HeaderText = Trim(MeisaiCol_Title(I))
                    .Columns(MeisaiCol_Pos(I) - 1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(MeisaiCol_Pos(I) - 1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Select Case MeisaiCol_Alignment(I)
                        Case 16     '左寄せ
                            .Columns(MeisaiCol_Pos(I) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 32     '中央寄せ
                            .Columns(MeisaiCol_Pos(I) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End Select
                    .Columns(MeisaiCol_Pos(I) - 1).ReadOnly = True
                End If
            Next

            .Font = New Font(Me.MeisaiGrid_FontName, Me.MeisaiGrid_FontSize)
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .RowCount = 999

            Dim RowNo As Integer = 0
            For SW As Integer = S_DataPos To E_DataPos
                For I As Integer = 1 To ExportList_Cnt
                    If MeisaiCol_Use(I) = 1 Then
                        Me.MeisaiGrid_Meisai(RowNo, MeisaiCol_Pos(I), MeisaiCol_Num(I), SW, targetGrid)
                    End If
                Next
                RowNo += 1
            Next

            .RowCount = RowNo
            .ColumnCount = MeisaiGrid_Col

            .Visible = True
            .CurrentCell = Nothing
        End With

    End Sub

    ''' <summary>
    ''' Fills one cell: iCol is the one-based grid column, iNum the column's content number and
    ''' itemIdx the item. The No value is iRow plus MeisaiGrid_RowNo, so callers set that first.
    ''' Items without a letter show "なし" and no arrow.
    ''' </summary>
    Private Sub MeisaiGrid_Meisai(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iNum As Integer,
                                  ByVal itemIdx As Integer,
                                  ByRef targetGrid As DataGridView)

        With PhoneNameInfo(itemIdx)
            Select Case iNum - 1
                Case Me.Col_Number 'No
                    targetGrid.Item(iCol - 1, iRow).Value = iRow + Me.MeisaiGrid_RowNo
                Case Me.Col_OutputFlg '出力可否
                    If .ExcelCol = "" Then
                        targetGrid.Item(iCol - 1, iRow).Value = "なし"
                    Else
                        targetGrid.Item(iCol - 1, iRow).Value = "あり"
                    End If
                Case Me.Col_Name '項目名
                    targetGrid.Item(iCol - 1, iRow).Value = .Title
                Case Me.Col_Arrow '⇒
                    If .ExcelCol = "" Then
                        targetGrid.Item(iCol - 1, iRow).Value = ""
                    Else
                        targetGrid.Item(iCol - 1, iRow).Value = "⇒"
                    End If
                Case Me.Col_ExcelCol    'Excel列
                    targetGrid.Item(iCol - 1, iRow).Value = .ExcelCol
                    targetGrid.Item(iCol - 1, iRow).ReadOnly = True
            End Select
        End With
    End Sub

    Private Sub RBtnOutMode1_Click(sender As Object, e As EventArgs) Handles RBtnOutMode1.Click
        OutModeChange()
    End Sub

    Private Sub RBtnOutMode2_Click(sender As Object, e As EventArgs) Handles RBtnOutMode2.Click
        OutModeChange()
    End Sub

    ''' <summary>
    ''' After the form is shown, either radio button removes all grids, rereads the items with the
    ''' field for the new mode and rebuilds the grids.
    ''' </summary>
    Private Sub OutModeChange()
        If Me.Flg_Shown = True Then

            For I As Integer = 0 To Me.GridView.Length - 1
                Me.flpDialogList.Controls.Remove(Me.GridView(I))
                Me.GridView(I) = Nothing
            Next
            Select_Config_PhoneName()
            Me.Floor_Disp()

        End If
    End Sub

    ''' <summary>
    ''' Called by other windows. AdminMode turns admin mode on for sendValue 1 and off for any other
    ''' value, closes the preview and reloads through OutModeChange, since the 50音 view reads a
    ''' different column field in admin mode. ChangeAdminPass replaces the password used by the
    ''' settings prompt.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = 0, Optional sendOption As String = "")
        Select Case sendCommand
            Case "AdminMode"
                IsAdminMode = (sendValue = 1)
                ' Only the 50音 caption shows the mode; the other views keep theirs.
                If R_Proc = "50音" Then Me.Text = If(IsAdminMode = True, "電話帳 Excel出力 (50音 ※管理者)", "電話帳 Excel出力 (50音)")
                If cPhoneExpPreview IsNot Nothing Then cPhoneExpPreview.Close()
                OutModeChange()

            Case "ChangeAdminPass"
                AdminPassword = sendOption
        End Select

    End Sub

    ''' <summary>
    ''' Toggles the settings grids. A password is asked only when opening them outside admin mode;
    ''' hiding never asks, because the shown state short-circuits the check. Opening restores the
    ''' expanded size and stretches the grids, while hiding shrinks the form back to its minimum
    ''' size.
    ''' </summary>
    Private Sub BtnSetting_Click(sender As Object, e As EventArgs) Handles BtnSetting.Click
        If Me.Flg_ShowSetting = True OrElse Me.IsAdminMode = True OrElse
                Me.InputPassword("設定変更用のパスワードを入力してください。", "パスワード認証", Me.Left + BtnSetting.Left, Me.Top + BtnSetting.Bottom + 35, "", "") = True Then
            Me.Flg_ShowSetting = Not Me.Flg_ShowSetting
            Me.flpDialogList.Visible = Me.Flg_ShowSetting
            If Me.Flg_ShowSetting = True Then
                Me.Width = Me.Form_Width
                Me.Height = Me.Form_Height
                For I As Integer = 0 To Me.GridView.Length - 1
                    If GridView(I) IsNot Nothing Then
                        GridView(I).Height = Me.flpDialogList.Height - 28
                    End If
                Next
                Me.BtnSetting.Text = "設定を隠す"
            Else
                Me.Width = Me.Form_MinWidth
                Me.Height = Me.Form_MinHeight
                Me.BtnSetting.Text = "設定変更"
            End If
        End If

    End Sub

    ''' <summary>Confirm password  change or check retention</summary>
    Private Function InputPassword(Optional ByVal prompt As String = "パスワードを入力してください。", Optional title As String = "パスワード認証", Optional posX As Integer = -1, Optional posY As Integer = -1,
                          Optional ByVal mode As String = "", Optional optData As String = "") As Boolean
        ' Both positions at -1 place the prompt at the cursor. Mode "User" checks against optData
        ' and any other mode against the admin password. Input is trimmed before comparing, and a
        ' cancelled dialog returns False without a message.
        If posX = -1 AndAlso posY = -1 Then
            posX = Cursor.Position.X
            posY = Cursor.Position.Y
        End If

        Dim confirmPass As String
        Select Case mode.Trim()
            Case "User"
                confirmPass = optData
            Case Else
                confirmPass = Me.AdminPassword
        End Select

        Dim w_DialogInput As New InputDialog(prompt, title, "", posX, posY, "Pass", "")
        w_DialogInput.ShowDialog()
        If w_DialogInput.Result <> "OK" Then
            w_DialogInput.Dispose()
            Return False
        End If

        Dim resPass As String = w_DialogInput.ResponseText.Trim
        w_DialogInput.Dispose()
        If resPass <> confirmPass Then
            MessageBox.Show("パスワードが違います", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

End Class
