' Stand-in for the Jet database engine on SQLite: turns the Jet SQL that the suite sends into
' SQLite's dialect, finds the file that a Jet connection string (or a .udl file) names, and makes a
' database that doesn't exist yet from the schema script of the same name beside it.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Module JetSql

    ''' <summary>Dates are kept in this one form, so that comparing and ORDER BY work on them.</summary>
    Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly DateLit As New Regex("\G#[0-9/:.\- APMapm]+#")

    ''' <summary>One piece of SQL: S 'text', B [name], D #date#, W word, N number, O operator, " " space.</summary>
    Private Class Tok
        Public Kind As Char
        Public Text As String
        Sub New(ByVal k As Char, ByVal s As String)
            Kind = k
            Text = s
        End Sub
    End Class

#Region "Translating"

    ''' <summary>The SQLite form of one Jet statement (an ALTER TABLE may give several).</summary>
    Friend Function Translate(ByVal sql As String, ByVal con As SqliteConnection) As String
        Dim t As List(Of Tok) = Tokens(sql)
        For Each w As Tok In t
            If w.Kind = "D"c Then
                ' #M/D/YYYY H:M:S# is read month first, whatever the culture.
                w.Text = "'" & Date.Parse(w.Text.Trim("#"c), Inv).ToString(DateFormat, Inv) & "'"
                w.Kind = "S"c
            ElseIf w.Kind = "S"c AndAlso w.Text.StartsWith("""") AndAlso w.Text.Length > 1 Then
                w.Text = "'" & w.Text.Substring(1, w.Text.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
            End If
        Next
        Dim i As Integer = 0
        While i < t.Count
            Dim w As Tok = t(i)
            Select Case Up(t, i)
                Case "TRUE" : w.Text = "-1"
                Case "FALSE" : w.Text = "0"
                Case "@@IDENTITY" : w.Text = "last_insert_rowid()"
                Case "DISTINCTROW" : w.Text = "DISTINCT"
                Case "MID" : If Txt(t, NextTok(t, i)) = "(" Then w.Text = "substr"
                Case "LIKE"
                    ' Jet's wildcards * and ? are SQLite's % and _.
                    Dim p As Integer = NextTok(t, i)
                    If Kind(t, p) = "S"c Then t(p).Text = t(p).Text.Replace("*"c, "%"c).Replace("?"c, "_"c)
                Case "ALL", "ANY", "SOME"
                    ' x <> ALL (SELECT ...) is x NOT IN (...), x = ANY (SELECT ...) is x IN (...).
                    Dim p As Integer = PrevTok(t, i)
                    If Txt(t, NextTok(t, i)) = "(" AndAlso (Txt(t, p) = "<>" OrElse Txt(t, p) = "=") Then
                        t(p).Text = If(t(p).Text = "<>", "NOT", "")
                        w.Text = "IN"
                    End If
                Case "TOP" : TopToLimit(t, i)
            End Select
            If w.Text = "&" Then
                w.Text = "||"
            ElseIf w.Text = "+" AndAlso (Kind(t, PrevTok(t, i)) = "S"c OrElse Kind(t, NextTok(t, i)) = "S"c) Then
                w.Text = "||"
            End If
            i += 1
        End While

        Dim first As Integer = NextTok(t, -1)
        Select Case Up(t, first)
            Case "CREATE" : CreateDdl(t)
            Case "ALTER" : Return AlterTable(t, con)
            Case "UPDATE" : Return UpdateJoin(t)
            Case "DELETE"
                ' DELETE * FROM x and DELETE x.* FROM x
                i = NextTok(t, first)
                Do While i < t.Count AndAlso Up(t, i) <> "FROM"
                    t(i).Text = ""
                    i += 1
                Loop
        End Select
        Return Join(t, 0, t.Count)
    End Function

    ''' <summary>SELECT TOP n ... becomes SELECT ... LIMIT n at the end of that SELECT; TOP n PERCENT is dropped.</summary>
    Private Sub TopToLimit(ByVal t As List(Of Tok), ByVal i As Integer)
        Dim n As Integer = NextTok(t, i)
        If Not {"SELECT", "DISTINCT", "ALL"}.Contains(Up(t, PrevTok(t, i))) OrElse Kind(t, n) <> "N"c Then Return
        Dim limit As String = " LIMIT " & t(n).Text
        t(i).Text = ""
        t(n).Text = ""
        Dim p As Integer = NextTok(t, n)
        If Up(t, p) = "PERCENT" Then
            t(p).Text = ""
            limit = ""
        End If
        Dim depth As Integer = 0
        Dim e As Integer = i
        Do While e < t.Count
            If t(e).Text = "(" Then depth += 1
            If t(e).Text = ")" Then depth -= 1
            If depth < 0 Then Exit Do
            e += 1
        Loop
        If e = t.Count Then
            Do While e > 0 AndAlso (t(e - 1).Kind = " "c OrElse t(e - 1).Text = ";" OrElse t(e - 1).Text = "")
                e -= 1
            Loop
        End If
        t.Insert(e, New Tok(" "c, limit))
    End Sub

    ''' <summary>CREATE TABLE with Jet's types; CREATE INDEX under a name that is unique in the file.</summary>
    Private Sub CreateDdl(ByVal t As List(Of Tok))
        Dim i As Integer = NextTok(t, NextTok(t, -1))
        If Up(t, i) = "UNIQUE" Then i = NextTok(t, i)
        If Up(t, i) = "INDEX" Then
            ' Jet names an index per table, SQLite per file: the table's name goes in front.
            Dim n As Integer = NextTok(t, i)
            Dim tb As Integer = NextTok(t, NextTok(t, n))
            t(n).Text = "[" & Bare(Txt(t, tb)) & "_" & Bare(t(n).Text) & "]"
        ElseIf Up(t, i) = "TABLE" Then
            Do While i < t.Count AndAlso t(i).Text <> "("
                i += 1
            Loop
            Dim keyFree As Boolean = Not Join(t, 0, t.Count).ToUpperInvariant().Contains("PRIMARY KEY")
            For Each d As Integer() In SplitList(t, i + 1)
                If Not {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}.Contains(Up(t, NextTok(t, d(0) - 1))) Then
                    ColumnDef(t, d(0), d(1), keyFree, False)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rewrites one column definition in place: COUNTER (and IDENTITY) become SQLite's autoincrement
    ''' key, MEMO the text type LONGTEXT, DEFAULT YES/NO -1/0, a Yes/No field starts as No; text
    ''' compares without case, as in Jet.
    ''' </summary>
    Private Sub ColumnDef(ByVal t As List(Of Tok), ByVal a As Integer, ByVal b As Integer, ByVal keyFree As Boolean, ByVal adding As Boolean)
        Dim ty As Integer = NextTok(t, NextTok(t, a - 1))
        If ty >= b Then Return
        Dim auto As Boolean = False
        Select Case Up(t, ty)
            Case "COUNTER", "AUTOINCREMENT"
                t(ty).Text = "INTEGER"
                auto = True
                DropGroup(t, ty)
            Case "MEMO", "LONGCHAR", "NOTE", "NTEXT"
                t(ty).Text = "LONGTEXT"
        End Select
        Dim isText As Boolean = DeclaredType(t(ty).Text) Is GetType(String)
        ' A Jet Yes/No field holds No, never Null, until it is set.
        Dim isBool As Boolean = DeclaredType(t(ty).Text) Is GetType(Boolean)
        Dim key As Integer = -1
        Dim last As Integer = ty
        For i As Integer = ty + 1 To b - 1
            If t(i).Kind <> " "c Then last = i
            Select Case Up(t, i)
                Case "IDENTITY"
                    auto = True
                    t(i).Text = ""
                    DropGroup(t, i)
                Case "YES", "ON" : If Up(t, PrevTok(t, i)) = "DEFAULT" Then t(i).Text = "-1"
                Case "NO", "OFF" : If Up(t, PrevTok(t, i)) = "DEFAULT" Then t(i).Text = "0"
                Case "KEY" : key = i
                Case "DEFAULT" : isBool = False
                Case "NOT"
                    ' SQLite adds no NOT NULL column to a table that exists.
                    If adding AndAlso Up(t, NextTok(t, i)) = "NULL" Then
                        t(NextTok(t, i)).Text = ""
                        t(i).Text = ""
                    End If
            End Select
        Next
        If auto AndAlso key >= 0 Then t(key).Text &= " AUTOINCREMENT"
        If auto AndAlso key < 0 AndAlso keyFree Then t(last).Text &= " PRIMARY KEY AUTOINCREMENT"
        If isText Then t(last).Text &= " COLLATE NOCASE"
        If isBool Then t(last).Text &= " DEFAULT 0"
    End Sub

    ''' <summary>ALTER TABLE t ADD [COLUMN] a, b / DROP [COLUMN] a / ALTER [COLUMN] a type.</summary>
    Private Function AlterTable(ByVal t As List(Of Tok), ByVal con As SqliteConnection) As String
        Dim tb As Integer = NextTok(t, NextTok(t, NextTok(t, -1)))
        Dim op As Integer = NextTok(t, tb)
        Dim c As Integer = NextTok(t, op)
        If Up(t, c) = "COLUMN" Then c = NextTok(t, c)
        Dim head As String = "ALTER TABLE " & t(tb).Text
        Dim sb As New StringBuilder
        ' SQLite adds no constraint to a table that exists: the statement does nothing.
        If {"CONSTRAINT", "PRIMARY", "FOREIGN", "UNIQUE"}.Contains(Up(t, c)) Then Return "SELECT 0 WHERE 0"
        Select Case Up(t, op)
            Case "ADD"
                For Each d As Integer() In SplitList(t, c)
                    ColumnDef(t, d(0), d(1), False, True)
                    sb.Append(head).Append(" ADD COLUMN ").Append(Join(t, d(0), d(1))).Append(";"c)
                Next
            Case "DROP"
                For Each d As Integer() In SplitList(t, c)
                    sb.Append(head).Append(" DROP COLUMN ").Append(Join(t, d(0), d(1))).Append(";"c)
                Next
            Case "ALTER"
                AlterColumn(t, Bare(t(tb).Text), c, con)
                Return "SELECT 0 WHERE 0"
        End Select
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' SQLite keeps a column's declared type only in the CREATE TABLE text of the file's schema, so
    ''' ALTER COLUMN writes the new type there and counts the schema version up.
    ''' </summary>
    Private Sub AlterColumn(ByVal t As List(Of Tok), ByVal table As String, ByVal c As Integer, ByVal con As SqliteConnection)
        Dim d As Integer() = SplitList(t, c)(0)
        ColumnDef(t, d(0), d(1), False, True)
        Dim ty As Integer = NextTok(t, c)
        Dim e As Integer = ty + 1
        If Txt(t, NextTok(t, ty)) = "(" Then e = t.FindIndex(NextTok(t, ty), Function(x) x.Text = ")") + 1
        Dim newType As String = Join(t, ty, e)
        Using q As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type='table' AND name=@n COLLATE NOCASE", con)
            q.Parameters.AddWithValue("@n", table)
            Dim old As String = CStr(q.ExecuteScalar())
            Dim rx As New Regex("([(,]\s*\[?" & Regex.Escape(Bare(t(c).Text)) & "\]?\s+)([A-Za-z]+(\s*\([^)]*\))?)", RegexOptions.IgnoreCase)
            q.CommandText = "PRAGMA schema_version"
            Dim version As Long = CLng(q.ExecuteScalar())
            q.CommandText = "PRAGMA writable_schema=ON"
            q.ExecuteNonQuery()
            q.CommandText = "UPDATE sqlite_master SET sql=@s WHERE type='table' AND name=@n COLLATE NOCASE"
            q.Parameters.AddWithValue("@s", rx.Replace(old, "${1}" & newType, 1))
            q.ExecuteNonQuery()
            q.CommandText = "PRAGMA schema_version=" & (version + 1).ToString(Inv)
            q.ExecuteNonQuery()
            q.CommandText = "PRAGMA writable_schema=OFF"
            q.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' UPDATE a INNER JOIN b ON c SET b.x = v WHERE w becomes UPDATE b SET x = v FROM a WHERE (c) AND (w);
    ''' in any UPDATE, SET names the column without its table.
    ''' </summary>
    Private Function UpdateJoin(ByVal t As List(Of Tok)) As String
        Dim u As Integer = NextTok(t, -1)
        Dim j As Integer = -1, o As Integer = -1, s As Integer = -1, w As Integer = t.Count
        Dim depth As Integer = 0
        For i As Integer = 0 To t.Count - 1
            If t(i).Text = "(" Then depth += 1
            If t(i).Text = ")" Then depth -= 1
            If depth <> 0 Then Continue For
            Select Case Up(t, i)
                Case "INNER", "LEFT", "RIGHT" : If j < 0 AndAlso s < 0 Then j = i
                Case "ON" : If o < 0 AndAlso s < 0 Then o = i
                Case "SET" : If s < 0 Then s = i
                Case "WHERE" : If s >= 0 AndAlso w = t.Count Then w = i
            End Select
        Next
        If s < 0 Then Return Join(t, 0, t.Count)
        Dim target As String = ""
        depth = 0
        For i As Integer = s + 1 To w - 1
            If t(i).Text = "(" Then depth += 1
            If t(i).Text = ")" Then depth -= 1
            Dim p As Integer = PrevTok(t, i)
            If depth = 0 AndAlso Txt(t, NextTok(t, i)) = "." AndAlso (p = s OrElse Txt(t, p) = ",") Then
                If target = "" Then target = Bare(t(i).Text)
                t(NextTok(t, i)).Text = ""
                t(i).Text = ""
            End If
        Next
        If j < 0 OrElse o < 0 Then Return Join(t, 0, t.Count)
        Dim a As String = Join(t, u + 1, j).Trim()
        Dim jn As Integer = j
        Do While Up(t, jn) <> "JOIN"
            jn = NextTok(t, jn)
        Loop
        Dim b As String = Join(t, jn + 1, o).Trim()
        If target <> "" AndAlso Not String.Equals(LastWord(b), target, StringComparison.OrdinalIgnoreCase) Then
            Dim x As String = a
            a = b
            b = x
        End If
        Dim where As String = Join(t, w + 1, t.Count).Trim().TrimEnd(";"c)
        Return "UPDATE " & b & " SET " & Join(t, s + 1, w).Trim() & " FROM " & a &
               " WHERE (" & Join(t, o + 1, s).Trim() & ")" & If(where = "", "", " AND (" & where & ")")
    End Function

    ''' <summary>The items of a list at this bracket level, as {first, past last} token indexes.</summary>
    Private Function SplitList(ByVal t As List(Of Tok), ByVal start As Integer) As List(Of Integer())
        Dim l As New List(Of Integer())
        Dim depth As Integer = 0
        Dim a As Integer = start
        For i As Integer = start To t.Count
            Dim s As String = If(i < t.Count, t(i).Text, ";")
            If s = "(" Then depth += 1
            If s = ")" Then depth -= 1
            If (depth = 0 AndAlso (s = "," OrElse s = ";")) OrElse depth < 0 Then
                l.Add({a, i})
                a = i + 1
                If s <> "," Then Exit For
            End If
        Next
        Return l
    End Function

#End Region

#Region "Tokens"

    Private Function Tokens(ByVal sql As String) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim j As Integer = i + 1
            Dim k As Char = "O"c
            If Char.IsWhiteSpace(c) Then
                While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                    j += 1
                End While
                k = " "c
            ElseIf c = "'"c OrElse c = """"c Then
                ' A doubled quote stays inside the text.
                Do While j < sql.Length
                    If sql(j) <> c Then
                        j += 1
                    ElseIf j + 1 < sql.Length AndAlso sql(j + 1) = c Then
                        j += 2
                    Else
                        j += 1
                        Exit Do
                    End If
                Loop
                k = "S"c
            ElseIf c = "["c Then
                j = sql.IndexOf("]"c, i) + 1
                If j = 0 Then j = sql.Length
                k = "B"c
            ElseIf c = "#"c AndAlso DateLit.IsMatch(sql, i) Then
                j = i + DateLit.Match(sql, i).Length
                k = "D"c
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c Then
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "@"c)
                    j += 1
                End While
                k = "W"c
            ElseIf Char.IsDigit(c) Then
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "."c)
                    j += 1
                End While
                k = "N"c
            ElseIf "<>!|".IndexOf(c) >= 0 AndAlso j < sql.Length AndAlso "<>=|".IndexOf(sql(j)) >= 0 Then
                j += 1
            End If
            l.Add(New Tok(k, sql.Substring(i, j - i)))
            i = j
        End While
        Return l
    End Function

    ''' <summary>The next token that is not space (or t.Count).</summary>
    Private Function NextTok(ByVal t As List(Of Tok), ByVal i As Integer) As Integer
        Do
            i += 1
        Loop While i < t.Count AndAlso (t(i).Kind = " "c OrElse t(i).Text = "")
        Return i
    End Function

    Private Function PrevTok(ByVal t As List(Of Tok), ByVal i As Integer) As Integer
        Do
            i -= 1
        Loop While i >= 0 AndAlso (t(i).Kind = " "c OrElse t(i).Text = "")
        Return i
    End Function

    Private Function Txt(ByVal t As List(Of Tok), ByVal i As Integer) As String
        Return If(i >= 0 AndAlso i < t.Count, t(i).Text, "")
    End Function

    Private Function Kind(ByVal t As List(Of Tok), ByVal i As Integer) As Char
        Return If(i >= 0 AndAlso i < t.Count, t(i).Kind, " "c)
    End Function

    Private Function Up(ByVal t As List(Of Tok), ByVal i As Integer) As String
        Return If(Kind(t, i) = "W"c, t(i).Text.ToUpperInvariant(), "")
    End Function

    ''' <summary>Blanks the bracketed group right after token i, as in COUNTER(1,1) or IDENTITY(1,1).</summary>
    Private Sub DropGroup(ByVal t As List(Of Tok), ByVal i As Integer)
        Dim p As Integer = NextTok(t, i)
        If Txt(t, p) <> "(" Then Return
        Do While p < t.Count
            Dim s As String = t(p).Text
            t(p).Text = ""
            If s = ")" Then Exit Do
            p += 1
        Loop
    End Sub

    Private Function Join(ByVal t As List(Of Tok), ByVal a As Integer, ByVal b As Integer) As String
        Dim sb As New StringBuilder
        For i As Integer = Math.Max(a, 0) To Math.Min(b, t.Count) - 1
            sb.Append(t(i).Text)
        Next
        Return sb.ToString()
    End Function

    Private Function Bare(ByVal name As String) As String
        Return name.Trim("["c, "]"c)
    End Function

    Private Function LastWord(ByVal s As String) As String
        Return Bare(s.Substring(s.LastIndexOf(" "c) + 1))
    End Function

#End Region

#Region "Types"

    Private ReadOnly Declared As (Prefix As String, Type As Type)() = {
        ("LONGBINARY", GetType(Byte())), ("BINARY", GetType(Byte())), ("VARBINARY", GetType(Byte())),
        ("IMAGE", GetType(Byte())), ("OLEOBJECT", GetType(Byte())), ("BLOB", GetType(Byte())),
        ("YESNO", GetType(Boolean)), ("BIT", GetType(Boolean)), ("LOGICAL", GetType(Boolean)), ("BOOL", GetType(Boolean)),
        ("BYTE", GetType(Byte)), ("TINYINT", GetType(Byte)),
        ("SHORT", GetType(Short)), ("SMALLINT", GetType(Short)),
        ("COUNTER", GetType(Integer)), ("AUTOINCREMENT", GetType(Integer)), ("INT", GetType(Integer)), ("LONG", GetType(Integer)),
        ("CURRENCY", GetType(Decimal)), ("MONEY", GetType(Decimal)), ("DEC", GetType(Decimal)), ("NUMERIC", GetType(Decimal)),
        ("SINGLE", GetType(Single)), ("REAL", GetType(Single)), ("FLOAT4", GetType(Single)),
        ("DOUBLE", GetType(Double)), ("FLOAT", GetType(Double)), ("NUMBER", GetType(Double)),
        ("DATE", GetType(Date)), ("TIME", GetType(Date))}

    ''' <summary>The type that Jet gives a column of this declared type; Nothing for an expression.</summary>
    Friend Function DeclaredType(ByVal decl As String) As Type
        Dim d As String = If(decl, "").ToUpperInvariant()
        If d = "" Then Return Nothing
        If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.StartsWith("MEMO") OrElse d.StartsWith("STRING") Then Return GetType(String)
        For Each p In Declared
            If d.StartsWith(p.Prefix) Then Return p.Type
        Next
        Return Nothing
    End Function

    ''' <summary>A value as SQLite gives it, in the type Jet gives (t Nothing: an expression).</summary>
    Friend Function ToJet(ByVal v As Object, ByVal t As Type) As Object
        If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
        Dim s As String = TryCast(v, String)
        If t Is Nothing Then
            ' Whole numbers come as Jet's Long, texts in the stored date form (MAX(Datum)) as dates.
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
            Dim d As Date
            If s IsNot Nothing AndAlso s.Length = DateFormat.Length AndAlso Date.TryParseExact(s, DateFormat, Inv, DateTimeStyles.None, d) Then Return d
            Return v
        End If
        If v.GetType() Is t Then Return v
        If s IsNot Nothing AndAlso t Is GetType(Date) Then Return Date.Parse(s, Inv)
        If s IsNot Nothing AndAlso s.Trim() = "" Then Return DBNull.Value
        If t Is GetType(String) Then Return Convert.ToString(v, Inv)
        Return Convert.ChangeType(v, t, Inv)
    End Function

#End Region

#Region "Transactions"

    ''' <summary>
    ''' The undo log of a transaction: the temporary table jet_undo and, for every table of the
    ''' file, temporary triggers (seen by this connection only) that add the statement undoing each
    ''' row inserted, updated or deleted.
    ''' </summary>
    Friend Sub UndoLogStart(ByVal con As SqliteConnection)
        Dim tables As New List(Of String)
        Using c As New SqliteCommand("SELECT name FROM main.sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%'", con), r As SqliteDataReader = c.ExecuteReader()
            While r.Read()
                tables.Add(r.GetString(0))
            End While
        End Using
        Dim sb As New StringBuilder("CREATE TEMP TABLE IF NOT EXISTS jet_undo (sql TEXT);")
        For Each tb As String In tables
            Dim cols As New List(Of String)
            Using c As New SqliteCommand("PRAGMA main.table_info(" & Quote(tb) & ")", con), r As SqliteDataReader = c.ExecuteReader()
                While r.Read()
                    cols.Add(Quote(r.GetString(1)))
                End While
            End Using
            Dim t As String = "main." & Quote(tb)
            Dim oldValues As String = String.Join("", cols.Select(Function(n) "||','||quote(OLD." & n & ")"))
            Dim oldSets As String = String.Join("", cols.Select(Function(n) "||" & Lit("," & n & "=") & "||quote(OLD." & n & ")"))
            sb.Append(Trigger("i", tb, "INSERT", Lit("DELETE FROM " & t & " WHERE rowid=") & "||NEW.rowid"))
            sb.Append(Trigger("d", tb, "DELETE", Lit("INSERT INTO " & t & " (rowid," & String.Join(",", cols) & ") VALUES (") & "||quote(OLD.rowid)" & oldValues & "||')'"))
            sb.Append(Trigger("u", tb, "UPDATE", Lit("UPDATE " & t & " SET rowid=") & "||quote(OLD.rowid)" & oldSets & "||' WHERE rowid='||NEW.rowid"))
        Next
        Using c As New SqliteCommand(sb.ToString(), con)
            c.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Trigger(ByVal kind As String, ByVal table As String, ByVal ev As String, ByVal undo As String) As String
        Return "CREATE TEMP TRIGGER " & Quote("jet_undo_" & kind & "_" & table) & " AFTER " & ev & " ON main." & Quote(table) &
               " BEGIN INSERT INTO jet_undo (sql) VALUES (" & undo & "); END;"
    End Function

    Private Function Quote(ByVal name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Private Function Lit(ByVal text As String) As String
        Return "'" & text.Replace("'", "''") & "'"
    End Function

    ''' <summary>Ends the undo log; undo runs its statements backwards first, in one short SQLite transaction.</summary>
    Friend Sub UndoLogEnd(ByVal con As SqliteConnection, ByVal undo As Boolean)
        Dim steps As New StringBuilder
        ' The log is emptied, not dropped: SQLite drops no table while a reader of the connection is open.
        Dim drop As New StringBuilder("DELETE FROM temp.jet_undo;")
        Using c As New SqliteCommand("SELECT sql FROM temp.jet_undo ORDER BY rowid DESC", con), r As SqliteDataReader = c.ExecuteReader()
            While undo AndAlso r.Read()
                steps.Append(r.GetString(0)).Append(";"c)
            End While
        End Using
        Using c As New SqliteCommand("SELECT name FROM temp.sqlite_master WHERE type='trigger' AND name LIKE 'jet_undo_%'", con), r As SqliteDataReader = c.ExecuteReader()
            While r.Read()
                drop.Append("DROP TRIGGER temp.").Append(Quote(r.GetString(0))).Append(";"c)
            End While
        End Using
        Using c As New SqliteCommand(drop.ToString(), con)
            c.ExecuteNonQuery()
        End Using
        If steps.Length = 0 Then Return
        ' A row deleted with the rows that refer to it comes back before them: the check waits for the end.
        Using tr As SqliteTransaction = con.BeginTransaction(IsolationLevel.Serializable), c As New SqliteCommand("PRAGMA defer_foreign_keys=ON;" & steps.ToString(), con)
            c.ExecuteNonQuery()
            tr.Commit()
        End Using
    End Sub

#End Region

#Region "Files"

    ''' <summary>
    ''' The database file that a Jet connection string names. "File Name = x.udl" takes the provider
    ''' string from that file. The password and the other keys are not used.
    ''' </summary>
    Friend Function DataFile(ByVal conString As String, ByRef provider As String) As String
        Dim keys As Dictionary(Of String, String) = ReadKeys(conString)
        If keys.ContainsKey("FILE NAME") Then
            ' A .udl file: [oledb], a comment line, then the provider string.
            For Each line As String In File.ReadAllLines(FixPath(keys("FILE NAME")))
                If line.Trim() <> "" AndAlso Not line.StartsWith("[") AndAlso Not line.StartsWith(";") Then
                    keys = ReadKeys(line)
                    Exit For
                End If
            Next
        End If
        provider = If(keys.ContainsKey("PROVIDER"), keys("PROVIDER"), "")
        Return If(keys.ContainsKey("DATA SOURCE"), FixPath(keys("DATA SOURCE")), "")
    End Function

    Private Function ReadKeys(ByVal conString As String) As Dictionary(Of String, String)
        Dim keys As New Dictionary(Of String, String)
        For Each part As String In conString.Split(";"c)
            Dim p As Integer = part.IndexOf("="c)
            If p > 0 Then keys(part.Substring(0, p).Trim().ToUpperInvariant()) = part.Substring(p + 1).Trim().Trim(""""c)
        Next
        Return keys
    End Function

    ''' <summary>
    ''' A Windows path as the code writes it, on this machine: / for \, and the file's own spelling
    ''' where only the case differs (ResiGO.mdb for ResiGo.mdb), since SQLite opens files natively.
    ''' </summary>
    Friend Function FixPath(ByVal path As String) As String
        If IO.Path.DirectorySeparatorChar = "/"c Then
            path = path.Replace("\"c, "/"c)
            While path.Contains("//")
                path = path.Replace("//", "/")
            End While
        End If
        Dim dir As String = IO.Path.GetDirectoryName(path)
        Dim name As String = IO.Path.GetFileName(path)
        If dir = "" Then dir = "."
        If Not Directory.Exists(dir) Then Return path
        For Each f As String In Directory.GetFiles(dir)
            If IO.Path.GetFileName(f) = name Then Return path
        Next
        For Each f As String In Directory.GetFiles(dir)
            If String.Equals(IO.Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase) Then Return IO.Path.Combine(IO.Path.GetDirectoryName(path), IO.Path.GetFileName(f))
        Next
        Return path
    End Function

    Friend Function OpenFile(ByVal file As String) As SqliteConnection
        Dim con As New SqliteConnection("Data Source=" & file & ";Version=3")
        con.Open()
        ' Jet enforces the relations that the schema declares.
        Using c As New SqliteCommand("PRAGMA foreign_keys=ON", con)
            c.ExecuteNonQuery()
        End Using
        Return con
    End Function

    ''' <summary>
    ''' A database that doesn't exist yet is made from the schema script of the same name beside it
    ''' (ResiGo.sql for ResiGo.mdb): Jet statements, each ended by a ;, lines starting -- left out.
    ''' </summary>
    Friend Sub CreateFromScript(ByVal file As String)
        Dim script As String = FixPath(IO.Path.ChangeExtension(file, ".sql"))
        If Not IO.File.Exists(script) Then Throw New OleDbException("Could not find file '" & file & "'.", Nothing)
        Try
            Using con As SqliteConnection = OpenFile(file), tr As SqliteTransaction = con.BeginTransaction()
                For Each s As String In Statements(IO.File.ReadAllText(script))
                    Using c As New SqliteCommand(Translate(s, con), con)
                        c.ExecuteNonQuery()
                    End Using
                Next
                tr.Commit()
            End Using
        Catch ex As Exception
            IO.File.Delete(file)
            Throw New OleDbException(IO.Path.GetFileName(script) & ": " & ex.Message, ex)
        End Try
    End Sub

    Private Function Statements(ByVal script As String) As List(Of String)
        Dim l As New List(Of String)
        Dim sb As New StringBuilder
        Dim quote As Char = ChrW(0)
        For Each line As String In script.Split({vbLf}, StringSplitOptions.None)
            If quote = ChrW(0) AndAlso line.TrimStart().StartsWith("--") Then Continue For
            For Each c As Char In line
                If quote <> ChrW(0) Then
                    If c = quote Then quote = ChrW(0)
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                ElseIf c = ";"c Then
                    If sb.ToString().Trim() <> "" Then l.Add(sb.ToString())
                    sb.Clear()
                    Continue For
                End If
                sb.Append(c)
            Next
            sb.Append(vbLf)
        Next
        If sb.ToString().Trim() <> "" Then l.Add(sb.ToString())
        Return l
    End Function

#End Region

End Module
