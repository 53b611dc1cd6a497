' Stand-in for ADO (the ADODB interop) with the Jet/ACE OLE DB provider: the objects and members
' the program uses, with ADO's behaviour, handing the work to SQLite through Microsoft.Data.Sqlite.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Public Enum CursorTypeEnum
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenDynamic = 2
End Enum

Public Enum LockTypeEnum
    adLockReadOnly = 1
    adLockOptimistic = 3
End Enum

Public Enum ConnectOptionEnum
    adConnectUnspecified = -1
End Enum

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

Public Enum DataTypeEnum
    adInteger = 3
    adVarWChar = 202
End Enum

Public Enum ParameterDirectionEnum
    adParamInput = 1
End Enum

Public Class Connection
    Friend Db As SqliteConnection
    Friend ReadOnly Sets As New List(Of Recordset)
    Private Shared ReadOnly Win As Boolean = Environment.OSVersion.Platform = PlatformID.Win32NT

    Shared Sub New()
        If Win Then
            ' Loaded by full path first, so the provider's plain "e_sqlite3" finds it.
            LoadLibrary(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "runtimes", "win-" & RuntimeInformation.ProcessArchitecture.ToString().ToLowerInvariant(), "native", "e_sqlite3.dll"))
            SQLitePCL.raw.SetProvider(New SQLitePCL.SQLite3Provider_e_sqlite3())
        Else
            ' Mono maps "sqlite3" to the system's libsqlite3.so.0.
            SQLitePCL.raw.SetProvider(New SQLitePCL.SQLite3Provider_sqlite3())
        End If
    End Sub

    <DllImport("kernel32", CharSet:=CharSet.Unicode)>
    Private Shared Function LoadLibrary(path As String) As IntPtr
    End Function

    ''' <summary>Takes DATA SOURCE from a Jet connection string; the other keys are ignored.</summary>
    Public Sub Open(ConnectionString As String, Optional UserID As String = "", Optional Password As String = "", Optional Options As ConnectOptionEnum = ConnectOptionEnum.adConnectUnspecified)
        ' UserID, Password and Options are never read in this stub, unlike ADO, which hands them
        ' to the provider when it opens the connection.
        If Db IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        Dim source = Regex.Match(ConnectionString, "data source\s*=\s*([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
        ' No pooling: Close must let go of the file at once (the caller XORs it right after).
        Dim b As New SqliteConnectionStringBuilder With {.DataSource = WindowsPath(source), .Mode = SqliteOpenMode.ReadWrite, .Pooling = False}
        Dim c As New SqliteConnection(b.ToString())
        Try
            c.Open()
            ' Like Jet, fail here on a file that is not a database.
            Using q = c.CreateCommand()
                q.CommandText = "SELECT count(*) FROM sqlite_master"
                q.ExecuteScalar()
            End Using
        Catch
            c.Dispose()
            Throw
        End Try
        Db = c
    End Sub

    Public Sub Close()
        If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        For Each r In Sets.ToArray()
            r.Close()
        Next
        Db.Dispose()
        Db = Nothing
    End Sub

    Public ReadOnly Property State As ObjectStateEnum
        Get
            Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
        End Get
    End Property

    ' Resolves a path as Windows would: backslashes separate, and each part matches what is on
    ' disk in any letter case (an exact match first).
    Private Shared Function WindowsPath(p As String) As String
        If Win Then Return p
        Dim cur = If(p.StartsWith("/") OrElse p.StartsWith("\"), "/", "")
        For Each part In p.Split("/"c, "\"c)
            If part = "" Then Continue For
            Dim dir = If(cur = "", ".", cur)
            Dim hit As String = Nothing
            If Directory.Exists(dir) Then
                Dim names = Directory.GetFileSystemEntries(dir).Select(Function(e) Path.GetFileName(e)).ToArray()
                hit = If(names.FirstOrDefault(Function(n) n = part), names.FirstOrDefault(Function(n) String.Equals(n, part, StringComparison.OrdinalIgnoreCase)))
            End If
            cur = Path.Combine(cur, If(hit, part))
        Next
        Return cur
    End Function
End Class

Public Class ConnectionClass
    Inherits Connection
End Class

Public Class Recordset
    Private cn As Connection
    Private names As String()
    Private rows As List(Of Object())
    Private ids As List(Of Object)          ' rowid of each row, for Update
    Private table As String                 ' set when the source is SELECT * FROM one table
    Private pos As Integer
    Private forwardOnly As Boolean
    Private adding As Boolean
    Private ReadOnly dirty As New List(Of Integer)

    ''' <summary>Runs Source (SQL text or a Command) on the connection. A statement that returns
    ''' no rows is executed and leaves the recordset closed, as Jet does.</summary>
    Public Sub Open(Source As Object, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly)
        If rows IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        Dim cmd = TryCast(Source, Command)
        Dim c = If(TryCast(ActiveConnection, Connection), cmd?.ActiveConnection)
        ' Only a Connection object, or a Command's connection, is accepted here; ADO also takes a
        ' connection string as ActiveConnection and opens a connection from it, while this stub
        ' throws as if the connection were closed.
        If c Is Nothing OrElse c.Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        Using q = c.Db.CreateCommand()
            q.CommandText = Jet(If(cmd Is Nothing, CStr(Source), cmd.CommandText), table)
            If cmd IsNot Nothing Then
                For k = 0 To cmd.Parameters.Items.Count - 1
                    q.Parameters.AddWithValue("@p" & (k + 1), If(cmd.Parameters.Items(k).Value, DBNull.Value))
                Next
            End If
            Using r = q.ExecuteReader()
                If r.FieldCount = 0 Then Return
                Dim first = If(table Is Nothing, 0, 1)
                names = Enumerable.Range(first, r.FieldCount - first).Select(Function(i) r.GetName(i)).ToArray()
                rows = New List(Of Object())
                ids = New List(Of Object)
                While r.Read()
                    ids.Add(If(first = 1, r.GetValue(0), Nothing))
                    rows.Add(Enumerable.Range(first, r.FieldCount - first).Select(Function(i) Cell(r.GetValue(i))).ToArray())
                End While
            End Using
        End Using
        cn = c
        c.Sets.Add(Me)
        pos = 0
        forwardOnly = CursorType = CursorTypeEnum.adOpenForwardOnly
        adding = False
        dirty.Clear()
    End Sub

    ' Jet's Long Integer comes back as Integer; NULL as DBNull.
    Private Shared Function Cell(v As Object) As Object
        If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
        Return v
    End Function

    ' The Jet forms the program uses, in SQLite's words; ? becomes @p1, @p2, ... The rowid is
    ' fetched too (first column, hidden) when the source is SELECT * FROM one table.
    Private Shared Function Jet(sql As String, ByRef table As String) As String
        sql = Regex.Replace(sql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
        Dim top = Regex.Match(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        If top.Success Then sql = "SELECT " & sql.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
        Dim one = Regex.Match(sql, "^\s*SELECT\s+\*\s+FROM\s+\[?(\w+)\]?\s*($|WHERE\b|ORDER\b)", RegexOptions.IgnoreCase)
        table = If(one.Success, one.Groups(1).Value, Nothing)
        If one.Success Then sql = "SELECT rowid, " & sql.Substring(sql.IndexOf("*"c))
        Dim s As New Text.StringBuilder, quoted = False, n = 0
        For Each ch In sql
            If ch = "'"c Then quoted = Not quoted
            If ch = "?"c AndAlso Not quoted Then
                n += 1
                s.Append("@p" & n)
            Else
                s.Append(ch)
            End If
        Next
        Return s.ToString()
    End Function

    Public Sub Close()
        If rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        cn.Sets.Remove(Me)
        cn = Nothing
        rows = Nothing
    End Sub

    ''' <summary>The real count (keyset or dynamic cursor, which Jet makes keyset); -1 forward-only.</summary>
    Public ReadOnly Property RecordCount As Integer
        Get
            MustBeOpen()
            Return If(forwardOnly, -1, rows.Count)
        End Get
    End Property

    Public ReadOnly Property Fields As Fields
        Get
            Return New Fields(Me)
        End Get
    End Property

    Public Sub MoveFirst()
        MustBeOpen()
        If dirty.Count > 0 OrElse adding Then Update()
        If rows.Count = 0 Then Throw NoRecord()
        pos = 0
    End Sub

    Public Sub MoveNext()
        MustBeOpen()
        If dirty.Count > 0 OrElse adding Then Update()
        If pos >= rows.Count Then Throw NoRecord()
        pos += 1
    End Sub

    ''' <summary>A blank row becomes current; Update inserts it.</summary>
    Public Sub AddNew()
        MustBeOpen()
        If dirty.Count > 0 OrElse adding Then Update()
        rows.Add(Enumerable.Repeat(Of Object)(DBNull.Value, names.Length).ToArray())
        ids.Add(Nothing)
        pos = rows.Count - 1
        adding = True
    End Sub

    ''' <summary>Writes the changed fields of the current row: INSERT after AddNew, else UPDATE.</summary>
    Public Sub Update()
        Row()
        If dirty.Count = 0 AndAlso Not adding Then Return
        ' LockType from Open is never consulted in this stub, so an adLockReadOnly recordset over
        ' one table still writes here, unlike ADO, which raises an error when updating a read-only
        ' recordset.
        If table Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
        Using q = cn.Db.CreateCommand()
            For Each i In dirty
                q.Parameters.AddWithValue("@v" & i, rows(pos)(i))
            Next
            If adding Then
                q.CommandText = If(dirty.Count = 0, "INSERT INTO [" & table & "] DEFAULT VALUES",
                    "INSERT INTO [" & table & "] (" & String.Join(", ", dirty.Select(Function(i) "[" & names(i) & "]")) & ") VALUES (" & String.Join(", ", dirty.Select(Function(i) "@v" & i)) & ")")
                q.ExecuteNonQuery()
                q.CommandText = "SELECT last_insert_rowid()"
                ids(pos) = q.ExecuteScalar()
            Else
                q.CommandText = "UPDATE [" & table & "] SET " & String.Join(", ", dirty.Select(Function(i) "[" & names(i) & "] = @v" & i)) & " WHERE rowid = @id"
                q.Parameters.AddWithValue("@id", ids(pos))
                q.ExecuteNonQuery()
            End If
        End Using
        dirty.Clear()
        adding = False
    End Sub

    Private Sub MustBeOpen()
        If rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
    End Sub

    Private Shared Function NoRecord() As Exception
        Return New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
    End Function

    Friend Function Column(index As Object) As Integer
        MustBeOpen()
        Dim i = If(TypeOf index Is String, Array.FindIndex(names, Function(n) String.Equals(n, CStr(index), StringComparison.OrdinalIgnoreCase)), CInt(index))
        If i < 0 OrElse i >= names.Length Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
        Return i
    End Function

    Friend Function Row() As Object()
        MustBeOpen()
        If pos >= rows.Count Then Throw NoRecord()
        Return rows(pos)
    End Function

    Friend Sub SetValue(i As Integer, v As Object)
        Row()(i) = If(v, DBNull.Value)
        If Not dirty.Contains(i) Then dirty.Add(i)
    End Sub
End Class

Public Class RecordsetClass
    Inherits Recordset
End Class

Public Class Fields
    Private ReadOnly rs As Recordset

    Friend Sub New(rs As Recordset)
        Me.rs = rs
    End Sub

    ''' <summary>A field by name (any letter case) or by position.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Field
        Get
            Return New Field(rs, rs.Column(Index))
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly rs As Recordset
    Private ReadOnly i As Integer

    Friend Sub New(rs As Recordset, i As Integer)
        Me.rs = rs
        Me.i = i
    End Sub

    Public Property Value As Object
        Get
            Return rs.Row()(i)
        End Get
        Set(v As Object)
            rs.SetValue(i, v)
        End Set
    End Property
End Class

Public Class Command
    Public Property ActiveConnection As Connection
    Public Property CommandText As String
    Public ReadOnly Property Parameters As New Parameters

    Public Function CreateParameter(Name As String, Type As DataTypeEnum, Direction As ParameterDirectionEnum, Size As Integer, Value As Object) As Parameter
        ' Type, Direction and Size are dropped in this stub, unlike ADO, which uses them to define
        ' the parameter's data type, direction and size; only Name and Value are kept, and binding
        ' is by order.
        Return New Parameter With {.Name = Name, .Value = Value}
    End Function
End Class

''' <summary>Bound in order to the ? marks of CommandText.</summary>
Public Class Parameters
    Friend ReadOnly Items As New List(Of Parameter)

    Public Sub Append(p As Parameter)
        Items.Add(p)
    End Sub
End Class

Public Class Parameter
    Public Property Name As String
    Public Property Value As Object
End Class
