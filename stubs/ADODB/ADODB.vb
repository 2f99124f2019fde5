' Stand-in for Microsoft ActiveX Data Objects (ADODB, COM), which can't be had here.
' It serves only the members the project calls and hands the work on to SQLite through
' Mono.Data.Sqlite. Jet's SQL (LIKE with [a-z] ranges, IIf, InStr, Mid) is served by SQLite
' functions registered below. The database file is the one named by the connection string's
' "Data Source" (Jet) or "Initial Catalog" (SQL Server).

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
    End Enum

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum ConnectionOptionEnum
        adConnectUnspecified = -1
    End Enum

    Public Enum CommandTypeEnum
        adCmdUnknown = 8
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Friend Db As SqliteConnection
        Friend ReadOnly OpenRecordsets As New List(Of Recordset)

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetLike))
            SqliteFunction.RegisterFunction(GetType(JetIIf))
            SqliteFunction.RegisterFunction(GetType(JetInStr))
            SqliteFunction.RegisterFunction(GetType(JetMid2))
            SqliteFunction.RegisterFunction(GetType(JetMid3))
        End Sub

        ''' <summary>
        ''' UserID, Password and Options are ignored in this stub, while ADO hands them to the
        ''' provider.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If Db IsNot Nothing Then Throw New InvalidOperationException("オブジェクトが開いている場合は、操作は許可されません。")
            Dim path As String = Nothing
            For Each part In Me.ConnectionString.Split(";"c)
                Dim kv = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso (kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) OrElse kv(0).Trim().Equals("Initial Catalog", StringComparison.OrdinalIgnoreCase)) Then path = kv(1).Trim()
            Next
            If path Is Nothing Then Throw New ArgumentException("接続文字列にデータベースがありません。")
            If IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("ファイル '" & path & "' が見つかりません。")
            Db = New SqliteConnection("Data Source=" & path)
            Db.Open()
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Sub Close()
            If Db Is Nothing Then Throw New InvalidOperationException("オブジェクトが閉じている場合は、操作は許可されません。")
            For Each rs In OpenRecordsets.ToArray()
                rs.Close()
            Next
            Db.Close()
            Db = Nothing
        End Sub

        ''' <summary>
        ''' RecordsAffected is never set and Options is ignored, unlike ADO, which returns the count
        ''' of affected records through that argument.
        ''' </summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            rs.Open(CommandText, Me)
            Return rs
        End Function

        ''' <summary>BEGIN IMMEDIATE takes the write lock at once, so a second connection waits here
        ''' until the first commits or rolls back.</summary>
        Public Function BeginTrans() As Integer
            ' Always returns 1, while ADO returns the new nesting level. A second BeginTrans on
            ' the same connection throws here, because SQLite cannot start a transaction within a
            ' transaction.
            Execute("BEGIN IMMEDIATE")
            Return 1
        End Function

        Public Sub CommitTrans()
            Execute("COMMIT")
        End Sub

        Public Sub RollbackTrans()
            Execute("ROLLBACK")
        End Sub

        Friend Function NewCommand(sql As String) As SqliteCommand
            If Db Is Nothing Then Throw New InvalidOperationException("接続が閉じています。")
            Return New SqliteCommand(sql, Db)
        End Function
    End Class

    Public Class Field
        Public ReadOnly Property Name As String
        Private ReadOnly owner As Recordset
        Private ReadOnly index As Integer

        Friend Sub New(owner As Recordset, index As Integer, name As String)
            Me.owner = owner
            Me.index = index
            Me.Name = name
        End Sub

        Public Property Value As Object
            Get
                Return owner.CurrentRow()(index)
            End Get
            Set(v As Object)
                owner.CurrentRow()(index) = If(v, DBNull.Value)
                owner.Changed.Add(index)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly owner As Recordset

        Friend Sub New(owner As Recordset)
            Me.owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return owner.Names.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = owner.IndexOf(CStr(Index))
                    If i < 0 Then Throw New IndexOutOfRangeException("項目 '" & CStr(Index) & "' はこのコレクションにありません。")
                Else
                    i = CInt(Index)
                End If
                Return New Field(owner, i, owner.Names(i))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class

    Public Class Recordset
        Friend Names As New List(Of String)
        Private rows As New List(Of Object())
        Private rowIds As New List(Of Long)
        Private position As Integer
        Private table As String
        Private connection As Connection
        Private isOpen As Boolean
        Friend Changed As New HashSet(Of Integer)

        Private Shared ReadOnly OneTable As New Regex("^\s*select\s+\*\s+from\s+\[?(\w+)\]?(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>
        ''' CursorType, LockType and Options are ignored, unlike ADO, where they choose the cursor
        ''' and the locking. Every row is read into memory at once, and only a plain "select * from
        ''' table" can later be updated.
        ''' </summary>
        Public Sub Open(Source As String, ActiveConnection As Connection, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            If isOpen Then Throw New InvalidOperationException("オブジェクトが開いている場合は、操作は許可されません。")
            Dim sql As String = Source
            Dim m = OneTable.Match(sql)
            table = Nothing
            If m.Success Then
                table = m.Groups(1).Value
                sql = "SELECT rowid AS adodb_rowid, * FROM " & table & m.Groups(2).Value
            End If
            Using cmd = ActiveConnection.NewCommand(sql)
                If Not sql.TrimStart().StartsWith("select", StringComparison.OrdinalIgnoreCase) Then
                    cmd.ExecuteNonQuery()
                    Return
                End If
                Names = New List(Of String)
                rows = New List(Of Object())
                rowIds = New List(Of Long)
                Using reader = cmd.ExecuteReader()
                    Dim first As Integer = If(table Is Nothing, 0, 1)
                    For i = first To reader.FieldCount - 1
                        Names.Add(reader.GetName(i))
                    Next
                    While reader.Read()
                        Dim row(reader.FieldCount - 1 - first) As Object
                        For i = first To reader.FieldCount - 1
                            row(i - first) = reader.GetValue(i)
                        Next
                        rows.Add(row)
                        If table IsNot Nothing Then rowIds.Add(reader.GetInt64(0))
                    End While
                End Using
            End Using
            position = 0
            Changed.Clear()
            connection = ActiveConnection
            isOpen = True
            connection.OpenRecordsets.Add(Me)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                If Not isOpen Then Throw New InvalidOperationException("オブジェクトが閉じている場合は、操作は許可されません。")
                Return New Fields(Me)
            End Get
        End Property

        Friend Function IndexOf(name As String) As Integer
            Return Names.FindIndex(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function CurrentRow() As Object()
            If EOF Then Throw New InvalidOperationException("BOF と EOF のいずれかが True になっているか、または現在のレコードが削除されています。")
            Return rows(position)
        End Function

        ''' <summary>
        ''' Here and in MoveLast, leaving a row drops its unsaved field changes. ADO instead saves
        ''' them by calling Update on its own when the cursor moves off an edited record.
        ''' </summary>
        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("BOF と EOF のいずれかが True になっています。")
            position += 1
            Changed.Clear()
        End Sub

        Public Sub MoveLast()
            If rows.Count = 0 Then Throw New InvalidOperationException("BOF と EOF のいずれかが True になっています。")
            position = rows.Count - 1
            Changed.Clear()
        End Sub

        ''' <summary>Rows from the current one on, as [field, row], moving past them.</summary>
        Public Function GetRows(Optional Rows As Integer = -1, Optional Start As Object = Nothing, Optional Fields As Object = Nothing) As Object(,)
            ' Start is ignored, so rows always begin at the current one. ADO begins at the
            ' bookmark passed as Start.
            If EOF Then Throw New InvalidOperationException("BOF と EOF のいずれかが True になっています。")
            Dim cols As New List(Of Integer)
            If Fields Is Nothing OrElse TypeOf Fields Is Reflection.Missing Then
                cols.AddRange(Enumerable.Range(0, Names.Count))
            Else
                For Each f In CType(Fields, IEnumerable)
                    Dim i = IndexOf(CStr(f))
                    If i < 0 Then Throw New IndexOutOfRangeException("項目 '" & CStr(f) & "' はこのコレクションにありません。")
                    cols.Add(i)
                Next
            End If
            Dim n = Me.rows.Count - position
            If Rows >= 0 AndAlso Rows < n Then n = Rows
            Dim result(cols.Count - 1, n - 1) As Object
            For r = 0 To n - 1
                For c = 0 To cols.Count - 1
                    result(c, r) = Me.rows(position + r)(cols(c))
                Next
            Next
            position += n
            Return result
        End Function

        ''' <summary>Writes the changed values of the current row back to its table.</summary>
        Public Sub Update()
            ' ADO's Update can also take field names and values to set. This one takes no
            ' arguments and only writes what was already assigned through Field.Value.
            If table Is Nothing Then Throw New InvalidOperationException("この Recordset は更新できません。")
            If Changed.Count = 0 Then Return
            Dim sql As New StringBuilder("UPDATE " & table & " SET ")
            Using cmd = connection.NewCommand("")
                Dim k = 0
                For Each i In Changed
                    If k > 0 Then sql.Append(", ")
                    sql.Append(Names(i) & " = @p" & k)
                    cmd.Parameters.AddWithValue("@p" & k, CurrentRow()(i))
                    k += 1
                Next
                sql.Append(" WHERE rowid = @rowid")
                cmd.Parameters.AddWithValue("@rowid", rowIds(position))
                cmd.CommandText = sql.ToString()
                cmd.ExecuteNonQuery()
            End Using
            Changed.Clear()
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(isOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public Sub Close()
            If Not isOpen Then Throw New InvalidOperationException("オブジェクトが閉じている場合は、操作は許可されません。")
            isOpen = False
            connection.OpenRecordsets.Remove(Me)
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class Parameters
        Friend ReadOnly Items As New List(Of Parameter)
        Public Sub Append(Item As Parameter)
            Items.Add(Item)
        End Sub
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            ' Type, Direction and Size are dropped and only the name and value are kept, whereas
            ' ADO uses them to describe the parameter.
            Return New Parameter With {.Name = Name, .Value = Value}
        End Function

        ''' <summary>Runs CommandText, binding each ? outside quotes to the next parameter.</summary>
        Public Function Execute() As Recordset
            ' Each statement runs without reading results, and a new closed Recordset is returned.
            ' So a SELECT run through Command gives no rows here, unlike ADO.
            Dim sql As New StringBuilder
            Dim quoted = False
            Dim k = 0
            For Each ch In CommandText
                If ch = "'"c Then quoted = Not quoted
                If ch = "?"c AndAlso Not quoted Then
                    sql.Append("@p" & k)
                    k += 1
                Else
                    sql.Append(ch)
                End If
            Next
            Using cmd = ActiveConnection.NewCommand(sql.ToString())
                For i = 0 To Parameters.Items.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(Parameters.Items(i).Value, DBNull.Value))
                Next
                cmd.ExecuteNonQuery()
            End Using
            Return New Recordset
        End Function
    End Class

    ''' <summary>Jet's LIKE: % and _ wildcards, [a-z] and [!a-z] classes, case-insensitive.</summary>
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLike
        Inherits SqliteFunction
        Private Shared ReadOnly Cache As New Dictionary(Of String, Regex)

        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse args(1) Is Nothing OrElse TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            Dim pattern = args(0).ToString()
            Dim re As Regex = Nothing
            SyncLock Cache
                If Not Cache.TryGetValue(pattern, re) Then
                    re = New Regex(ToRegex(pattern), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Cache(pattern) = re
                End If
            End SyncLock
            Return If(re.IsMatch(args(1).ToString()), 1, 0)
        End Function

        Private Shared Function ToRegex(pattern As String) As String
            Dim sb As New StringBuilder("^")
            Dim i = 0
            While i < pattern.Length
                Dim ch = pattern(i)
                Select Case ch
                    Case "%"c : sb.Append(".*")
                    Case "_"c : sb.Append(".")
                    Case "["c
                        Dim close = pattern.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            sb.Append("\[")
                        Else
                            Dim body = pattern.Substring(i + 1, close - i - 1)
                            Dim neg = body.StartsWith("!")
                            If neg Then body = body.Substring(1)
                            sb.Append(If(neg, "[^", "["))
                            For j = 0 To body.Length - 1
                                sb.Append(If(body(j) = "-"c, "-", Regex.Escape(body(j).ToString()).Replace("]", "\]")))
                                ' A kana falls in a range as its letter without the voicing mark: [カ-コ] takes ゴ too.
                                If j >= 2 AndAlso body(j - 1) = "-"c Then sb.Append(Voiced(body(j - 2), body(j)))
                            Next
                            sb.Append("]")
                            i = close
                        End If
                    Case Else : sb.Append(Regex.Escape(ch.ToString()))
                End Select
                i += 1
            End While
            Return sb.Append("$").ToString()
        End Function

        ''' <summary>The voiced and semi-voiced kana of the letters lo to hi (ガ for カ, パ for ハ).</summary>
        Private Shared Function Voiced(lo As Char, hi As Char) As String
            Dim sb As New StringBuilder
            For k = Math.Max(AscW(lo), &H3041) To Math.Min(AscW(hi), &H30FF)
                For Each mark In {ChrW(&H3099), ChrW(&H309A)}
                    Dim v = (ChrW(k) & mark).Normalize()
                    If v.Length = 1 Then sb.Append(v)
                Next
            Next
            Return sb.ToString()
        End Function
    End Class

    <SqliteFunction(Name:="iif", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetIIf
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim cond = args(0)
            Dim isTrue = cond IsNot Nothing AndAlso Not TypeOf cond Is DBNull AndAlso Convert.ToDouble(cond) <> 0
            Return If(isTrue, args(1), args(2))
        End Function
    End Class

    ''' <summary>InStr(text, find): 1-based position, 0 when absent.</summary>
    <SqliteFunction(Name:="instr", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetInStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            Return args(0).ToString().IndexOf(args(1).ToString(), StringComparison.OrdinalIgnoreCase) + 1
        End Function
    End Class

    <SqliteFunction(Name:="mid", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid2
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Mid(args(0).ToString(), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="mid", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid3
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Mid(args(0).ToString(), CInt(args(1)), CInt(args(2)))
        End Function
    End Class
End Namespace
