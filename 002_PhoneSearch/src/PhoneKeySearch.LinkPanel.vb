' Builds, previews and saves the text of a search setting for an icon, and opens the filter list
' for a column of the phone grid. CmbLinkDiv_SelectedIndexChanged and LblLinkSw_Click decide which
' sub-panels are visible. GetLinkText reads that visibility to build the command string, so the
' layout must be set before the text is read. BtnLinkPreview_Click either opens the text in the
' shared image viewer or puts it into TxtSearch and clicks BtnSearch. Icon_LinkSave and
' Icon_LinkSaveBase write the text to M90_Config. Panel Tags carry shared state: PnlLinkSet1.Tag
' holds the text to compare against, PnlLinkSet2.Tag the fallback search text and display name,
' and PnlLinkSet.Tag a '|'-separated record read through GetSplitData.
Option Strict Off
Option Explicit On
Imports DevClassLib
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

#Region "検索設定"
    '検索設定（ピン貼り）ドラッグ関連
    Private Sub BtnLinkPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLinkPreview.Click
        ' The text is built once for both branches. In the PnlLinkSet3 branch an empty result does
        ' nothing, while the other branch falls back to PnlLinkSet2.Tag.
        Dim strText As String = GetLinkText()

        ' A visible PnlLinkSet3 means the single-field kinds (free word, picture, Excel, phone
        ' type, personal) are in use; otherwise the floor fields of PnlLinkSet1 and PnlLinkSet2
        ' are.
        If PnlLinkSet3.Visible = True Then
            If strText <> "" Then
                Try
                    ' The two flags choose one outcome: bImageLink opens the image viewer and
                    ' bSearchCharClear runs the text as a search. When neither is set, as when
                    ' Excel conversion returns no image, nothing is shown.
                    Dim bSearchCharClear As Boolean = False
                    Dim bImageLink As Boolean = False
                    ' Floor switching, and a panel titled as the base floor whatever kind is
                    ' selected, treat the text as an image file path.
                    If CmbLinkDiv.Text = LNKDIV_フロア切替 OrElse LblLinkTitle.Text = LNKDIV_BaseFloor Then
                        bImageLink = True
                    ElseIf CmbLinkDiv.Text = LNKDIV_Excel表示 Then
                        '選択されたExcelをPDF変換、画像化され結果を表示（同一ファイルの場合は２回目からは更新)
                        If ChkImageConv.Checked = True Then
                            ' Drops as many leading characters as "#xlsfloor" has (9) and trims
                            ' the rest. Text shorter than 9 characters throws here, and the
                            ' Catch below reports it.
                            Dim xlsPath As String = strText.Substring("#xlsfloor".Length).Trim
                            ' On success strText becomes the generated image path, so the viewer
                            ' opens the image instead of the workbook. An empty return leaves both
                            ' flags False.
                            Dim imagePath As String = CreateExcelImage(xlsPath)
                            If imagePath <> "" Then
                                strText = imagePath
                                bImageLink = True
                            End If
                        Else
                            ' With conversion unchecked, the Excel command text goes to the search
                            ' box like any other command.
                            bSearchCharClear = True
                        End If
                    Else
                        bSearchCharClear = True
                    End If

                    If bImageLink = True Then
                        '■フロア画像ファイルリンク
                        If strText.StartsWith("..") Then
                            strText = Path.GetFullPath(strText)
                        End If

                        ' MainProc keeps a single shared viewer, so the previous one is closed
                        ' before the new one replaces it.
                        If MainProc.cImageViewer IsNot Nothing Then MainProc.cImageViewer.Close()
                        MainProc.cImageViewer = New ImageViewer(strText, "")
                        MainProc.cImageViewer.Show()

                    ElseIf bSearchCharClear = True Then
                        '■検索設定がされている場合（検索文字がフリー入力された場合はクリア）
                        TxtSearch.Focus()
                        ' Setting the text and then calling PerformClick sends the preview through
                        ' the normal search button, so it behaves like a typed search.
                        TxtSearch.Text = strText
                        BtnSearch.PerformClick()
                    End If

                Catch ex As Exception
                    MessageBox.Show("表示できませんでした。" & vbCrLf & ex.Message, LblLinkTitle.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    ' Restored in Finally because CreateExcelImage sets the wait cursor and would
                    ' leave it set if the conversion threw.
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                End Try
            End If

        Else
            If strText = "" Then
                ' An empty setting falls back to the search text kept in PnlLinkSet2.Tag, so a
                ' preview still searches something.
                strText = PnlLinkSet2.Tag.ToString            '検索設定がされていなければ従来の検索文字を使用
            End If
            TxtSearch.Focus()
            TxtSearch.Text = strText
            BtnSearch.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Reads only the controls that are currently visible. For example, in the floor kind with
    ''' building "A", floor empty and search word 1 "X", it returns "#Floor A * X", or "#Floor! A *
    ''' X" with exact matching checked.
    ''' </summary>
    Private Function GetLinkText() As String
        '入力内容チェック

        Dim linkS1 As String = TxtLinkS1.Text.Trim
        Dim linkS2 As String = TxtLinkS2.Text.Trim
        Dim linkS3 As String = TxtLinkS3.Text.Trim
        Dim linkS4 As String = TxtLinkS4.Text.Trim
        Dim linkS5 As String = TxtLinkS5.Text.Trim
        ' The five words are joined without separators only to test whether any of them is filled.
        Dim strLinkS As String = linkS1 & linkS2 & linkS3 & linkS4 & linkS5

        If PnlLinkSet3.Visible = True Then
            ' With the prefix label shown, its text and one space come before the value. For
            ' example, "#Personal" with "U001" gives "#Personal U001".
            If LblLinkPrefix.Visible = True Then
                If CmbLinkDiv.Text = LNKDIV_Excel表示 Then
                    ' "#XlsView" plus the space is 9 characters, the same length as "#xlsfloor".
                    ' Substring in the preview and save paths therefore strips exactly this prefix
                    ' and leaves the file name.
                    GetLinkText = LblLinkPrefix.Text & " " & CmbLinkPic.Text.Trim
                Else
                    GetLinkText = LblLinkPrefix.Text & " " & TxtLinkName.Text.Trim
                End If
            Else
                ' Without a prefix, a visible CmbLinkPic (floor switching) yields the bare picture
                ' path.
                If CmbLinkPic.Visible = True Then
                    GetLinkText = CmbLinkPic.Text.Trim
                Else
                    If ChkExactMatching2.Checked = True Then
                        GetLinkText = "#Exact " & TxtLinkName.Text.Trim
                    Else
                        GetLinkText = TxtLinkName.Text.Trim
                    End If
                End If
            End If
        Else
            ' Each floor kind has its own prefix, and a trailing "!" marks exact matching. The
            ' function returns "" when every field the kind uses is empty.
            Dim strLinkName As String
            If CmbLinkDiv.Text = LNKDIV_フロア部門検索 Then
                ' The texts are trimmed and concatenated, so the test is true only when every one
                ' of them is empty.
                If CmbLinkBuilding.Text.Trim & CmbLinkFloor.Text.Trim & CmbLinkDepart.Text.Trim & strLinkS = "" Then
                    GetLinkText = "" : Exit Function
                Else
                    strLinkName = "#F_Depart"
                    If ChkExactMatching.Checked = True Then
                        strLinkName = "#F_Depart!"
                    End If
                End If
            ElseIf CmbLinkDiv.Text = LNKDIV_フロア部門電話種別検索 Then
                ' The phone-type and occupation kinds check floor, department and phone but not
                ' building, because their layout hides the building field.
                If CmbLinkFloor.Text.Trim & CmbLinkDepart.Text.Trim & CmbLinkPhone.Text.Trim & strLinkS = "" Then
                    GetLinkText = "" : Exit Function
                Else
                    strLinkName = "#F_Phone"
                    If ChkExactMatching.Checked = True Then
                        strLinkName = "#F_Phone!"
                    End If
                End If
            ElseIf CmbLinkDiv.Text = LNKDIV_フロア職種検索 Then
                If CmbLinkFloor.Text.Trim & CmbLinkDepart.Text.Trim & CmbLinkPhone.Text.Trim & strLinkS = "" Then
                    GetLinkText = "" : Exit Function
                Else
                    strLinkName = "#F_Occ"
                    If ChkExactMatching.Checked = True Then
                        strLinkName = "#F_Occ!"
                    End If
                End If
            Else
                ' Any other kind whose fields are in PnlLinkSet1, including the in-floor search,
                ' gets the "#Floor" prefix.
                If CmbLinkBuilding.Text.Trim & CmbLinkFloor.Text.Trim & strLinkS = "" Then
                    GetLinkText = "" : Exit Function
                Else
                    strLinkName = "#Floor"
                    If ChkExactMatching.Checked = True Then
                        strLinkName = "#Floor!"
                    End If
                End If
            End If

            ' Each visible field adds one space-separated token in the fixed order building,
            ' floor, department, phone. An empty field becomes "*", so every visible field keeps
            ' its position in the string.
            If PnlLinkSet1Building.Visible = True Then
                If CmbLinkBuilding.Text.Trim = "" Then
                    strLinkName = strLinkName & " *"
                Else
                    strLinkName = strLinkName & " " & CmbLinkBuilding.Text.Trim
                End If
            End If
            If PnlLinkSet1Floor.Visible = True Then
                If CmbLinkFloor.Text.Trim = "" Then
                    strLinkName = strLinkName & " *"
                Else
                    strLinkName = strLinkName & " " & CmbLinkFloor.Text.Trim
                End If
            End If
            If PnlLinkSet1Depart.Visible = True Then
                If CmbLinkDepart.Text.Trim = "" Then
                    strLinkName = strLinkName & " *"
                Else
                    strLinkName = strLinkName & " " & CmbLinkDepart.Text.Trim
                End If
            End If
            If PnlLinkSet1Phone.Visible = True Then
                If CmbLinkPhone.Text.Trim = "" Then
                    strLinkName = strLinkName & " *"
                Else
                    strLinkName = strLinkName & " " & CmbLinkPhone.Text.Trim
                End If
            End If
            ' Only non-empty search words are appended, so gaps collapse. For example, word 1 "a"
            ' and word 3 "b" give "... a b".
            If strLinkS <> "" Then
                If linkS1 <> "" Then strLinkName = strLinkName & " " & linkS1
                If linkS2 <> "" Then strLinkName = strLinkName & " " & linkS2
                If linkS3 <> "" Then strLinkName = strLinkName & " " & linkS3
                If linkS4 <> "" Then strLinkName = strLinkName & " " & linkS4
                If linkS5 <> "" Then strLinkName = strLinkName & " " & linkS5
            End If

            GetLinkText = strLinkName
        End If
    End Function

    Private Sub BtnLinkClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLinkClear.Click
        TxtLinkName.Text = ""
        TxtLinkS1.Text = ""
        TxtLinkS2.Text = ""
        TxtLinkS3.Text = ""
        TxtLinkS4.Text = ""
        TxtLinkS5.Text = ""
        CmbLinkBuilding.Text = ""
        CmbLinkFloor.Text = ""
        CmbLinkDepart.Text = ""
        CmbLinkPhone.Text = ""
        CmbLinkPic.Text = ""

        ' CmbLinkDiv is re-enabled so another kind can be chosen after clearing.
        CmbLinkDiv.Enabled = True
    End Sub

    Private Sub BtnLinkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLinkOK.Click
        ' The base-floor title routes to a separate save that writes the PhoneKeySearch
        ' configuration row instead of an icon row.
        If LblLinkTitle.Text = LNKDIV_BaseFloor Then
            Icon_LinkSaveBase()
            Exit Sub
        End If

        '検索設定をDBを保存します
        Icon_LinkSave()
        Exit Sub
    End Sub

    Private Sub Icon_LinkSave()
        Dim strText As String = GetLinkText()
        ' Matching the text the panel was opened with skips a database update that would change
        ' nothing.
        If strText = PnlLinkSet1.Tag.ToString Then
            MessageBox.Show("変更箇所はありません。", "検索設定登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim strTooltip As String
        Try
            ' The icon type is read with index 4, and the parent icon type with index 11, from
            ' PnlLinkSet.Tag split on "|".
            Dim strIconType As String = GetSplitData(4, PnlLinkSet.Tag.ToString, "|")

            Dim strParentIconType As String = GetSplitData(11, PnlLinkSet.Tag.ToString, "|")   'Dev用管理（登録時のデフォルト表示）

            strTooltip = PnlLinkSet2.Tag.ToString
            Dim configIndex As Integer = -1
            Dim configName As String = ""
            Dim configYobi3 As String = ""

            Dim targetConfig As Integer
            ' Icon_config2 is searched by the icon's own type first. Icon_config is searched by
            ' the parent type only when nothing matched. configName records which array matched
            ' and becomes the Configname in the UPDATE.
            For targetConfig = 0 To Icon_config2.Length - 1
                If Icon_config2(targetConfig).M90_yobi3 = strIconType Then
                    configIndex = targetConfig
                    configName = "DevIcon2"
                    configYobi3 = strIconType
                    Exit For
                End If
            Next

            If configIndex = -1 Then
                For targetConfig = 0 To Icon_config.Length - 1
                    If Icon_config(targetConfig).M90_yobi3 = strParentIconType Then
                        configIndex = targetConfig
                        configName = "DevIcon"
                        configYobi3 = strParentIconType
                        Exit For
                    End If
                Next
            End If
            ' With no match in either array there is no row to update, so the save stops here.
            If configName = "" Then
                MessageBox.Show("登録できませんでした。データベースを確認してください。", "検索設定登録", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'DB保存
            Dim cDB As New DevClassLib.ClassDB
            cDB.DB_Connect(cnn, HiKg, HiKan)
            ' Single quotes are doubled so the text and type stay inside the SQL literals. Only
            ' the yobi25 column of the matched row receives the setting.
            lstrSQL = "UPDATE M90_Config SET yobi25 = '" & Replace(strText, "'", "''") & "' WHERE Configname = '" & configName & "' AND yobi3 = '" & Replace(configYobi3, "'", "''") & "'"
            cnn.Execute(lstrSQL)
            cDB.DB_Disconnect(cnn) : cDB = Nothing

            ' Reloading the matching config array brings the new yobi25 into memory before
            ' Icon_LinkEdit redisplays the panel from PnlLinkSet.Tag.
            If configName = "DevIcon" Then Select_Config("DevIcon", "")
            If configName = "DevIcon2" Then Select_Config("DevIcon2", "")
            Icon_LinkEdit(PnlLinkSet.Tag)        '再表示

        Catch ex As Exception
            MessageBox.Show("登録できませんでした。データベースを確認してください。" & vbCrLf & ex.Message, "検索設定登録", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' This runs after the Try block, whose Catch exits, so the tooltip is refreshed only after
        ' a successful save. Index 0 of the tag identifies the icon for GetIconIndex.
        Dim strText2 As String = GetSplitData(0, PnlLinkSet.Tag.ToString, "|")
        Dim targetIndex As Integer = GetIconIndex(strText2)
        Icon_ToolTipDisp(targetIndex, PnlLinkSet.Tag.ToString)

        ' strTooltip was read from PnlLinkSet2.Tag before the redisplay, so the message names the
        ' icon as it was when the save began.
        MessageBox.Show("【" & strTooltip & "】の検索設定を登録しました。", "検索設定登録", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' Excel conversion runs after the database write, so a conversion failure is reported as a
        ' post-save problem and the stored setting stays. The returned image path is discarded
        ' here; only the image files are produced.
        If PnlLinkSet3.Visible = True AndAlso strText <> "" Then
            Try
                If CmbLinkDiv.Text = LNKDIV_Excel表示 Then        'ExcelファイルをPDF化し、画像を作成
                    If ChkImageConv.Checked = True Then
                        Dim xlsPath As String = strText.Substring("#xlsfloor".Length).Trim
                        CreateExcelImage(xlsPath)
                    End If

                End If
                Exit Sub

            Catch ex As Exception
                MessageBox.Show("検索設定は正常に登録されましたが、後処理で問題が発生しました。" & vbCrLf & ex.Message, "検索設定登録", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Finally
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Stores the text as the base floor image. It compares with PnlLinkSet1.Tag like Icon_LinkSave
    ''' but writes one fixed configuration row.
    ''' </summary>
    Private Sub Icon_LinkSaveBase()
        Dim strText As String = GetLinkText()
        If strText = PnlLinkSet1.Tag.ToString Then
            MessageBox.Show("変更箇所はありません。", LblLinkTitle.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            ' The in-memory config, FloorImageFile and R_RootDiagramName are updated before the
            ' database write, so they keep the new value even if the UPDATE throws.
            PhoneKeySearchConfig.M90_yobi7 = strText
            FloorImageFile = PhoneKeySearchConfig.M90_yobi7
            R_RootDiagramName = FloorImageFile

            'DB保存
            Dim cDB As New DevClassLib.ClassDB
            cDB.DB_Connect(cnn, HiKg, HiKan)
            ' Only the yobi7 column of the row named PhoneKeySearch is changed.
            lstrSQL = "UPDATE M90_Config SET yobi7 = '" & Replace(strText, "'", "''") & "' WHERE Configname = 'PhoneKeySearch'"
            cnn.Execute(lstrSQL)
            cDB.DB_Disconnect(cnn)

            '設定画面を閉じカレント画面を再描写
            PnlLinkSet.Hide()
            ' The panel is hidden first; Floor_Change with "root" then redraws the root view with
            ' the new base image.
            Floor_Change("root", "")

            Exit Sub
        Catch ex As Exception
            MessageBox.Show("登録できませんでした。データベースを確認してください。" & vbCrLf & ex.Message, LblLinkTitle.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Converts the workbook's "TopSheet" to PDF and returns an image path, or "" when no PDF was
    ''' produced. With no converter it warns and, unless mode is "Update", still returns the
    ''' GetPdfImagePath result for "AllTime". With a converter it creates the image and returns the
    ''' path for "Wait".
    ''' </summary>
    Private Function CreateExcelImage(ByVal xlsPath As String, Optional ByVal mode As String = "") As String
        Dim pdfPath As String = Excel_ConvertPDF(xlsPath, "TopSheet")

        CreateExcelImage = ""
        If pdfPath <> "" Then
            If CheckConvertor() = False Then
                MessageBox.Show("画像コンバータが見つかりません。PDF関連の必須ツールをセットアップしてください。", "画像取得", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If mode = "Update" Then
                    CreateExcelImage = ""
                Else
                    CreateExcelImage = GetPdfImagePath(pdfPath, "AllTime") '初期画像
                End If
            Else
                ' The wait cursor covers the image creation. If GetPdfImage throws, the callers'
                ' Finally blocks restore the default cursor.
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                GetPdfImage(pdfPath, "CreateOnly")
                CreateExcelImage = GetPdfImagePath(pdfPath, "Wait")
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
    End Function

    Private Sub BtnLinkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLinkClose.Click
        PnlLinkSet.Hide()
    End Sub

    '検索設定ドラッグ
    Private Sub LblLinkTitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblLinkTitle.MouseDown
        Dim mouse As MouseButtons = e.Button
        If mouse = MouseButtons.Left Then
            ' The press point is relative to the title label. The bDrag check keeps a second press
            ' from resetting the start point during a drag.
            If bDrag = False Then
                bDrag = True
                ptDragStart = e.Location
            End If
        End If
    End Sub

    Private Sub LblLinkTitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblLinkTitle.MouseMove
        Dim mouse As MouseButtons = e.Button
        If mouse = MouseButtons.Left Then
            If bDrag = True Then
                ' The label moves with the panel, so each move adds the offset from the press
                ' point. For example, pressing at (10,5) and moving to (15,8) shifts the panel 5
                ' right and 3 down.
                PnlLinkSet.Location = New Point(PnlLinkSet.Left + e.X - ptDragStart.X, PnlLinkSet.Top + e.Y - ptDragStart.Y)
            End If
        End If
    End Sub

    Private Sub LblLinkTitle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblLinkTitle.MouseUp
        Dim mouse As MouseButtons = e.Button
        If mouse = MouseButtons.Left Then
            bDrag = False

            ' On release the panel is pulled back inside PnlBase. Left and top are fixed before
            ' right and bottom, so a 500-wide panel in a 400-wide base at Left -10 goes to 0 and
            ' then to -100.
            If PnlLinkSet.Left < 0 Then PnlLinkSet.Left = 0
            If PnlLinkSet.Right > PnlBase.Width Then PnlLinkSet.Left = PnlBase.Width - PnlLinkSet.Width
            If PnlLinkSet.Top < 0 Then PnlLinkSet.Top = 0
            If PnlLinkSet.Bottom > PnlBase.Height Then PnlLinkSet.Top = PnlBase.Height - PnlLinkSet.Height
        End If
    End Sub

    ''' <summary>
    ''' Switches between the floor field panels and the single-field panel without changing
    ''' CmbLinkDiv. GetLinkText follows whichever set is now visible.
    ''' </summary>
    Private Sub LblLinkSw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblLinkSw.Click
        If PnlLinkSet3.Visible = True Then
            PnlLinkSet1.Show()
            PnlLinkSet2.Show()
            PnlLinkSet3.Hide()
        Else
            PnlLinkSet1.Hide()
            PnlLinkSet2.Hide()
            PnlLinkSet3.Show()
        End If
    End Sub

    Private Sub CmbLinkDiv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLinkDiv.SelectedIndexChanged
        ' Ignored until Flg_Shown is set, so selecting a kind during initialisation does not
        ' rearrange the panels.
        If Flg_Shown = False Then Exit Sub

        ' The caption is reset first; only the occupation kind replaces it.
        LblSearchCharTitle.Text = "検索文字（１～５）"
        Select Case CmbLinkDiv.Text
            Case LNKDIV_フロア内検索

                PnlLinkSet1.Show()
                ' Visible sub-panels are placed left to right from x=1 with 2-pixel gaps. Which
                ' ones are visible decides the tokens GetLinkText emits.
                PnlLinkSet1Building.Left = 1
                PnlLinkSet1Building.Show()
                PnlLinkSet1Floor.Left = PnlLinkSet1Building.Right + 2
                PnlLinkSet1Floor.Show()
                PnlLinkSet1Depart.Hide()
                PnlLinkSet1Phone.Hide()
                PnlLinkSet2.Show()
                PnlLinkSet3.Hide()
                LblLinkPrefix.Top = PnlLinkSet1.Top + 28
                LblLinkPrefix.Text = "#Floor"
                LblLinkPrefix.Show()
                ' Exact matching is cleared on every kind change, so it must be chosen again for
                ' each kind.
                ChkExactMatching.Checked = False

            Case LNKDIV_フロア部門検索
                PnlLinkSet1.Show()
                PnlLinkSet1Building.Left = 1
                PnlLinkSet1Building.Show()
                PnlLinkSet1Floor.Left = PnlLinkSet1Building.Right + 2
                PnlLinkSet1Floor.Show()
                PnlLinkSet1Depart.Left = PnlLinkSet1Floor.Right + 2
                PnlLinkSet1Depart.Show()
                PnlLinkSet1Phone.Hide()
                PnlLinkSet2.Show()
                PnlLinkSet3.Hide()
                LblLinkPrefix.Top = PnlLinkSet1.Top + 28
                LblLinkPrefix.Text = "#F_Depart"
                LblLinkPrefix.Show()
                ChkExactMatching.Checked = False

            Case LNKDIV_フロア部門電話種別検索
                PnlLinkSet1.Show()
                PnlLinkSet1Building.Hide()
                PnlLinkSet1Floor.Left = 1
                PnlLinkSet1Floor.Show()
                PnlLinkSet1Depart.Left = PnlLinkSet1Floor.Right + 2
                PnlLinkSet1Depart.Show()
                PnlLinkSet1Phone.Left = PnlLinkSet1Depart.Right + 2
                PnlLinkSet1Phone.Show()
                PnlLinkSet2.Show()
                PnlLinkSet3.Hide()
                LblLinkPrefix.Top = PnlLinkSet1.Top + 28
                LblLinkPrefix.Text = "#F_Phone"
                LblLinkPrefix.Show()
                ChkExactMatching.Checked = False

            Case LNKDIV_フロア職種検索
                PnlLinkSet1.Show()
                PnlLinkSet1Building.Hide()
                PnlLinkSet1Floor.Left = 1
                PnlLinkSet1Floor.Show()
                PnlLinkSet1Depart.Left = PnlLinkSet1Floor.Right + 2
                PnlLinkSet1Depart.Show()
                PnlLinkSet1Phone.Left = PnlLinkSet1Depart.Right + 2
                PnlLinkSet1Phone.Show()
                PnlLinkSet2.Show()
                PnlLinkSet3.Hide()
                LblLinkPrefix.Top = PnlLinkSet1.Top + 28
                LblLinkPrefix.Text = "#F_Occ"
                LblLinkPrefix.Show()
                LblSearchCharTitle.Text = "検索文字（１～５）※ここに職種を入力してください"
                ChkExactMatching.Checked = False

            Case LNKDIV_電話種別検索
                PnlLinkSet1.Hide()
                PnlLinkSet2.Hide()
                TxtLinkName.Width = 250
                TxtLinkName.Show()
                CmbLinkPic.Hide()
                ' PnlLinkSet3 takes PnlLinkSet1's position, and the prefix label sits 28 pixels
                ' below its top, beside the name field.
                PnlLinkSet3.Top = PnlLinkSet1.Top
                PnlLinkSet3.Left = PnlLinkSet1.Left
                PnlLinkSet3.Show()
                LblLinkPrefix.Top = PnlLinkSet3.Top + 28
                LblLinkPrefix.Text = "#PhoneType"
                LblLinkPrefix.Show()
                LblLinkCaption.Text = "電話種別名を指定します（例：PHS）"
                ChkExactMatching2.Hide()
                ChkImageConv.Hide()

            Case LNKDIV_パーソナル
                PnlLinkSet1.Hide()
                PnlLinkSet2.Hide()
                TxtLinkName.Width = 250
                TxtLinkName.Show()
                CmbLinkPic.Hide()
                PnlLinkSet3.Top = PnlLinkSet1.Top
                PnlLinkSet3.Left = PnlLinkSet1.Left
                PnlLinkSet3.Show()
                LblLinkPrefix.Top = PnlLinkSet3.Top + 28
                LblLinkPrefix.Text = "#Personal"
                LblLinkPrefix.Show()
                LblLinkCaption.Text = "パーソナルIDを指定します（例：U001）"
                ChkExactMatching2.Hide()
                ChkImageConv.Hide()

            Case LNKDIV_フロア切替
                ' CreateItemList fills CmbLinkPic with "pic" entries. The prefix is hidden, so
                ' GetLinkText returns the bare path.
                CreateItemList(CmbLinkPic, "pic", "")
                PnlLinkSet1.Hide()
                PnlLinkSet2.Hide()
                TxtLinkName.Hide()
                CmbLinkPic.Show()
                PnlLinkSet3.Top = 80
                PnlLinkSet3.Left = 36
                PnlLinkSet3.Show()
                LblLinkPrefix.Hide()
                ' The folder appears only in the caption, as an example of where floor images
                ' live.
                Dim strPath As String = SysIni_BasePath + SysIni_JpegInputDir
                LblLinkCaption.Text = "リンク先フロア画像（例：" & strPath & "\●●9F.jpg）"
                ChkExactMatching2.Hide()
                ChkImageConv.Hide()

            Case LNKDIV_Excel表示
                ' The same combo is refilled with "excel" entries, so switching between picture
                ' and Excel kinds replaces its list.
                CreateItemList(CmbLinkPic, "excel", "")
                PnlLinkSet1.Hide()
                PnlLinkSet2.Hide()
                TxtLinkName.Hide()
                CmbLinkPic.Show()
                PnlLinkSet3.Top = PnlLinkSet1.Top
                PnlLinkSet3.Left = PnlLinkSet1.Left
                PnlLinkSet3.Show()
                LblLinkPrefix.Top = PnlLinkSet3.Top + 28
                LblLinkPrefix.Text = "#XlsView"
                LblLinkPrefix.Show()
                Dim strPath As String = SysIni_BasePath & SysIni_ExceUserDir
                LblLinkCaption.Text = "表示対象Excel（例：●●電話.xlsx）"
                ChkExactMatching2.Hide()
                ' Conversion is unchecked each time the Excel kind is chosen, so image creation
                ' must be selected explicitly.
                ChkImageConv.Checked = False
                ChkImageConv.Show()

            Case Else   'セパレータ、任意（コマンド超え）
                PnlLinkSet1.Hide()
                PnlLinkSet2.Hide()
                TxtLinkName.Width = 480
                TxtLinkName.Show()
                CmbLinkPic.Hide()
                PnlLinkSet3.Top = 80
                PnlLinkSet3.Left = PnlLinkSet1.Left
                PnlLinkSet3.Show()
                LblLinkPrefix.Top = PnlLinkSet3.Top + 28
                LblLinkPrefix.Show()
                ' The free-word kind shows the prefix label with empty text and offers
                ' ChkExactMatching2.
                LblLinkPrefix.Text = ""
                LblLinkCaption.Text = "検索ワードを直接指定します（例：医事 事務）"
                ChkExactMatching2.Checked = False
                ChkExactMatching2.Show()
                ChkImageConv.Hide()
        End Select
    End Sub
#End Region

#Region "フィルター表示文字"
    ''' <summary>
    ''' Opens the filter list for column targetcol at grid-relative position (xGridView, yGridView).
    ''' FilterCreate stays True from here until the tree is rebuilt and is cleared at the end.
    ''' </summary>
    Private Sub Filter_Create(ByVal targetcol As Integer, ByVal xGridView As Integer, ByVal yGridView As Integer)
        FilterCreate = True

        FilterCol = targetcol
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The grid's offset is added to place the panel over the clicked cell. If the panel
        ' overhangs the grid's right edge it is pushed left, and its height runs to the grid's
        ' bottom minus 2.
        PnlFilter.Location = New System.Drawing.Point(xGridView + GridPhone.Left, yGridView + GridPhone.Top)
        If PnlFilter.Right > GridPhone.Width Then
            PnlFilter.Left = GridPhone.Width - PnlFilter.Width
        End If
        PnlFilter.Height = GridPhone.Height - yGridView - 2

        With FilterTreeView
            .Height = PnlFilter.Height - FilterTreeView.Top - 6
            .Nodes.Clear()
            ' A placeholder node and Refresh show feedback while Filter_TreeViewItems builds the
            ' list.
            .Nodes.Add("一覧作成中...")
            .Refresh()
        End With
        BtnFilterDisp.Enabled = True
        PnlFilter.Show()

        ' Filter_TreeViewItems supplies TreeViewItems and TreeViewCnt for the column. Every node
        ' is added checked, so at first no value is filtered out.
        Filter_TreeViewItems(FilterCol)
        With FilterTreeView
            Dim i As Integer
            ' The tree is hidden while nodes are added and shown again once all TreeViewCnt
            ' entries are in place.
            .Visible = False
            .Nodes.Clear()
            .CheckBoxes = True
            .Scrollable = True      '２カラム表示のため余分にスクロールされる不具合修正
            For i = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(i))
                .Nodes(i).Checked = True
            Next
            .Visible = True
            .Scrollable = False
            .Scrollable = True
        End With
        FilterCreate = False
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

End Class
