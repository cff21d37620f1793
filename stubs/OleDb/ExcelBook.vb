' Stand-in for the ACE Excel ISAM behind System.Data.OleDb: each sheet as table [Name$] and each workbook-level
' named range as a table, first row the header (HDR=YES), read with ClosedXML; changed cells are written back.
Imports ClosedXML.Excel

Namespace Global.System.Data.OleDb

    Friend Class ExcelBook
        Private Path As String, Wb As XLWorkbook
        Private ReadOnly Ranges As New Dictionary(Of String, IXLRange)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Loaded As New Dictionary(Of String, List(Of Object()))(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Load(path As String) As ExcelBook
            If Not IO.File.Exists(path) Then Throw New InvalidOperationException("Could not find file '" & path & "'.")
            Dim b As New ExcelBook With {.Path = path}
            Using f As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim m As New IO.MemoryStream
                f.CopyTo(m)
                m.Position = 0
                b.Wb = New XLWorkbook(m)
            End Using
            For Each ws In b.Wb.Worksheets
                Dim r = ws.RangeUsed()
                If r IsNot Nothing Then b.Ranges(ws.Name & "$") = r
            Next
            For Each dn In b.Wb.DefinedNames
                Try
                    If dn.Ranges.Count = 1 Then b.Ranges(dn.Name) = dn.Ranges.First()
                Catch ex As Exception
                End Try
            Next
            Return b
        End Function

        Private Shared Function CellValue(c As IXLCell) As XLCellValue
            Try
                Return c.Value
            Catch ex As Exception
                Return c.CachedValue
            End Try
        End Function

        ' Columns are DOUBLE when most filled cells are numbers (other cells then read as Null, as ACE does), else TEXT.
        Public Sub Fill(cn As OleDbConnection, schema As String)
            For Each kv In Ranges
                Dim r = kv.Value, nc = r.ColumnCount(), nr = r.RowCount()
                Dim names As New List(Of String), nums(nc - 1) As Boolean, cols As New List(Of String)
                For c = 1 To nc
                    Dim h = r.Cell(1, c).GetFormattedString().Trim()
                    If h = "" OrElse names.Contains(h, StringComparer.OrdinalIgnoreCase) Then h = "F" & c
                    names.Add(h)
                    Dim n = 0, t = 0
                    For i = 2 To nr
                        Dim v = CellValue(r.Cell(i, c))
                        If v.IsNumber OrElse v.IsDateTime Then n += 1 Else If Not v.IsBlank Then t += 1
                    Next
                    ' A column is DOUBLE only when its numbers and dates outnumber its other
                    ' filled cells, and a tie goes to TEXT. Every data row is counted here,
                    ' whereas ACE by default guesses from the first eight rows only.
                    nums(c - 1) = n > t
                    cols.Add("[" & h & "] " & If(nums(c - 1), "DOUBLE", "TEXT COLLATE NOCASE"))
                Next
                cn.Run("CREATE TABLE " & schema & ".[" & kv.Key & "] (" & String.Join(", ", cols) & ")")
                Dim rows As New List(Of Object())
                Using tr = cn.Db.BeginTransaction()
                    For i = 2 To nr
                        Dim p As New OleDbParameterCollection, row(nc - 1) As Object
                        For c = 1 To nc
                            Dim v = CellValue(r.Cell(i, c))
                            row(c - 1) = If(v.IsBlank, DBNull.Value, If(nums(c - 1), If(v.IsNumber OrElse v.IsDateTime, CObj(v.GetUnifiedNumber()), DBNull.Value), CObj(v.ToString(Globalization.CultureInfo.CurrentCulture))))
                            p.AddWithValue("", row(c - 1))
                        Next
                        rows.Add(row)
                        Using cmd = cn.Sqlite("INSERT INTO " & schema & ".[" & kv.Key & "] VALUES (" & String.Join(",", Enumerable.Range(0, nc).Select(Function(x) "@p" & x)) & ")", p)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tr.Commit()
                End Using
                ' Only tables filled into the main schema are remembered for WriteBack. A workbook
                ' reached through an IN clause is filled into an attached in-memory schema, so
                ' changes to it never reach the file, unlike ACE, which writes through to the
                ' workbook.
                If schema = "main" Then Loaded(kv.Key) = rows
            Next
        End Sub

        ' After UPDATE/INSERT on a sheet or range: cells whose value changed are set, and the workbook saved.
        Public Sub WriteBack(cn As OleDbConnection, table As String)
            If Not Loaded.ContainsKey(table) Then Return
            Dim r = Ranges(table), old = Loaded(table), k = 0
            Using c = cn.Sqlite("SELECT * FROM [" & table & "] ORDER BY rowid", Nothing), rd = c.ExecuteReader()
                While rd.Read()
                    If k = old.Count Then old.Add(New Object(rd.FieldCount - 1) {})
                    For i = 0 To rd.FieldCount - 1
                        Dim v = rd.GetValue(i)
                        If Not Equals(v, old(k)(i)) Then
                            r.Worksheet.Cell(r.RangeAddress.FirstAddress.RowNumber + k + 1, r.RangeAddress.FirstAddress.ColumnNumber + i).Value = XLCellValue.FromObject(If(IsDBNull(v), Nothing, v), Globalization.CultureInfo.CurrentCulture)
                            old(k)(i) = v
                        End If
                    Next
                    k += 1
                End While
            End Using
            Wb.SaveAs(Path)
        End Sub
    End Class

End Namespace
