' Holds the form-level state of a designer-generated Windows Forms class: controls declared
' WithEvents, configuration records from DevClassLib, and record arrays that each have a separate
' count field. Methods elsewhere in the class share this state, including one ADODB connection,
' late-bound Excel automation objects, a file-system watcher and fields for tracking a drag. The
' grid column constants set where record indexes sit after the display columns, so the grid layout
' and these values must change together. No logic runs here, and every non-constant field keeps
' its type default (Nothing, zero or False) until other code in the class assigns it.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, Handles clauses can bind to them, and
    ''' assigning a new control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents CmbLinkDepart As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents PnlLinkSet1Building As Panel
    Friend WithEvents PnlLinkSet1Phone As Panel
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents CmbLinkPhone As ComboBox
    Friend WithEvents PnlLinkSet1Floor As Panel
    Friend WithEvents BtnPrint As Button
    Friend WithEvents PicPrintTmp As PictureBox
    Friend WithEvents ChkImageConv As System.Windows.Forms.CheckBox

#Region "グローバル変数宣言"
    Dim HiKg As String
    Dim HiKan As String
    ''' <summary>
    ''' A Dim at class level is Private, so this single connection is shared by every method of the
    ''' form and is Nothing until one of them opens it.
    ''' </summary>
    Dim cnn As ADODB.Connection
    Dim lstrSQL As String
    Public PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneNameConfig() As DevClassLib.ClassConfig.TYPE_Config
    Private PhonePasswordConfig() As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneSortConfig As DevClassLib.ClassConfig.TYPE_Config
    Private DepartInfoConfig As DevClassLib.ClassConfig.TYPE_Config
    'ボタン画像ファイル名
    Private IconFolder, SearchFile, PersonalFile, DoctorFile, NurseFile, ComedicalFile, JimuFile, FloorFile, IraiFormFile, OtoiawasereFile As String
    Private AdminMenuFile, gojyuFile, ExcelOutFile, ExcelInFile, CSVtorikomiFile, ColumnHenkouFile, DenwaIraiTorikomiFile, ToiawaseItirannFile, SpecialFile, HenkouFile As String

#End Region

    Private Const MAX_TabCount As Integer = 99
    Private Const GetUserInfo_PPKS As Short = 13    'NameSelect 名称コード＆名称区分で抽出
    ''' <summary>ClassMainJournal.PhoneGetRowsCount の読込条件</summary>
    Private Enum enmSearch
        search_ChildKey_ChgDisp = 101   '全行 + 指定日時以降
    End Enum

    Private PhoneTabName As String
    ''' <summary>
    ''' The array and PhoneName_Cnt are kept apart, so the count is not read from the array bounds,
    ''' and code that resizes or fills the array must also update the count.
    ''' </summary>
    Private PhoneName() As PhoneName_Type
    Private PhoneName_Cnt As Integer
    Private PhoneCols As Integer
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRec_Cnt As Integer
    ''' <summary>
    ''' Kept apart from PhoneRec with its own count, so the ordinary records and the expanded
    ''' records can differ in size without either overwriting the other.
    ''' </summary>
    Private PhoneRecMulti() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRecMulti_Cnt As Integer


    Private PersonalTabName() As String
    Private PersonalTabName_Cnt As Integer
    Private SpecialTabName() As String
    Private SpecialTabName_Cnt As Integer

    Private DepartPassInfo() As DepartPassInfo_Type
    Private DepartPassInfo_Cnt As Integer
    Private Color_Back1 As Color      '背景の残った色
    Private Color_Back2 As Color      '背景の消した色


    Private PersonalList() As PersonalList_Type
    Private PersonalList_Cnt As Integer
    Private SpecialList() As PersonalList_Type
    Private SpecialList_Cnt As Integer
    ''' <summary>
    ''' These flags record a failed load separately from the counts, so a count of zero alone does
    ''' not show whether loading failed or simply returned no rows.
    ''' </summary>
    Private SpecialList_LoadFailed As Boolean
    Private PersonalList_LoadFailed As Boolean
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal

    ''' <summary>
    ''' COL_HeadCnt and COL_RecIdx are both 0, so the record index is held in the first grid column
    ''' after the PhoneCols display columns and the expanded record index in the second; grid column
    ''' order must stay in step with these values.
    ''' </summary>
    Const COL_HeadCnt As Integer = 0    'ヘッダー列数
    Const COL_RecIdx As Integer = 0     'レコードindexの列index
    Const COL_MultiRecIdx As Integer = 1     '展開時レコードindexの列index

    Private R_ParaArrangeCode As String
    Private R_ParaDevChange As String                 '起動時パラメータから受け取った変換モードを貯める
    Private R_DeviceChange As String                 'デバイス名表示
    Private R_ParaDiagramName As String              '起動時パラメータから図面名を受け取る
    Private R_RootDiagramName As String              '大元の図面名を貯める

    Private Const R_SplitLeft_ScrollBarMoving As Integer = 6       'フォームのサブサイズ ヴァー幅分空ける
    Private Const R_SplitTop_ScrollBarMoving As Integer = 79       'フォームのタイトル&メニュー&ステータスヴァー幅分空ける
    Private R_SplitWidth As Integer                   '画面変更で拡大縮小する場合のフォームのサイズ
    Private R_SplitHeight As Integer                  '画面変更で拡大縮小する場合のフォームのサイズ
    Private R_SplitRatio As Single                    '画面変更で拡大縮小する場合のフォームのサイズ
    Private R_SplitName As String                     '画面変更で拡大縮小する場合のフォームのサイズ

    'アイコン　兼　作業エリア配列

    Public R_DeviceCode() As String
    Public R_ArrangeCode As String
    Public R_DMoji As String
    Public R_DMoji2 As String
    Public R_MojiFont As Integer
    Public R_IconHigth As Integer
    Public R_IconWidth As Integer
    Public R_IconBackColor As String
    Public R_IconForeColor As String
    Public R_DeviceType As String
    Public R_DeviceTypeName As String
    Public R_DeviceSubType As String
    Public R_DeviceSubTypeName As String
    Public R_IconTop As Integer
    Public R_IconLeft As Integer
    Public R_IconStartCode As String
    Public R_IconEndCode As String
    Public R_PictureFlg As String
    Public R_PicturePath As String
    ''' <summary>
    ''' Int16 counts are limited to 32767, and VB's default overflow checking throws if an increment
    ''' goes past that value instead of wrapping it.
    ''' </summary>
    Private Icon_config_Cnt As Int16
    Private Icon_config_Cnt2 As Int16
    Private Icon_config() As DevClassLib.ClassConfig.TYPE_Config
    Private Icon_config2() As DevClassLib.ClassConfig.TYPE_Config

    Private AdjustmentInfo As AdjustmentInfo_Type      'Excel調整情報
    Private IconMoveInfo As AdjustmentInfo_Type      'アイコン移動情報
    Private IconAlignInfo() As AdjustmentInfo_Type      'アイコン移動情報
    Private ShapeArrange() As ShapeArrange_Type
    '----------------------------
    '2020/10/13 Filter関連変数 Add
    '----------------------------
    Private FilterCol As Integer
    Private TreeViewItems() As String
    Private TreeViewCnt As Integer
    Private ColOccupation As Integer

    Private Const TV_AllSelect As String = "（すべて選択）"
    Private Const TV_Space As String = "（空白）"
    Private FilterColumn() As FilterColumn_Type

    '******************************
    '連携スイッチの定数
    '******************************
    Const LNKDIV_BaseFloor As String = "ベース図面設定"

    ''' <summary>
    ''' These are declared As Object, so each member call on them is resolved at run time, and a
    ''' misspelled member fails only when that call runs.
    ''' </summary>
    Private objExcel As Object
    Private objWorkBooks As Object
    Private objWorkBook As Object
    Private objSheet As Object
    Private objShapes As Object
    Private objShape As Object
    Private objRange As Object
    Private StartFrm As PhoneStart
    ''' <summary>
    ''' FileSystemWatcher raises its events on a thread-pool thread unless SynchronizingObject is
    ''' set, so handlers that touch the form's controls must marshal the work back to the UI thread.
    ''' </summary>
    Private watcher As System.IO.FileSystemWatcher
    ''' <summary>
    ''' The drag flag and start point work as a pair, and the start point only has meaning while
    ''' bDrag is True.
    ''' </summary>
    Dim bDrag As Boolean
    Dim ptDragStart As Point
    Private Const MAX_yobisuu As Integer = 99
    Private Const ArrangePos As Integer = 8
    Dim RDevice_Cnt As Int16
    ''' <summary>
    ''' Like the other arrays here, RDevice is sized apart from RDevice_Cnt, which shares the Int16
    ''' limit of 32767.
    ''' </summary>
    Dim RDevice() As DevClassLib.ClassDevArrange.Type_DevArrange
    Dim Data_DevArrange As DevClassLib.ClassDevArrange.Type_DevArrange
End Class
