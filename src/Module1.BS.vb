' Builds a balance sheet in a Spread grid from the ledger table NL. It runs as a crosstab with one
' column per pivot value (cost centre, department column or leading CC characters), or, when Flds
' starts with "Sum", as a grouped query keyed by Rollup. In crosstab mode a header query over all
' B and E types names the grid columns and maps each pivot name to its column. Four section
' queries then fill rows in order: fixed assets, net current assets, loans and long-term
' liabilities, then E types. Per-column sums go into TotL for the three B sections and TotE for
' the E section, which feed the Net Assets, Financed By and Diff rows.
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
Imports FarPoint.Win.Spread.CellType
Imports System.Data.OleDb
Imports FarPoint.Win
Imports Microsoft.VisualBasic
Imports System.Reflection

Partial Module Module1
    Sub BS(ByVal ss As Object, ByVal Flds As Object, ByVal Rpt As Object, ByVal Rollup As Object, ByVal Button As Object)
        ' dbct is set on every numeric cell the method writes, so all figures show a thousands
        ' separator and no decimals within a range of plus or minus 9999999999999.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0

        ' btn is placed in column 0 of each data row when Button is True; with TwoState False it
        ' does not stay down after a press.
        btn.ButtonColor = Color.Cyan
        btn.DarkColor = Color.DarkCyan
        btn.LightColor = Color.AliceBlue
        btn.TwoState = False
        btn.Text = ">"
        btn.TextDown = "...>."
        btn.ShadowSize = 3

        ' The caption in column header row 2, column 1 gets Curr appended, so the currency shows
        ' in the title.
        ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Balance Sheet" & Curr
        ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        Dim ColCount As Integer = 0
        ' Doubling single quotes stops a CC value with an apostrophe from closing the SQL literal
        ' early; for example A'B becomes A''B. CC is matched with LIKE, so any wildcard characters
        ' it holds act as patterns.
        Dim CCLike As String = Replace(CC, "'", "''")

        Dim cnL As New OleDbConnection(strConnection)
        Try

            cnL.Open()
            Dim reader As OleDbDataReader
            Dim Col As Integer = 0
            ' Grid column of each pivot value, by name. Each section's crosstab has only the pivot
            ' values that section posts to, so its fields are placed by name, not by ordinal.
            Dim PivCol As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

            If Left(Flds, 3) <> "Sum" Then
                If Rpt = "ByCC" Then
                    ' CC names go into the caption row of the column header from column 2,
                    ' excluding MAIN. The header loop further down writes over the same cells.
                    SQL = "Select CC,Name from CC where " & CCNodeTest & " and CC<>'MAIN' order by CC;"

                    Dim cmd As New OleDbCommand(SQL, cnL)
                    reader = cmd.ExecuteReader()
                    ' CC names start at column 2, the same column the header loop below uses for
                    ' "Total".
                    Col = 2
                    Do While reader.Read()
                        ss.ActiveSheet.ColumnHeader.Cells(2, Col).Text = reader(1)
                        Col += 1
                    Loop
                    reader.Close()
                    strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,1)='B' or left(TYPE,1)='E') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT [NL].[CC];"
                ElseIf Rpt = "ByDept" Then
                    ' Pivots on the NL column whose name is held in Dept, giving one grid column
                    ' per distinct value of that column.
                    strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,1)='B' or left(TYPE,1)='E') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT NL." & Dept & ";"
                Else
                    ' Groups cost centres by their first CoDigits characters; with CoDigits 2,
                    ' centres 1001 and 1050 both land in pivot column "10".
                    strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,1)='B' or left(TYPE,1)='E') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT left([NL].[CC]," & CoDigits & ");"
                End If
                Dim cmd2 As New OleDbCommand(strSql, cnL)
                reader = cmd2.ExecuteReader()
                ' A crosstab row is ACCTGP, ACCTGP0, the PLfld total, then one field per pivot
                ' value. This query takes every B and E type, so it has the pivot values of every
                ' section below and sets the grid's columns.
                ColCount = reader.FieldCount
                ' Column 2 holds the PLfld total across all pivot values, so PivCol maps PLfld
                ' there for the section loops.
                Col = 2
                ss.ActiveSheet.ColumnHeader.Cells(2, Col).Text = "Total"
                PivCol("PLfld") = Col
                Col += 1
                ' i runs from 2 to FieldCount-2 but reads field i+1, so it covers the pivot fields
                ' at ordinals 3 to FieldCount-1. With FieldCount 6, pivots at ordinals 3, 4 and 5
                ' go to columns 3, 4 and 5, so a grid column equals that field's ordinal in this
                ' query.
                For i = 2 To reader.FieldCount - 2
                    ss.ActiveSheet.ColumnHeader.Cells(2, Col).Text = reader.GetName(i + 1)
                    PivCol(reader.GetName(i + 1)) = Col
                    Col += 1
                Next
            Else
                ' In Sum mode there is no header query and PivCol stays empty. Fields are placed
                ' by ordinal, and ColCount comes from the Fixed Assets query below.
                ColCount = 0
            End If

            '******************************************************************
            Dim TotL(200) As Object

            If Left(Flds, 3) = "Sum" Then
                strSql = "Select Distinct " & Rollup & "," & Flds & " from NL" & VER & " WHERE (left(TYPE,3)='BFA' or left(TYPE,3)='BDE') and CC like '" & CCLike & "' GROUP BY " & Rollup & " ORDER BY " & Rollup & ";"
            ElseIf Rpt = "ByCC" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,3)='BFA' or left(TYPE,3)='BDE') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT [NL].[CC];"
            ElseIf Rpt = "ByDept" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,3)='BFA' or left(TYPE,3)='BDE') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT NL." & Dept & ";"
            Else
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE (left(TYPE,3)='BFA' or left(TYPE,3)='BDE') and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT left([NL].[CC]," & CoDigits & ");"
            End If
            Dim cmd1 As New OleDbCommand(strSql, cnL)
            reader = cmd1.ExecuteReader()
            ' Only the header query and this first section are compared. In Sum mode ColCount was
            ' 0, so it becomes this query's field count.
            If reader.FieldCount > ColCount Then
                ColCount = reader.FieldCount
            End If

            ' Row 0 holds the Fixed Assets heading, and data rows start at row 1.
            Rowcnt = 0
            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Fixed Assets:"
            ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
            Rowcnt += 1
            Do While reader.Read()

                ' Only data rows get the button; heading and total rows never do.
                If Button = True Then
                    ss.ActiveSheet.Cells(Rowcnt, 0).CellType = btn
                End If
                ' Column 1 shows field 1. In crosstab mode that is ACCTGP0; in Sum mode it is the
                ' second selected field.
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = reader(1)
                ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                For i = 2 To reader.FieldCount - 1
                    ' In Sum mode the field ordinal is the grid column. In crosstab mode the
                    ' column is looked up by field name. Example: the header query had pivots X,
                    ' Y, Z in columns 3 to 5; a section whose crosstab has only Z finds Z at
                    ' ordinal 3 but writes it to column 5.
                    Dim c As Integer = If(Left(Flds, 3) = "Sum", i, PivCol(reader.GetName(i)))
                    ' A crosstab yields NULL where a group has no postings for a pivot value.
                    ' Those cells stay empty and add nothing to the totals.
                    If IIf(IsDBNull(reader(i)), False, True) Then
                        ss.ActiveSheet.Cells(Rowcnt, c).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                        ss.ActiveSheet.Cells(Rowcnt, c).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, c).Text = reader(i)
                        ' The sum for grid column c is kept at TotL(c-1), and the total rows read
                        ' TotL(i-1) for column i, so both offsets must change together. The array
                        ' holds 201 entries. An entry starts as Nothing, which late-bound addition
                        ' treats as zero.
                        TotL(c - 1) = TotL(c - 1) + reader(i)
                    End If
                Next
                Rowcnt += 1
            Loop

            '******************************************************************
            If Left(Flds, 3) = "Sum" Then
                ' Between them, the three B sections cover every B type once: BFA and BDE here
                ' first, all other B types except BLO here, and BLO last.
                strSql = "Select Distinct " & Rollup & "," & Flds & " from NL" & VER & " WHERE left(TYPE,1)='B' and left(TYPE,3)<>'BFA' and left(TYPE,3)<>'BDE' and left(TYPE,3)<>'BLO' and CC like '" & CCLike & "' GROUP BY " & Rollup & " ORDER BY " & Rollup & ";"
            ElseIf Rpt = "ByCC" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='B' and left(TYPE,3)<>'BFA' and left(TYPE,3)<>'BDE' and left(TYPE,3)<>'BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT [NL].[CC];"
            ElseIf Rpt = "ByDept" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='B' and left(TYPE,3)<>'BFA' and left(TYPE,3)<>'BDE' and left(TYPE,3)<>'BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT NL." & Dept & ";"
            Else
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='B' and left(TYPE,3)<>'BFA' and left(TYPE,3)<>'BDE' and left(TYPE,3)<>'BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT left([NL].[CC]," & CoDigits & ");"
            End If
            Dim cmd10 As New OleDbCommand(strSql, cnL)
            reader = cmd10.ExecuteReader()

            ' The heading goes on the row after the last fixed-asset row, with no blank row
            ' between.
            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Net Current Assets:"
            ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
            Rowcnt += 1
            Do While reader.Read()

                If Button = True Then
                    ss.ActiveSheet.Cells(Rowcnt, 0).CellType = btn
                End If
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = reader(1)
                ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                For i = 2 To reader.FieldCount - 1
                    Dim c As Integer = If(Left(Flds, 3) = "Sum", i, PivCol(reader.GetName(i)))
                    If IIf(IsDBNull(reader(i)), False, True) Then
                        ss.ActiveSheet.Cells(Rowcnt, c).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                        ss.ActiveSheet.Cells(Rowcnt, c).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, c).Text = reader(i)
                        TotL(c - 1) = TotL(c - 1) + reader(i)
                    End If
                Next
                Rowcnt += 1
            Loop

            '******************************************************************
            If Left(Flds, 3) = "Sum" Then
                ' This section takes only BLO types, the ones left out of the net current assets
                ' query.
                strSql = "Select Distinct " & Rollup & "," & Flds & " from NL" & VER & " WHERE left(TYPE,3)='BLO' and CC like '" & CCLike & "' GROUP BY " & Rollup & " ORDER BY " & Rollup & ";"
            ElseIf Rpt = "ByCC" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,3)='BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT [NL].[CC];"
            ElseIf Rpt = "ByDept" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,3)='BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT NL." & Dept & ";"
            Else
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,3)='BLO' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT left([NL].[CC]," & CoDigits & ");"
            End If
            Dim cmd12 As New OleDbCommand(strSql, cnL)
            reader = cmd12.ExecuteReader()

            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Loans & Long Term Liabilities:"
            ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
            Rowcnt += 1
            Do While reader.Read()

                If Button = True Then
                    ss.ActiveSheet.Cells(Rowcnt, 0).CellType = btn
                End If
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = reader(1)
                ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                For i = 2 To reader.FieldCount - 1
                    Dim c As Integer = If(Left(Flds, 3) = "Sum", i, PivCol(reader.GetName(i)))
                    If IIf(IsDBNull(reader(i)), False, True) Then
                        ss.ActiveSheet.Cells(Rowcnt, c).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                        ss.ActiveSheet.Cells(Rowcnt, c).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, c).Text = reader(i)
                        TotL(c - 1) = TotL(c - 1) + reader(i)
                    End If
                Next
                Rowcnt += 1
            Loop

            ' Net Assets sits right after the last loan row. Rowcnt is not advanced afterwards, so
            ' the E section moves down one row first.
            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Net Assets"
            ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' Totals span every grid column, so a pivot column that appears only in some sections
            ' still gets its total cell.
            For i = 2 To ColCount - 1
                ss.ActiveSheet.Cells(Rowcnt, i).CellType = dbct
                ss.ActiveSheet.Cells(Rowcnt, i).Text = TotL(i - 1)
                ss.ActiveSheet.Cells(Rowcnt, i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Next

            '******************************************************************
            Dim TotE(200) As Object
            ' The E rows start directly below Net Assets with no heading row of their own.
            Rowcnt += 1

            If Left(Flds, 3) = "Sum" Then
                ' E types are every E type under the CC filter, and they feed TotE instead of
                ' TotL.
                strSql = "Select Distinct " & Rollup & "," & Flds & " from NL" & VER & " WHERE left(TYPE,1)='E' and CC like '" & CCLike & "' GROUP BY " & Rollup & " ORDER BY " & Rollup & ";"
            ElseIf Rpt = "ByCC" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='E' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT [NL].[CC];"
            ElseIf Rpt = "ByDept" Then
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='E' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT NL." & Dept & ";"
            Else
                strSql = "TRANSFORM Sum(" & Flds & ") AS SumOfCYFCT SELECT ACCTGP,ACCTGP0, Sum(" & Flds & ") AS [PLfld] From NL WHERE left(TYPE,1)='E' and CC like '" & CCLike & "' GROUP BY [ACCTGP],[ACCTGP0] PIVOT left([NL].[CC]," & CoDigits & ");"
            End If
            Dim cmd11 As New OleDbCommand(strSql, cnL)
            reader = cmd11.ExecuteReader()
            ' This loop matches the B sections except for the sign, and it writes into the same
            ' grid columns through PivCol.
            Do While reader.Read()

                If Button = True Then
                    ss.ActiveSheet.Cells(Rowcnt, 0).CellType = btn
                End If
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = reader(1)
                ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                For i = 2 To reader.FieldCount - 1
                    Dim c As Integer = If(Left(Flds, 3) = "Sum", i, PivCol(reader.GetName(i)))
                    If IIf(IsDBNull(reader(i)), False, True) Then
                        ss.ActiveSheet.Cells(Rowcnt, c).Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                        ss.ActiveSheet.Cells(Rowcnt, c).CellType = dbct
                        ' E values are shown negated and subtracted into TotE. A row value of -500
                        ' therefore shows as 500 and adds 500 to TotE.
                        ss.ActiveSheet.Cells(Rowcnt, c).Text = -reader(i)
                        TotE(c - 1) = TotE(c - 1) - reader(i)
                    End If
                Next
                Rowcnt += 1
            Loop

            ' Financed By takes the row after the last E row and shows TotE for each column from 2
            ' to ColCount-1.
            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Financed By"
            ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

            For i = 2 To ColCount - 1
                ss.ActiveSheet.Cells(Rowcnt, i).CellType = dbct
                ss.ActiveSheet.Cells(Rowcnt, i).Text = TotE(i - 1)
                ss.ActiveSheet.Cells(Rowcnt, i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Next

            ' Diff goes on its own row below Financed By.
            Rowcnt += 1
            ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Diff"

            For i = 2 To ColCount - 1
                ss.ActiveSheet.Cells(Rowcnt, i).CellType = dbct
                ' Each Diff cell is TotL minus TotE for its column; with TotL 500 and TotE 500 the
                ' cell shows 0.
                ss.ActiveSheet.Cells(Rowcnt, i).Text = TotL(i - 1) - TotE(i - 1)
            Next

            ' The column count is the widest field count. In the crosstab layouts that is the
            ' header query, whose pivot values take in those of every section.
            ss.ActiveSheet.Columns.Count = ColCount
            ' Rowcnt points at the Diff row, so adding one keeps that row in the sheet.
            ss.ActiveSheet.Rows.Count = Rowcnt + 1

            ' The connection is closed only after every section and total row has been written.
            cnL.Close()
        Finally
            ' Finally disposes the connection whether the queries succeed or throw.
            If cnL IsNot Nothing Then cnL.Dispose()
        End Try
    End Sub

End Module
