Imports System.Data.SQLite

Public Module ModSql

    Private Const ControlTable As String = "Control"
    Private ReadOnly ControlEmpty As New StructSqlControl With {.Extension = "", .Password = "", .Driver = ""}

    ''' <summary>
    ''' The control record every database file carries in its Control table: the extension the
    ''' file was made for (with dot), its password ("" for public) and the driver (division) it
    ''' belongs to ("" for any).
    ''' </summary>
    Public Structure StructSqlControl
        Public Extension As String
        Public Password As String
        Public Driver As String
    End Structure

    '--- SQL text builders

    ''' <summary>" WHERE Sql", or "" when Sql is empty; Sql that starts with WHERE already keeps it.</summary>
    Public Function SqlWhere(Sql As String) As String
        If String.IsNullOrWhiteSpace(Sql) Then Return ""
        If Sql.TrimStart.StartsWith("WHERE ", StringComparison.OrdinalIgnoreCase) Then Return " " & Sql.TrimStart
        Return " WHERE " & Sql
    End Function

    ''' <summary>
    ''' A WHERE clause joining the conditions with AND.
    ''' </summary>
    Public Function SqlWhere(Sqls As List(Of String)) As String
        Return SqlWhere(String.Join(" AND ", Sqls.Where(Function(S) S <> "")))
    End Function

    Public Function SqlAnd(Sql As String, Add As String) As String
        Return SqlJoin(Sql, Add, " AND ")
    End Function

    Public Function SqlOr(Sql As String, Add As String) As String
        Return SqlJoin(Sql, Add, " OR ")
    End Function

    Private Function SqlJoin(Sql As String, Add As String, Op As String) As String
        If String.IsNullOrWhiteSpace(Sql) Then Return If(Add, "")
        If String.IsNullOrWhiteSpace(Add) Then Return Sql
        Return Sql & Op & Add
    End Function

    ''' <summary>"(Sql)", or "" when Sql is empty.</summary>
    Public Function SqlParen(Sql As String) As String
        Return If(String.IsNullOrWhiteSpace(Sql), "", "(" & Sql & ")")
    End Function

    ''' <summary>Col LIKE '%Text%'.</summary>
    Public Function SqlLike(Col As String, Text As String) As String
        Return Col & " LIKE " & SqlTicks("%" & Text & "%")
    End Function

    Public Function SqlNotLike(Col As String, Text As String) As String
        Return Col & " NOT LIKE " & SqlTicks("%" & Text & "%")
    End Function

    ''' <summary>Text as an SQL string literal, embedded ticks doubled.</summary>
    Public Function SqlTicks(Text As String) As String
        Return "'" & If(Text, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' The conditions held in the Tags of the checked items, each in parentheses, joined with OR;
    ''' "" when no tagged item is checked.
    ''' </summary>
    Public Function SqlLsv(Lsv As ListView) As String
        Dim Sql As String = ""
        For Each Lsi As ListViewItem In Lsv.CheckedItems
            If Lsi.Tag IsNot Nothing Then Sql = SqlOr(Sql, SqlParen(CStr(Lsi.Tag)))
        Next
        Return Sql
    End Function

    '--- Typed readers

    ''' <summary>The column's value as a whole number; 0 when it is NULL or the row has no such column.</summary>
    Public Function SqlGetValueInt(Dr As IDataRecord, Col As String) As Long
        Dim Value As Object = SqlGetValue(Dr, Col)
        If Value Is Nothing Then Return 0
        If TypeOf Value Is String Then Return CLng(Val(Value))
        Return Convert.ToInt64(Value)
    End Function

    ''' <summary>The column's value as text; "" when it is NULL or the row has no such column.</summary>
    Public Function SqlGetValueStr(Dr As IDataRecord, Col As String) As String
        Dim Value As Object = SqlGetValue(Dr, Col)
        Return If(Value Is Nothing, "", Value.ToString)
    End Function

    Private Function SqlGetValue(Dr As IDataRecord, Col As String) As Object
        For i As Integer = 0 To Dr.FieldCount - 1
            If String.Equals(Dr.GetName(i), Col, StringComparison.OrdinalIgnoreCase) Then
                Return If(Dr.IsDBNull(i), Nothing, Dr.GetValue(i))
            End If
        Next
        Return Nothing
    End Function

    '--- Connection and command plumbing

    ''' <summary>
    ''' An open connection to File. The data source comes first in the connection string, as
    ''' callers read the file name back from it.
    ''' </summary>
    Public Function SQLiteConn(File As String) As SQLiteConnection
        Dim Cn As New SQLiteConnection("Data Source=" & File.Replace("\"c, IO.Path.DirectorySeparatorChar) & ";Version=3;FailIfMissing=True;")
        Cn.Open()
        Return Cn
    End Function

    ''' <summary>A reader over Sql; Count receives the number of rows it will return.</summary>
    Public Function SQLiteDr(Cn As SQLiteConnection, Sql As String, Optional ByRef Count As Integer = 0) As SQLiteDataReader
        Using CmdCount As New SQLiteCommand("SELECT COUNT(*) FROM (" & Sql & ")", Cn)
            Count = CInt(CmdCount.ExecuteScalar())
        End Using
        Return New SQLiteCommand(Sql, Cn).ExecuteReader()
    End Function

    ''' <summary>Runs one statement on an open connection, in a transaction of its own when Transaction is set.</summary>
    Public Sub SQLiteCmd(Cn As SQLiteConnection, Sql As String, Transaction As Boolean)
        If Transaction Then SQLiteCmdBegin(Cn)
        Using Cmd As New SQLiteCommand(Sql, Cn)
            Cmd.ExecuteNonQuery()
        End Using
        If Transaction Then SQLiteCmdCommit(Cn)
    End Sub

    Public Sub SQLiteCmd(File As String, Sql As String)
        SQLiteCmd(File, {Sql})
    End Sub

    ''' <summary>Runs the statements on File in one transaction.</summary>
    Public Sub SQLiteCmd(File As String, Sqls As IEnumerable(Of String))
        Using Cn As SQLiteConnection = SQLiteConn(File)
            SQLiteCmdBegin(Cn)
            For Each Sql As String In Sqls
                SQLiteCmd(Cn, Sql, False)
            Next
            SQLiteCmdCommit(Cn)
        End Using
    End Sub

    Public Sub SQLiteCmdBegin(Cn As SQLiteConnection)
        SQLiteCmd(Cn, "BEGIN", False)
    End Sub

    ''' <summary>Commits the transaction opened by SQLiteCmdBegin; does nothing when none is open.</summary>
    Public Sub SQLiteCmdCommit(Cn As SQLiteConnection)
        If Not Cn.AutoCommit Then SQLiteCmd(Cn, "COMMIT", False)
    End Sub

    ''' <summary>
    ''' A prepared INSERT (Insert set) or UPDATE ... WHERE Where of the columns ColNames of Table,
    ''' with one parameter "@Column" per column for the caller to fill before ExecuteNonQuery.
    ''' </summary>
    Public Function SQLiteParm(Cn As SQLiteConnection, Table As String, ColNames() As String, Optional Where As String = "", Optional Insert As Boolean = False) As SQLiteCommand
        Dim Cmd As New SQLiteCommand(Cn)
        If Insert Then
            Cmd.CommandText = "INSERT INTO " & Table & " (" & String.Join(", ", ColNames) & ") VALUES (@" & String.Join(", @", ColNames) & ")"
        Else
            Cmd.CommandText = "UPDATE " & Table & " SET " & String.Join(", ", ColNames.Select(Function(c) c & "=@" & c)) & SqlWhere(Where)
        End If
        For Each Col As String In ColNames
            Cmd.Parameters.Add(New SQLiteParameter("@" & Col))
        Next
        Return Cmd
    End Function

    ''' <summary>The first value of Sql's result on File as a number; 0 when it is NULL.</summary>
    Public Function SQLiteScalar(File As String, Sql As String) As Long
        Using Cn As SQLiteConnection = SQLiteConn(File), Cmd As New SQLiteCommand(Sql, Cn)
            Dim Value As Object = Cmd.ExecuteScalar()
            Return If(Value Is Nothing OrElse IsDBNull(Value), 0, Convert.ToInt64(Value))
        End Using
    End Function

    ''' <summary>The largest TableKey in Table (matching Where); 0 when the table is empty.</summary>
    Public Function SQLiteKeyMax(Cn As SQLiteConnection, Table As String, Where As String) As Integer
        Using Cmd As New SQLiteCommand("SELECT MAX(" & Table.Trim("["c, "]"c) & "Key) FROM " & Table & SqlWhere(Where), Cn)
            Dim Value As Object = Cmd.ExecuteScalar()
            Return If(IsDBNull(Value), 0, CInt(Value))
        End Using
    End Function

    ''' <summary>
    ''' Creates File anew (an existing file is replaced) holding only its control record for Ext,
    ''' Password and Driver. Callers add their own tables.
    ''' </summary>
    Public Sub SQLiteCreate(Driver As String, File As String, Ext As EnumExt, Optional Password As String = "")
        SQLiteConnection.CreateFile(File.Replace("\"c, IO.Path.DirectorySeparatorChar))
        SQLiteDbControlSave(File, New StructSqlControl With {.Extension = ExtWithDot(Ext), .Password = Password, .Driver = Driver}, True)
    End Sub

    '--- Control record

    Public Function SQLiteDbControlRead(File As String) As StructSqlControl
        Dim Control As StructSqlControl
        Using Cn As SQLiteConnection = SQLiteConn(File)
            ControlRead(Cn, Control)
        End Using
        Return Control
    End Function

    Private Function ControlRead(Cn As SQLiteConnection, ByRef Control As StructSqlControl) As Boolean
        Control = ControlEmpty
        Using Cmd As New SQLiteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name=@Name", Cn)
            Cmd.Parameters.AddWithValue("@Name", ControlTable)
            If CLng(Cmd.ExecuteScalar()) = 0 Then Return False
        End Using
        Using Dr As SQLiteDataReader = SQLiteDr(Cn, "SELECT * FROM " & ControlTable)
            If Not Dr.Read() Then Return False
            Control.Extension = SqlGetValueStr(Dr, ControlTable & "Extension")
            Control.Password = SqlGetValueStr(Dr, ControlTable & "Password")
            Control.Driver = SqlGetValueStr(Dr, ControlTable & "Driver")
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Writes the control record of File. Init creates the Control table and inserts the record;
    ''' otherwise the existing record is updated.
    ''' </summary>
    Public Sub SQLiteDbControlSave(File As String, Control As StructSqlControl, Init As Boolean)
        Dim Cols() As String = {ControlTable & "Extension", ControlTable & "Password", ControlTable & "Driver"}
        Using Cn As SQLiteConnection = SQLiteConn(File)
            SQLiteCmdBegin(Cn)
            If Init Then SQLiteCmd(Cn, "CREATE TABLE IF NOT EXISTS " & ControlTable & " (" & String.Join(" TEXT, ", Cols) & " TEXT)", False)
            Using Cmd As SQLiteCommand = SQLiteParm(Cn, ControlTable, Cols, "", Init)
                Cmd.Parameters("@" & Cols(0)).Value = If(Control.Extension, "")
                Cmd.Parameters("@" & Cols(1)).Value = If(Control.Password, "")
                Cmd.Parameters("@" & Cols(2)).Value = If(Control.Driver, "")
                Cmd.ExecuteNonQuery()
            End Using
            SQLiteCmdCommit(Cn)
        End Using
    End Sub

    ''' <summary>
    ''' Opens File's control record into Control and returns False, with MessageCode "X" and the
    ''' reason in MessageText, when the file may not be used: it is missing or not a database, has
    ''' no control record (one is written instead when CreateMissing is set), its record names
    ''' another extension (CheckExtension), or it has a password other than the one passed in
    ''' Control.Password (CheckPassword). A file made for another driver passes, with a "Division"
    ''' note in MessageText, unless its driver is Driver or DriverMajor.
    ''' </summary>
    Public Function SQLiteDbControlCheck(Driver As String, DriverMajor As String, File As String, CheckExtension As Boolean, CreateMissing As Boolean, CheckPassword As Boolean,
                                         ByRef Control As StructSqlControl, ByRef MessageCode As String, ByRef MessageText As String) As Boolean
        Dim PasswordKnown As String = If(Control.Password, "")
        Dim Ext As String = IO.Path.GetExtension(File)
        Control = ControlEmpty
        MessageCode = ""
        MessageText = ""
        If Not IO.File.Exists(File.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
            MessageText = "File not found."
        Else
            Try
                Dim Found As Boolean
                Using Cn As SQLiteConnection = SQLiteConn(File)
                    Found = ControlRead(Cn, Control)
                End Using
                If Not Found And CreateMissing Then
                    Control.Extension = Ext
                    SQLiteDbControlSave(File, Control, True)
                ElseIf Not Found Then
                    MessageText = "Database has no control record."
                End If
            Catch ex As SQLiteException
                MessageText = "Not a readable database."
            End Try
        End If
        If MessageText = "" AndAlso CheckExtension AndAlso Not String.Equals(Control.Extension, Ext, StringComparison.OrdinalIgnoreCase) Then
            MessageText = "Database was made as a " & Control.Extension & " file, not " & Ext & "."
        ElseIf MessageText = "" AndAlso CheckPassword AndAlso Control.Password <> "" AndAlso Control.Password <> PasswordKnown Then
            MessageText = "Wrong password for database."
        End If
        If MessageText <> "" Then
            MessageCode = "X"
            Return False
        End If
        If Control.Driver <> "" AndAlso Not String.Equals(Control.Driver, If(Driver, ""), StringComparison.OrdinalIgnoreCase) _
           AndAlso Not String.Equals(Control.Driver, If(DriverMajor, ""), StringComparison.OrdinalIgnoreCase) Then
            MessageText = "Database belongs to Division " & Control.Driver & "."
        End If
        Return True
    End Function

End Module
