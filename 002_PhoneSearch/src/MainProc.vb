Imports System.IO.Directory
Imports System.IO.Path
Imports DevClassLib

''' <summary>
''' Public fields here can be read and replaced from any code in the program, so each holds one
''' shared value at a time.
''' </summary>
Public Module MainProc
    ''' <summary> ファイルパス </summary> 
    Public lstrPath As String
    ''' <summary> ファイルパス </summary> 
    Public iconPath As String
    ''' <summary> 画像 </summary> 
    Public cImageViewer As ImageViewer
    ''' <summary> 詳細画面構築 </summary> 
    Public cDetailScreenBuilder As DetailScreenBuilder
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneDisp As PhoneDisp
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneKeySearch As PhoneKeySearch
    ''' <summary> フォーム系クラス </summary> 
    Public cPhonePersonal As PhonePersonal
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneDetail As PhoneDetail
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneContact As PhoneContact
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneExport As PhoneExport
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneExpPreview As PhoneExpPreview
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneNameEdit As PhoneNameEdit
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneRecEdit As PhoneRecEdit
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneNamePreview As PhoneNamePreview
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneImport As PhoneImport
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneImpPreview As PhoneImpPreview
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneRecListEdit As PhoneRecListEdit
    ''' <summary> フォーム系クラス </summary> 
    Public cPhoneSpecial As PhonePersonal
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneIconSearch As PhoneIconSearch
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneContactList As PhoneContactList
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneContactAns As PhoneContactAns
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneMigration As PhoneMigration
    ''' <summary> ディスプレイ系クラス </summary>
    Public cPhoneChangeDisp As PhoneChangeDisp
    ''' <summary>参照画面</summary>
    Public cPhoneDetailRef As PhoneDetail
    ''' <summary> フォーム系クラス </summary>
    Public cPhoneHisListEdit As PhoneHisListEdit
    '実行モード（追加、削除、etc....）
    Public AppExecMode As String = ""
    'ヘルプリーダー
    Public cDevHelp As New DevHelp("K08")
    Sub Main()
        Application.EnableVisualStyles()
        '設定ファイル（DEFAULT_P.ini、無ければ DEFAULT.ini）を先に読み込む。DB接続はこの内容を使う
        '（どちらも無い場合の確認・終了は電話帳一覧の起動処理が行う）
        Dim ClsCmn As New DevClassLib.ClassCommon
        If ClsCmn.Get_Defalut_Read("..\..\..\..\DEFAULT_P.ini") = "OK" OrElse ClsCmn.Get_Defalut_Read() = "OK" Then
            Dim cKDConfig As New DevClassLib.ClassConfig
            cKDConfig.KeyD_Config.M90_configname = ""
            ' Only the exact result "NG" counts as missing settings; any other result passes without a
            ' message.
            If cKDConfig.ConfigChek(cKDConfig.KeyD_Config) = "NG" Then
                MsgBox("設定データがありません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "設定データエラー")
                ' Resets the pointer after the message so a wait cursor set elsewhere is not left
                ' showing.
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
        '電話帳一覧（メイン画面）でメッセージループを開始する。起動画面の表示、/u の読取りは電話帳一覧が行う
        Application.Run(New PhoneKeySearch)
    End Sub
End Module
