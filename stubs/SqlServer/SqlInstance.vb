' Stand-in for the SQL Server instance the client talks to (no such class exists in SqlClient): its
' catalog of databases, the statements that act on the instance, and the translation of the T-SQL
' the program sends into SQLite's dialect. The catalog is the master database, a SQLite file in the
' program's Data folder mapping each database name to its data file; every database is a SQLite
' file, opened in WAL mode so that one connection can write while others hold open readers.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' The instance: catalog, instance statements and T-SQL translation.
    ''' </summary>
    Friend NotInheritable Class SqlInstance

        ''' <summary>
        ''' A statement translated for SQLite: its text, the text whose columns give the declared
        ''' types of a WITH CUBE result (or Nothing), the other databases it reads and the parameter
        ''' names it uses (lower case).
        ''' </summary>
        Friend Class Translation
            Friend Sql As String
            Friend TypesSql As String
            Friend ReadOnly Databases As New List(Of String)
            Friend ReadOnly Parameters As New List(Of String)
        End Class

        ''' <summary>A T-SQL bracketed name, each "]" in it doubled.</summary>
        Private Const Bracketed As String = "\[(?:[^\]]|\]\])+\]"
        Private Const NamePattern As String = "(" & Bracketed & "|\w+)"
        Private Shared ReadOnly mUse As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

#Region "Catalog"

        ''' <summary>
        ''' The Data folder beside the startup folder, as DatabaseEngine computes it, with '/' for
        ''' SQLite.
        ''' </summary>
        Private Shared Function DataFolder() As String
            Dim path As String = Global.System.Windows.Forms.Application.StartupPath
            Return (path.Substring(0, path.LastIndexOf("\") + 1) & "Data\").Replace("\", "/")
        End Function

        ''' <summary>
        ''' Opens a database file.
        ''' </summary>
        Friend Shared Function OpenFile(ByVal file As String) As SqliteConnection
            Dim connection As New SqliteConnection("Data Source=" & file & ";Journal Mode=WAL")
            connection.Open()
            Run(connection, "PRAGMA busy_timeout=60000; PRAGMA foreign_keys=ON")
            Return connection
        End Function

        ''' <summary>
        ''' Opens the master database, creating it on first use.
        ''' </summary>
        Private Shared Function Catalog() As SqliteConnection
            Directory.CreateDirectory(DataFolder())
            Dim connection As SqliteConnection = OpenFile(DataFolder() & "master.mdf")
            Run(connection, "CREATE TABLE IF NOT EXISTS sysdatabases (name varchar(128) NOT NULL PRIMARY KEY COLLATE NOCASE, filename varchar(260) NOT NULL)")
            Return connection
        End Function

        ''' <summary>
        ''' The data file of a database, or Nothing when the instance has none of that name.
        ''' </summary>
        Friend Shared Function FileOf(ByVal database As String) As String
            Using connection As SqliteConnection = Catalog()
                If String.Equals(database, "master", StringComparison.OrdinalIgnoreCase) Then Return DataFolder() & "master.mdf"
                Dim file As Object = Scalar(connection, "SELECT filename FROM sysdatabases WHERE name = @p0", database)
                Return If(file Is Nothing, Nothing, CStr(file))
            End Using
        End Function

        ''' <summary>
        ''' The log file the instance keeps beside a database's data file.
        ''' </summary>
        Private Shared Function LogOf(ByVal database As String, ByVal file As String) As String
            Return Path.Combine(Path.GetDirectoryName(file), database & "_log.ldf")
        End Function

        ''' <summary>
        ''' Counts the open connections to each database.
        ''' </summary>
        Friend Shared Sub Use(ByVal database As String, ByVal delta As Integer)
            SyncLock mUse
                Dim count As Integer = 0
                mUse.TryGetValue(database, count)
                mUse(database) = count + delta
            End SyncLock
        End Sub

        ''' <summary>
        ''' True while a connection to the database is open.
        ''' </summary>
        Private Shared Function InUse(ByVal database As String) As Boolean
            SyncLock mUse
                Dim count As Integer = 0
                Return mUse.TryGetValue(database, count) AndAlso count > 0
            End SyncLock
        End Function

        ''' <summary>
        ''' Registers a data file under a name and creates its log file, as CREATE DATABASE ... FOR
        ''' ATTACH and sp_attach_single_file_db do.
        ''' </summary>
        Private Shared Sub Attach(ByVal database As String, ByVal file As String)
            file = Path.GetFullPath(file.Replace("\", "/"))
            If FileOf(database) IsNot Nothing Then Throw New SqlException(1801, "Database '" & database & "' already exists. Choose a different database name.")
            If Not IO.File.Exists(file) Then Throw New SqlException(5120, "Unable to open the physical file """ & file & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
            Dim header(15) As Byte
            Using stream As FileStream = IO.File.OpenRead(file)
                stream.Read(header, 0, 16)
            End Using
            If Text.Encoding.ASCII.GetString(header) <> "SQLite format 3" & ChrW(0) Then Throw New SqlException(5172, "The header for file '" & file & "' is not a valid database file header.")
            Using connection As SqliteConnection = Catalog()
                Run(connection, "INSERT INTO sysdatabases VALUES(@p0, @p1)", database, file)
            End Using
            If Not IO.File.Exists(LogOf(database, file)) Then IO.File.Create(LogOf(database, file)).Close()
        End Sub

        ''' <summary>
        ''' Removes a database from the catalog, leaving its files (sp_detach_db); with drop, deletes
        ''' the files as well (DROP DATABASE).
        ''' </summary>
        Private Shared Sub Remove(ByVal database As String, ByVal drop As Boolean)
            Dim file As String = FileOf(database)
            If file Is Nothing And drop Then Throw New SqlException(3701, "Cannot drop the database '" & database & "', because it does not exist or you do not have permission.")
            If file Is Nothing Then Throw New SqlException(15010, "The database '" & database & "' does not exist. Supply a valid database name.")
            If InUse(database) And drop Then Throw New SqlException(3702, "Cannot drop database """ & database & """ because it is currently in use.")
            If InUse(database) Then Throw New SqlException(3703, "Cannot detach the database '" & database & "' because it is currently in use.")
            Using connection As SqliteConnection = Catalog()
                Run(connection, "DELETE FROM sysdatabases WHERE name = @p0", database)
            End Using
            If drop Then
                For Each name As String In New String() {file, file & "-wal", file & "-shm", LogOf(database, file)}
                    IO.File.Delete(name)
                Next
            End If
        End Sub

#End Region

#Region "Instance statements"

        ''' <summary>
        ''' Carries out a statement that acts on the instance or on a table's storage, returning False
        ''' for any other statement: CREATE DATABASE ... FOR ATTACH, DROP DATABASE, the procedures
        ''' (sp_attach_single_file_db, sp_detach_db; the login and role procedures have nothing to act
        ''' on), DBCC CHECKIDENT and TRUNCATE TABLE.
        ''' </summary>
        Friend Shared Function Execute(ByVal connection As SqlConnection, ByVal sql As String, ByVal parameters As SqlParameterCollection) As Boolean
            Dim options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Dim m As Match = Regex.Match(sql, "^\s*CREATE\s+DATABASE\s+" & NamePattern & "\s+ON\s*\(\s*FILENAME\s*=\s*N?'((?:[^']|'')*)'\s*\)\s*FOR\s+ATTACH\s*;?\s*$", options)
            If m.Success Then
                Attach(Unquote(m.Groups(1).Value), m.Groups(2).Value.Replace("''", "'"))
                Return True
            End If
            m = Regex.Match(sql, "^\s*DROP\s+DATABASE\s+" & NamePattern & "\s*;?\s*$", options)
            If m.Success Then
                Remove(Unquote(m.Groups(1).Value), True)
                Return True
            End If
            m = Regex.Match(sql, "^\s*DBCC\s+CHECKIDENT\s*\(\s*N?'((?:[^']|'')*)'\s*,\s*RESEED\s*,\s*(-?\d+)\s*\)\s*;?\s*$", options)
            If m.Success Then
                Reseed(connection.Inner, Unquote(m.Groups(1).Value.Replace("''", "'")), CLng(m.Groups(2).Value))
                Return True
            End If
            m = Regex.Match(sql, "^\s*TRUNCATE\s+TABLE\s+" & NamePattern & "\s*;?\s*$", options)
            If m.Success Then
                Dim table As String = Unquote(m.Groups(1).Value)
                Run(connection.Inner, "DELETE FROM [" & table & "]")
                If Scalar(connection.Inner, "SELECT count(*) FROM sqlite_master WHERE name = 'sqlite_sequence'") > 0 Then
                    Run(connection.Inner, "DELETE FROM sqlite_sequence WHERE name = @p0 COLLATE NOCASE", table)
                End If
                Return True
            End If
            m = Regex.Match(sql, "^\s*EXEC(?:UTE)?\s+(\S+)(.*)$", options)
            If Not m.Success Then Return False
            Dim procedure As String = Unquote(Regex.Replace(m.Groups(1).Value, "^.*\.", ""))
            Dim args As New List(Of String)
            For Each arg As Match In Regex.Matches(m.Groups(2).Value, "(?:@\w+\s*=\s*)?(N?'(?:[^']|'')*'|@\w+|[^,\s]+)")
                Dim value As String = arg.Groups(1).Value
                If value.StartsWith("@") Then
                    Dim parameter As SqlParameter = parameters.Find(value)
                    If parameter Is Nothing Then Throw New SqlException(137, "Must declare the scalar variable """ & value & """.")
                    value = CStr(parameter.Bound(sql))
                ElseIf value.EndsWith("'") Then
                    value = value.Substring(value.IndexOf("'") + 1, value.Length - value.IndexOf("'") - 2).Replace("''", "'")
                End If
                args.Add(value)
            Next
            Select Case procedure.ToLowerInvariant()
                Case "sp_attach_single_file_db"
                    Attach(args(0), args(1))
                Case "sp_detach_db"
                    Remove(args(0), False)
                Case "sp_grantlogin", "sp_addsrvrolemember", "sp_grantdbaccess", "sp_addrolemember"
                Case Else
                    Throw New SqlException(2812, "Could not find stored procedure '" & procedure & "'.")
            End Select
            Return True
        End Function

        ''' <summary>
        ''' DBCC CHECKIDENT RESEED: as on SQL Server, the next identity is value + 1 once the table
        ''' has held rows since it was made or truncated, else value itself. An identity column is an
        ''' INTEGER PRIMARY KEY AUTOINCREMENT, whose counter SQLite keeps in sqlite_sequence.
        ''' </summary>
        Private Shared Sub Reseed(ByVal connection As SqliteConnection, ByVal table As String, ByVal value As Long)
            Dim name As Object = Scalar(connection, "SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE AND sql LIKE '%AUTOINCREMENT%'", table)
            If name Is Nothing Then Throw New SqlException(7997, "'" & table & "' does not contain an identity column.")
            If Scalar(connection, "SELECT count(*) FROM sqlite_sequence WHERE name = @p0", name) > 0 Then
                Run(connection, "UPDATE sqlite_sequence SET seq = @p1 WHERE name = @p0", name, value)
            Else
                Run(connection, "INSERT INTO sqlite_sequence(name, seq) VALUES(@p0, @p1)", name, value - 1)
            End If
        End Sub

        ''' <summary>
        ''' Fills the session's sysfiles with the database's data and log files, under the logical
        ''' names of the study template.
        ''' </summary>
        Friend Shared Sub SysFiles(ByVal connection As SqlConnection)
            Run(connection.Inner, "CREATE TEMP TABLE IF NOT EXISTS sysfiles (name varchar(128), filename nchar(260))")
            Run(connection.Inner, "DELETE FROM temp.sysfiles")
            Run(connection.Inner, "INSERT INTO temp.sysfiles VALUES('LTAS_Study_Data', @p0), ('LTAS_Study_log', @p1)", _
                connection.File, LogOf(connection.Database, connection.File))
        End Sub

        ''' <summary>
        ''' Runs a statement with positional parameters @p0, @p1, ...
        ''' </summary>
        Friend Shared Sub Run(ByVal connection As SqliteConnection, ByVal sql As String, ByVal ParamArray args As Object())
            Using command As SqliteCommand = Bound(connection, sql, args)
                Try
                    command.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw New SqlException(ex)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' The first value a query returns, or Nothing.
        ''' </summary>
        Private Shared Function Scalar(ByVal connection As SqliteConnection, ByVal sql As String, ByVal ParamArray args As Object()) As Object
            Using command As SqliteCommand = Bound(connection, sql, args)
                Dim value As Object = command.ExecuteScalar()
                Return If(TypeOf value Is DBNull, Nothing, value)
            End Using
        End Function

        ''' <summary>
        ''' A command with positional parameters.
        ''' </summary>
        Private Shared Function Bound(ByVal connection As SqliteConnection, ByVal sql As String, ByVal args As Object()) As SqliteCommand
            Dim command As New SqliteCommand(sql, connection)
            For i As Integer = 0 To args.Length - 1
                command.Parameters.Add(New SqliteParameter("@p" & i, args(i)))
            Next
            Return command
        End Function

        ''' <summary>
        ''' A name without its brackets.
        ''' </summary>
        Private Shared Function Unquote(ByVal name As String) As String
            If name.StartsWith("[") And name.EndsWith("]") Then Return name.Substring(1, name.Length - 2).Replace("]]", "]")
            Return name
        End Function

        ''' <summary>
        ''' A name as SQLite takes any name: in double quotes, each '"' doubled.
        ''' </summary>
        Friend Shared Function Quote(ByVal name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

#End Region

#Region "Translation"

        ''' <summary>
        ''' Translates T-SQL where SQLite differs: WITH CUBE, names in other databases ([db]..[t],
        ''' db.dbo.t) and the dbo schema, ISNULL, GETDATE(), ON [PRIMARY], CONVERT, DATEDIFF(day),
        ''' N'' literals; parameter names become lower case, as SQL Server matches them.
        ''' </summary>
        Friend Shared Function Translate(ByVal sql As String, ByVal database As String) As Translation
            Dim result As New Translation
            Dim literals As New List(Of String)
            ' String literals are set aside so nothing below rewrites their text; a quote inside a
            ' bracketed name starts none.
            Dim masked As String = Regex.Replace(sql, Bracketed & "|(?<!\w)N?'(?:[^']|'')*'", _
                Function(m As Match)
                    If m.Value.StartsWith("[") Then Return m.Value
                    literals.Add(m.Value.Substring(m.Value.IndexOf("'")))
                    Return ChrW(1) & (literals.Count - 1) & ChrW(1)
                End Function)
            If Regex.IsMatch(masked, "\bWITH\s+CUBE\b", RegexOptions.IgnoreCase) Then
                Dim plain As String = Nothing
                masked = Cube(masked, plain)
                result.TypesSql = Rewrite(plain, database, literals, result)
            End If
            result.Sql = Rewrite(masked, database, literals, result)
            Return result
        End Function

        ''' <summary>
        ''' Rewrites the T-SQL of a statement whose literals are set aside, then puts them back.
        ''' </summary>
        Private Shared Function Rewrite(ByVal sql As String, ByVal database As String, ByVal literals As List(Of String), ByVal result As Translation) As String
            Dim options As RegexOptions = RegexOptions.IgnoreCase
            sql = Regex.Replace(sql, "(" & Bracketed & "|\b[A-Za-z_]\w*)\s*\.\s*(?:\[dbo\]|dbo)?\s*\.\s*(?=[\[A-Za-z_])", _
                Function(m As Match)
                    Dim other As String = Unquote(m.Groups(1).Value)
                    If String.Equals(other, database, StringComparison.OrdinalIgnoreCase) Then Return "main."
                    If Not result.Databases.Contains(other) Then result.Databases.Add(other)
                    Return Quote(other) & "."
                End Function, options)
            sql = Regex.Replace(sql, "(?:\[dbo\]|\bdbo)\s*\.\s*", "", options)
            sql = Regex.Replace(sql, "\bISNULL\s*\(", "IFNULL(", options)
            sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "datetime('now','localtime')", options)
            sql = Regex.Replace(sql, "\bON\s+\[PRIMARY\]", "", options)
            sql = Calls(sql, "CONVERT", Function(a As List(Of String)) "CAST(" & a(1) & " AS " & a(0) & ")")
            sql = Calls(sql, "DATEDIFF", _
                Function(a As List(Of String))
                    If Not Regex.IsMatch(a(0), "^\[?(day|dd|d)\]?$", options) Then Return "DATEDIFF(" & String.Join(", ", a.ToArray()) & ")"
                    Return "CAST(julianday(date(" & a(2) & ")) - julianday(date(" & a(1) & ")) AS INTEGER)"
                End Function)
            sql = Regex.Replace(sql, "(?<!@)@\w+", _
                Function(m As Match)
                    Dim parameter As String = m.Value.ToLowerInvariant()
                    If Not result.Parameters.Contains(parameter) Then result.Parameters.Add(parameter)
                    Return parameter
                End Function)
            ' SQLite has no "]]" in brackets: a name holding "]" is handed on in double quotes.
            sql = Regex.Replace(sql, Bracketed, Function(m As Match) If(m.Value.Contains("]]"), Quote(Unquote(m.Value)), m.Value))
            Return Regex.Replace(sql, ChrW(1) & "(\d+)" & ChrW(1), Function(m As Match) literals(CInt(m.Groups(1).Value)))
        End Function

        ''' <summary>
        ''' GROUP BY g1, ..., gn WITH CUBE: every grouping set at once, by joining each row to the
        ''' numbers 0 .. 2^n - 1 and grouping on the number and on each gk kept where its bit is set,
        ''' NULL where it is rolled up. Select items that are grouping columns take the same masked
        ''' form, and ORDER BY terms naming them sort by their column. plain returns the query grouped
        ''' without CUBE, whose columns give the declared types.
        ''' </summary>
        Private Shared Function Cube(ByVal sql As String, ByRef plain As String) As String
            Dim selectEnd As Integer = Regex.Match(sql, "^\s*SELECT\s", RegexOptions.IgnoreCase).Length
            Dim fromAt As Match = TopLevel(sql, "FROM", selectEnd)
            Dim whereAt As Match = TopLevel(sql, "WHERE", fromAt.Index)
            Dim groupAt As Match = TopLevel(sql, "GROUP\s+BY", fromAt.Index)
            Dim cubeAt As Match = TopLevel(sql, "WITH\s+CUBE", groupAt.Index)
            Dim orderAt As Match = TopLevel(sql, "ORDER\s+BY", cubeAt.Index)
            Dim items As List(Of String) = SplitTop(sql.Substring(selectEnd, fromAt.Index - selectEnd))
            Dim fromPart As String = sql.Substring(fromAt.Index, If(whereAt Is Nothing, groupAt.Index, whereAt.Index) - fromAt.Index)
            Dim wherePart As String = If(whereAt Is Nothing, "", sql.Substring(whereAt.Index, groupAt.Index - whereAt.Index))
            Dim groups As List(Of String) = SplitTop(sql.Substring(groupAt.Index + groupAt.Length, cubeAt.Index - groupAt.Index - groupAt.Length))
            Dim masks As New List(Of String)
            For k As Integer = 0 To groups.Count - 1
                masks.Add("CASE WHEN cube_sets.cube_set & " & (1 << k) & " THEN " & groups(k) & " END")
            Next
            Dim columns As New List(Of String)
            Dim exprs As New List(Of String)
            For Each item As String In items
                Dim m As Match = Regex.Match(item, "^(.*?)\s+AS\s+" & NamePattern & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim expr As String = If(m.Success, m.Groups(1).Value, item)
                Dim k As Integer = groups.FindIndex(Function(g As String) Key(g) = Key(expr))
                exprs.Add(Key(expr))
                If k < 0 Then
                    columns.Add(item)
                Else
                    columns.Add(masks(k) & " AS " & If(m.Success, m.Groups(2).Value, "[" & Unquote(expr.Substring(expr.LastIndexOf(".") + 1)).Replace("]", "]]") & "]"))
                End If
            Next
            Dim orders As New List(Of String)
            If orderAt IsNot Nothing Then
                For Each term As String In SplitTop(sql.Substring(orderAt.Index + orderAt.Length))
                    Dim m As Match = Regex.Match(term, "^(.*?)(\s+(?:ASC|DESC))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Dim ordinal As Integer = exprs.IndexOf(Key(m.Groups(1).Value))
                    Dim k As Integer = groups.FindIndex(Function(g As String) Key(g) = Key(m.Groups(1).Value))
                    If ordinal >= 0 Then
                        orders.Add((ordinal + 1) & m.Groups(2).Value)
                    ElseIf k >= 0 Then
                        orders.Add(masks(k) & m.Groups(2).Value)
                    Else
                        orders.Add(term)
                    End If
                Next
            End If
            plain = "SELECT " & String.Join(", ", items.ToArray()) & " " & fromPart & wherePart & " GROUP BY " & String.Join(", ", groups.ToArray())
            Return "WITH RECURSIVE cube_sets(cube_set) AS (SELECT 0 UNION ALL SELECT cube_set + 1 FROM cube_sets WHERE cube_set < " & ((1 << groups.Count) - 1) & ") " & _
                "SELECT " & String.Join(", ", columns.ToArray()) & " " & fromPart & " CROSS JOIN cube_sets " & wherePart & _
                " GROUP BY cube_sets.cube_set, " & String.Join(", ", masks.ToArray()) & _
                If(orders.Count > 0, " ORDER BY " & String.Join(", ", orders.ToArray()), "")
        End Function

        ''' <summary>
        ''' An expression compared without case or white space.
        ''' </summary>
        Private Shared Function Key(ByVal expr As String) As String
            Return Regex.Replace(expr, "\s+", "").ToLowerInvariant()
        End Function

        ''' <summary>
        ''' Rewrites each call of a function, inner calls first, from its arguments.
        ''' </summary>
        Private Shared Function Calls(ByVal sql As String, ByVal name As String, ByVal make As Func(Of List(Of String), String)) As String
            Dim finder As New Regex("\b" & name & "\s*\(", RegexOptions.IgnoreCase)
            Dim m As Match = finder.Match(sql)
            While m.Success
                Dim depth As Integer() = Depths(sql)
                Dim open As Integer = m.Index + m.Length - 1
                Dim close As Integer = open + 1
                While sql(close) <> ")"c OrElse depth(close) <> depth(open)
                    close += 1
                End While
                Dim args As List(Of String) = SplitTop(sql.Substring(open + 1, close - open - 1))
                For i As Integer = 0 To args.Count - 1
                    args(i) = Calls(args(i), name, make)
                Next
                Dim text As String = If(depth(m.Index) < 0, sql.Substring(m.Index, close + 1 - m.Index), make(args))
                sql = sql.Substring(0, m.Index) & text & sql.Substring(close + 1)
                m = finder.Match(sql, m.Index + text.Length)
            End While
            Return sql
        End Function

        ''' <summary>
        ''' The first match of a keyword outside parentheses and brackets at or after start, or
        ''' Nothing.
        ''' </summary>
        Private Shared Function TopLevel(ByVal sql As String, ByVal keyword As String, ByVal start As Integer) As Match
            Dim depth As Integer() = Depths(sql)
            For Each m As Match In Regex.Matches(sql, "\b" & keyword & "\b", RegexOptions.IgnoreCase)
                If m.Index >= start AndAlso depth(m.Index) = 0 Then Return m
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Splits a list at the commas outside parentheses and brackets.
        ''' </summary>
        Private Shared Function SplitTop(ByVal list As String) As List(Of String)
            Dim depth As Integer() = Depths(list)
            Dim parts As New List(Of String)
            Dim start As Integer = 0
            For i As Integer = 0 To list.Length
                If i = list.Length OrElse (list(i) = ","c AndAlso depth(i) = 0) Then
                    parts.Add(list.Substring(start, i - start).Trim())
                    start = i + 1
                End If
            Next
            Return parts
        End Function

        ''' <summary>
        ''' The parenthesis depth at each character (an opening and its closing parenthesis share
        ''' one), -1 inside [bracketed] names.
        ''' </summary>
        Private Shared Function Depths(ByVal sql As String) As Integer()
            Dim depth(sql.Length) As Integer
            Dim level As Integer = 0
            Dim i As Integer = 0
            While i < sql.Length
                If sql(i) = "["c Then
                    Do
                        depth(i) = -1
                        i += 1
                        If i < sql.Length AndAlso sql(i) = "]"c Then
                            depth(i) = -1
                            If i + 1 < sql.Length AndAlso sql(i + 1) = "]"c Then i += 1 Else Exit Do
                        End If
                    Loop While i < sql.Length
                Else
                    If sql(i) = "("c Then level += 1
                    depth(i) = level
                    If sql(i) = ")"c Then level -= 1
                End If
                i += 1
            End While
            Return depth
        End Function

#End Region

    End Class

End Namespace
