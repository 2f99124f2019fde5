' Provides shared helpers for a Windows Forms program. It loads two settings files into shared
' 100-slot line arrays and looks up name=value entries in them. It saves and restores each form's
' bounds and layout values in a per-host, per-form INI file. It also encrypts and decrypts strings
' with a password-derived AES key, ends processes by name through WMI, and formats values against
' COBOL-style picture masks. Get_Defalut_Read must run before Get_Defalut, GetDefault,
' Get_IniItem, All_load and All_UNload, because those build the settings folder from its "資料先Path"
' and "ConfigPath" entries; Get_Key_Read fills what Get_Key reads. The arrays are Shared, so every
' instance sees the same loaded data.
Option Explicit On

Imports System.IO

''' <summary>
''' 棚管理システム
''' </summary>
Public Class ClassCommon
    ''' <summary>
    ''' Kept lines of the default file, stored in file order from index 0. Unused slots stay
    ''' Nothing, and the lookups treat the first Nothing slot as the end of the data.
    ''' </summary>
    Private Shared InRec() As String
    ''' <summary>
    ''' Every line of the key file, blank and comment lines included, stored in file order from
    ''' index 0.
    ''' </summary>
    Private Shared InKey() As String

    ''' <summary>
    ''' Returns "OK" once the file was opened and read, and "NG" when the file is absent or all ten
    ''' open attempts failed. The default path is relative, so it resolves against the current
    ''' directory.
    ''' </summary>
    Public Function Get_Defalut_Read(Optional iniName As String = "..\..\..\..\DEFAULT.ini") As String

        ' 呼び出し元EXEが存在するフォルダ名を取得
        Dim fDir As String
        ' コメントなどを省いたレコード件数
        Dim intY As Integer
        Dim INIFile As String
        ' INIファイルのファイル番号
        Dim FN As Integer
        ' レコードを読み込む
        Dim Rec As String
        ' リトライ件数
        Dim intRtyCnt As Integer = 0
        ' リードのリターンコード
        Dim リードリターン As String = "NG"

        fDir = System.Reflection.Assembly.GetExecutingAssembly().Location

        ' 保管しているレコード件数を初期化
        ' iniファイルの初期値を初期化
        Erase InRec
        ' Erase followed by ReDim gives a fresh array of 100 Nothing slots (0 to 99), so a reread
        ' drops earlier entries. The file may hold at most 100 kept lines.
        ReDim Preserve InRec(99)

        INIFile = iniName

        ' Dir returns "" when nothing matches. In that case InRec stays all Nothing, "NG" is
        ' returned and every lookup yields "".
        If Dir(INIFile) = "" Then

        Else
            FN = FreeFile()

            ' Tries to open at most ten times with no pause between tries; the tenth failure
            ' leaves intRtyCnt at 10 and the result at "NG".
            Do Until intRtyCnt > 9 Or リードリターン = "OK"
                Try
                    FileOpen(FN, INIFile, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

                    ' Open成功の判定
                    リードリターン = "OK"

                Catch ex As Exception
                    'リトライ件数にプラス１
                    intRtyCnt = intRtyCnt + 1
                End Try

            Loop
            intY = 0
            ' OrElse keeps EOF from being called on a file number that was never opened.
            Do Until リードリターン <> "OK" OrElse EOF(FN)
                Rec = LineInput(FN)
                'キー項目のセット

                If Rec.Trim <> "" Then
                    ' 編集地点のコメントをスキップする
                    If Rec.StartsWith(";") = False Then
                        ' Lines whose first character is ";" or "'" are comments. The test is on
                        ' the untrimmed line, so " ;x" is kept, and kept lines are stored as read,
                        ' without trimming.
                        If Rec.StartsWith("'") = False Then
                            InRec(intY) = Rec
                            intY = intY + 1
                        End If
                    End If
                End If

            Loop

            ' Closes only when the open succeeded, because a failed open leaves nothing to close.
            If リードリターン = "OK" Then FileClose(FN)
        End If
        Return リードリターン

    End Function
    ''' <summary>default.iniの値を取得</summary>
    Public Function GetDefault(ByVal key As String) As String
        Dim ret As String = "" '返値(デフォルトは空文字)
        Dim keyItem() As String
        ' Only the search key is trimmed; the stored name is only upper-cased. So
        ' "ConfigPath=\cfg" matches " configpath " and returns "\cfg", but "ConfigPath =\cfg" does
        ' not.
        Dim serachKey As String = key.ToUpper.Trim

        'iniファイルの行数分ループ
        For i = 0 To InRec.Length - 1
            ' Slots are filled from index 0 without gaps, so the first Nothing ends the search.
            If InRec(i) Is Nothing Then Exit For

            'タグの値をイコール(＝)で分割
            keyItem = InRec(i).Split("="c)

            ' The value is the text between the first and second "=": the line "A=b=c" yields "b".
            If keyItem(0).ToUpper = serachKey Then
                ret = keyItem(1)
                Exit For
            End If
        Next i

        Return ret
    End Function
    ''' <summary>
    ''' Same lookup as GetDefault, but the comparison is case-insensitive with no trimming on either
    ''' side, and it gives up after slot 99. Returns "" when no name matches.
    ''' </summary>
    Function Get_Defalut(パラメータ名 As String) As String
        'デフォルトファイルの内容を読む
        Dim PVAL As String = ""
        Dim 分割データ() As String
        Dim loopCount As Integer
        Dim data As String
        loopCount = 0
        Do
            ' iniファイルの終了まで処理
            If InRec(loopCount) Is Nothing Then
                Exit Do
            End If
            分割データ = Split(InRec(loopCount), "=")
            ' Both sides are upper-cased, so "configpath" matches a "ConfigPath=" line; spaces
            ' around the name still prevent a match.
            If UCase(分割データ(0)) = UCase(パラメータ名) Then
                PVAL = 分割データ(1)
                Exit Do
            End If
            loopCount = loopCount + 1
        Loop While loopCount <= 99
        Get_Defalut = PVAL
    End Function
    ''' <summary>
    ''' Opens the file with the same ten-attempt loop as Get_Defalut_Read and stores lines
    ''' unfiltered, so indexes in InKey follow the file's physical lines.
    ''' </summary>
    Public Function Get_Key_Read(Optional keyName As String = "..\..\..\..\PH-Key.ini") As String

        ' 呼び出し元EXEが存在するフォルダ名を取得
        Dim fDir As String
        ' コメントなどを省いたレコード件数
        Dim intY As Integer
        Get_Key_Read = ""
        Dim INIFile As String
        ' INIファイルのファイル番号
        Dim FN As Integer
        ' リトライ件数
        Dim intRtyCnt As Integer = 0
        ' リードのリターンコード
        Dim リードリターン As String = "NG"

        fDir = System.Reflection.Assembly.GetExecutingAssembly().Location

        ' 保管しているレコード件数を初期化
        ' iniファイルの初期値を初期化
        Erase InKey
        ReDim Preserve InKey(99)

        INIFile = keyName

        If Dir(INIFile) = "" Then

        Else
            FN = FreeFile()

            Do Until intRtyCnt > 9 Or リードリターン = "OK"
                Try
                    FileOpen(FN, INIFile, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

                    ' Open成功の判定
                    リードリターン = "OK"

                Catch ex As Exception
                    'リトライ件数にプラス１
                    intRtyCnt = intRtyCnt + 1
                End Try

            Loop
            intY = 0
            ' Blank and comment lines are stored too.
            Do Until EOF(FN)
                InKey(intY) = LineInput(FN)
                intY = intY + 1

            Loop

            FileClose(FN)
        End If

    End Function
    ''' <summary>
    ''' Scans all 100 slots without stopping at an empty slot. A case-insensitive name match returns
    ''' the text between the first and second "="; no match returns "".
    ''' </summary>
    Function Get_Key(パラメータ名 As String) As String
        'デフォルトファイルの内容を読む
        Dim PVAL As String = ""
        Dim 分割データ() As String
        Dim loopCount As Integer
        Dim data As String
        loopCount = 0
        Do
            分割データ = Split(InKey(loopCount), "=")
            If UCase(分割データ(0)) = UCase(パラメータ名) Then
                PVAL = 分割データ(1)
                Exit Do
            End If
            loopCount = loopCount + 1
        Loop While loopCount <= 99
        Get_Key = PVAL
    End Function

    ''' <summary>
    ''' Reads one value from the form's per-host settings file, the same file All_UNload writes. For
    ''' host PC01 and form frmMain the file is "&lt;資料先Path&gt;&lt;ConfigPath&gt;\PC01-frmMain.INI".
    ''' Returns "" when the file or name is absent.
    ''' </summary>
    Function Get_IniItem(FormName As String, KeyName As String) As String
        Dim ConfigFile As String
        Dim FileNo As Long
        Dim LineCodes() As String
        Get_IniItem = ""

        Try
            ' The two path parts come from InRec, so Get_Defalut_Read must have loaded them first.
            ConfigFile = Get_Defalut("資料先Path") + Get_Defalut("ConfigPath") + "\" + System.Net.Dns.GetHostName() + "-" + FormName + ".INI"
            If (Dir(ConfigFile) = "") Then Exit Function
            FileNo = FreeFile()
            FileOpen(CInt(FileNo), ConfigFile, OpenMode.Input)
            Do While (EOF(CInt(FileNo)) = False)
                LineCodes = Split(LineInput(CInt(FileNo)), "=")
                ' Requires at least one "=" and compares trimmed, upper-cased names. The first
                ' matching line wins, and its value stops at the next "=".
                If ((LineCodes.Length >= 2) AndAlso ((LineCodes(0).ToUpper.Trim = KeyName.ToUpper.Trim))) Then
                    Get_IniItem = LineCodes(1)
                    Exit Do

                End If

            Loop
            FileClose(CInt(FileNo))

        Catch ex As Exception
            ' Any I/O error shows a message box captioned with this method's name, and the
            ' function returns whatever was set so far, normally "".
            MessageBox.Show(FormName + "の" + KeyName + "を取得できませんでした。" + ex.Message + vbCrLf + ex.StackTrace, System.Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Restores a form's saved bounds and hands back the saved scale, image folder and panel sizes
    ''' through ByRef parameters. Saved bounds are applied only when the saved top-left point lies
    ''' on a connected screen. Otherwise the form keeps its current bounds, scale falls back to
    ''' "100" and resizing is "Off". Panel and other values are assigned as soon as they are read,
    ''' whichever branch follows.
    ''' </summary>
    Public Sub All_load(ByRef FormId As System.Windows.Forms.Form, Optional ByRef TxtDir As TextBox = Nothing, Optional ByRef Parameita As String = "",
                        Optional ByRef Gl_scale As String = "", Optional ByRef Gl_FrmResize As String = "", Optional ByVal w_利用者CD As String = "",
                        Optional ByRef PanelHeight As Integer = 0, Optional ByRef PanelWidth As Integer = 0,
                        Optional ByRef BaseHeight As Integer = 0, Optional ByRef BaseWidth As Integer = 0,
                        Optional ByRef RemarksHeight As Integer = 0, Optional ByRef RemarksWidth As Integer = 0,
                        Optional ByRef otherData As String = "")
        ''iNIFILEがある時 読込処理
        Dim w_ini_ScrnTop As Integer
        Dim w_ini_ScrnHeight As Integer
        Dim w_ini_ScrnLeft As Integer
        Dim w_ini_ScrnWidth As Integer
        Dim w_moto_top As Integer
        Dim w_moto_height As Integer
        Dim w_moto_left As Integer
        Dim w_moto_width As Integer
        'デフォルト値
        Dim w_ini_ScrnScale As String = 100
        Dim w_ini_ImgFolder As String = ""
        Dim w_frmName As String
        Dim w_Path As String
        Dim w_iFile As String
        Dim w_fileName As String
        Dim w_wk As String
        Dim w_fileNo As Long
        Dim k As Integer
        Dim w_Ini As String
        Dim w_line() As String
        Dim w_value As String
        'ＩNIファイルを探す

        w_moto_top = FormId.Top
        w_moto_height = FormId.Height
        w_moto_left = FormId.Left
        w_moto_width = FormId.Width

        w_ini_ScrnTop = FormId.Top
        w_ini_ScrnHeight = FormId.Height
        w_ini_ScrnLeft = FormId.Left
        w_ini_ScrnWidth = FormId.Width
        w_fileNo = FreeFile()
        w_frmName = FormId.Name
        w_Path = Get_Defalut("資料先Path") + Get_Defalut("ConfigPath")

        w_iFile = w_Path & "\" & System.Net.Dns.GetHostName() & "-" & w_frmName & ".INI"

        '前回終了時の位置情報のリード
        If (Dir(w_iFile) <> "") Then
            w_fileNo = FreeFile()
            FileOpen(CType(w_fileNo, Integer), w_iFile, OpenMode.Input)
            While Not EOF(CType(w_fileNo, Integer))
                w_Ini = LineInput(CType(w_fileNo, Integer))
                ' InStr is 1-based, so k > 1 requires a name before "=". Lines with no "=" (k =
                ' 0), such as the "[form]" header and the "UnLoadNow" stamp written by All_UNload,
                ' are skipped, as is "=x".
                k = InStr(w_Ini, "=")
                If k > 1 Then
                    w_fileName = Left(w_Ini, k - 1)
                    ' Splits at the first "=" only, so a value such as a path may itself contain
                    ' "=".
                    w_value = Mid(w_Ini, k + 1)
                    ' Names are upper-cased but not trimmed, so "scale=" written by All_UNload
                    ' matches "SCALE". Val reads a leading number, so "Top=120px" gives 120 and
                    ' non-numeric text gives 0.
                    Select Case UCase(w_fileName)
                        Case Is = "TOP"
                            w_ini_ScrnTop = CInt(Val(w_value))
                        Case Is = "HEIGHT"
                            w_ini_ScrnHeight = CInt(Val(w_value))
                        Case Is = "LEFT"
                            w_ini_ScrnLeft = CInt(Val(w_value))
                        Case Is = "WIDTH"
                            w_ini_ScrnWidth = CInt(Val(w_value))
                        Case Is = "SCALE"
                            w_ini_ScrnScale = w_value
                        Case Is = "IMGFOLDER"
                            w_ini_ImgFolder = w_value

                        Case Is = "PANELHEIGHT" '// Added 2021/08/03
                            PanelHeight = CInt(Val(w_value))
                        Case Is = "PANELWIDTH" '// Added 2021/08/03
                            PanelWidth = CInt(Val(w_value))
                        Case Is = "BASEHEIGHT" '// Added 2021/08/03
                            BaseHeight = CInt(Val(w_value))
                        Case Is = "BASEWIDTH" '// Added 2021/08/03
                            BaseWidth = CInt(Val(w_value))
                        Case Is = "REMARKSHEIGHT" '// Added 2021/08/03
                            RemarksHeight = CInt(Val(w_value))
                        Case Is = "REMARKSWIDTH" '// Added 2021/08/03
                            RemarksWidth = CInt(Val(w_value))
                        Case Is = "OTHERDATA" '// Added 2022/02/02
                            otherData = w_value
                    End Select
                End If
            End While
            FileClose(CType(w_fileNo, Integer))
        Else
            ' With no saved file the method returns early. Left and Top are set to -1, and TxtDir
            ' and the panel outputs are left unchanged.
            Gl_scale = CType(100, String)    'デフォルト
            Gl_FrmResize = "Off"
            FormId.Left = -1
            FormId.Top = -1
            Exit Sub
        End If
        Dim w_left As String = "NG"
        Dim w_top As String = "NG"


        ' w_left clears when the saved Top lies within a screen's vertical span and the saved Left
        ' is not past its right edge. w_top clears when the saved Left lies within a screen's
        ' horizontal span and Top is not below its bottom. For a single 1920x1080 screen at 0,0,
        ' Top=100 and Left=2500 leaves w_left "NG", so the original bounds are kept.
        For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            If s.Bounds.Y <= w_ini_ScrnTop And w_ini_ScrnTop <= s.Bounds.Y + s.Bounds.Height Then
                If s.Bounds.X + s.Bounds.Width >= w_ini_ScrnLeft Then
                    w_left = ""
                End If
            End If
            If s.Bounds.X <= w_ini_ScrnLeft And w_ini_ScrnLeft <= s.Bounds.X + s.Bounds.Width Then
                If s.Bounds.Y + s.Bounds.Height >= w_ini_ScrnTop Then
                    w_top = ""
                End If
            End If

        Next

        ' Resets the size before either branch. Each branch then sets all four bounds itself.
        FormId.Height = w_moto_height
        FormId.Width = w_moto_width

        If w_left = "NG" Or w_top = "NG" Then
            FormId.Top = w_moto_top
            FormId.Height = w_moto_height
            FormId.Left = w_moto_left
            FormId.Width = w_moto_width
            Gl_scale = CType(100, String)    'デフォルト
            Gl_FrmResize = "Off"
            If TxtDir IsNot Nothing Then TxtDir.Text = ""

        Else
            FormId.Top = w_ini_ScrnTop
            FormId.Height = w_ini_ScrnHeight
            FormId.Left = w_ini_ScrnLeft
            FormId.Width = w_ini_ScrnWidth
            Gl_scale = w_ini_ScrnScale
            Gl_FrmResize = "On"
            If TxtDir IsNot Nothing Then TxtDir.Text = w_ini_ImgFolder

        End If
    End Sub
    ''画面クローズ処理
    Public Sub All_UNload(ByRef FormId As System.Windows.Forms.Form, ByRef Parameita As String, Optional ByVal w_利用者CD As String = "", Optional ByVal ImgFolder As String = "", Optional ByVal PanelHeight As Integer = 0, Optional ByVal PanelWidth As Integer = 0, Optional ByVal BaseHeight As Integer = 0, Optional ByVal BaseWidth As Integer = 0, Optional ByVal RemarksHeight As Integer = 0, Optional ByVal RemarksWidth As Integer = 0, Optional ByVal otherData As String = "") '// Last Parameter Added 2022/02/02

        ' Saves the form's bounds and the passed layout values to
        ' "<資料先Path><ConfigPath>\<host>-<form>.INI", replacing the file's previous contents, in
        ' the name=value form that All_load reads. Any failure to create the folder or open the
        ' file ends the method without saving.
        Dim w_frmName As String
        Dim w_Path As String
        Dim w_cnfg As String
        Dim w_iFile As String
        Dim w_fileNo As Long

        ' Restores a minimized form first, so the saved Top, Left, Width and Height are those of a
        ' normal window.
        If FormId.WindowState = FormWindowState.Minimized Then
            FormId.WindowState = FormWindowState.Normal
        End If
        w_frmName = FormId.Name

        w_Path = Get_Defalut("資料先Path") + Get_Defalut("ConfigPath")
        w_iFile = w_Path & "\" & System.Net.Dns.GetHostName() & "-" & w_frmName & ".INI"
        w_fileNo = FreeFile()

        'フォルダがなければ作成
        ' Create the specified directory.
        Try
            ' CreateDirectory also creates missing parent folders and does nothing when the folder
            ' already exists.
            System.IO.Directory.CreateDirectory(w_Path)
        Catch ex As Exception
            Exit Sub
        End Try

        w_fileNo = FreeFile()
        Try
            ' OpenMode.Output creates the file or truncates an existing one.
            FileOpen(CType(w_fileNo, Integer), w_iFile, OpenMode.Output)
        Catch ex As Exception
            Exit Sub
        End Try

        ' The file exists once it has been opened for output, so the block normally runs.
        If (Dir(w_iFile) <> "") Then
            Print(CType(w_fileNo, Integer), "[" & FormId.Name & "]" & vbCrLf)

            ' This time-stamp line and the header have no "=", so All_load ignores both. Parameita
            ' is stored as "scale" and comes back through Gl_scale.
            Print(CType(w_fileNo, Integer), "UnLoadNow" & "<" & Format(Now, "yyyy/MM/dd HH:mm:ss") & ">" & vbCrLf)
            Print(CType(w_fileNo, Integer), "Top=" & Trim(CType(FormId.Top, String)) & vbCrLf)
            Print(CType(w_fileNo, Integer), "Height=" & Trim(CType(FormId.Height, String)) & vbCrLf)
            Print(CType(w_fileNo, Integer), "Left=" & Trim(CType(FormId.Left, String)) & vbCrLf)
            Print(CType(w_fileNo, Integer), "Width=" & Trim(CType(FormId.Width, String)) & vbCrLf)
            Print(CType(w_fileNo, Integer), "scale=" & Trim(Parameita) & vbCrLf)
            Print(CType(w_fileNo, Integer), "ImgFolder=" & Trim(ImgFolder) & vbCrLf)

            Print(CType(w_fileNo, Integer), "PanelHeight=" & Trim(CType(PanelHeight, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "PanelWidth=" & Trim(CType(PanelWidth, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "BaseHeight=" & Trim(CType(BaseHeight, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "BaseWidth=" & Trim(CType(BaseWidth, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "RemarksHeight=" & Trim(CType(RemarksHeight, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "RemarksWidth=" & Trim(CType(RemarksWidth, String)) & vbCrLf) '// Added 2021/08/03
            Print(CType(w_fileNo, Integer), "otherData=" & Trim(otherData) & vbCrLf) '// Added 2022/02/02
            Print(CType(w_fileNo, Integer), "")

            FileClose(CType(w_fileNo, Integer))
        End If
    End Sub

    ''' <summary>
    ''' Derives the key and IV from the password and encrypts the UTF-8 bytes of the text.
    ''' RijndaelManaged defaults to a 256-bit key, a 128-bit block, CBC mode and PKCS7 padding, so
    ''' GenerateKeyFromPassword yields 32 key bytes followed by the next 16 bytes as the IV. Those
    ''' bytes come from one PBKDF2 stream over a fixed salt with 1000 iterations. The same password
    ''' always gives the same key and IV, so equal inputs give equal Base64 output, which
    ''' DecryptString reverses.
    ''' </summary>
    Function EncryptString(ByVal sourceString As String, password As String) As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        '適切なKeyとIVを生成する
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)

        '対称暗号化オブジェクトの作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        '文字列を暗号化する
        Dim encBytes As Byte() = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        'リソースを解放する
        encryptor.Dispose()

        'バイト型配列を文字列に変換して返す
        Return System.Convert.ToBase64String(encBytes)
    End Function

    ''' <summary>
    ''' Reverses EncryptString with the same password. Input that is not valid Base64 raises
    ''' FormatException. With a different password the padding check usually fails with a
    ''' CryptographicException, and otherwise the returned text is meaningless.
    ''' </summary>
    Function DecryptString(ByVal sourceString As String, password As String) As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        '適切なKeyとIVを生成する
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に戻す
        Dim strBytes As Byte() = System.Convert.FromBase64String(sourceString)

        '対称暗号化オブジェクトの作成
        Dim decryptor As System.Security.Cryptography.ICryptoTransform =
        rijndael.CreateDecryptor()
        '文字列を復号化する
        Dim decBytes As Byte() = decryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        'リソースを解放する
        decryptor.Dispose()

        'バイト型配列を文字列に戻して返す
        Return System.Text.Encoding.UTF8.GetString(decBytes)
    End Function

    ''' <summary>
    ''' パスワードから共有鍵と初期化ベクタを生成する
    ''' </summary>
    ''' <param name="password">基になるパスワード</param>
    ''' <param name="keySize">共有鍵のサイズ（ビット）</param>
    ''' <param name="key">作成された共有鍵</param>
    ''' <param name="blockSize">初期化ベクタのサイズ（ビット）</param>
    ''' <param name="iv">作成された初期化ベクタ</param>
    Private Shared Sub GenerateKeyFromPassword(
        ByVal password As String,
        ByVal keySize As Integer,
        ByRef key As Byte(),
        ByVal blockSize As Integer,
        ByRef iv As Byte()
    )
        'パスワードから共有鍵と初期化ベクタを作成する
        'Saltを作成する
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)
        '反復処理回数を指定する デフォルトで1000回
        deriveBytes.IterationCount = 1000

        '共有鍵を作成する
        key = deriveBytes.GetBytes(keySize \ 8)
        '初期化ベクタを作成する
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

    ''' <summary>
    ''' Ends every running process whose name matches ModuleName, such as "app.exe", through a
    ''' late-bound WMI query on Win32_Process. A process that cannot be ended is skipped silently.
    ''' </summary>
    Public Sub ProcessTerminate(ModuleName As String)
        ' Backslashes and single quotes are escaped for the WQL string literal: "a'b.exe" becomes
        ' name='a\'b.exe'.
        Dim strQuery As String = "SELECT * FROM win32_Process Where name='" & Replace(Replace(ModuleName, "\", "\\"), "'", "\'") & "'" 'ModuleName=実行プログラム
        Dim objCol, objItem As Object

        With GetObject("winmgmts:")
            objCol = .ExecQuery(strQuery)
        End With

        For Each objItem In objCol
            ' Re-checks the name case-insensitively before ending each process.
            If StrComp(objItem.Name, ModuleName, CompareMethod.Text) = 0 Then
                Try
                    objItem.Terminate()
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Formats a value with a COBOL-style picture. The first mask character picks numeric editing
    ''' (S, Z, 9, \, -, +, .) or text truncation (full-width Ｎ, X, K, M); any other mask returns "".
    ''' Blank input always returns "".
    ''' </summary>
    Public Function Cobol_Format(ByVal 編集内容 As String, ByVal 編集形式 As String) As String

        Dim work_string As String
        'データと書式の整数、小数の長さ
        Dim Data_Seisu As String
        Dim Data_shosu As String
        Dim Data_Mark As String
        'データと書式の文字数
        Dim i As Integer '' 書式の小数点の位置
        Dim j As Integer
        Dim intKETA As Integer
        Dim L_Kensaku As String

        '-----------------------------------------------------------------------
        'データが空白の場合は、空白を返す
        If Trim(編集内容) = "" Then
            Cobol_Format = ""
            Exit Function
        End If

        Select Case UCase(Mid(編集形式, 1, 1))
            Case "S", "Z", "9", "\", "-", "+", "."
                Data_Seisu = ""
                Data_shosu = ""
                Data_Mark = ""
                ' Separates digits at the first ".": "-1,234.5" gives integer "1234", fraction
                ' ".5" and sign "-". A "-" anywhere marks the value negative, and commas, spaces
                ' and "+" are ignored. A second "." resets the fraction.
                For intKETA = 1 To Len(編集内容)
                    L_Kensaku = Mid(編集内容, intKETA, 1)
                    Select Case L_Kensaku
                        Case "."
                            Data_shosu = "."
                        Case "-"
                            Data_Mark = L_Kensaku
                        Case "0" To "9"
                            If Data_shosu = "" Then
                                Data_Seisu = Data_Seisu + L_Kensaku
                            Else
                                Data_shosu = Data_shosu + L_Kensaku
                            End If
                    End Select
                Next intKETA

                work_string = 編集形式
                ' Fills 9, Z and - positions after the mask's "." from left to right. j starts at
                ' 2 to skip the stored ".". Extra mask positions get "0" and extra data digits are
                ' dropped without rounding, so mask "Z9.99" with ".5" gives ".50".
                i = InStr(work_string, ".")
                If i <> 0 Then
                    'shosu 点書式有
                    j = 2
                    For intKETA = i + 1 To Len(work_string)
                        If j > Len(Data_shosu) Then
                            If UCase(Mid(work_string, intKETA, 1)) = "9" Or
                            UCase(Mid(work_string, intKETA, 1)) = "Z" Or
                            UCase(Mid(work_string, intKETA, 1)) = "-" Then
                                Mid(work_string, intKETA, 1) = "0" ''データ
                            End If
                        Else
                            If UCase(Mid(work_string, intKETA, 1)) = "9" Or
                            UCase(Mid(work_string, intKETA, 1)) = "Z" Or
                            UCase(Mid(work_string, intKETA, 1)) = "-" Then
                                Mid(work_string, intKETA, 1) = Mid(Data_shosu, j, 1) ''データ
                            End If
                            j = j + 1
                        End If
                    Next intKETA
                    ''整数部 長さを取得
                    i = i - 1
                Else
                    ''整数部
                    i = Len(work_string)
                    ' Without a ".", a trailing "-" holds the sign and is left out of the digit
                    ' fill.
                    If Right(編集形式, 1) = "-" Then i = i - 1
                End If

                '---------------------------------------------
                '整数の長さの長い場合は、データの左部をカット
                j = Len(Data_Seisu)
                ' Fills integer positions from right to left. Missing high digits become "0" and
                ' excess high digits are dropped, so mask "ZZ9" with "1234" gives "234". Commas,
                ' "S" and "\" keep their mask characters.
                Do While i >= 1
                    If UCase(Mid(work_string, i, 1)) = "9" Or
                    UCase(Mid(work_string, i, 1)) = "Z" Or
                    UCase(Mid(work_string, i, 1)) = "-" Then
                        If j < 1 Then
                            Mid(work_string, i, 1) = "0"
                        Else
                            Mid(work_string, i, 1) = Mid(Data_Seisu, j, 1)
                            j = j - 1
                        End If
                    End If
                    i = i - 1
                Loop

                ' Zero suppression from the left, skipping the sign column of an "S" mask. A "0"
                ' under Z or "-", and any ",", becomes a space until another character appears.
                ' Mask "ZZ,ZZ9" with "12" goes from "00,012" to "    12". A "9" position stops
                ' suppression.
                i = 0
                If UCase(Mid(編集形式, 1, 1)) = "S" Then
                    j = 1
                Else
                    j = 0
                End If
                Do Until i Or j > Len(work_string)
                    j = j + 1
                    If (Mid(work_string, j, 1) = "0" And UCase(Mid(編集形式, j, 1)) = "Z") Or
                    UCase(Mid(work_string, j, 1)) = "," Or
                    (Mid(work_string, j, 1) = "0" And UCase(Mid(編集形式, j, 1)) = "-" Or
                     UCase(Mid(work_string, j, 1)) = ",") Then

                        Mid(work_string, j, 1) = " "
                    Else
                        i = -1
                    End If
                Loop

                ' An "S" mask shows "-" only for a nonzero negative value, so "-0.00" gets a
                ' space. Val(".5") is 0.5, so fraction-only values count as nonzero.
                If UCase(Mid(編集形式, 1, 1)) = "S" Then
                    If Data_Mark = "-" And Val(Data_Seisu) + Val(Data_shosu) <> 0 Then
                        Mid(work_string, 1, 1) = "-"
                    Else
                        Mid(work_string, 1, 1) = " "
                    End If
                Else
                    If Right(編集形式, 1) = "-" Then
                        If Data_Mark <> "-" Then
                            Mid(work_string, Len(work_string), 1) = " "
                        End If
                    End If
                    ' A leading "-" mask floats the sign into the rightmost space: mask "---9"
                    ' with "-5" goes "0005", then "   5", then "  -5".
                    If Left(編集形式, 1) = "-" And Data_Mark = "-" Then
                        j = Len(work_string)
                        Do While j >= 1
                            If UCase(Mid(work_string, j, 1)) = " " Then
                                Mid(work_string, j, 1) = "-"
                                Exit Do
                            End If
                            j = j - 1
                        Loop
                    End If
                End If

                Cobol_Format = work_string

            ' Text masks cut the data to the mask's character length and trim trailing spaces, so
            ' mask "XXXX" with "ABCDEF" gives "ABCD".
            Case "Ｎ"
                Cobol_Format = RTrim(Left(編集内容, Len(編集形式)))
            Case "X"
                Cobol_Format = RTrim(Left(編集内容, Len(編集形式)))
            Case "K"
                Cobol_Format = RTrim(Left(編集内容, Len(編集形式)))
            Case "M"
                Cobol_Format = RTrim(Left(編集内容, Len(編集形式)))
            Case Else
                Cobol_Format = ""
        End Select


    End Function
End Class
