' Loads the phone search form's settings through ClassConfig and keeps them in form-level state:
' display options and image file names, department passwords, phone column definitions and sort
' orders. It then reads, redisplays and highlights phone records, and applies tab-name updates
' sent from other windows. Each Select_Config_* routine queries one config name, takes the
' returned records (or a cleared one on "NG"), fills blank fields with defaults, and copies the
' values into fields that other code reads. IsAdminMode must be set before Select_Config_PhoneName
' runs, because it decides which stored position each column uses. That routine also sets
' PhoneCols, which PhoneRec_Hilight later uses to find the hidden record-index column. Option
' Strict Off allows the implicit conversions used here, such as Val results stored in typed fields
' and the Object Tag compared with a string.
Option Strict Off
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports DevClassLib

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the single "PhoneKeySearch" record (index 0) into PhoneKeySearchConfig, or a cleared
    ''' record when the query returns "NG". Then every "PhonePassword" record is read and unpacked
    ''' into DepartPassInfo.
    ''' </summary>
    Private Sub Select_Config_Phone()
        Dim C1 As New ClassConfig    'DevClassLibのClassConfigの生成
        Dim I As Integer
        Dim I1 As String
        Dim I2 As String
        Dim I3 As String

        C1.KeyD_Config.M90_configname = "PhoneKeySearch"
        If C1.ConfigSelect(14, C1.KeyD_Config, "") = "NG" Then
            C1.ConfigClear(PhoneKeySearchConfig)

        Else
            PhoneKeySearchConfig = C1.Get_Back_Config(0)
        End If
        ' Each blank or invalid field gets its default written back into PhoneKeySearchConfig
        ' itself, so the stored record and the form variables derived from it agree afterwards.
        With PhoneKeySearchConfig
            '部の追加・変更・削除画面の未選択項目選択時(0：非表示、1：表示)
            If .M90_yobi1.Trim = "" Then
                .M90_yobi1 = "0"
            End If
            '部の追加・変更・削除画面の背景色RGB値R
            If IsNumeric(.M90_yobi2) = False OrElse Val(.M90_yobi2) < 0 Then
                .M90_yobi2 = "21"
            End If
            If .M90_yobi3.Trim = "" Then
                .M90_yobi3 = "MS Gothic"
            End If
            ' The non-negative numeric check works like yobi2: a missing, non-numeric or negative
            ' value becomes the default.
            If IsNumeric(.M90_yobi4) = False OrElse Val(.M90_yobi4) < 0 Then
                .M90_yobi4 = "9.75"
            End If
            ' The value is clamped by replacement, not by limit. Anything non-numeric, below 742
            ' or above 9999 becomes "742". For example "500" → "742", while "800" is kept.
            If IsNumeric(.M90_yobi5) = False OrElse Val(.M90_yobi5) < 742 OrElse Val(.M90_yobi5) > 9999 Then
                .M90_yobi5 = "742"
            End If
            ' Same rule with a floor of 1293. For example "12000" fails the upper bound and
            ' becomes "1293".
            If IsNumeric(.M90_yobi6) = False OrElse Val(.M90_yobi6) < 1293 OrElse Val(.M90_yobi6) > 9999 Then
                .M90_yobi6 = "1293"
            End If
            'フロア図面ファイル
            If .M90_yobi7.Trim = "" Then
                .M90_yobi7 = "..\..\..\..\DevArrangeJpegInput\レイアウト.jpg"
            End If
            FloorImageFile = .M90_yobi7
            '管理者モードパスワード
            If .M90_yobi8.Trim = "" Then
                .M90_yobi8 = ""
            End If
            ' An empty password counts as first start-up, so Authenticated is set to True without
            ' asking for a password.
            AdminPassword = .M90_yobi8.Trim
            If AdminPassword = "" Then      '初回起動時
                Authenticated = True
            End If
            '画像の格納先
            If .M90_yobi10.Trim = "" Then
                .M90_yobi10 = "..\..\..\..\DevArrangeJpeg\アイコン(電話ちゃん)\"
            End If
            ' The image file names below are stored as bare names. They are kept separate from
            ' IconFolder, so any code building a full path must combine the two.
            IconFolder = .M90_yobi10.Trim
            '検索タブの画像ファイル
            If .M90_yobi11.Trim = "" Then
                .M90_yobi11 = "検索(電話ちゃん).png"
            End If
            SearchFile = .M90_yobi11.Trim
            'パーソナルタブの画像ファイル
            If .M90_yobi12.Trim = "" Then
                .M90_yobi12 = "パーソナル(電話ちゃん).png"
            End If
            PersonalFile = .M90_yobi12.Trim
            '医者タブの画像ファイル
            If .M90_yobi13.Trim = "" Then
                .M90_yobi13 = "医者(電話ちゃん).png"
            End If
            DoctorFile = .M90_yobi13.Trim
            '看護師タブの画像ファイル
            If .M90_yobi14.Trim = "" Then
                .M90_yobi14 = "看護師(電話ちゃん).png"
            End If
            NurseFile = .M90_yobi14.Trim
            'コメデカルタブの画像ファイル
            If .M90_yobi15.Trim = "" Then
                .M90_yobi15 = "コメデカル(電話ちゃん).png"
            End If
            ComedicalFile = .M90_yobi15.Trim
            '事務タブの画像ファイル
            If .M90_yobi16.Trim = "" Then
                .M90_yobi16 = "事務(電話ちゃん).png"
            End If
            JimuFile = .M90_yobi16.Trim
            'フロアタブの画像ファイル
            If .M90_yobi17.Trim = "" Then
                .M90_yobi17 = "フロア(電話ちゃん).png"
            End If
            FloorFile = .M90_yobi17.Trim
            '電話依頼フォームタブの画像ファイル
            If .M90_yobi18.Trim = "" Then
                .M90_yobi18 = "電話依頼フォーム(電話ちゃん).png"
            End If
            IraiFormFile = .M90_yobi18.Trim
            'お問い合わせタブの画像ファイル
            If .M90_yobi19.Trim = "" Then
                .M90_yobi19 = "お問い合わせ(電話ちゃん).png"
            End If
            OtoiawasereFile = .M90_yobi19.Trim
            '管理者メニューボタンの画像ファイル
            If .M90_yobi20.Trim = "" Then
                .M90_yobi20 = "管理者メニュー(電話ちゃん).png"
            End If
            AdminMenuFile = .M90_yobi20.Trim
            '50音タブの画像ファイル
            If .M90_yobi21.Trim = "" Then
                .M90_yobi21 = "50音(電話ちゃん).png"
            End If
            gojyuFile = .M90_yobi21.Trim
            'Excel出力ボタンの画像ファイル
            If .M90_yobi22.Trim = "" Then
                .M90_yobi22 = "Excel出力(電話ちゃん).png"
            End If
            ExcelOutFile = .M90_yobi22.Trim
            'Excel取込ボタンの画像ファイル
            If .M90_yobi23.Trim = "" Then
                .M90_yobi23 = "Excel取込(電話ちゃん).png"
            End If
            ExcelInFile = .M90_yobi23.Trim
            '一覧入力ボタンの画像ファイル
            If .M90_yobi24.Trim = "" Then
                .M90_yobi24 = "一覧入力(電話ちゃん).png"
            End If
            CSVtorikomiFile = .M90_yobi24.Trim
            '列名変更ボタンの画像ファイル
            If .M90_yobi25.Trim = "" Then
                .M90_yobi25 = "列名変更(電話ちゃん).png"
            End If
            ColumnHenkouFile = .M90_yobi25.Trim
            '電話依頼取込ボタンの画像ファイル
            If .M90_yobi26.Trim = "" Then
                .M90_yobi26 = "電話依頼取込(電話ちゃん).png"
            End If
            DenwaIraiTorikomiFile = .M90_yobi26.Trim
            '問合せ一覧ボタンの画像ファイル
            If .M90_yobi27.Trim = "" Then
                .M90_yobi27 = "問合せ一覧(電話ちゃん).png"
            End If
            ToiawaseItirannFile = .M90_yobi27.Trim
            'スペシャルタブの画像ファイル
            If .M90_yobi28.Trim = "" Then
                .M90_yobi28 = "スペシャル(電話ちゃん).png"
            End If
            SpecialFile = .M90_yobi28.Trim
            '変更点表示の画像ファイル
            If .M90_yobi29.Trim = "" Then
                .M90_yobi29 = "変更情報表示(電話ちゃん).png"
            End If
            HenkouFile = .M90_yobi29.Trim
            '通常セル（背景色）
            If .M90_yobi36.Trim = "" Then
                .M90_yobi36 = "#FFFFFF"
            End If
            ' ColorTranslator.FromHtml accepts "#RRGGBB" strings and known color names. For
            ' example "#F0FFFF" gives R=240, G=255, B=255.
            Color_Back1 = ColorTranslator.FromHtml(.M90_yobi36.Trim)
            'グリッド奇数行のセル（背景色）
            If .M90_yobi37.Trim = "" Then
                .M90_yobi37 = "#F0FFFF"
            End If
            Color_Back2 = ColorTranslator.FromHtml(.M90_yobi37.Trim)
            If .M90_yobi39.Trim = "" Then
                .M90_yobi39 = ""
            End If
            MdbBackupDir = .M90_yobi39.Trim
            '種類表示文字列(PHS|社給携帯|IP|アナログ|日病モバイル)
            If .M90_yobi40.Trim = "" Then
                .M90_yobi40 = "PHS|社給携帯|IP|アナログ|日病モバイル"
            End If
            SyuruiDispName = .M90_yobi40.Trim
            'マスクステータス(使用中|公開)
            If .M90_yobi41.Trim = "" Then
                .M90_yobi41 = "使用中|公開"
            End If
            MaskStatus = .M90_yobi41.Trim
            'フォントサイズ
            If IsNumeric(.M90_yobi43) = False OrElse Val(.M90_yobi43) < 0 Then
                .M90_yobi43 = "14"
            End If
            'ホワイトボード（名前）の文字色
            If .M90_yobi44.Trim = "" Then
                .M90_yobi44 = "Gold"
            End If
            R_meBackColor = .M90_yobi44
            'DBの定期更新の実施の有無
            If .M90_yobi45.Trim = "" Then
                .M90_yobi45 = "0"
            End If
            ' Only the exact text "1" turns DB watching on. "0", a blank value (defaulted to "0")
            ' or any other value leaves it off.
            R_DbWatchEnabeld = .M90_yobi45 = "1"

        End With

        C1.KeyD_Config.M90_configname = "PhonePassword"
        If C1.ConfigSelect(14, C1.KeyD_Config, "") = "NG" Then
            ReDim PhonePasswordConfig(0)
            C1.ConfigClear(PhonePasswordConfig(0))

        Else
            ' GetRecordCount gives the number of records the last ConfigSelect returned. The array
            ' is sized to that number and filled in index order.
            I = C1.GetRecordCount
            ReDim PhonePasswordConfig(I - 1)
            For ix = 0 To I - 1
                PhonePasswordConfig(ix) = C1.Get_Back_Config(ix)
            Next
        End If
        '部門データ(パスワード)の配列レイアウトを設定する
        DepartPassInfo_Cnt = 0
        ' Each password record packs up to 15 triplets in consecutive fields from yobi4 to yobi48:
        ' password, department name and config number. DepartPassInfo grows by one entry for each
        ' complete triplet, in record order and then slot order.
        For ix = 0 To I - 1
            With PhonePasswordConfig(ix)
                '1列で部の情報を３つ格納できるため、1～15までパックされている
                For iy = 1 To 15
                    I1 = "" : I2 = "" : I3 = ""
                    Select Case iy
                        Case 1
                            I1 = .M90_yobi4.Trim
                            I2 = .M90_yobi5.Trim
                            I3 = .M90_yobi6.Trim
                        Case 2
                            I1 = .M90_yobi7.Trim
                            I2 = .M90_yobi8.Trim
                            I3 = .M90_yobi9.Trim
                        Case 3
                            I1 = .M90_yobi10.Trim
                            I2 = .M90_yobi11.Trim
                            I3 = .M90_yobi12.Trim
                        Case 4
                            I1 = .M90_yobi13.Trim
                            I2 = .M90_yobi14.Trim
                            I3 = .M90_yobi15.Trim
                        Case 5
                            I1 = .M90_yobi16.Trim
                            I2 = .M90_yobi17.Trim
                            I3 = .M90_yobi18.Trim
                        Case 6
                            I1 = .M90_yobi19.Trim
                            I2 = .M90_yobi20.Trim
                            I3 = .M90_yobi21.Trim
                        Case 7
                            I1 = .M90_yobi22.Trim
                            I2 = .M90_yobi23.Trim
                            I3 = .M90_yobi24.Trim
                        Case 8
                            I1 = .M90_yobi25.Trim
                            I2 = .M90_yobi26.Trim
                            I3 = .M90_yobi27.Trim
                        Case 9
                            I1 = .M90_yobi28.Trim
                            I2 = .M90_yobi29.Trim
                            I3 = .M90_yobi30.Trim
                        Case 10
                            I1 = .M90_yobi31.Trim
                            I2 = .M90_yobi32.Trim
                            I3 = .M90_yobi33.Trim
                        Case 11
                            I1 = .M90_yobi34.Trim
                            I2 = .M90_yobi35.Trim
                            I3 = .M90_yobi36.Trim
                        Case 12
                            I1 = .M90_yobi37.Trim
                            I2 = .M90_yobi38.Trim
                            I3 = .M90_yobi39.Trim
                        Case 13
                            I1 = .M90_yobi40.Trim
                            I2 = .M90_yobi41.Trim
                            I3 = .M90_yobi42.Trim
                        Case 14
                            I1 = .M90_yobi43.Trim
                            I2 = .M90_yobi44.Trim
                            I3 = .M90_yobi45.Trim
                        Case 15
                            I1 = .M90_yobi46.Trim
                            I2 = .M90_yobi47.Trim
                            I3 = .M90_yobi48.Trim
                    End Select
                    ' A triplet is kept only when all three parts are non-empty. For example, a
                    ' record with slots 1 and 3 filled and slot 2 partly blank adds two entries,
                    ' and DepartPassInfo_Cnt rises by 2.
                    If I1 <> "" AndAlso I2 <> "" AndAlso I3 <> "" Then
                        ReDim Preserve DepartPassInfo(DepartPassInfo_Cnt)
                        DepartPassInfo(DepartPassInfo_Cnt).DepartName = I2
                        DepartPassInfo(DepartPassInfo_Cnt).DepartPassword = I1
                        DepartPassInfo(DepartPassInfo_Cnt).ConfigNumnber = I3
                        DepartPassInfo_Cnt += 1
                    End If
                Next
            End With
        Next

        C1 = Nothing
    End Sub
    Private Sub Select_Config_PhoneName()
        Dim C1 As New ClassConfig    'DevClassLibのClassConfigの生成
        Dim I As Integer

        I = 0
        C1.KeyD_Config.M90_configname = "PhoneName"
        If C1.ConfigSelect(14, C1.KeyD_Config, "") <> "NG" Then
            I = C1.GetRecordCount
            ReDim PhoneNameConfig(I - 1)
            For ix = 0 To I - 1
                PhoneNameConfig(ix) = C1.Get_Back_Config(ix)
            Next
        End If
        PhoneName_Cnt = I
        '電話番号の項目名称の保持
        ReDim PhoneName(PhoneName_Cnt - 1)
        For ix = 0 To PhoneName_Cnt - 1
            ' Convert.ToInt32 throws on a non-numeric M90_number, unlike the Val calls below,
            ' which turn bad text into 0.
            PhoneName(ix).No = Convert.ToInt32(PhoneNameConfig(ix).M90_number)
            PhoneName(ix).Value = PhoneNameConfig(ix).M90_value.Trim
            PhoneName(ix).Title = PhoneNameConfig(ix).M90_yobi1.Trim
            PhoneName(ix).Width = Val(PhoneNameConfig(ix).M90_yobi2)
            ' Admin mode and normal mode keep separate column positions in yobi18 and yobi26, so
            ' each mode can have its own column layout.
            If IsAdminMode = True Then
                PhoneName(ix).Pos = Val(PhoneNameConfig(ix).M90_yobi18)
            Else
                PhoneName(ix).Pos = Val(PhoneNameConfig(ix).M90_yobi26)
            End If
            ' A position of 999 marks a hidden column. Any other value, including 0, counts as in
            ' use.
            PhoneName(ix).Use = If(PhoneName(ix).Pos = 999, 0, 1)
            PhoneName(ix).Alignment = Val(PhoneNameConfig(ix).M90_yobi4)
            PhoneName(ix).ExcelFlg = 1
            PhoneName(ix).InputFlg = 0
        Next
        '表示している列数の取得
        PhoneCols = GetUseCols()
        C1 = Nothing
    End Sub
    ''' <summary>
    ''' Builds OrderByString(0..9) from five sort sets stored in PhoneSortConfig. Each set holds up
    ''' to five sort keys in consecutive fields, from yobi1–5 up to yobi21–25.
    ''' </summary>
    Private Sub Select_Config_Sort()
        'ソート設定を取得する
        Dim C1 As New ClassConfig    'DevClassLibのClassConfigの生成

        C1.KeyD_Config.M90_configname = "PhoneSort"
        If C1.ConfigSelect(14, C1.KeyD_Config, "") = "NG" Then
            C1.ConfigClear(PhoneSortConfig)

        Else
            PhoneSortConfig = C1.Get_Back_Config(0)
        End If
        With PhoneSortConfig
            'ソート設定の初期値を設定する
            If .M90_yobi1.Trim = "" Then
                .M90_yobi1 = "depart"
                .M90_yobi2 = "occupation"
                .M90_yobi3 = "post DESC"
                .M90_yobi4 = "kananame"
                .M90_yobi5 = ""
            End If
            If .M90_yobi6.Trim = "" Then
                .M90_yobi6 = "kananame"
                .M90_yobi7 = "floor"
                .M90_yobi8 = "depart"
                .M90_yobi9 = ""
                .M90_yobi10 = ""
            End If
            If .M90_yobi11.Trim = "" Then
                .M90_yobi11 = "extnumber"
                .M90_yobi12 = ""
                .M90_yobi13 = ""
                .M90_yobi14 = ""
                .M90_yobi15 = ""
            End If
            If .M90_yobi16.Trim = "" Then
                .M90_yobi16 = "kananame"
                .M90_yobi17 = "floor"
                .M90_yobi18 = "depart"
                .M90_yobi19 = ""
                .M90_yobi20 = ""
            End If
            If .M90_yobi21.Trim = "" Then
                .M90_yobi21 = "kananame"
                .M90_yobi22 = "floor"
                .M90_yobi23 = "depart"
                .M90_yobi24 = ""
                .M90_yobi25 = ""
            End If
        End With

        Dim I As String
        Dim I1 As Integer
        For I1 = 0 To 9
            With PhoneSortConfig
                Select Case I1
                    Case 0
                        ' Keys are joined with ", ", and blank keys are skipped. With the defaults
                        ' this gives "depart, occupation, post DESC, kananame". If yobi2 were
                        ' blank, it would give "depart, post DESC, kananame".
                        I = .M90_yobi1.Trim
                        If .M90_yobi2.Trim <> "" Then
                            I = I & ", " & .M90_yobi2.Trim
                        End If
                        If .M90_yobi3.Trim <> "" Then
                            I = I & ", " & .M90_yobi3.Trim
                        End If
                        If .M90_yobi4.Trim <> "" Then
                            I = I & ", " & .M90_yobi4.Trim
                        End If
                        If .M90_yobi5.Trim <> "" Then
                            I = I & ", " & .M90_yobi5.Trim
                        End If
                    Case 1
                        I = .M90_yobi6.Trim
                        If .M90_yobi7.Trim <> "" Then
                            I = I & ", " & .M90_yobi7.Trim
                        End If
                        If .M90_yobi8.Trim <> "" Then
                            I = I & ", " & .M90_yobi8.Trim
                        End If
                        If .M90_yobi9.Trim <> "" Then
                            I = I & ", " & .M90_yobi9.Trim
                        End If
                        If .M90_yobi10.Trim <> "" Then
                            I = I & ", " & .M90_yobi10.Trim
                        End If
                    Case 2
                        I = .M90_yobi11.Trim
                        If .M90_yobi12.Trim <> "" Then
                            I = I & ", " & .M90_yobi12.Trim
                        End If
                        If .M90_yobi13.Trim <> "" Then
                            I = I & ", " & .M90_yobi13.Trim
                        End If
                        If .M90_yobi14.Trim <> "" Then
                            I = I & ", " & .M90_yobi14.Trim
                        End If
                        If .M90_yobi15.Trim <> "" Then
                            I = I & ", " & .M90_yobi15.Trim
                        End If
                    Case 3
                        I = .M90_yobi16.Trim
                        If .M90_yobi17.Trim <> "" Then
                            I = I & ", " & .M90_yobi17.Trim
                        End If
                        If .M90_yobi18.Trim <> "" Then
                            I = I & ", " & .M90_yobi18.Trim
                        End If
                        If .M90_yobi19.Trim <> "" Then
                            I = I & ", " & .M90_yobi19.Trim
                        End If
                        If .M90_yobi20.Trim <> "" Then
                            I = I & ", " & .M90_yobi20.Trim
                        End If
                    Case 4
                        I = .M90_yobi21.Trim
                        If .M90_yobi22.Trim <> "" Then
                            I = I & ", " & .M90_yobi22.Trim
                        End If
                        If .M90_yobi23.Trim <> "" Then
                            I = I & ", " & .M90_yobi23.Trim
                        End If
                        If .M90_yobi24.Trim <> "" Then
                            I = I & ", " & .M90_yobi24.Trim
                        End If
                        If .M90_yobi25.Trim <> "" Then
                            I = I & ", " & .M90_yobi25.Trim
                        End If
                    ' Slots 5 to 9 have no stored set and are always set to an empty string.
                    Case Else
                        I = ""
                End Select
                OrderByString(I1) = I
            End With
        Next
        C1 = Nothing
    End Sub
    ''' <summary>
    ''' Returns the highest Pos among columns in use, capped at 654. For example, used positions 3,
    ''' 7 and 5 give 7, and a hidden column with Pos 999 is ignored. With no columns in use the
    ''' result is 0.
    ''' </summary>
    Private Function GetUseCols() As Integer
        Dim I As Integer = 0

        For ix = 0 To PhoneName_Cnt - 1
            If PhoneName(ix).Use = 1 AndAlso PhoneName(ix).Pos > I Then
                I = PhoneName(ix).Pos
            End If
        Next
        If I > 654 Then
            I = 654
        End If

        Return I
    End Function
    ''' <summary>
    ''' Records are read first so that either grid routine works on fresh data. Admin mode uses the
    ''' single-grid display, and normal mode uses the multi display.
    ''' </summary>
    Private Sub PhoneRec_Disp()
        PhoneRec_Read()
        If IsAdminMode = True Then
            MeisaiGrid_Disp()
        Else
            MeisaiGrid_Disp_Multi()
        End If
    End Sub
    Private Sub PhoneRec_Redisp()
        ' An empty TabNameSub.Tag means no sub tab is active, so only the main tab is redrawn.
        If TabNameSub.Tag = "" Then
            TabName_DispTab(TabName.SelectedIndex)
        Else
            ' The sub tab index is saved before TabName_DispTab rebuilds the main tab, then
            ' restored. Its caption is stored in Tag, and the filter is applied to that sub tab.
            Dim I As Integer = TabNameSub.SelectedIndex
            TabName_DispTab(TabName.SelectedIndex)
            TabNameSub.SelectedIndex = I
            TabNameSub.Tag = TabNameSub.TabPages.Item(TabNameSub.SelectedIndex).Text
            PhoneRec_Filter()
        End If
    End Sub
    ''' <summary>
    ''' Selects and scrolls to the first grid row whose record key equals targetCode. If nothing
    ''' matches, the grid is left with no selection.
    ''' </summary>
    Private Sub PhoneRec_Hilight(targetCode As String)
        Try
            Dim k As Integer
            'ハイライト部を一度すべて解除する
            GridPhone.ClearSelection()

            For ix As Integer = 0 To GridPhone.RowCount - 1
                ' The hidden column just after the header and phone columns holds the row's index
                ' into PhoneRec. This links each grid row back to its record even after the grid
                ' has been sorted or filtered.
                k = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, ix).Value)

                If PhoneRec(k).M01_RecordKey = targetCode Then
                    GridPhone.Rows(ix).Selected = True
                    ' The grid scrolls only to a visible row that is off screen, because a hidden
                    ' row cannot be made the first displayed row.
                    If GridPhone.Rows(ix).Visible = True AndAlso GridPhone.Rows(ix).Displayed = False Then
                        GridPhone.FirstDisplayedScrollingRowIndex = ix
                    End If
                    ' Only the first match is highlighted. Later rows with the same key stay
                    ' unselected.
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles commands sent from other windows. Only "UpdatePersonalTab" is acted on, and any
    ''' other command is ignored.
    ''' </summary>
    Public Sub NotifyProcess(ByVal senderName As String, ByVal sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        Select Case sendCommand
            Case "UpdatePersonalTab"
                ' A sendValue other than -1 renames one tab at that index to sendOption. The
                ' default of -1 instead reloads the whole tab-name list.
                If sendValue <> -1 Then
                    If senderName = "PhoneSpecial" Then
                        SpecialTabName(sendValue) = sendOption
                    ElseIf MainProc.cPhonePersonal IsNot Nothing AndAlso MainProc.cPhonePersonal.PersonalID = R_UserCode Then     ' 2026/01/09
                        PersonalTabName(sendValue) = sendOption
                    End If
                Else
                    ' A reload request from "PhoneSpecial" reloads the "スペシャル" list. Any other
                    ' sender reloads the default list by passing an empty string.
                    If senderName = "PhoneSpecial" Then
                        PersonalList_TabNameLoad("スペシャル")
                    Else
                        PersonalList_TabNameLoad("")
                    End If
                End If
        End Select
    End Sub

End Class
