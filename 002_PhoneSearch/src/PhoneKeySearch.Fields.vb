' Partial declaration of a Windows Forms form that holds the shared state its other parts use: two
' ADODB recordsets, startup and display flags, settings strings, admin-mode values, floor-map
' layout and shape counters, and filter colours. Field initializers run first, in declaration
' order, before the constructor calls InitializeComponent to build the designer controls. Dispose
' releases the designer component container and then the base form.
Partial Public Class PhoneKeySearch

#Region "宣言"
    '========================================================================================
    '..共通宣言
    '========================================================================================
    Inherits System.Windows.Forms.Form
    Dim lobjDevice As New ADODB.Recordset
    Dim lobjName As New ADODB.Recordset
    ''' <summary>
    ''' Kept as the text "On" rather than a Boolean, so other code must compare strings.
    ''' </summary>
    Dim FLoad_sw As String = "On"
    '========================================================================================
    '..アプリ個別宣言
    '========================================================================================
    Public R_UserCode As String = ""
    Private Flg_Shown As Boolean = False
    Private Flg_NameSubOk As Boolean = False
    Private Flg_FloorShown As Boolean = False

    Public R_CommandLine As String = ""
    ''' <summary>
    ''' Starts as a one-element array holding an empty string, so index 0 can be read before any
    ''' arguments are assigned.
    ''' </summary>
    Public R_CommandLineArgs As String() = {""}

    Private Ini_Other As String = ""
    Private Ini_DispPersonal As Integer = 0

    Private Ini_FloorOnly As Integer = 0        '20250117 フロア図のみを表示を追加
    Private Ini_ChangeDispDate As String = ""
    Public Ini_ChangeDispAuto As Boolean = False
    Private SysIni_Title As String = "電話帳（便利な'電話ちゃん）"
    Private SysIni_BtnSpecial As String = "1"
    Public SysIni_BasePath As String = ""
    Public SysIni_JpegInputDir As String = ""
    Public SysIni_ExceUserDir As String = ""

    Dim Bak_SearchText As String = ""
    Dim Bak_SearchOpt As String = ""


    '========================================================================================
    '..メンテモード宣言
    '========================================================================================
    Public IsAdminMode As Boolean = False
    Private Flg_UseAdminMode As Boolean = False
    Private Flg_NoBackupMessage As Boolean = False
    Private IsCheckedLicense As Boolean = False
    ''' <summary>
    ''' Bound 9 gives ten slots, indices 0 to 9, all Nothing until assigned.
    ''' </summary>
    Public OrderByString(9) As String
    Private FloorImageFile As String = ""
    Private AdminPassword As String = ""
    Private Authenticated As Boolean = False '認証用、起動は未認証
    Private AuthenticatedUserID As String = "" '認証ユーザーID
    Private TitleField As String = "yobi1"
    Private MaskStatus As String = ""

    Private MdbBackupDir As String = ""
    Private SyuruiDispName As String = ""
    '..フロアマップユーザ定義
    Private R_meBackColor As String = ""
    Private R_DbWatchEnabeld As Boolean = False
    Private R_Proc As String = ""
    Private R_ProcSub As String = ""
    Private Dev_Count As Integer = 1999
    ''' <summary>
    ''' Initializers run in declaration order, so this gets 1999; moving it above Dev_Count would
    ''' give 0.
    ''' </summary>
    Private Icon_Count As Integer = Dev_Count
    ''' <summary>
    ''' Bound Dev_Count gives 2000 slots, indices 0 to 1999, each Nothing until a PictureBox is
    ''' stored.
    ''' </summary>
    Private PictureBox_DevArrange(Dev_Count) As PictureBox

    '..20250117
    '作業画面サイズの取得変数を追加
    Private SagyouHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    ''' <summary>
    ''' Both sizes are read once when the form object is created, so later screen or taskbar changes
    ''' are not reflected.
    ''' </summary>
    Private SagyouWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width


    Private R_FloorLeft As Integer = 2
    Private R_FloorTop As Integer = 2

    Dim ShapeArrangeCnt As Integer = 0
    ''' <summary>
    ''' -1 means no shape is currently targeted.
    ''' </summary>
    Dim ShapeTargetIndex As Integer = -1
    Dim ShapeMinSize As Integer = 30
    Dim r_scale As String = "100"


    Dim FilterMode As String = "Off"
    Dim FilterCreate As Boolean = True
    Dim FiltercolIBColor As System.Drawing.Color = System.Drawing.Color.Empty
    Dim FiltercolIFColor As System.Drawing.Color = System.Drawing.Color.Black
    Dim FiltercolCBColor As System.Drawing.Color = System.Drawing.Color.ForestGreen
    Dim FiltercolCFColor As System.Drawing.Color = System.Drawing.Color.White

    Dim PdfWaitTime As Integer = 100

    'ファイル監視

    Dim HyperLinkTargetCols As String = ""
    Dim CheckedChangedEnabel As Boolean = True

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer created no components, so the check avoids a
            ' null call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is still disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
