' SqlServerStandIn: the project's stand-in for SQL Server (a test/dev replacement, not the real server).
' StandInDatabase: the tables, kept in SQLite, and the stored procedures that the client code calls.
' Table and column names that arrive as values or parameter names are looked up in the schema and
' only the schema's own names go into SQL; values always go to SQLite as parameters.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

''' <summary>The SQL types the stand-in knows: int, varchar, bit, datetime, float, varbinary.</summary>
Public Enum ColKind
    Int
    Str
    Bit
    Dat
    Flt
    Bin
End Enum

Public Class ColumnDef
    Public Name As String
    Public Kind As ColKind
    ''' <summary>VARCHAR(n): n; 0 stands for (max), and is used for IMAGE too.</summary>
    Public MaxLen As Integer

    Public Sub New(name As String, kind As ColKind, maxLen As Integer)
        Me.Name = name
        Me.Kind = kind
        Me.MaxLen = maxLen
    End Sub

    Public Function Renamed(newName As String) As ColumnDef
        Return New ColumnDef(newName, Kind, MaxLen)
    End Function
End Class

Public Class TableDef
    Public Name As String
    Public Columns As New List(Of ColumnDef)

    ''' <summary>The column of that name, matched without regard to case, or Nothing.</summary>
    Public Function Column(name As String) As ColumnDef
        For Each c In Columns
            If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Key As ColumnDef
        Get
            Return Columns(0)
        End Get
    End Property
End Class

Public Class ResultSet
    Public Columns As New List(Of ColumnDef)
    Public Rows As New List(Of Object())
End Class

''' <summary>One RPC parameter as it arrived; Value is DBNull.Value for NULL.</summary>
Public Class ProcParam
    Public Name As String
    Public Value As Object = DBNull.Value
    Public IsOutput As Boolean
    ''' <summary>The raw TYPE_INFO and value, sent back unchanged for output parameters.</summary>
    Public TypeInfo As Byte()
    Public RawValue As Byte()
End Class

Public Class ProcResult
    Public ResultSets As New List(Of ResultSet)
    ''' <summary>Rows inserted, updated or deleted; -1 when the procedure only reads.</summary>
    Public RowsAffected As Integer = -1
    ''' <summary>The TDS command code of the write: &amp;HC3 insert, &amp;HC4 delete, &amp;HC5 update.</summary>
    Public CurCmd As Integer
End Class

''' <summary>A failed call; the session answers it with an ERROR token carrying Number and Message.</summary>
Public Class ProcException
    Inherits Exception
    Public ReadOnly Number As Integer

    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Class StandInDatabase

    Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private Const CmdInsert As Integer = &HC3
    Private Const CmdDelete As Integer = &HC4
    Private Const CmdUpdate As Integer = &HC5
    ''' <summary>Hungarian prefixes of parameter names; "blob" before "b".</summary>
    Private Shared ReadOnly Prefixes As String() = {"blob", "da", "i", "s", "b", "f"}

    Private ReadOnly conn As SqliteConnection
    Private ReadOnly gate As New Object
    Private ReadOnly tables As New Dictionary(Of String, TableDef)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(databaseFile As String, schemaFile As String)
        Dim isNew As Boolean = Not File.Exists(databaseFile)
        Dim schemaSql As String = Nothing
        If isNew Then schemaSql = File.ReadAllText(schemaFile, Encoding.UTF8)

        Dim csb As New SqliteConnectionStringBuilder()
        csb.DataSource = databaseFile
        conn = New SqliteConnection(csb.ConnectionString)
        conn.Open()
        If isNew Then
            Try
                Using tx = conn.BeginTransaction()
                    Using cmd As New SqliteCommand(schemaSql, conn, tx)
                        cmd.ExecuteNonQuery()
                    End Using
                    tx.Commit()
                End Using
            Catch
                conn.Close()
                File.Delete(databaseFile)
                Throw
            End Try
        End If
        LoadSchema()
    End Sub

    ''' <summary>Reads the tables and their declared column types from SQLite itself.</summary>
    Private Sub LoadSchema()
        Dim names As New List(Of String)
        Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%'", conn)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    names.Add(Convert.ToString(r.GetValue(0)))
                End While
            End Using
        End Using
        For Each name In names
            Dim t As New TableDef With {.Name = name}
            Using cmd As New SqliteCommand("PRAGMA table_info(" & Quote(name) & ")", conn)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        t.Columns.Add(ParseColumn(Convert.ToString(r.GetValue(1)), Convert.ToString(r.GetValue(2))))
                    End While
                End Using
            End Using
            If t.Columns.Count > 0 Then tables(name) = t
        Next
    End Sub

    Private Shared Function ParseColumn(name As String, declared As String) As ColumnDef
        Dim t As String = declared.Trim().ToUpperInvariant()
        Dim baseType As String = t
        Dim length As Integer = 0
        Dim open As Integer = t.IndexOf("("c)
        If open >= 0 Then
            baseType = t.Substring(0, open).Trim()
            Dim inner As String = t.Substring(open + 1).TrimEnd(")"c, " "c)
            ' A declared length above 8000, such as VARCHAR(9000), is taken as (max) here and the
            ' schema loads, whereas SQL Server refuses such a declaration.
            If Not Integer.TryParse(inner, length) OrElse length > 8000 Then length = 0
        End If
        Select Case baseType
            ' SMALLINT and TINYINT share the Int kind, so values outside their ranges are stored
            ' and read back unchanged here, where SQL Server raises an arithmetic overflow error.
            Case "INT", "INTEGER", "SMALLINT", "TINYINT"
                Return New ColumnDef(name, ColKind.Int, 0)
            Case "BIT"
                Return New ColumnDef(name, ColKind.Bit, 0)
            ' DATE and SMALLDATETIME keep the full time to the millisecond through DateFormat,
            ' whereas SQL Server drops the time for DATE and rounds SMALLDATETIME to the minute.
            Case "DATETIME", "SMALLDATETIME", "DATE"
                Return New ColumnDef(name, ColKind.Dat, 0)
            ' REAL gets the same double kind as FLOAT, so its values keep double precision instead
            ' of being rounded to single precision as SQL Server does for REAL.
            Case "FLOAT", "REAL"
                Return New ColumnDef(name, ColKind.Flt, 0)
            Case "IMAGE", "VARBINARY", "BINARY"
                Return New ColumnDef(name, ColKind.Bin, 0)
            ' Types not listed, such as DECIMAL or MONEY, fall into the text kind, so their values
            ' go back to the client as strings rather than as numbers as SQL Server returns them.
            Case Else
                Return New ColumnDef(name, ColKind.Str, length)
        End Select
    End Function

    ''' <summary>Runs one procedure call; calls from all connections are serialized here.</summary>
    Public Function Execute(procName As String, params As List(Of ProcParam)) As ProcResult
        ' One lock covers every connection, so a long call holds up all other sessions, whereas
        ' SQL Server runs sessions side by side.
        SyncLock gate
            Return Dispatch(procName, params)
        End SyncLock
    End Function

    Private Function Dispatch(procName As String, params As List(Of ProcParam)) As ProcResult
        Dim name As String = procName.Replace("[", "").Replace("]", "").Trim()
        If name.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(4)

        ' Parameters by name, lower case, without "@"; a name given twice is refused, as SQL Server does.
        Dim p As New Dictionary(Of String, Object)
        For Each prm In params
            Dim key As String = prm.Name.TrimStart("@"c).ToLowerInvariant()
            If p.ContainsKey(key) Then Throw New ProcException(8143, "Parameter '" & prm.Name & "' was supplied multiple times.")
            p(key) = prm.Value
        Next

        Select Case name.ToLowerInvariant()
            Case "pr_key_tabelle_get_dbkey"
                Return GetDbKey(p)
            Case "pr_spalten_selectallaktiv"
                Dim t = NeedTable("Spalten")
                Return Selected(SelectRows(t, " WHERE " & Quote(NeedColumn(t, "Aktiv").Name) & " = 1", Nothing, Nothing))
            Case "sp_lc_get_stammdaten"
                Return GetStammdaten(p)
            Case "sp_get_gremium"
                Dim t = NeedTable("Gremium")
                Dim where As String = " WHERE " & Quote(NeedColumn(t, "Type").Name) & " = @p0 AND " & Quote(NeedColumn(t, "Subtype").Name) & " = @p1"
                Return Selected(SelectRows(t, where, New List(Of Object) From {IntValue(p, "type"), IntValue(p, "subtype")}, Nothing))
            Case "sp_get_talberix"
                Return GetTalbeRix(p)
            Case "pr_dokumentablageort_selectall_bottomtable", "pr_dokumentablageort_selectall_bottomtable2"
                Dim t = NeedTable("LC_DokumentAblageort")
                Dim values As New List(Of Object) From {IntValue(p, "keyvalue")}
                Dim where As String = " WHERE " & Quote(NeedColumn(t, "DokumentNr").Name) & " = @p0"
                If name.EndsWith("2") Then
                    values.Add(IntValue(p, "keyvalue2"))
                    where &= " AND " & Quote(NeedColumn(t, "DokumentablagetypNr").Name) & " = @p1"
                End If
                Return Selected(SelectRows(t, where, values, Nothing))
        End Select

        ' pr_<Table>_<Action> for every table of the schema (Table, else LC_Table).
        If name.StartsWith("pr_", StringComparison.OrdinalIgnoreCase) Then
            Dim body As String = name.Substring(3)
            Dim cut As Integer = body.LastIndexOf("_"c)
            If cut > 0 Then
                Dim t = FindTable(body.Substring(0, cut))
                Dim action As String = body.Substring(cut + 1).ToLowerInvariant()
                If t IsNot Nothing Then
                    Select Case action
                        Case "insert" : Return Insert(t, params, procName)
                        Case "update" : Return Update(t, params, procName)
                        Case "delete" : Return Delete(t, params, procName)
                        Case "selectone" : Return SelectWhereGiven(t, params)
                        Case "selectall" : Return Selected(SelectRows(t, "", Nothing, Nothing))
                    End Select
                End If
            End If
        End If
        Throw New ProcException(2812, "Could not find stored procedure '" & procName & "'.")
    End Function

    ' ---- the procedures ----

    Private Function GetDbKey(p As Dictionary(Of String, Object)) As ProcResult
        Dim tabelle As String = TextValue(p, "stabelle")
        If String.IsNullOrWhiteSpace(tabelle) Then Throw New ProcException(50000, "pr_Key_Tabelle_get_dbkey: @sTabelle is missing.")
        tabelle = tabelle.Trim()
        Dim t = NeedTable("Key_Tabelle")
        Dim tabCol As String = Quote(NeedColumn(t, "Tabelle").Name)
        Dim keyCol As ColumnDef = NeedColumn(t, "Keyvalue")
        Dim values As New List(Of Object) From {tabelle}
        Dim changed As Integer = Exec("UPDATE " & Quote(t.Name) & " SET " & Quote(keyCol.Name) & " = COALESCE(" & Quote(keyCol.Name) & ", 0) + 1 WHERE " & tabCol & " = @p0 COLLATE NOCASE", values)
        If changed = 0 Then Exec("INSERT INTO " & Quote(t.Name) & " (" & tabCol & ", " & Quote(keyCol.Name) & ") VALUES (@p0, 1)", values)
        Dim rs = Query("SELECT " & Quote(keyCol.Name) & " FROM " & Quote(t.Name) & " WHERE " & tabCol & " = @p0 COLLATE NOCASE LIMIT 1", values,
                       New List(Of ColumnDef) From {New ColumnDef(keyCol.Name, ColKind.Int, 0)})
        Return Selected(rs)
    End Function

    Private Function GetStammdaten(p As Dictionary(Of String, Object)) As ProcResult
        Dim tableName As String = TextValue(p, "tabelle")
        Dim t = FindTable(If(tableName, "").Trim())
        If t Is Nothing Then Throw New ProcException(208, "sp_lc_get_stammdaten: invalid table name '" & tableName & "'.")
        ' @Orderby: one column or a comma-separated list, each optionally with ASC or DESC.
        Dim order As New List(Of String)
        For Each part In If(TextValue(p, "orderby"), "").Split(","c)
            Dim words = part.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 Then Continue For
            Dim c = t.Column(words(0))
            If c Is Nothing OrElse words.Length > 2 OrElse (words.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(words(1).ToUpperInvariant())) Then
                Throw New ProcException(207, "sp_lc_get_stammdaten: invalid column name '" & part.Trim() & "' for table " & t.Name & ".")
            End If
            order.Add(Quote(c.Name) & If(words.Length = 2, " " & words(1).ToUpperInvariant(), ""))
        Next
        Return Selected(SelectRows(t, "", Nothing, If(order.Count > 0, String.Join(", ", order), Nothing)))
    End Function

    Private Function GetTalbeRix(p As Dictionary(Of String, Object)) As ProcResult
        Dim t = NeedTable("LC_Dokument")
        Dim cols As New List(Of ColumnDef)
        Dim exprs As New List(Of String)
        For Each spec In {"Dokumentnr:DokumentNr", "DokIcon:", "Bezeichnung:Bezeichnung", "Beschreibung:Beschreibung",
                          "Filename:Filename", "Version:Version", "Versionsdatum:Versionsdatum", "Aktiv:Aktiv",
                          "Erstellt_am:Erstellt_am", "Mutiert_am:Mutiert_am"}
            Dim outName As String = spec.Split(":"c)(0)
            Dim source As String = spec.Split(":"c)(1)
            If source = "" Then
                cols.Add(New ColumnDef(outName, ColKind.Int, 0))
                exprs.Add("0")
            Else
                Dim c = NeedColumn(t, source)
                cols.Add(c.Renamed(outName))
                exprs.Add(If(outName = "Filename", "COALESCE(" & Quote(c.Name) & ", '')", Quote(c.Name)))
            End If
        Next
        Dim sql As String = "SELECT " & String.Join(", ", exprs) & " FROM " & Quote(t.Name) &
                            " WHERE " & Quote(NeedColumn(t, "KeyValue").Name) & " = @p0 AND " & Quote(NeedColumn(t, "DokType").Name) & " = @p1" &
                            " ORDER BY " & Quote(t.Key.Name)
        Return Selected(Query(sql, New List(Of Object) From {IntValue(p, "keyvalue"), IntValue(p, "doktype")}, cols))
    End Function

    Private Function Insert(t As TableDef, params As List(Of ProcParam), procName As String) As ProcResult
        Dim given = GivenColumns(t, params)
        If given.Count = 0 Then Throw New ProcException(50000, procName & ": no parameter names a column of " & t.Name & ".")
        Dim names As New List(Of String)
        Dim marks As New List(Of String)
        Dim values As New List(Of Object)
        For Each g In given
            names.Add(Quote(g.Key.Name))
            marks.Add("@p" & values.Count)
            values.Add(g.Value)
        Next
        Dim n = Exec("INSERT INTO " & Quote(t.Name) & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", marks) & ")", values)
        Return Written(n, CmdInsert)
    End Function

    Private Function Update(t As TableDef, params As List(Of ProcParam), procName As String) As ProcResult
        Dim given = GivenColumns(t, params)
        Dim keyIndex As Integer = given.FindIndex(Function(g) g.Key Is t.Key)
        If keyIndex < 0 Then Throw New ProcException(201, procName & " expects the key parameter of column " & t.Key.Name & ", which was not supplied.")
        Dim sets As New List(Of String)
        Dim values As New List(Of Object) From {given(keyIndex).Value}
        For Each g In given
            If g.Key Is t.Key Then Continue For
            sets.Add(Quote(g.Key.Name) & " = @p" & values.Count)
            values.Add(g.Value)
        Next
        If sets.Count = 0 Then sets.Add(Quote(t.Key.Name) & " = @p0")
        Dim n = Exec("UPDATE " & Quote(t.Name) & " SET " & String.Join(", ", sets) & " WHERE " & Quote(t.Key.Name) & " = @p0", values)
        Return Written(n, CmdUpdate)
    End Function

    Private Function Delete(t As TableDef, params As List(Of ProcParam), procName As String) As ProcResult
        Dim values As New List(Of Object)
        Dim where = WhereGiven(t, params, values)
        If values.Count = 0 Then Throw New ProcException(201, procName & ": no parameter names a column of " & t.Name & "; nothing deleted.")
        Dim n = Exec("DELETE FROM " & Quote(t.Name) & where, values)
        Return Written(n, CmdDelete)
    End Function

    Private Function SelectWhereGiven(t As TableDef, params As List(Of ProcParam)) As ProcResult
        Dim values As New List(Of Object)
        Dim where = WhereGiven(t, params, values)
        Return Selected(SelectRows(t, where, values, Nothing))
    End Function

    ' ---- helpers ----

    ''' <summary>The parameters that name a column of t ("@" + prefix + column), with their values
    ''' converted to the column's type. @iErrorCode and parameters that name no column are left out.</summary>
    Private Function GivenColumns(t As TableDef, params As List(Of ProcParam)) As List(Of KeyValuePair(Of ColumnDef, Object))
        Dim result As New List(Of KeyValuePair(Of ColumnDef, Object))
        For Each prm In params
            Dim name As String = prm.Name.TrimStart("@"c)
            If name.Equals("iErrorCode", StringComparison.OrdinalIgnoreCase) Then Continue For
            For Each prefix In Prefixes
                If name.Length <= prefix.Length OrElse Not name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim c = t.Column(name.Substring(prefix.Length))
                If c Is Nothing Then Continue For
                If Not result.Exists(Function(g) g.Key Is c) Then
                    result.Add(New KeyValuePair(Of ColumnDef, Object)(c, ToDb(prm.Value, c)))
                End If
                Exit For
            Next
        Next
        Return result
    End Function

    Private Function WhereGiven(t As TableDef, params As List(Of ProcParam), values As List(Of Object)) As String
        Dim parts As New List(Of String)
        For Each g In GivenColumns(t, params)
            parts.Add(Quote(g.Key.Name) & " = @p" & values.Count)
            values.Add(g.Value)
        Next
        Return If(parts.Count = 0, "", " WHERE " & String.Join(" AND ", parts))
    End Function

    ''' <summary>All columns of t in schema order; rows ordered by orderBy, else by the key.</summary>
    Private Function SelectRows(t As TableDef, where As String, values As List(Of Object), orderBy As String) As ResultSet
        Dim names As New List(Of String)
        For Each c In t.Columns
            names.Add(Quote(c.Name))
        Next
        Dim sql As String = "SELECT " & String.Join(", ", names) & " FROM " & Quote(t.Name) & where &
                            " ORDER BY " & If(orderBy, Quote(t.Key.Name))
        Return Query(sql, values, t.Columns)
    End Function

    Private Function Query(sql As String, values As List(Of Object), cols As List(Of ColumnDef)) As ResultSet
        Dim rs As New ResultSet
        rs.Columns.AddRange(cols)
        Using cmd = NewCommand(sql, values)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim row(cols.Count - 1) As Object
                    For i = 0 To cols.Count - 1
                        row(i) = FromDb(r.GetValue(i), cols(i))
                    Next
                    rs.Rows.Add(row)
                End While
            End Using
        End Using
        Return rs
    End Function

    Private Function Exec(sql As String, values As List(Of Object)) As Integer
        Using cmd = NewCommand(sql, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function NewCommand(sql As String, values As List(Of Object)) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, conn)
        If values IsNot Nothing Then
            For i = 0 To values.Count - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & i, values(i)))
            Next
        End If
        Return cmd
    End Function

    Private Shared Function Selected(rs As ResultSet) As ProcResult
        Dim result As New ProcResult
        result.ResultSets.Add(rs)
        Return result
    End Function

    Private Shared Function Written(rows As Integer, curCmd As Integer) As ProcResult
        Return New ProcResult With {.RowsAffected = rows, .CurCmd = curCmd}
    End Function

    ''' <summary>The table of that name, else LC_ + name, without regard to case; or Nothing.</summary>
    Private Function FindTable(name As String) As TableDef
        Dim t As TableDef = Nothing
        If tables.TryGetValue(name, t) Then Return t
        If tables.TryGetValue("LC_" & name, t) Then Return t
        Return Nothing
    End Function

    Private Function NeedTable(name As String) As TableDef
        Dim t = FindTable(name)
        If t Is Nothing Then Throw New ProcException(208, "Invalid object name '" & name & "'.")
        Return t
    End Function

    Private Shared Function NeedColumn(t As TableDef, name As String) As ColumnDef
        Dim c = t.Column(name)
        If c Is Nothing Then Throw New ProcException(207, "Invalid column name '" & name & "' in table " & t.Name & ".")
        Return c
    End Function

    Private Shared Function Quote(identifier As String) As String
        Return """" & identifier.Replace("""", """""") & """"
    End Function

    Private Shared Function TextValue(p As Dictionary(Of String, Object), name As String) As String
        Dim v As Object = Nothing
        If Not p.TryGetValue(name, v) OrElse v Is Nothing OrElse IsDBNull(v) Then Return Nothing
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>An int parameter; a number sent as text (Str() gives " 42") is trimmed and read.</summary>
    Private Shared Function IntValue(p As Dictionary(Of String, Object), name As String) As Object
        Dim v As Object = Nothing
        If Not p.TryGetValue(name, v) OrElse v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        Return ToDb(v, New ColumnDef("@" & name, ColKind.Int, 0))
    End Function

    ''' <summary>A value as it is stored in SQLite for a column of that kind.</summary>
    Private Shared Function ToDb(value As Object, c As ColumnDef) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
        Try
            Select Case c.Kind
                Case ColKind.Int
                    If TypeOf value Is String Then Return Integer.Parse(CStr(value).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture)
                    If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
                    Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
                Case ColKind.Bit
                    Return If(ToBoolean(value), 1, 0)
                Case ColKind.Dat
                    Dim d As DateTime
                    If TypeOf value Is DateTime Then
                        d = CDate(value)
                    Else
                        d = DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
                    End If
                    ' Milliseconds are stored exactly as given, while a SQL Server DATETIME rounds
                    ' them to steps of .000, .003 or .007 seconds.
                    Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
                Case ColKind.Flt
                    Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
                Case ColKind.Bin
                    If TypeOf value Is Byte() Then Return value
                    Throw New FormatException("binary data expected")
                Case Else
                    Dim s As String
                    If TypeOf value Is DateTime Then
                        s = CDate(value).ToString(DateFormat, CultureInfo.InvariantCulture)
                    Else
                        s = Convert.ToString(value, CultureInfo.InvariantCulture)
                    End If
                    If c.MaxLen > 0 AndAlso s.Length > c.MaxLen Then
                        Throw New ProcException(8152, "String or binary data would be truncated: column " & c.Name & " takes " & c.MaxLen & " characters, " & s.Length & " given.")
                    End If
                    Return s
            End Select
        Catch ex As ProcException
            Throw
        Catch ex As Exception
            Throw New ProcException(245, "Conversion failed for " & c.Name & " (" & c.Kind.ToString().ToLowerInvariant() & "): " & ex.Message)
        End Try
    End Function

    ''' <summary>A bit value; the texts "0" and "false" are False.</summary>
    Private Shared Function ToBoolean(value As Object) As Boolean
        If TypeOf value Is String Then
            Dim s As String = CStr(value).Trim()
            ' Any text other than "0" or "false", for example "abc", counts as True here, whereas
            ' SQL Server answers such a string sent to a bit column with a conversion error.
            Return Not (s = "0" OrElse s.Equals("false", StringComparison.OrdinalIgnoreCase))
        End If
        Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A value read from SQLite as the .NET type of its column's kind.</summary>
    Private Shared Function FromDb(value As Object, c As ColumnDef) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
        Select Case c.Kind
            Case ColKind.Int
                Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
            Case ColKind.Bit
                Return ToBoolean(value)
            Case ColKind.Dat
                If TypeOf value Is DateTime Then Return DateTime.SpecifyKind(CDate(value), DateTimeKind.Unspecified)
                Return DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            Case ColKind.Flt
                Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Case ColKind.Bin
                If TypeOf value Is Byte() Then Return value
                Return Encoding.UTF8.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
            Case Else
                If TypeOf value Is Byte() Then Return Encoding.UTF8.GetString(CType(value, Byte()))
                If TypeOf value Is DateTime Then Return CDate(value).ToString(DateFormat, CultureInfo.InvariantCulture)
                Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Select
    End Function

End Class
