' Stand-in for the Jet/ACE SQL engine behind System.Data.OleDb: turns the Jet SQL the program sends into
' SQLite SQL (functions, operators, SELECT INTO, UPDATE ... JOIN, TRANSFORM, links to Excel and SQL Server).
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class Tk
        Public K As Char, T As String, P As Integer, Kids As List(Of Tk)
        Public Sub New(k As Char, t As String, Optional p As Integer = -1)
            Me.K = k : Me.T = t : Me.P = p
        End Sub
        Public Function Is_(w As String) As Boolean
            Return (K = "W"c OrElse K = "O"c) AndAlso String.Equals(T, w, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Friend Class JetSql
        Private ReadOnly Conn As OleDbConnection, Pars As OleDbParameterCollection
        Private ReadOnly Detach As New List(Of String)
        Private Shared Links As Integer
        Public Target As String
        Private Shared ReadOnly Kw As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "GROUP", "BY", "ORDER", "HAVING", "AS", "SET", "INTO", "VALUES", "LIKE", "IS", "NULL", "IN", "BETWEEN", "CASE", "WHEN", "THEN", "ELSE", "END", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "UNION", "ALL", "DISTINCT", "DISTINCTROW", "ASC", "DESC", "INSERT", "UPDATE", "DELETE", "EXISTS", "TABLE", "DROP"}
        Private Shared ReadOnly Cmp As New HashSet(Of String) From {"=", "<>", "<", ">", "<=", ">=", "!="}
        Private Shared ReadOnly Prec As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {{"&", 1}, {"+", 2}, {"-", 2}, {"MOD", 3}, {"*", 4}, {"/", 4}}
        Private Shared ReadOnly Fn As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"left", "jleft"}, {"right", "jright"}, {"mid", "jmid"}, {"int", "jint"}}

        Public Sub New(c As OleDbConnection, p As OleDbParameterCollection)
            Conn = c : Pars = p
        End Sub

        ' ---- tokens ----
        Private Shared Function Tokenize(s As String) As List(Of Tk)
            Dim L As New List(Of Tk), i = 0, pn = 0
            Dim stack As New Stack(Of List(Of Tk))
            While i < s.Length
                Dim c = s(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1 : Continue While
                End If
                Dim t As Tk
                If c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder, j = i + 1
                    While j < s.Length
                        If s(j) = c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = c Then sb.Append(c) : j += 2 : Continue While
                            Exit While
                        End If
                        sb.Append(s(j)) : j += 1
                    End While
                    t = New Tk("S"c, sb.ToString) : i = j + 1
                ElseIf c = "["c Then
                    Dim j = s.IndexOf("]"c, i)
                    t = New Tk("B"c, s.Substring(i + 1, j - i - 1)) : i = j + 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j = i
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "$"c) : j += 1 : End While
                    t = New Tk("W"c, s.Substring(i, j - i)) : i = j
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1)) AndAlso (L.Count = 0 OrElse L(L.Count - 1).K = "O"c)) Then
                    Dim j = i
                    While j < s.Length AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c OrElse ((s(j) = "E"c OrElse s(j) = "e"c) AndAlso j + 2 < s.Length AndAlso "+-".Contains(s(j + 1)) AndAlso Char.IsDigit(s(j + 2)))) : j += If(Char.IsLetter(s(j)), 2, 1) : End While
                    t = New Tk("N"c, s.Substring(i, j - i)) : i = j
                ElseIf c = "?"c Then
                    t = New Tk("P"c, "?", pn) : pn += 1 : i += 1
                Else
                    Dim two = If(i + 1 < s.Length, s.Substring(i, 2), "")
                    If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" Then t = New Tk("O"c, two) : i += 2 Else t = New Tk("O"c, c.ToString) : i += 1
                End If
                If t.Is_("(") Then
                    Dim g As New Tk("G"c, "()") With {.Kids = New List(Of Tk)}
                    L.Add(g) : stack.Push(L) : L = g.Kids
                ElseIf t.Is_(")") AndAlso stack.Count > 0 Then
                    L = stack.Pop()
                Else
                    L.Add(t)
                End If
            End While
            While L.Count > 0 AndAlso L(L.Count - 1).Is_(";") : L.RemoveAt(L.Count - 1) : End While
            Return L
        End Function

        Private Shared Function IndexOfW(L As List(Of Tk), w As String, Optional start As Integer = 0) As Integer
            For i = start To L.Count - 1
                If L(i).K = "W"c AndAlso L(i).Is_(w) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function Lit(v As Object) As String
            If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        ' ---- emission ----
        Private Function Tok(t As Tk) As String
            Select Case t.K
                Case "S"c : Return Lit(t.T)
                Case "P"c : Return "@p" & t.P
                Case "G"c : Return "(" & EmitList(t.Kids) & ")"
                Case "B"c
                    ' Jet would open this ODBC connection to the server. Here the Server and
                    ' Database keys only pick a local file, which is attached as a SQLite database
                    ' and must already exist.
                    If t.T.StartsWith("ODBC;", StringComparison.OrdinalIgnoreCase) Then Return LinkServer(t.T)
                    Return "[" & t.T & "]"
                Case "W"c
                    ' The two keywords differ. SQLite's DISTINCT drops duplicate output rows,
                    ' while Jet's DISTINCTROW drops only duplicate whole source records, so on a
                    ' single table Jet removes nothing and the two can return different row
                    ' counts.
                    If t.Is_("DISTINCTROW") Then Return "DISTINCT"
                    If t.Is_("TRUE") Then Return "-1"
                    If t.Is_("FALSE") Then Return "0"
            End Select
            Return t.T
        End Function

        Private Function IsBoundary(L As List(Of Tk), i As Integer) As Boolean
            Dim t = L(i)
            If t.K = "O"c Then Return t.T = "," OrElse t.T = ";" OrElse Cmp.Contains(t.T)
            If t.K <> "W"c OrElse Not Kw.Contains(t.T) Then Return False
            Return Not ((t.Is_("LEFT") OrElse t.Is_("RIGHT")) AndAlso i + 1 < L.Count AndAlso L(i + 1).K = "G"c)
        End Function

        Public Function EmitList(L As List(Of Tk)) As String
            Dim sb As New StringBuilder, seg As New List(Of Tk), prevCmp = False
            For i = 0 To L.Count
                If i < L.Count AndAlso Not IsBoundary(L, i) Then seg.Add(L(i)) : Continue For
                If seg.Count > 0 Then
                    Dim complex = False, s = EmitSeg(seg, complex)
                    If complex AndAlso (prevCmp OrElse (i < L.Count AndAlso Cmp.Contains(L(i).T))) Then s = "(" & s & ") COLLATE NOCASE"
                    sb.Append(s).Append(" ")
                    seg.Clear()
                End If
                If i = L.Count Then Exit For
                prevCmp = L(i).K = "O"c AndAlso Cmp.Contains(L(i).T)
                sb.Append(Tok(L(i))).Append(" ")
            Next
            Return sb.ToString.TrimEnd()
        End Function

        ' A run of operands and operators: & joins texts, + adds numbers or joins two texts, / is never integer division.
        Private Function EmitSeg(seg As List(Of Tk), ByRef complex As Boolean) As String
            Dim pos = 0
            Try
                Dim s = Expr(seg, pos, 1, complex)
                If pos = seg.Count Then Return s
            Catch ex As ArgumentException
            End Try
            complex = False
            Return String.Join(" ", seg.Select(Function(t) Tok(t))).Replace(" . ", ".")
        End Function

        Private Function Expr(seg As List(Of Tk), ByRef pos As Integer, minP As Integer, ByRef complex As Boolean) As String
            Dim l = Unary(seg, pos, complex)
            While pos < seg.Count AndAlso (seg(pos).K = "O"c OrElse seg(pos).K = "W"c) AndAlso Prec.ContainsKey(seg(pos).T) AndAlso Prec(seg(pos).T) >= minP
                Dim op = seg(pos).T.ToUpperInvariant
                pos += 1
                Dim r = Expr(seg, pos, Prec(op) + 1, complex)
                complex = True
                Select Case op
                    Case "&" : l = "jcat(" & l & "," & r & ")"
                    Case "+" : l = "jadd(" & l & "," & r & ")"
                    ' SQLite yields Null when the divisor is zero, in both this division and the
                    ' MOD below, where Jet raises a division-by-zero error.
                    Case "/" : l = "(" & l & "*1.0/" & r & ")"
                    Case "MOD" : l = "(" & l & "%" & r & ")"
                    Case Else : l = "(" & l & op & r & ")"
                End Select
            End While
            Return l
        End Function

        Private Function Unary(seg As List(Of Tk), ByRef pos As Integer, ByRef complex As Boolean) As String
            If pos >= seg.Count Then Throw New ArgumentException
            Dim t = seg(pos)
            If t.Is_("-") OrElse t.Is_("+") Then
                pos += 1 : complex = True
                Return "(" & t.T & Unary(seg, pos, complex) & ")"
            End If
            pos += 1
            Select Case t.K
                Case "W"c, "B"c
                    If t.K = "W"c AndAlso pos < seg.Count AndAlso seg(pos).K = "G"c Then
                        complex = True : pos += 1
                        Dim n As String = Nothing
                        Return If(Fn.TryGetValue(t.T, n), n, t.T) & "(" & EmitList(seg(pos - 1).Kids) & ")"
                    End If
                    Dim s = Tok(t)
                    While pos + 1 < seg.Count AndAlso seg(pos).Is_(".")
                        s &= "." & Tok(seg(pos + 1)) : pos += 2
                    End While
                    Return s
                Case "S"c, "N"c, "P"c, "G"c : Return Tok(t)
            End Select
            Throw New ArgumentException
        End Function

        ' ---- statements ----
        Public Function Translate(sql As String) As String
            Dim L = Tokenize(sql)
            If L.Count = 0 Then Return ""
            Dim first = L(0).T.ToUpperInvariant
            Dim limit = ""
            Dim iTop = IndexOfW(L, "TOP")
            ' LIMIT stops at exactly n rows. Jet's TOP n also returns every row that ties with the
            ' last one under the ORDER BY, so a query with ties can come back shorter here.
            If first = "SELECT" AndAlso iTop > 0 AndAlso iTop < 3 AndAlso L(iTop + 1).K = "N"c Then
                limit = " LIMIT " & L(iTop + 1).T : L.RemoveRange(iTop, 2)
            End If
            For i = 2 To L.Count - 3      ' <table> IN 'book.xls' 'EXCEL 5.0;'
                If L(i).Is_("IN") AndAlso L(i + 1).K = "S"c AndAlso L(i + 2).K = "S"c AndAlso L(i + 2).T.StartsWith("EXCEL", StringComparison.OrdinalIgnoreCase) Then
                    L(i - 1) = New Tk("W"c, LinkExcel(L(i + 1).T) & "." & Tok(L(i - 1))) : L.RemoveRange(i, 3)
                    Exit For
                End If
            Next
            Select Case first
                Case "DELETE"
                    If L.Count > 1 AndAlso L(1).Is_("*") Then L.RemoveAt(1)
                    Target = NameAfter(L, "FROM")
                Case "INSERT" : Target = NameAfter(L, "INTO")
                Case "UPDATE"
                    Target = L(1).T
                    Dim iJ = IndexOfW(L, "JOIN"), iSt = IndexOfW(L, "SET")
                    If iJ > 0 AndAlso iJ < iSt Then Return UpdateJoin(L, iJ, iSt)
                    Dim iW = IndexOfW(L, "WHERE", iSt)      ' SET NL.x = ..  ->  SET x = ..
                    For i = If(iW < 0, L.Count, iW) - 3 To iSt + 1 Step -1
                        If (L(i - 1).Is_(",") OrElse i = iSt + 1) AndAlso L(i + 1).Is_(".") Then L.RemoveRange(i, 2)
                    Next
                Case "CREATE"       ' Jet's COUNTER key is SQLite's autoincrement key
                    Dim C = L.Last.Kids
                    For i = C.Count - 3 To 1 Step -1
                        ' Only COUNTER directly followed by PRIMARY KEY becomes an autoincrement
                        ' key. In Jet, COUNTER numbers rows by itself, but here a COUNTER column
                        ' without that key stays a plain type name, and inserted rows get no
                        ' automatic values in it.
                        If C(i).Is_("COUNTER") AndAlso C(i + 1).Is_("PRIMARY") Then C(i) = New Tk("W"c, "INTEGER") : C.Insert(i + 3, New Tk("W"c, "AUTOINCREMENT"))
                    Next
                Case "SELECT"
                    NameExprs(L)
                    Dim iInto = IndexOfW(L, "INTO")
                    If iInto > 0 Then Return SelectInto(L, iInto, limit)
                Case "TRANSFORM" : Return Transform(L)
                Case "ALTER" : Return AlterTable(L)
            End Select
            Return EmitList(L) & limit
        End Function

        ' Jet names an unnamed computed column Expr1000, Expr1001, ...
        Private Shared Sub NameExprs(L As List(Of Tk))
            Dim i = 1, k = 0, iFr = IndexOfW(L, "INTO")
            While i < L.Count AndAlso (L(i).Is_("DISTINCT") OrElse L(i).Is_("DISTINCTROW")) : i += 1 : End While
            If iFr < 0 Then iFr = IndexOfW(L, "FROM")
            If iFr < 0 Then iFr = L.Count
            While i < iFr
                Dim j = i
                While j < iFr AndAlso Not L(j).Is_(",") : j += 1 : End While
                Dim plain = Enumerable.Range(i, j - i).All(Function(x) L(x).K = "W"c OrElse L(x).K = "B"c OrElse L(x).Is_(".") OrElse L(x).Is_("*"))
                If Not plain AndAlso Not L.GetRange(i, j - i).Any(Function(t) t.Is_("AS")) Then
                    L.InsertRange(j, {New Tk("W"c, "AS"), New Tk("B"c, "Expr" & (1000 + k))})
                    k += 1 : j += 2 : iFr += 2
                End If
                i = j + 1
            End While
        End Sub

        Private Shared Function NameAfter(L As List(Of Tk), w As String) As String
            Dim i = IndexOfW(L, w)
            Return If(i >= 0 AndAlso i + 1 < L.Count, L(i + 1).T, Nothing)
        End Function

        ' UPDATE a INNER JOIN b ON c SET a.x = .. WHERE w  ->  UPDATE a SET x = .. FROM b WHERE (c) AND (w)
        Private Function UpdateJoin(L As List(Of Tk), iJ As Integer, iSt As Integer) As String
            Dim iOn = IndexOfW(L, "ON"), iW = IndexOfW(L, "WHERE", iSt)
            Dim sets = L.GetRange(iSt + 1, If(iW < 0, L.Count, iW) - iSt - 1)
            For i = sets.Count - 3 To 0 Step -1
                If (i = 0 OrElse sets(i - 1).Is_(",")) AndAlso sets(i + 1).Is_(".") Then sets.RemoveRange(i, 2)
            Next
            Dim s = "UPDATE " & Tok(L(1)) & " SET " & EmitList(sets) & " FROM " & EmitList(L.GetRange(iJ + 1, iOn - iJ - 1)) & " WHERE (" & EmitList(L.GetRange(iOn + 1, iSt - iOn - 1)) & ")"
            If iW > 0 Then s &= " AND (" & EmitList(L.GetRange(iW + 1, L.Count - iW - 1)) & ")"
            Return s
        End Function

        ' SELECT .. INTO t [IN ''[other.mdb;PWD=..]] FROM ..  ->  CREATE TABLE t (columns typed as the source), INSERT INTO t SELECT ..
        Private Function SelectInto(L As List(Of Tk), iInto As Integer, limit As String) As String
            Dim name = L(iInto + 1).T, sch = "", n = 2
            If iInto + 3 < L.Count AndAlso L(iInto + 2).Is_("IN") Then
                Dim tgt = If(L(iInto + 3).T = "" AndAlso L(iInto + 4).K = "B"c, L(iInto + 4).T, L(iInto + 3).T)
                sch = Attach(OleDbConnection.PathOf(tgt.Split(";"c)(0))) & "."
                n = If(L(iInto + 3).T = "", 5, 4)
            End If
            L.RemoveRange(iInto, n)
            Dim sel = EmitList(L) & limit, cols As New List(Of String)
            Using c = Conn.Sqlite(sel, Pars), r = c.ExecuteReader(CommandBehavior.SchemaOnly)
                For i = 0 To r.FieldCount - 1
                    Dim d = r.GetDataTypeName(i).ToUpperInvariant
                    cols.Add("[" & r.GetName(i) & "] " & d & If(d = "" OrElse d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("MEMO"), " COLLATE NOCASE", ""))
                Next
            End Using
            Conn.Run("CREATE TABLE " & sch & "[" & name & "] (" & String.Join(", ", cols) & ")")
            Return "INSERT INTO " & sch & "[" & name & "] " & sel
        End Function

        ' TRANSFORM agg(x) SELECT .. FROM .. GROUP BY g PIVOT p  ->  SELECT .., agg(CASE WHEN p = v THEN x END) AS [v] .. for each value v of p
        Private Function Transform(L As List(Of Tk)) As String
            Dim iSt = IndexOfW(L, "SELECT"), iP = IndexOfW(L, "PIVOT")
            Dim agg = L(1), x = EmitList(L(2).Kids), piv = EmitList(L.GetRange(iP + 1, L.Count - iP - 1))
            Dim sel = L.GetRange(iSt, iP - iSt)
            Dim iFr = IndexOfW(sel, "FROM"), iG = IndexOfW(sel, "GROUP")
            Dim vals As New List(Of Object)
            Using c = Conn.Sqlite("SELECT DISTINCT " & piv & " " & EmitList(sel.GetRange(iFr, iG - iFr)) & " ORDER BY 1", Pars), r = c.ExecuteReader()
                While r.Read() : vals.Add(r.GetValue(0)) : End While
            End Using
            Dim sb As New StringBuilder(EmitList(sel.GetRange(0, iFr)))
            For Each v In vals
                Dim cond = If(IsDBNull(v), "(" & piv & ") IS NULL", "(" & piv & ") COLLATE NOCASE = " & Lit(v))
                sb.Append(", " & agg.T & "(CASE WHEN " & cond & " THEN (" & x & ") END) AS [" & If(IsDBNull(v), "<>", Convert.ToString(v)) & "]")
            Next
            Return sb.ToString & " " & EmitList(sel.GetRange(iFr, sel.Count - iFr)) & " ORDER BY " & EmitList(sel.GetRange(iG + 2, sel.Count - iG - 2))
        End Function

        ' ALTER TABLE t ADD PRIMARY KEY(c) rebuilds t with the key; ALTER [COLUMN] c Text(n) changes nothing SQLite keeps.
        Private Function AlterTable(L As List(Of Tk)) As String
            Dim t = L(2).T
            If L(3).Is_("ADD") AndAlso L(4).Is_("PRIMARY") Then
                Dim ddl As String
                Using c = Conn.Sqlite("SELECT sql FROM sqlite_master WHERE type='table' AND name=@t COLLATE NOCASE", Nothing, t) : ddl = CStr(c.ExecuteScalar()) : End Using
                ddl = ddl.Substring(0, ddl.LastIndexOf(")"c)) & ", PRIMARY KEY(" & EmitList(L(6).Kids) & "))"
                Conn.Run("ALTER TABLE [" & t & "] RENAME TO [" & t & "_old]")
                Conn.Run(ddl)
                Conn.Run("INSERT INTO [" & t & "] SELECT * FROM [" & t & "_old]")
                Return "DROP TABLE [" & t & "_old]"
            End If
            If L(3).Is_("ALTER") Then Return "SELECT [" & If(L(4).Is_("COLUMN"), L(5), L(4)).T & "] FROM [" & t & "] LIMIT 0"
            Return EmitList(L)
        End Function

        ' ---- other data sources ----
        Private Function Attach(file As String) As String
            Links += 1
            Dim name = "ln" & Links
            If file <> ":memory:" AndAlso Not IO.File.Exists(file) Then Throw New InvalidOperationException("Could not find file '" & file & "'.")
            Conn.Run("ATTACH DATABASE @t AS " & name, file)
            Detach.Add("DETACH DATABASE " & name)
            Return name
        End Function

        Private Function LinkServer(odbc As String) As String
            Dim b = OleDbConnection.Parse(odbc.Substring(5))
            Return Attach(OleDbConnection.SqlServerFile(b("Server"), b("Database")))
        End Function

        Private Function LinkExcel(path As String) As String
            Dim name = Attach(":memory:")
            ExcelBook.Load(OleDbConnection.PathOf(path)).Fill(Conn, name)
            Return name
        End Function

        Public Sub Cleanup()
            For Each s In Detach : Conn.Run(s) : Next
        End Sub
    End Class

    ' Jet functions that SQLite lacks (left and right are SQLite keywords, hence the j names).
    Friend NotInheritable Class JetFn
        Shared Function Str(v As Object) As String
            Return If(IsDBNull(v), "", CStr(v))
        End Function
        Shared Function Num(v As Object) As Double
            Return If(TypeOf v Is String, Conversion.Val(v), CDbl(v))
        End Function
        Shared Sub Register()
            For Each t In {GetType(FnLeft), GetType(FnRight), GetType(FnMid), GetType(FnInt), GetType(FnCat), GetType(FnAdd)}
                SqliteFunction.RegisterFunction(t)
            Next
        End Sub
    End Class

    <SqliteFunction(Name:="jleft", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnLeft : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            Return If(IsDBNull(a(0)), a(0), Strings.Left(JetFn.Str(a(0)), CInt(JetFn.Num(a(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="jright", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnRight : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            Return If(IsDBNull(a(0)), a(0), Strings.Right(JetFn.Str(a(0)), CInt(JetFn.Num(a(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="jmid", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class FnMid : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            If IsDBNull(a(0)) Then Return a(0)
            Return If(a.Length > 2, Mid(JetFn.Str(a(0)), CInt(JetFn.Num(a(1))), CInt(JetFn.Num(a(2)))), Mid(JetFn.Str(a(0)), CInt(JetFn.Num(a(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="jint", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnInt : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            Return If(IsDBNull(a(0)), a(0), Math.Floor(JetFn.Num(a(0))))
        End Function
    End Class

    <SqliteFunction(Name:="jcat", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnCat : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            Return If(IsDBNull(a(0)) AndAlso IsDBNull(a(1)), a(0), JetFn.Str(a(0)) & JetFn.Str(a(1)))
        End Function
    End Class

    <SqliteFunction(Name:="jadd", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnAdd : Inherits SqliteFunction
        Public Overrides Function Invoke(a As Object()) As Object
            If IsDBNull(a(0)) OrElse IsDBNull(a(1)) Then Return DBNull.Value
            If TypeOf a(0) Is String AndAlso TypeOf a(1) Is String Then Return CStr(a(0)) & CStr(a(1))
            If TypeOf a(0) Is Long AndAlso TypeOf a(1) Is Long Then Return CLng(a(0)) + CLng(a(1))
            Return JetFn.Num(a(0)) + JetFn.Num(a(1))
        End Function
    End Class

End Namespace
