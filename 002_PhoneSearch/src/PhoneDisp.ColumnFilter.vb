' Gives the phone grid per-column filters through a pop-up panel, and adds helpers for row
' striping, listing visible records and opening personal lists. Filter_Create places the panel
' under the clicked header and calls Filter_TreeViewItems, which fills FilterColumn for that
' column and TreeViewItems from the column's visible values. The panel's node-click handlers keep
' the all-select entry in step with the items. BtnFilterDisp_Click copies the node checks back
' into FilterColumn, turns the column On and calls PhoneRec_Filter. Filter_DispProc then hides
' rows whose cell is not among the checked values of any column that is On, and recolours those
' headers. FilterCreate is True only while the list is being rebuilt, and the click handler
' ignores node events in that time.
Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    '高速化対応 Add Start 2024/11/19
    '高速化対応 Add End 2024/11/19

    'フィルター

    ' 定数
    '----場所検索並び順
    Enum OrderByIdx As Integer
        Name    '部門名
        Kana    'フリガナ
        Number  '内線
        All
    End Enum
    '----列の配置（DataGridViewContentAlignment の値）
    Enum enl As Integer
        MIDDLE_LEFT = 16
        MIDDLE_CENTER = 32
        MIDDLE_RIGHT = 64
    End Enum

    'フィルター一覧
    Private Sub Filter_Create(targetcol As Integer, xGridView As Integer, yGridView As Integer)
        ' FilterCreate stops FilterTreeView_NodeMouseClick from reacting while nodes are added and
        ' checked below; FilterCol records which column the panel's buttons later act on.
        FilterCreate = True
        FilterCol = targetcol
        Cursor.Current = Cursors.WaitCursor
        ' xGridView and yGridView are relative to the grid, so the grid's Left and Top are added
        ' to place the panel in the grid's container.
        PnlFilter.Location = New Point(xGridView + GridPhone.Left, yGridView + GridPhone.Top)
        ' If the panel would stick out past the grid's width, it is shifted left so that its right
        ' edge meets the grid's width.
        If PnlFilter.Right > GridPhone.Width Then
            PnlFilter.Left = GridPhone.Width - PnlFilter.Width
        End If
        PnlFilter.Height = GridPhone.Height - yGridView - 2
        With FilterTreeView
            .Height = PnlFilter.Height - FilterTreeView.Top - 6
            .Nodes.Clear()
            ' A placeholder node is shown and painted at once, because building the list can take
            ' a while on large grids.
            .Nodes.Add("一覧作成中...")
            .Refresh()
        End With
        BtnFilterDisp.Enabled = True

        PnlFilter.Show()
        Filter_TreeViewItems(FilterCol)

        With FilterTreeView
            ' The tree is hidden while every node is added, so it is not repainted once per node.
            .Visible = False
            .Nodes.Clear()
            .CheckBoxes = True
            .Scrollable = True
            For intRow As Integer = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(intRow))
                ' Every entry, including the all-select entry at index 0, starts checked, matching
                ' the FilterCheck values set by Filter_TreeViewItems.
                .Nodes(intRow).Checked = True
            Next
            .Visible = True
            ' Turning Scrollable off and back on re-applies the scroll style after the nodes were
            ' added while the tree was hidden.
            .Scrollable = False
            .Scrollable = True
        End With
        FilterCreate = False
        Cursor.Current = Cursors.Default
    End Sub

    'フィルターの描画
    Private Sub Filter_DispProc()

        ' Only hides rows and never makes a row visible again, so hidden rows stay hidden here;
        ' each column that is On narrows the visible set further.
        If FilterColumn IsNot Nothing Then
            Dim ArraySelectItems() As String
            'フィルター処理
            Dim cntTarget As Integer = 0
            Dim ItemCount As Integer

            For i As Integer = 0 To GridPhone.ColumnCount - 1
                If FilterColumn(i).FilterStatus = "On" Then
                    cntTarget = cntTarget + 1
                End If
            Next

            If cntTarget <> 0 Then

                For col As Integer = 0 To GridPhone.Columns.Count - 1
                    If FilterColumn(col).FilterStatus = "On" Then
                        ' Starts an empty list for each column; if nothing is checked, every
                        ' visible row of that column is hidden.
                        ReDim ArraySelectItems(-1)
                        ItemCount = 0

                        '選択された項目をSelectにセット
                        For ichk As Integer = 1 To FilterColumn(col).FilterItemCount - 1 '0は（すべて選択）だから1からスタート
                            If FilterColumn(col).FilterCheck(ichk) Then
                                ReDim Preserve ArraySelectItems(ItemCount)
                                ' The TV_Space entry stands for blank cells, so it is turned back
                                ' into "" for comparing with cell values.
                                If FilterColumn(col).FilterItem(ichk) = TV_Space Then
                                    ArraySelectItems(ItemCount) = ""
                                Else
                                    ArraySelectItems(ItemCount) = FilterColumn(col).FilterItem(ichk)
                                End If
                                ItemCount = ItemCount + 1
                            End If
                        Next

                        'フィルター処理

                        For Row As Integer = 0 To GridPhone.RowCount - 1
                            If GridPhone.Rows(Row).Visible Then
                                ' Compares the raw cell value; a row is kept only if its value
                                ' exactly equals one of the checked items.
                                Dim key As String = GridPhone(col, Row).Value
                                'マッチしなかったら消す
                                If ArraySelectItems.Contains(key) = False Then
                                    GridPhone.Rows(Row).Visible = False
                                End If
                            End If
                        Next
                    End If
                Next


                'フィルター表示
                For col As Integer = 0 To GridPhone.Columns.Count - 1
                    If FilterColumn(col).FilterStatus = "On" Then
                        Dim cntFilter As Integer = 0
                        '選択された項目をSelectにセット
                        For ichk As Integer = 1 To FilterColumn(col).FilterItemCount - 1
                            If FilterColumn(col).FilterCheck(ichk) Then
                                cntFilter = cntFilter + 1
                            End If
                        Next
                        ' The count excludes the all-select entry, as FilterInitItemCount - 1
                        ' does. With an initial list All, A, B, Space there are 3 items; 2 checked
                        ' gives the filtered header colours, 3 checked gives the initial ones.
                        If cntFilter <> FilterColumn(col).FilterInitItemCount - 1 Then
                            GridPhone.Columns(col).HeaderCell.Style.BackColor = FiltercolCBColor
                            GridPhone.Columns(col).HeaderCell.Style.ForeColor = FiltercolCFColor
                        Else
                            GridPhone.Columns(col).HeaderCell.Style.BackColor = FiltercolIBColor
                            GridPhone.Columns(col).HeaderCell.Style.ForeColor = FiltercolIBColor
                        End If

                    End If
                Next
            End If
        End If
    End Sub

    Private Sub Filter_Init()

        ' The upper bound Columns.Count makes one element more than there are columns; only the
        ' column indices are cleared below, which sets them to Off.
        ReDim FilterColumn(GridPhone.Columns.Count)

        For i As Integer = 0 To GridPhone.Columns.Count - 1
            FilterColumn(i).Clear()
        Next

        '高速化対応 ADD START 2024/11/13
        For ii As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(ii).Value.ToLower = "occupation" Then
                ColOccupation = ii
            End If
        Next
        '高速化対応 ADD END 2024/11/13
    End Sub

    'カラム内のデータをフィルタ項目に設定
    Private Sub Filter_TreeViewItems(targetcol As Integer)

        ' Blank or whitespace-only cells are not listed one by one; this flag adds a single
        ' TV_Space entry at the end.
        Dim flgBlank As Boolean = False '空白フラグ

        'TreeViewに表示する項目格納変数
        Dim FilterViewItems() As String = Nothing
        Dim FilterViewCount As Integer = 0  '項目数

        ' The array starts with one empty slot, so Contains below never runs on Nothing; the first
        ' value found overwrites that slot.
        ReDim Preserve FilterViewItems(FilterViewCount)

        For Row As Integer = 0 To GridPhone.RowCount - 1
            'フィルター処理にて表示非表示が切り換わらない可能性があるため、非表示は対象外にする
            If GridPhone(targetcol, Row).Visible Then
                If FilterViewItems.Contains(Convert.ToString(GridPhone(targetcol, Row).Value)) = False Then

                    'Trimをかけると前スペース分が消されるので、""に対してTrimを行う
                    If Convert.ToString(GridPhone(targetcol, Row).Value).Trim = "" Then
                        flgBlank = True
                    Else
                        ReDim Preserve FilterViewItems(FilterViewCount)

                        FilterViewItems(FilterViewCount) = Convert.ToString(GridPhone(targetcol, Row).Value)
                        FilterViewCount = FilterViewCount + 1
                    End If
                End If
            End If
        Next

        ' Only the non-blank values are sorted; the all-select entry goes first and TV_Space goes
        ' last, outside the sort.
        Array.Sort(FilterViewItems)

        TreeViewItems = Nothing
        ' Counts the all-select entry plus the distinct values. For example, the values B, A, "",
        ' B give FilterViewCount 2, then All, A, B, Space, and TreeViewCnt ends at 4.
        TreeViewCnt = FilterViewCount + 1
        ' Bound TreeViewCnt leaves one spare slot, which the TV_Space entry below fills.
        ReDim TreeViewItems(TreeViewCnt)

        TreeViewItems(0) = TV_AllSelect
        For ix = 0 To FilterViewCount - 1
            TreeViewItems(ix + 1) = FilterViewItems(ix)
        Next
        If flgBlank Then
            ReDim Preserve TreeViewItems(TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If

        ReDim FilterColumn(targetcol).FilterItem(TreeViewCnt)
        ReDim FilterColumn(targetcol).FilterCheck(TreeViewCnt)

        ' The initial list is recorded only while the column is Off. After filtering it keeps the
        ' full list from the first opening, which Filter_DispProc compares against.
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(TreeViewCnt)
            ReDim FilterColumn(targetcol).FilterInitCheck(TreeViewCnt)
            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt
        End If

        For ix = 0 To TreeViewCnt - 1
            FilterColumn(targetcol).FilterItem(ix) = TreeViewItems(ix)
            FilterColumn(targetcol).FilterCheck(ix) = True

            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(ix) = TreeViewItems(ix)
                FilterColumn(targetcol).FilterInitCheck(ix) = True
            End If
        Next
        ' The current list is rebuilt on every opening with all entries checked, so earlier
        ' unchecked choices are not restored to the tree.
        FilterColumn(targetcol).FilterItemCount = TreeViewCnt
    End Sub

    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        PnlFilter.Hide()
        Dim checkCnt2 As Integer = 0

        ' Once On, the column takes part in Filter_DispProc until BtnFilterLift_Click sets it back
        ' to Off.
        If FilterColumn(FilterCol).FilterStatus = "Off" Then
            FilterColumn(FilterCol).FilterStatus = "On"
        End If

        ' All checks are cleared first, so any item without a matching node text stays unchecked.
        For ix = 0 To FilterColumn(FilterCol).FilterItemCount - 1
            FilterColumn(FilterCol).FilterCheck(ix) = False
        Next

        'データの持ち直し
        For nx = 0 To FilterTreeView.Nodes.Count - 1
            For ix = 0 To FilterColumn(FilterCol).FilterItemCount - 1
                ' Nodes and items are matched by text, and the inner loop stops at the first item
                ' whose text matches.
                If FilterTreeView.Nodes(nx).Text = FilterColumn(FilterCol).FilterItem(ix) Then
                    FilterColumn(FilterCol).FilterCheck(ix) = FilterTreeView.Nodes(nx).Checked
                    If FilterColumn(FilterCol).FilterCheck(ix) = False Then
                        'ひとつでもFalseがある
                        Exit For
                    Else
                        checkCnt2 = checkCnt2 + 1
                        Exit For
                    End If
                End If
            Next
        Next

        PhoneRec_Filter()
    End Sub

    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click
        PnlFilter.Hide()
        ' Only the status is reset; the item arrays stay, and the next Filter_Create rebuilds them
        ' and records a new initial list because the column is Off again.
        FilterColumn(FilterCol).FilterStatus = "Off"
        PhoneRec_Filter()
        GridPhone.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        GridPhone.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor
    End Sub

    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        PnlFilter.Hide()
    End Sub

    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick
        Dim checkCnt2 As Integer = 0
        ' Node events raised while Filter_Create fills the tree are ignored.
        If FilterCreate = False Then
            ' Clicking the all-select entry at index 0 copies its check state to every node.
            If e.Node.Index = 0 Then
                For nx = 0 To FilterTreeView.Nodes.Count - 1
                    FilterTreeView.Nodes(nx).Checked = e.Node.Checked
                Next
            Else

                If FilterTreeView.Nodes(0).Checked Then
                    If e.Node.Checked = False Then
                        FilterTreeView.Nodes(0).Checked = False
                        ' All items were checked until this one was cleared, so the checked count
                        ' is the node count minus the all-select entry and this node. With 5 nodes
                        ' that gives 3.
                        checkCnt2 = FilterTreeView.Nodes.Count - 2
                    End If
                Else
                    For nx = 1 To FilterTreeView.Nodes.Count - 1
                        If FilterTreeView.Nodes(nx).Checked Then
                            checkCnt2 = checkCnt2 + 1
                        End If
                    Next
                    ' When the click checks the last unchecked item, all items are checked again
                    ' and the all-select entry is re-checked to match.
                    If e.Node.Checked AndAlso checkCnt2 = FilterTreeView.Nodes.Count - 1 Then
                        FilterTreeView.Nodes(0).Checked = True
                    End If
                End If
            End If


            If FilterTreeView.Nodes(0).Checked Then
                BtnFilterDisp.Enabled = True
            Else
                ' The show button is disabled only when neither the all-select entry nor any item
                ' is checked.
                If checkCnt2 = 0 Then
                    BtnFilterDisp.Enabled = False
                Else
                    BtnFilterDisp.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub FilterTreeView_MouseDown(sender As Object, e As MouseEventArgs) Handles FilterTreeView.MouseDown
        Dim info As TreeViewHitTestInfo
        info = FilterTreeView.HitTest(e.Location)
        ' ノード部分だけに反応するように
        If info.Location = TreeViewHitTestLocations.Label Then
            ' チェック状態を反転する
            info.Node.Checked = Not info.Node.Checked
        End If
    End Sub

    '明細グリッドの背景色設定
    Private Sub MeisaiGrid_SetBackColor()
        ' Counts only visible rows, so the two colours keep alternating across the rows left after
        ' filtering.
        Dim cntDisp As Integer = 0          '表示行数
        Dim color_Set As Color

        'データグリッドビュー編集
        For Row As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(Row).Visible Then
                color_Set = If(cntDisp Mod 2 = 0, Color_Back1, Color_Back2)
                ' Cell 0 stands for the whole row; rows that already have the right colour are
                ' skipped, so unchanged rows are not restyled.
                If GridPhone.Rows(Row).Cells(0).Style.BackColor <> color_Set Then
                    For Each CellItm As DataGridViewCell In GridPhone.Rows(Row).Cells
                        CellItm.Style.BackColor = color_Set
                    Next
                End If
                cntDisp = cntDisp + 1
            End If
        Next
    End Sub

    '電話種別配列に存在するか
    Private Function IsPhoneType(targetList As String()) As Boolean
        ' Each element is upper-cased before the lookup, and the result is True on the first hit;
        ' an empty array gives False.
        For idx = 0 To targetList.Length - 1
            If PhoneTypeList.Contains(targetList(idx).ToUpper) Then
                Return True
            End If
        Next
        Return False
    End Function

    '職種配列に存在するか
    Private Function IsOccupation(targetList As String()) As Boolean
        ' Works the same way as IsPhoneType, but checks against OccupationList.
        For idx = 0 To targetList.Length - 1
            If OccupationList.Contains(targetList(idx).ToUpper) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function IsFiltering() As Boolean
        ' Returns True if any row is hidden, whatever hid it, not only the column filters.
        For row = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(row).Visible = False Then
                Return True
            End If
        Next
        Return False
    End Function

    '表示されている行のレコードキーを取得する
    Public Function GetFilteredItems(Optional mode As String = "") As String()
        Dim RecIndex As Integer
        ' Starts with one empty string, so the result is {""} when no row is visible.
        Dim items As String() = {""}

        Try
            Dim cntDisp As Integer = 0
            For Row As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(Row).Visible Then
                    ' The record index is read from a grid column placed after the header and
                    ' phone columns; Val turns a non-numeric cell into 0.
                    RecIndex = CInt(Val(GridPhone(COL_HeadCnt + PhoneCols + COL_RecIdx, Row).Value))
                    ReDim Preserve items(cntDisp)
                    items(cntDisp) = PhoneRec(RecIndex).M01_RecordKey
                    cntDisp = cntDisp + 1
                End If
            Next
        Catch ex As Exception

        End Try

        Return items

    End Function

    'パーソナル一覧
    Private Sub PersonalList_Show(Optional ByVal mode As String = "", Optional ByVal personalID As String = "")
        ' Any window already open for the same list is closed first, so at most one of each kind
        ' is held in cPhoneSpecial or cPhonePersonal.
        Select Case mode
            Case "Special" 'スペシャル一覧
                If cPhoneSpecial IsNot Nothing Then
                    cPhoneSpecial.Close()
                End If
                cPhoneSpecial = New PhonePersonal("スペシャル", R_UserCode, -1, -1, "", "")
                cPhoneSpecial.Show()
            Case Else  'パーソナル一覧
                If cPhonePersonal IsNot Nothing Then
                    cPhonePersonal.Close()
                End If
                ' An empty personalID falls back to the logged-in user code, R_UserCode.
                cPhonePersonal = New PhonePersonal("パーソナル", If(personalID = "", R_UserCode, personalID), -1, -1, "", "")
                cPhonePersonal.Show()
        End Select
    End Sub

    Private Sub TabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabMain.SelectedIndexChanged
        ' Reacts only after the form has been shown and only when there is more than one tab, and
        ' refilters only for the "フロア_部門" display type.
        If Flg_Shown AndAlso TabMain.TabPages.Count > 1 Then
            Select Case R_DispType
                Case "フロア_部門"
                    PhoneRec_Filter()
            End Select
        End If
    End Sub

    ' 構造体 ************************************************************************************
    'フィルター
    Private Structure FilterColumn_Type
        Dim FilterInitItem() As String  '初期アイテム
        Dim FilterInitItemCount As Integer '初期アイテム数
        Dim FilterInitCheck() As Boolean   'チェックflg

        Dim FilterItem() As String  'アイテム
        Dim FilterItemCount As Integer 'アイテム数
        Dim FilterCheck() As Boolean   'チェックflg

        Dim FilterStatus As String '状態(On または Off)

        '配列の初期化
        Public Sub Clear()
            FilterInitItem = {""}
            FilterInitItemCount = 0
            ReDim FilterInitCheck(0)

            FilterItem = {""}
            FilterItemCount = 0
            ReDim FilterCheck(0)

            FilterStatus = "Off"
        End Sub
    End Structure

    'パーソナル一覧テーブル
    Private Structure PersonalList_Type
        Dim AllText As String
        Dim RecordKey As String
        Dim OptData As String
    End Structure

    '高速化対応 Add Start 2024/11/19
    '電話機器マスタ 名称定義テーブル
    Private Structure PhoneName_Type

        Dim No As Integer
        Dim Pos As Integer
        Dim Use As Integer
        Dim Title As String
        Dim Value As String
        Dim Width As Integer
        Dim Alignment As Integer
        Dim InputFlg As Integer
        Dim ExcelFlg As Integer

    End Structure
    '高速化対応 Add End 2024/11/19
End Class
