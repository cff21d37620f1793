' Builds a profit and loss report in a Spread sheet by walking the LAYOUT table in Ref order and,
' for each layout line, querying the NL ledger tables for that section and writing one sheet row
' per returned group. The query depends on Rpt: the ByCC, ByCompany and ByDept forms pivot one
' summed column per value read from CC or NL, the MgtAccs and 5YrPlan forms join NL to NL1 (and
' NL2), and any other form reads NL with the VER suffix, filtered by CC and DeptFilter. As rows
' are written, Object arrays indexed by result column keep running totals. Those totals feed the
' section subtotal, Total Overheads, Total Income, DIV and percentage rows placed between
' sections. Rowcnt, the cell types and the report flags are module-level state shared across
' Module1.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
Imports FarPoint.Win.Spread.Model

Partial Module Module1
    Public Sub PL(ByVal ss As Object, ByVal Flds As Object, ByVal Rpt As Object, ByVal Rollup As Object, ByVal Button As Object, ByVal StartRow As Object, ByVal StartCol As Object)
        ' The sheet is given room for 2000 rows up front. After the last row is written it is cut
        ' back to Rowcnt + 1.
        ss.ActiveSheet.Rows.Count = 2000
        ' dbct shows whole numbers and dbct2 shows two decimals. Both use thousands separators and
        ' the same plus and minus limit.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        dbct2.ShowSeparator = True
        dbct2.DecimalPlaces = 2
        dbct2.MaximumValue = 9999999999999.0
        dbct2.MinimumValue = -9999999999999.0
        btn.ButtonColor = Color.Cyan
        btn.DarkColor = Color.DarkCyan
        btn.LightColor = Color.AliceBlue
        btn.TwoState = False
        btn.Text = ">"
        btn.TextDown = "...>."
        btn.ShadowSize = 3
        ' Button mode adds the title to the header and bolds every cell. The range is set from the
        ' column count at this moment, so it is fixed before the pivot reports widen the sheet.
        If Button = True Then
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Profit & Loss Account" & Curr
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        End If
        ' Pivot reports can add one column per cost centre, company or department, so the sheet is
        ' widened to 600 columns here. At the end it is trimmed to LastCol + 1.
        If Rpt = "ByCompany" Or Rpt = "ByCC" Or Rpt = "ByDept" Then
            ss.ActiveSheet.Columns.Count = 600
        End If
        ' The first record replaces this with its own nTOTAL value, so the section-change test
        ' never fires on the first layout line.
        Dim InSect As String = "Gross Profit"
        Dim FirstLine As String
        ' These arrays are indexed by result-column number and start unset. Late-bound arithmetic
        ' treats the unset values as zero the first time they are added to or subtracted from. PC
        ' is never reset. PCTOT is cleared at each INC line, and Tot, BaseTot and PCBaseTot only
        ' grow.
        Dim PC(100) As Object
        Dim PCTOT(100) As Object
        Dim Tot(100) As Object
        Dim BaseTot(100) As Object
        Dim PCBaseTot(100) As Object
        Dim PCcount, TOTrow As Integer
        Dim FirstRow As Integer = 0
        Dim OvhCnt As Integer = 0
        Dim IncCnt As Integer = 0
        Dim StartSub As Integer = 0
        Dim Recno As Integer = 0
        ' FirstLine is the layout TYPE that triggers the one Total Overheads row. When
        ' depreciation sits below the line, the row comes just before the DEP line, and Tot leaves
        ' out DEP values.
        If DepBelowLine Then
            FirstLine = "DEP"
        Else
            FirstLine = "XCT"
        End If

        Dim ii, LastCol As Integer
        Using cn2 As OleDbConnection = New OleDbConnection(strConnection)
            cn2.Open()
            SQL = "Select TYPE,ACCTGP,nTOTAL,ShowSectTot from LAYOUT Order by Ref"
            Dim cmdDataBroker As OleDbCommand = New OleDbCommand(SQL, cn2)
            ' MainLoop stays open while each layout line runs further commands on the same
            ' connection.
            Dim MainLoop As OleDbDataReader = cmdDataBroker.ExecuteReader()
            Rowcnt = StartRow

            While MainLoop.Read
                If Recno = 0 Then
                    InSect = MainLoop(2)
                    Recno = 1
                End If
                ' In the pivot forms the list of columns is read again for every layout line. The
                ' header cells in row 1 are rewritten from column 3 onward, one per value.
                If Rpt = "ByCC" Or Rpt = "ByCompany" Or Rpt = "ByDept" Then
                    Dim CCsql As String
                    If Rpt = "ByCC" Then
                        CCsql = "Select CC,Name from CC where " & CCNodeTest & " and CC<>'MAIN' order by CC;"
                    ElseIf Rpt = "ByCompany" Then
                        ' A company is the first CoDigits characters of a cost-centre code. Both
                        ' selected columns carry that prefix, so the header and the alias are the
                        ' same text.
                        CCsql = "Select Distinct left([CC]," & CoDigits & "),left([CC]," & CoDigits & ") from CC where " & CCNodeTest & " and CC<>'MAIN' group by left([CC]," & CoDigits & "),left([CC]," & CoDigits & ");"
                    Else
                        CCsql = "Select Distinct " & Dept & "," & Dept & " from NL WHERE (left(TYPE,1)<>'B' and left(TYPE,1)<>'E') group by " & Dept & "," & Dept & ";"
                    End If
                    strSql = ""
                    Dim cmdDataBroker2 As OleDbCommand = New OleDbCommand(CCsql, cn2)
                    Dim DepsList As OleDbDataReader = cmdDataBroker2.ExecuteReader()
                    strSql = strSql & "SELECT Distinct " & Rollup & ",Sum(" & Flds & ") as 'Total'"
                    ii = 3
                    While DepsList.Read
                        ss.ActiveSheet.ColumnHeader.Cells(1, ii).Text = DepsList(0)
                        ii = ii + 1
                        If Rpt = "ByCC" Then
                            ' Each pivot column is a conditional sum: a row's Flds value counts
                            ' only when its CC matches this list value. Single quotes are doubled
                            ' so the value stays inside the SQL literal.
                            strSql = strSql & ",Sum(IIF([NL].[CC] = '" & Replace(DepsList(0) & "", "'", "''") & "', " & Flds & ",0)) as '" & Replace(DepsList(1) & "", "'", "''") & "'"
                        ElseIf Rpt = "ByCompany" Then
                            strSql = strSql & ",Sum(IIF(left([NL].[CC]," & CoDigits & ") = '" & Replace(DepsList(0) & "", "'", "''") & "', " & Flds & ",0)) as '" & Replace(DepsList(1) & "", "'", "''") & "'"
                        Else
                            strSql = strSql & ",Sum(IIF(" & Dept & " = '" & Replace(DepsList(0) & "", "'", "''") & "', " & Flds & ",0)) as '" & Replace(DepsList(1) & "", "'", "''") & "'"
                        End If
                    End While

                    ' The layout line picks its ledger rows by section (ACCTGP) and by the first
                    ' two characters of its TYPE. MAIN cost-centre rows are left out.
                    strSql = strSql & " FROM NL" & VER & " WHERE Sect ='" & Replace(MainLoop(1) & "", "'", "''") & "' and left(TYPE,2)='" & Left(MainLoop(0), 2) &
                             "' and CC<>'MAIN' GROUP BY " & Rollup & ";"
                    DepsList.Close()
                ElseIf Rpt = "MgtAccs(Act,Ver1,Ver2)" Or Rpt = "5YrPlan+Ver1" Then
                    ' Rollup is ByVal, so this override is local. It still holds for every later
                    ' layout line in this call.
                    Rollup = "NL.ACCTGP,NL.ACCTGP0"
                    ' With more than one version, MgtAccs also joins NL2. Every other case of this
                    ' branch joins only NL1, matched on CC and ACCT.
                    If NoVersions > 1 And Rpt = "MgtAccs(Act,Ver1,Ver2)" Then
                        strSql = "Select Distinct " & Rollup & ", " & Flds & " from (NL INNER JOIN NL1 ON (NL.CC = NL1.CC) AND (NL.ACCT = NL1.ACCT)) INNER JOIN NL2 ON (NL.CC = NL2.CC) AND (NL.ACCT = NL2.ACCT) WHERE NL.Sect ='" & Replace(MainLoop(1) & "", "'", "''") & "' and (left(NL.TYPE,2)='" & Left(MainLoop(0), 2) & "' or NL.Type='DEP' or NL.Type='INT') and NL.CC like '" & Replace(CC, "'", "''") & "' " & DeptFilter & " GROUP BY " & Rollup & " ORDER BY " & Rollup & " Asc;"
                    Else
                        strSql = "Select Distinct " & Rollup & ", " & Flds & " from NL" & VER & " Inner Join NL1 on NL.CC = NL1.CC and NL.ACCT = NL1.ACCT WHERE NL.Sect ='" & Replace(MainLoop(1) & "", "'", "''") & "' and (left(NL.TYPE,2)='" & Left(MainLoop(0), 2) & "' or NL.Type='DEP' or NL.Type='INT') and NL.CC like '" & Replace(CC, "'", "''") & "' " & DeptFilter & " GROUP BY " & Rollup & " ORDER BY " & Rollup & " Asc;"
                    End If
                Else
                    ' DEP and INT rows are taken in addition to the TYPE prefix match. CC is
                    ' matched with LIKE, so it can hold a wildcard pattern.
                    strSql = "Select Distinct " & Rollup & ", " & Flds & " from NL" & VER & " WHERE Sect ='" & Replace(MainLoop(1) & "", "'", "''") & "' and (left(TYPE,2)='" & Left(MainLoop(0), 2) & "' or left(Type,3)='DEP' or left(Type,3)='INT') and CC like '" & Replace(CC, "'", "''") & "' " & DeptFilter & " GROUP BY " & Rollup & " ORDER BY " & Rollup & " Asc;"
                End If
                Dim cmd As OleDbCommand = New OleDbCommand(strSql, cn2)
                Dim drSql1 = cmd.ExecuteReader()
                ' Clearing FirstLine and setting FirstRow make this row appear only once. It is
                ' written before the rows of the line that starts the overheads.
                If MainLoop(0) = FirstLine And FirstRow = 0 And ShowOHActive Then
                    FirstLine = ""           'Insert Totals For DEP Signify Starting OHS
                    Rowcnt = Rowcnt + 1
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total Overheads"
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    For i = 2 To drSql1.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                        ' A %Inc/(Dec) column is derived from the column one to its left over the
                        ' column three to its left, minus 1. For example, 120 over 100 gives 0.2.
                        If Left(drSql1.GetName(i), 10) = "%Inc/(Dec)" Then
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = Tot(i - 1) / Tot(i - 3) - 1
                        Else
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = Tot(i)
                        End If
                    Next i
                    FirstRow = 1
                End If
                ' A change in nTOTAL closes the previous section. Its name, held in InSect, is
                ' written with the running totals. Before any OVH line has been processed it uses
                ' PCTOT, which restarts at each INC line. After that it uses PC, which runs across
                ' the whole report.
                If MainLoop(2) <> InSect Then
                    Rowcnt = Rowcnt + 1
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = InSect
                    ss.ActiveSheet.Rows(Rowcnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    For i = 2 To drSql1.FieldCount - 1
                        If Left(drSql1.GetName(i), 10) = "%Inc/(Dec)" Then
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = PC(i - 1) / PC(i - 3) - 1
                        Else
                            If StartSub < 1 Then
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = PCTOT(i)
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = PC(i)
                            End If
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                        End If
                    Next i

                    If ShowPCActive Then
                        Rowcnt = Rowcnt + 1
                        ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = InSect & " %"
                        For i = 2 To drSql1.FieldCount - 1
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = pctcell
                            If StartSub < 1 Then
                                ' The sign is flipped because PC and PCTOT subtract every value.
                                ' For example, an income value of -1000 and a cost of 600 give PC
                                ' = 400 and BaseTot = -1000, so -400 / -1000 shows 40%.
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -PCTOT(i) / PCBaseTot(i)
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -PC(i) / BaseTot(i)
                            End If
                        Next i
                    End If
                End If
                ' Total Income is written once, just before the first OVH line. StartSub is only
                ' raised after this check, so the condition holds for that first OVH line. It
                ' shows BaseTot negated.
                If MainLoop(0) = "OVH" And OvhCnt = 0 And StartSub = 0 And ShowINCActive Then           ' Do Total Income
                    Rowcnt = Rowcnt + 1
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total Income"
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    For i = 2 To drSql1.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                        If Left(drSql1.GetName(i), 10) = "%Inc/(Dec)" Then
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = BaseTot(i - 1) / BaseTot(i - 3) - 1
                        Else
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -BaseTot(i)
                        End If
                    Next i
                    OvhCnt = 1
                End If
                ' Each INC line restarts the section subtotal used before overheads begin.
                If MainLoop(0) = "INC" Then
                    IncCnt = IncCnt + 1
                    For i = 1 To drSql1.FieldCount - 1
                        PCTOT(i) = 0
                    Next i
                End If
                If MainLoop(0) = "OVH" Then StartSub = StartSub + 1

                InSect = MainLoop(2)           'Stamp New SubCategory
                ' An OVH line with no ledger rows writes nothing. It also leaves LastCol
                ' unchanged.
                If drSql1.HasRows = False And MainLoop(0) = "OVH" Then

                Else
                    Rowcnt = Rowcnt + 1
                    ' TOTrow marks the first data row of this layout line. After the loop Rowcnt
                    ' is one past the last data row.
                    TOTrow = Rowcnt
                    Do While drSql1.Read()
                        If Button = True Then
                            ss.ActiveSheet.Cells(Rowcnt, 0).CellType = btn
                            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Drill"
                            ' The drill button's note keeps the section code, so a click can tell
                            ' which ACCTGP the row belongs to.
                            ss.ActiveSheet.Cells(Rowcnt, 0).Note = MainLoop(1)
                        End If
                        If IsDBNull(drSql1(1)) = True Then
                            ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Unidentified"
                        Else
                            ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = drSql1(1)
                        End If

                        ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New Font("MS Sans Serif", 10)
                        For i = 2 To drSql1.FieldCount - 1
                            ' NULL values are neither written nor added to any total.
                            If IsDBNull(drSql1(i)) = False Then
                                If Left(drSql1.GetName(i), 10) <> "%Inc/(Dec)" Then
                                    ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                                End If
                                ' All non-percentage values on INC lines are shown negated. On
                                ' other lines only columns whose names begin with VAR are negated.
                                If (MainLoop(0) = "INC" And Left(drSql1.GetName(i), 10) <> "%Inc/(Dec)") Or (MainLoop(0) <> "INC" And Left(drSql1.GetName(i), 3) = "VAR") Then
                                    ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -drSql1(i)
                                Else
                                    ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = drSql1(i)
                                End If
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New Font("MS Sans Serif", 10)
                                ' PC and PCTOT gather the negated value, while Tot, BaseTot and
                                ' PCBaseTot gather it as stored. This is why the total rows negate
                                ' or divide with the signs shown.
                                PCTOT(i) = PCTOT(i) - drSql1(i)
                                PC(i) = PC(i) - drSql1(i)
                                If DepBelowLine Then
                                    If Left(MainLoop(0), 2) = "OV" Then
                                        Tot(i) = Tot(i) + drSql1(i)
                                    End If
                                ElseIf Left(MainLoop(0), 2) = "OV" Or MainLoop(0) = "DEP" Then
                                    Tot(i) = Tot(i) + drSql1(i)
                                End If
                                If Left(MainLoop(0), 3) = "INC" Then
                                    BaseTot(i) = BaseTot(i) + drSql1(i)
                                    PCBaseTot(i) = PCBaseTot(i) + drSql1(i)
                                End If

                            End If
                        Next i
                        Rowcnt = Rowcnt + 1
                    Loop           'Sub Cats

                    ' The total takes the spare row after the data. The row offset equals the
                    ' number of data rows. For example, with TOTrow 10 and rows 10 to 12 written,
                    ' Rowcnt is 13 and Sum(R[-3]C:R[-1]C) covers rows 10 to 12.
                    If MainLoop(3) = True And Rowcnt > TOTrow Then
                        PCcount = Rowcnt          'Insert Total Line if SHowSectTot in LayOut =True
                        ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total " & MainLoop(1)
                        ss.ActiveSheet.Rows(Rowcnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                        ' The formulas below are written in R1C1 relative form, so the sheet is
                        ' switched to that reference style first.
                        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
                        For i = 2 To drSql1.FieldCount - 1
                            If Left(drSql1.GetName(i), 10) = "%Inc/(Dec)" Then
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Formula = "(Sum(R[-" & PCcount - TOTrow & "]C[-1]:R[-1]C[-1])/Sum(R[-" & PCcount - TOTrow & "]C[-3]:R[-1]C[-3]))-1"
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Formula = "Sum(R[-" & PCcount - TOTrow & "]C:R[-1]C)"
                            End If
                        Next i
                    Else
                        ' With no total row, Rowcnt steps back so the next insert does not leave a
                        ' blank row. If no rows came back at all, it returns to the row written
                        ' before this line.
                        Rowcnt = Rowcnt - 1
                    End If
                    ' LastCol is the highest result column. The DIV row, the closing percentage
                    ' row and the trimming of the pivot sheet's width all use it.
                    LastCol = (drSql1.FieldCount - 1)
                End If

                ' A DIV line gets an extra row with the running PC totals. It is labelled with the
                ' current section, because InSect was already updated above. drSql1 is still open
                ' here, so its column names can still be read.
                If MainLoop(0) = "DIV" Then  ' Insert Div Totals then Reset byline below Div Line
                    Rowcnt = Rowcnt + 1
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = InSect
                    ss.ActiveSheet.Rows(Rowcnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    For i = 2 To LastCol
                        If Left(drSql1.GetName(i), 10) = "%Inc/(Dec)" Then
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = PC(i - 1) / PC(i - 3) - 1
                        Else
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = PC(i)
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                        End If
                    Next i
                End If
                drSql1.Close()

            End While


            'Insert %PL Line
            If ShowPCActive Then
                Rowcnt = Rowcnt + 1
                ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = InSect & " %"
                For i = 2 To LastCol
                    ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = pctcell
                    ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -PC(i) / BaseTot(i)

                Next i
            End If
            ' The row count is cut to the last written row, which drops the unused part of the
            ' 2000 rows reserved at the start.
            ss.ActiveSheet.Rows.Count = Rowcnt + 1
            If Rpt = "ByCompany" Or Rpt = "ByCC" Or Rpt = "ByDept" Then
                ss.ActiveSheet.Columns.Count = LastCol + 1
            End If

            MainLoop.Close()
            cn2.Close()

        End Using

    End Sub

End Module
