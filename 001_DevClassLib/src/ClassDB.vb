' Opens and closes an ADO connection to SQL Server or to an Access database file, choosing the
' backend from the DBNAME default read through ClassCommon.Get_Defalut. DB_Connect reads the
' settings for that backend, delegates to Ado_Connect or Mdb_Connect, and fills two output
' characters that differ per backend. Mdb_Connect retries and shows message boxes, and writes a
' log file through ErrLog when every attempt fails. DB_Disconnect reads DBNAME again, so the
' setting must not change between connect and disconnect.
Imports System.Net
Imports System.IO
Public Class ClassDB
    ''' <summary>
    ''' Returns False only when the MDB attempt fails. A failed SQLSV Open raises an exception
    ''' instead. An unrecognised DBNAME leaves _cnn, _HiKg and _HiKan unchanged and still returns
    ''' True.
    ''' </summary>
    Public Function DB_Connect(ByRef _cnn As ADODB.Connection, ByRef _HiKg As String,
                                ByRef _HiKan As String) As Boolean
        Dim func As New ClassCommon
        Dim _ConnecProvider As String
        Dim _ConnecDataTypeCompatibility As String
        Dim _ConnecDataSource As String
        Dim _ConnecInitialCatalog As String
        Dim _ConnecUserID As String
        Dim _ConnecPassword As String
        Dim _MdbPath As String
        Dim _MdbName As String
        Dim _ACEOLEDB As String
        Dim _Mdb_ConnectFlg As String
        Dim _DBNAME As String
        _Mdb_ConnectFlg = ""
        _DBNAME = func.Get_Defalut("DBNAME")
        Select Case _DBNAME
            Case "SQLSV"
                _ConnecProvider = func.Get_Defalut("ConnecProvider")
                _ConnecDataTypeCompatibility = func.Get_Defalut("ConnecDataTypeCompatibility")
                _ConnecDataSource = func.Get_Defalut("ConnecDataSource")
                _ConnecInitialCatalog = func.Get_Defalut("ConnecInitialCatalog")
                _ConnecUserID = func.Get_Defalut("ConnecUserID")
                _ConnecPassword = func.Get_Defalut("ConnecPassword")
                Call Ado_Connect(_ConnecProvider, _ConnecDataTypeCompatibility, _ConnecDataSource,
                                  _ConnecInitialCatalog, _ConnecUserID, _ConnecPassword, _cnn)
                _HiKg = "'"
                _HiKan = "-"
            Case "MDB"
                _MdbPath = func.Get_Defalut("MdbPath")
                _MdbName = func.Get_Defalut("MdbName")
                _ACEOLEDB = func.Get_Defalut("ACEOLEDB")
                ' Mdb_Connect only attempts a connection while the flag is non-empty, so it is
                ' primed with "ERR" here. Its final value decides the result below.
                _Mdb_ConnectFlg = "ERR"
                Call Mdb_Connect(_MdbPath, _MdbName, _cnn, _ACEOLEDB, _Mdb_ConnectFlg)
                _HiKg = "#"
                _HiKan = "/"
        End Select
        func = Nothing
        If _Mdb_ConnectFlg = "ERR" Then
            DB_Connect = False
        Else
            DB_Connect = True
        End If
    End Function

    ''' <summary>
    ''' Makes up to five attempts (lupCnt 0 to 4). A success sets the flag to "", and the next
    ''' iteration exits at the top of the loop. For example, failures on attempts 0 and 1 and a
    ''' success on 2 leave the flag "" and stop at 3. A caller passing "" gets no attempt at all.
    ''' </summary>
    Sub Mdb_Connect(ByVal MdbPath As String, ByVal MdbName As String, ByRef _cnn As ADODB.Connection,
                     ByVal ACEOLEDB As String, Optional ByRef Mdb_ConnectFlg As String = "ERR")
        _cnn = New ADODB.Connection()
        If _cnn Is Nothing Then
            _cnn = New ADODB.Connection()
        End If
        Dim MdbName_Path = ""
        MdbName_Path = MdbPath & MdbName
        Dim startDate As DateTime
        Dim totalMilliSeconds As Double = 0
        ' Starts with one empty slot. The first error's ReDim Preserve to index 0 keeps the size
        ' at 1 and overwrites that slot, so only distinct messages are collected.
        Dim sMsgSl As String() = {""}
        Dim ErrCnt As Integer = 0
        Dim ConnErr As Boolean = False
        For lupCnt As Integer = 0 To 4 Step 1
            If Mdb_ConnectFlg = "" Then
                Exit For
            End If
            startDate = Now 'instance the start timer
            Try
                _cnn.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & MdbName_Path & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
                _cnn.Open()
                Mdb_ConnectFlg = ""
            Catch ex As Exception
                Mdb_ConnectFlg = "ERR"
                ' Sums only the time spent inside failed Open calls. The 500 ms pauses between
                ' attempts are not counted.
                totalMilliSeconds += Now.Subtract(startDate).TotalMilliseconds
                If Not sMsgSl.Contains(ex.Message) Then
                    ReDim Preserve sMsgSl(ErrCnt)
                    sMsgSl(ErrCnt) = ex.Message
                    ErrCnt += 1
                End If
                'INIファイル不良は即終了
                If ex.Message.Contains("見つかりません") Then
                    MessageBox.Show(ex.Message & vbNewLine & "INIファイルの設定を見直してください。プログラムを終了します。",
                                        "DB接続",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Error)
                    ' Marks that the user has already seen an error box, so the generic final
                    ' message below is skipped.
                    ConnErr = True
                    Exit For
                End If
                ' The retry notice appears only once, after the first failure.
                If lupCnt = 0 Then
                    MessageBox.Show("ネットワーク混雑により接続が失敗しました。数回リトライします。",
                                    "DB接続",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If
                Threading.Thread.Sleep(500)
                ' Sleep blocks the UI thread, so pending window messages are pumped between
                ' attempts.
                Application.DoEvents()
            End Try
        Next
        If Mdb_ConnectFlg = "ERR" Then
            ' Distinct messages are joined with "|", and the accumulated wait time is passed in
            ' milliseconds.
            ErrLog(String.Join("|", sMsgSl), "Connect", totalMilliSeconds)
            '終了メッセージ
            If Not ConnErr Then
                MessageBox.Show("ネットワーク混雑により現在接続できません。一旦プログラムを終了します。" & vbNewLine &
                                "しばらく待ってから再度実行してください。",
                                "DB接続",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns 0. A failure in Open propagates as an exception to the caller of DB_Connect.
    ''' Each value is appended directly after its key, so any separators must come from the
    ''' configured values themselves.
    ''' </summary>
    Public Function Ado_Connect(ByVal ConnectPROV As String, ByVal ConnectTYPE As String, ByVal ConnectHOST As String,
                                ByVal ConnectDBSR As String, ByVal ConnectUSID As String, ByVal ConnectPASS As String,
                                ByRef _cnn As ADODB.Connection) As Integer
        Dim cnn_ac As String
        cnn_ac = "Provider=" & ConnectPROV & "DataTypeCompatibility=" & ConnectTYPE
        cnn_ac = cnn_ac & "Data Source=" & ConnectHOST & "Initial Catalog=" & ConnectDBSR
        cnn_ac = cnn_ac & "User ID=" & ConnectUSID & "Password=" & ConnectPASS
        Ado_Connect = 0
        _cnn = New ADODB.Connection
        _cnn.ConnectionString = cnn_ac
        _cnn.Open()
    End Function

    Public Sub DB_Disconnect(ByRef _cnn As ADODB.Connection)
        Dim func As New ClassCommon
        Dim _DBNAME As String
        _DBNAME = func.Get_Defalut("DBNAME")
        Select Case _DBNAME
            Case "SQLSV"
                Call Ado_Disconnect(_cnn)
            Case "MDB"
                Call Mdb_Disconnect(_cnn)
        End Select
    End Sub

    ''' <summary>
    ''' Wraps any Close failure in a new exception, keeping the original as InnerException.
    ''' </summary>
    Public Sub Mdb_Disconnect(ByVal _cnn As ADODB.Connection)
        Try
            _cnn.Close()
        Catch ex As System.Exception
            Throw New System.Exception("Disconnect Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' _cnn is passed ByVal, so clearing it only affects the local copy, and the caller's reference
    ''' stays set.
    ''' </summary>
    Public Function Ado_Disconnect(ByVal _cnn As ADODB.Connection) As Integer
        _cnn.Close()
        _cnn = Nothing
        Ado_Disconnect = 0
    End Function

    ''' <summary>
    ''' Any failure while writing is caught and ignored, so logging never interrupts the caller.
    ''' </summary>
    Private Sub ErrLog(ByVal errMsg As String, Optional mode As String = "", Optional optValue As Double = 0, Optional optData As String = "")
        Dim func As New ClassCommon
        Try
            Dim startDate As DateTime
            startDate = Now 'instance the start timer
            '保存先（フルパス）
            Dim filePath As String = func.Get_Defalut("資料先Path") & func.Get_Defalut("ConfigPath") & "\ERR"
            Directory.CreateDirectory(filePath)
            'ファイルパス
            Dim fileName As String = filePath & "\" & mode & "Error_" & Dns.GetHostName & "_" & startDate.ToString("yyyyMMddHHmmss") & ".log"

            'ファイル書き込み(Output)
            Dim filNum As Long
            filNum = FreeFile()
            FileOpen(filNum, fileName, OpenMode.Output)
            Print(filNum, "エラー種別：" & mode & vbNewLine)
            Print(filNum, "発生日時　：" & startDate.ToString("yyyy/MM/dd HH:mm:ss") & vbNewLine)
            Print(filNum, "端末名　　：" & Dns.GetHostName & vbNewLine)
            Print(filNum, "利用者ID　：" & System.Environment.UserName & vbNewLine)
            Print(filNum, "メッセージ：" & errMsg & vbNewLine)
            ' The comparison ignores case. optValue is in milliseconds, so 1234 is written as
            ' "1.234".
            Select Case mode.ToLower
                Case "connect"
                    Print(filNum, "待機時間　：" & (optValue / 1000).ToString("0.000") & "秒" & vbNewLine)
            End Select
            Print(filNum, "")
            FileClose(filNum)
        Catch ex As Exception
        Finally
            func = Nothing
        End Try
    End Sub

End Class
