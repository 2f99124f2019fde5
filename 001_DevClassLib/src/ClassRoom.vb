''' <summary>
''' Reads, inserts, deletes and updates rows of the M02_Room table through ADODB, mapping each row
''' to a TYPE_Room structure. RoomSelect fills Back_Room and Room_Cnt, which callers then read
''' through GetRoom_Cnt and Get_Back_Room. Every public method opens the shared cnn through
''' ClassDB.DB_Connect and builds its SQL in lstrSQL. Updating takes two calls: RoomUpdate_Open
''' leaves the connection open on success, and RoomUpdate writes the row and disconnects. Text
''' values are escaped with Sql_Str before being put into the SQL.
''' </summary>
Public Class ClassRoom

    ''' <summary>
    ''' Shared SQL text, rebuilt from scratch by each public method before it runs.
    ''' </summary>
    Dim lstrSQL As String
    ''' <summary>
    ''' Recordset used by RoomSelect to read rows and by RoomInsert to run its insert.
    ''' </summary>
    Dim lobjRoom As New ADODB.Recordset
    ''' <summary>
    ''' Connected by DB_Connect at the start of each public method and passed to DB_Disconnect.
    ''' Between RoomUpdate_Open and RoomUpdate it stays open, so both calls must use the same
    ''' instance.
    ''' </summary>
    Dim cnn As ADODB.Connection

    ''' <summary>
    ''' Passed unchanged, together with HiKan, to every DB_Connect call.
    ''' </summary>
    Dim HiKg As String
    Dim HiKan As String

    ''' <summary>
    ''' One M02_Room row. M02_yobi holds indices 0 to 20; only 1 to 20 are used, mapping to columns
    ''' yobi1 to yobi20.
    ''' </summary>
    Structure TYPE_Room
        Dim M02_delflg As String
        Dim M02_DepartCode As String
        Dim M02_RoomCode As String
        Dim M02_RoomName As String

        Dim M02_line As Decimal
        Dim M02_RoomLeft As Decimal
        Dim M02_RoomLeftWid As Decimal
        Dim M02_RoomWidth As Decimal
        Dim M02_RoomTop As Decimal
        Dim M02_RoomTopHig As Decimal
        Dim M02_RoomHeigth As Decimal
        Dim M02_remarks As String
        Dim M02_yobi() As String

        Dim M02_adddate As String
        Dim M02_addid As String
        Dim M02_addterminal As String
        Dim M02_updatedate As String
        Dim M02_updateid As String
        Dim M02_updateterminal As String

    End Structure

    ''' <summary>
    ''' Filled by RoomSelect starting at index 0; it is Nothing when the last select found no rows.
    ''' </summary>
    Public Back_Room() As TYPE_Room
    Public KeyD_Room As TYPE_Room
    ''' <summary>
    ''' Holds the highest index in Back_Room, not the row count. For example, 3 rows give 2 and no
    ''' rows give -1.
    ''' </summary>
    Public Room_Cnt As Short

    Public Function GetRoom_Cnt() As Short
        GetRoom_Cnt = Room_Cnt
    End Function

    ''' <summary>
    ''' The valid range for i is 0 to Room_Cnt.
    ''' </summary>
    Public Function Get_Back_Room(ByVal i As Short) As TYPE_Room
        Get_Back_Room = Back_Room(i)
    End Function

    ''' <summary>
    ''' Returns "OK" if at least one row was read, else "NG". R_Mode picks the filter, and keys come
    ''' from the KeyD_Room parameter, which hides the public field of the same name. Database errors
    ''' are not caught; they propagate after the Finally block disconnects.
    ''' </summary>
    Public Function RoomSelect(ByRef R_Mode As Short, ByVal KeyD_Room As TYPE_Room) As String
        Dim DB1 As New ClassDB
        Dim i As Short

        DB1.DB_Connect(cnn, HiKg, HiKan)
        RoomSelect = "NG"

        ' Clears the previous result so that rows from an earlier call cannot survive a select
        ' that finds nothing.
        Erase Back_Room

        lstrSQL = "select * from M02_Room "
        ' An R_Mode not listed here adds no Where or Order by, so every row is read, including
        ' those whose delflg is not '0'.
        Select Case R_Mode
            Case 10   '一覧データを取り出します。
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by " & " departcode ,line ,Roomcode"
            Case 11   '１件
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & Sql_Str(KeyD_Room.M02_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   Roomcode = '" & Sql_Str(KeyD_Room.M02_RoomCode) & "'"
            Case 12   '一覧データを取り出します。
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & Sql_Str(KeyD_Room.M02_DepartCode) & "'"
                lstrSQL = lstrSQL & " Order by " & "line, Roomcode"
            Case 15   '一覧データを取り出します。(部署ｺｰﾄﾞの前2位が同じ）
                Dim w_bmncd_f As String
                Dim w_bmncd_t As String
                ' Builds a string range from the first two characters of the department code. For
                ' example, "1234" gives "1200" to "1299" as bounds.
                w_bmncd_f = Mid(KeyD_Room.M02_DepartCode, 1, 2) & "00"
                w_bmncd_t = Mid(KeyD_Room.M02_DepartCode, 1, 2) & "99"
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode >= '" & Sql_Str(w_bmncd_f) & "'"
                lstrSQL = lstrSQL & " AND   departcode <= '" & Sql_Str(w_bmncd_t) & "'"
                lstrSQL = lstrSQL & " Order by " & "line, Roomcode"
            Case 16   '部署ｺｰﾄﾞ複数指定(strin句)で取り出す。
                lstrSQL = lstrSQL & " Where DelFlg = '0'"
                ' M02_DepartCode holds a comma-separated list here, such as "01,'02'". Sql_InList
                ' turns it into the IN list.
                lstrSQL = lstrSQL & " AND   DepartCode IN(" & Sql_InList(KeyD_Room.M02_DepartCode) & ")"
                lstrSQL = lstrSQL & " Order by " & " DepartCode, RoomCode"
        End Select

        Try
        lobjRoom.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        i = 0
        Do Until lobjRoom.EOF
            ' Grows the array by one element for each row read.
            ReDim Preserve Back_Room(i)

            With Back_Room(i)
                ReDim .M02_yobi(20)

                ' Text columns that are null become a single space.
                .M02_delflg = Type_Null(lobjRoom.Fields("delflg").Value)
                .M02_DepartCode = Type_Null(lobjRoom.Fields("departcode").Value)
                .M02_RoomCode = Type_Null(lobjRoom.Fields("Roomcode").Value)
                .M02_RoomName = Type_Null(lobjRoom.Fields("Roomname").Value)

                ' Numeric columns that are null become 0.
                .M02_line = Type_Null_Su(lobjRoom.Fields("line").Value)
                .M02_RoomLeft = Type_Null_Su(lobjRoom.Fields("RoomLeft").Value)
                .M02_RoomLeftWid = Type_Null_Su(lobjRoom.Fields("RoomLeftWid").Value)
                .M02_RoomWidth = Type_Null_Su(lobjRoom.Fields("RoomWidth").Value)
                .M02_RoomTop = Type_Null_Su(lobjRoom.Fields("RoomTop").Value)
                .M02_RoomTopHig = Type_Null_Su(lobjRoom.Fields("RoomTopHig").Value)
                .M02_RoomHeigth = Type_Null_Su(lobjRoom.Fields("RoomHeigth").Value)
                .M02_remarks = Type_Null(lobjRoom.Fields("remarks").Value)
                ' Trim turns j into text, so the column names run from yobi1 to yobi20.
                For j = 1 To 20
                    .M02_yobi(j) = Type_Null(lobjRoom.Fields("yobi" & Trim(j)).Value)
                Next
                .M02_adddate = Type_Null(lobjRoom.Fields("adddate").Value)
                .M02_addid = Type_Null(lobjRoom.Fields("addid").Value)
                .M02_addterminal = Type_Null(lobjRoom.Fields("addterminal").Value)
                .M02_updatedate = Type_Null(lobjRoom.Fields("updatedate").Value)
                .M02_updateid = Type_Null(lobjRoom.Fields("updateid").Value)
                .M02_updateterminal = Type_Null(lobjRoom.Fields("updateterminal").Value)

            End With

            RoomSelect = "OK"

            i = i + 1
            lobjRoom.MoveNext()
        Loop

        ' With 3 rows, i ends at 3, so Room_Cnt is 2.
        Room_Cnt = i - 1

        Finally
        ' Closes the recordset only if it is not already closed, for example when Open threw
        ' before it opened.
        If lobjRoom.State <> ADODB.ObjectStateEnum.adStateClosed Then lobjRoom.Close()

        DB1.DB_Disconnect(cnn)
        End Try
        DB1 = Nothing

    End Function

    ''' <summary>
    ''' Inserts one row built from Data_Room. Database errors propagate after the connection is
    ''' closed.
    ''' </summary>
    Public Sub RoomInsert(ByVal Data_Room As TYPE_Room)
        Dim DB_Con As New ClassDB
        Dim i As Integer

        DB_Con.DB_Connect(cnn, HiKg, HiKan)
        ' Makes sure the yobi loop below has an array to index.
        If Data_Room.M02_yobi Is Nothing Then
            ReDim Data_Room.M02_yobi(20)
        End If

        lstrSQL = ""
        lstrSQL = lstrSQL & "Insert into M02_Room "
        lstrSQL = lstrSQL & " (delflg "
        lstrSQL = lstrSQL & " ,departcode"
        lstrSQL = lstrSQL & " ,Roomcode"
        lstrSQL = lstrSQL & " ,Roomname"
        lstrSQL = lstrSQL & " ,line"
        lstrSQL = lstrSQL & " ,RoomLeft"
        lstrSQL = lstrSQL & " ,RoomLeftWid"
        lstrSQL = lstrSQL & " ,RoomWidth"
        lstrSQL = lstrSQL & " ,RoomTop"
        lstrSQL = lstrSQL & " ,RoomTopHig"
        lstrSQL = lstrSQL & " ,RoomHeigth"
        lstrSQL = lstrSQL & " ,remarks"
        ' The column order here must match the order of the values list below.
        For i = 1 To 20
            lstrSQL = lstrSQL & " ,yobi" & Trim(i)
        Next
        lstrSQL = lstrSQL & " ,adddate"
        lstrSQL = lstrSQL & " ,addid"
        lstrSQL = lstrSQL & " ,addterminal"
        lstrSQL = lstrSQL & " ,updatedate"
        lstrSQL = lstrSQL & " ,updateid"
        lstrSQL = lstrSQL & " ,updateterminal"

        lstrSQL = lstrSQL & ") values ("
        lstrSQL = lstrSQL & " '" & Sql_Str(Data_Room.M02_delflg) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_DepartCode) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_RoomCode) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_RoomName) & "'"

        ' Numeric values are put into the SQL unquoted, using their default string conversion.
        lstrSQL = lstrSQL & "," & Data_Room.M02_line
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomLeft
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomLeftWid
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomWidth
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomTop
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomTopHig
        lstrSQL = lstrSQL & "," & Data_Room.M02_RoomHeigth
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_remarks) & "'"

        For i = 1 To 20
            lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_yobi(i)) & "'"
        Next

        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_adddate) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_addid) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_addterminal) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_updatedate) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_updateid) & "'"
        lstrSQL = lstrSQL & ",'" & Sql_Str(Data_Room.M02_updateterminal) & "'"
        lstrSQL = lstrSQL & " )"

        Try
            ' The INSERT is run by opening the recordset with it. The Finally block disconnects
            ' whether or not it succeeds.
            lobjRoom.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            DB_Con.DB_Disconnect(cnn)
        End Try
        DB_Con = Nothing

    End Sub
    ''' <summary>
    ''' Physically deletes rows of the department whose delflg is '0'. Returns "NG" if the statement
    ''' throws, else "OK".
    ''' </summary>
    Public Function RoomDelete(ByVal w_DepartCode As String,
                                Optional ByVal w_RoomCode As String = "") As String
        Dim DB_Con As New ClassDB

        RoomDelete = "OK"
        DB_Con.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "DELETE FROM M02_Room "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " And   departcode = '" & Sql_Str(w_DepartCode) & "'"
        ' A blank or space-only room code adds no room filter, so every active room of the
        ' department is deleted.
        If Trim(w_RoomCode) <> "" Then
            lstrSQL = lstrSQL & " And Roomcode = '" & Sql_Str(w_RoomCode) & "'"
        End If

        Try
            cnn.Execute(lstrSQL)
        Catch ex As Exception
            RoomDelete = "NG"
        End Try

        ' Reached even after a failure, because the Catch above handles every exception.
        DB_Con.DB_Disconnect(cnn)
        DB_Con = Nothing

    End Function

    ''' <summary>
    ''' Opens the single active row for the trimmed department and room codes into the caller's
    ''' recordset. Returns "OK" and leaves the connection open for RoomUpdate. On "NG" the
    ''' connection is closed, and when Open throws it is closed before the exception is rethrown.
    ''' </summary>
    Public Function RoomUpdate_Open(ByVal Wk_departCd As String, ByVal Wk_RoomCd As String,
                                ByRef lobjRoom As ADODB.Recordset) As String
        Dim DB_Con As New ClassDB

        DB_Con.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "select * from M02_Room"
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   departcode = '" & Sql_Str(Trim(Wk_departCd)) & "'"
        lstrSQL = lstrSQL & " AND   Roomcode = '" & Sql_Str(Trim(Wk_RoomCd)) & "'"
        Try
            lobjRoom.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            DB_Con.DB_Disconnect(cnn)
            Throw
        End Try
        If lobjRoom.EOF = True Then
            RoomUpdate_Open = "NG"
            DB_Con.DB_Disconnect(cnn)
        Else
            RoomUpdate_Open = "OK"
        End If

        DB_Con = Nothing

    End Function

    ''' <summary>
    ''' Copies every field of Data_Room into the current row of a recordset opened by
    ''' RoomUpdate_Open and saves it. cnn is then disconnected even if Update fails. Writing a
    ''' delflg other than '0' hides the row from RoomSelect's listed modes.
    ''' </summary>
    Public Sub RoomUpdate(ByVal Data_Room As TYPE_Room, ByVal lobjRoom As ADODB.Recordset)
        Dim DB_Con As New ClassDB

        lobjRoom.Fields("delflg").Value = Data_Room.M02_delflg
        lobjRoom.Fields("departcode").Value = Data_Room.M02_DepartCode
        lobjRoom.Fields("Roomcode").Value = Data_Room.M02_RoomCode
        lobjRoom.Fields("Roomname").Value = Data_Room.M02_RoomName

        lobjRoom.Fields("line").Value = Data_Room.M02_line
        lobjRoom.Fields("RoomLeft").Value = Data_Room.M02_RoomLeft
        lobjRoom.Fields("RoomLeftWid").Value = Data_Room.M02_RoomLeftWid
        lobjRoom.Fields("RoomWidth").Value = Data_Room.M02_RoomWidth
        lobjRoom.Fields("RoomTop").Value = Data_Room.M02_RoomTop
        lobjRoom.Fields("RoomTopHig").Value = Data_Room.M02_RoomTopHig
        lobjRoom.Fields("RoomHeigth").Value = Data_Room.M02_RoomHeigth
        lobjRoom.Fields("remarks").Value = Data_Room.M02_remarks
        For i = 1 To 20
            ' M02_yobi must hold at least 21 elements, because indices 1 to 20 are read.
            lobjRoom.Fields("yobi" & i.ToString).Value = Data_Room.M02_yobi(i)
        Next

        lobjRoom.Fields("adddate").Value = Data_Room.M02_adddate
        lobjRoom.Fields("addid").Value = Data_Room.M02_addid
        lobjRoom.Fields("addterminal").Value = Data_Room.M02_addterminal
        lobjRoom.Fields("updatedate").Value = Data_Room.M02_updatedate
        lobjRoom.Fields("updateid").Value = Data_Room.M02_updateid
        lobjRoom.Fields("updateterminal").Value = Data_Room.M02_updateterminal

        Try
            lobjRoom.Update()
        Finally
            DB_Con.DB_Disconnect(cnn)
        End Try
        DB_Con = Nothing

    End Sub

    ''' <summary>
    ''' Returns the value unchanged unless it is DBNull, in which case it returns " ".
    ''' </summary>
    Private Function Type_Null(ByVal 項目 As Object) As Object

        If IsDBNull(項目) Then
            Type_Null = " "
        Else
            Type_Null = 項目
        End If

    End Function

    ''' <summary>
    ''' Returns the value unchanged unless it is DBNull, in which case it returns 0.
    ''' </summary>
    Private Function Type_Null_Su(ByVal 項目 As Object) As Object

        If IsDBNull(項目) Then
            Type_Null_Su = 0
        Else
            Type_Null_Su = 項目
        End If

    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal. For example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function Sql_Str(ByVal 値 As String) As String

        Sql_Str = Replace(値, "'", "''")

    End Function

    ''' <summary>
    ''' Splits on commas and rebuilds each trimmed item as an SQL literal. For example, " 01, '02',
    ''' A'B" gives "01,'02','A''B'". Splitting happens first, so a comma inside quotes splits the
    ''' item.
    ''' </summary>
    Private Function Sql_InList(ByVal 値 As String) As String
        Dim items() As String = Split(値, ",")
        For k As Integer = 0 To UBound(items)
            Dim w As String = Trim(items(k))
            ' An item already in quotes is unwrapped and its doubled quotes are undone. It is then
            ' escaped again, so quotes are never doubled twice.
            If Len(w) >= 2 AndAlso Left(w, 1) = "'" AndAlso Right(w, 1) = "'" Then
                w = Replace(Mid(w, 2, Len(w) - 2), "''", "'")
                items(k) = "'" & Sql_Str(w) & "'"
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(w, "^[0-9]+$") Then
                items(k) = w
            Else
                items(k) = "'" & Sql_Str(w) & "'"
            End If
        Next
        Sql_InList = Join(items, ",")
    End Function
End Class
