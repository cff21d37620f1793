' Builds a percentage-allocation worksheet in a FarPoint Spread grid for the cost centre held in
' Main.CC. Each NL account that is percentage-based (Meth1 of '%ACCT' or PCENT true) is written as
' a row. Under it go the accounts it is measured against, chosen by its Meth2 value: income
' accounts for %SALES, employee or overhead accounts for %EMP, or else an explicit comma-separated
' account list. A formula row then divides the percentage account by its contributors, using R1C1
' relative references, so each group's rows must stay contiguous in the order written. Rowcnt,
' SQL, strSql and the cell types dbct, pctcell and txtcell are module-level variables that this
' routine sets and reuses.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Module Module1

    Public Sub PCentAcct(ByVal ss, ByVal nTS)

        ' R1C1 style is needed because the formula row builds references such as R[-2]C from row
        ' offsets rather than fixed addresses.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1

        ' The 47-column count is provisional; it is replaced by the query's field count plus one
        ' once the reader is open, and the 500 rows are trimmed at the end.
        ss.ActiveSheet.Columns.Count = 47
        ss.ActiveSheet.Rows.Count = 500
        ss.ActiveSheet.Columns.Default.Width = 63

        ss.ActiveSheet.Columns(0).Width = 100
        ss.ActiveSheet.Columns(1).Width = 100
        ' Grid column n holds main-query field n-1 because column 0 is a label column, so column 2
        ' is ACCT, column 5 is Meth2 and column 6 is %VATABLE.
        ss.ActiveSheet.Columns(2).CellType = txtcell
        ss.ActiveSheet.Columns(5).CellType = txtcell
        ss.ActiveSheet.Columns(6).CellType = pctcell

        ' Numeric cell type for the money columns: whole numbers with thousands separators,
        ' bounded at plus or minus 9999999999999.
        With dbct
            .ShowSeparator = True
            .DecimalPlaces = 0
            .MaximumValue = 9999999999999.0R
            .MinimumValue = -9999999999999.0R
        End With

        pctcell.DecimalPlaces = 2

        SQL = "SELECT ACCTName,ACCT,CC,Meth1,Meth2,Ass1 as [%VATABLE],Ass2 as [DefDays]," & _
              "PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12," & _
              "(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) as [PriorYr]," & _
              "LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12," & _
              "(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) as [LastYr]," & _
              "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12," & _
              "(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) as [Yr1]," & _
              "NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12," & _
              "(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) as [Yr2]" & _
              " from NL where (Meth1='%ACCT' or PCENT= true) and CC like ?;"

        Using cn As OleDbConnection = New OleDbConnection(Main.strConnection)

            cn.Open()

            Dim ar As OleDbCommand

            ar = New OleDbCommand(SQL, cn)
            ' The LIKE parameter lets Main.CC carry wildcards, whereas the contributor queries
            ' below match the row's own CC exactly.
            ar.Parameters.AddWithValue("?", Main.CC)

            Dim dR As OleDbDataReader = ar.ExecuteReader

            Rowcnt = 0

            'Prepare spread header

            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 0).Text = " "
            ' Resizes the sheet to 60 columns: one label column plus the 59 selected fields.
            ss.ActiveSheet.Columns.Count = dR.FieldCount + 1

            For i = 0 To dR.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 1).Text = dR.GetName(i)
            Next

            If dR.HasRows = True Then

                While dR.Read

                    ' Column 0 repeats the account name as the group label, and the loop below
                    ' writes it again in column 1.
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = dR.Item(0)

                    For i = 0 To dR.FieldCount - 1
                        ' Fields from index 8 onward get the numeric cell type; lower indexes,
                        ' including PYACT_1 at index 7, keep the column's default type.
                        If i > 7 Then
                            ss.ActiveSheet.Cells(Rowcnt, i + 1).CellType = dbct
                        End If
                        ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = dR.Item(i)
                    Next

                    Rowcnt = Rowcnt + 1
                    Dim nL As Int32 = 0
                    ' accts stays empty for %SALES and %EMP, so the parameter loop below then adds
                    ' only the CC parameter.
                    Dim accts() As String = New String() {}

                    ' Meth2 (field 4) selects the contributor set; each branch returns the same
                    ' columns with a leading Type field, 60 in all.
                    If dR.Item(4) = "%SALES" Then

                        strSql = "SELECT Type,ACCTName,ACCT,CC,Meth1,Meth2,Ass1,Ass2," & _
                                  "PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12," & _
                                  "(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) as [PriorYr]," & _
                                  "LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12," & _
                                  "(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) as [LastYr]," & _
                                  "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12," & _
                                  "(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) as [Yr1]," & _
                                  "NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12," & _
                                  "(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) as [Yr2]" & _
                                  " from NL where left(TYPE,3) = 'INC' and CC = ?;"
                    ElseIf dR.Item(4) = "%EMP" Then

                        strSql = "SELECT Type,ACCTName,ACCT,CC,Meth1,Meth2,Ass1,Ass2," & _
                                  "PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12," & _
                                  "(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) as [PriorYr]," & _
                                  "LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12," & _
                                  "(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) as [LastYr]," & _
                                  "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12," & _
                                  "(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) as [Yr1]," & _
                                  "NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12," & _
                                  "(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) as [Yr2]" & _
                                  " from NL where (left(Meth1,3)='EMP' or left(TYPE,3)='OVE') and CC = ?;"
                    Else

                        ' Example: Meth2 "4000,4010 " is trimmed and split into {"4000","4010"},
                        ' giving WHERE (ACCT=? or ACCT=?) and CC=? with three parameters.
                        accts = Split(RTrim(dR.Item(4)), ",")

                        strSql = "SELECT Type,ACCTName,ACCT,CC,Meth1,Meth2,Ass1,Ass2," & _
                                 "PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12," & _
                                 "(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) as [PriorYr]," & _
                                 "LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12," & _
                                 "(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) as [LastYr]," & _
                                 "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12," & _
                                 "(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) as [Yr1]," & _
                                 "NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12," & _
                                 "(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) as [Yr2]" & _
                                 " from NL where (" & String.Join(" or ", Enumerable.Repeat("ACCT=?", accts.Length)) & ") and CC = ?;"


                    End If


                    Dim ar2 As OleDbCommand

                    ar2 = New OleDbCommand(strSql, cn)

                    ' OleDb parameters are positional, so the account values must be added before
                    ' CC to match the order of the ? markers.
                    For Each acct As String In accts
                        ar2.Parameters.AddWithValue("?", acct)
                    Next
                    ' Contributors are restricted to the percentage row's own cost centre (field
                    ' 2), not the LIKE pattern used above.
                    ar2.Parameters.AddWithValue("?", dR.Item(2))

                    Dim dR2 As OleDbDataReader = ar2.ExecuteReader

                    While dR2.Read

                        ' Contributor field k is written to column k, which aligns with main field
                        ' k-1 in column k because Type is skipped, so both row kinds share
                        ' columns.
                        ss.ActiveSheet.Cells(Rowcnt, 0).Text = "% of:"

                        For i = 0 To dR2.FieldCount - 2
                            ' From column 9 the figures are numeric; indexes 3 to 6 (Meth1, Meth2,
                            ' Ass1, Ass2) are left blank, and the rest copy across as text.
                            If i > 7 Then
                                ss.ActiveSheet.Cells(Rowcnt, i + 1).CellType = dbct
                                ' Any Type starting with "INC" has its figures sign-flipped.
                                If Left(dR2.Item(0), 3) = "INC" Then
                                    ' Negating income figures makes them positive before they are
                                    ' used as the divisor in the formula row.
                                    ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = -dR2.Item(i + 1)
                                Else
                                    ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = dR2.Item(i + 1)
                                End If

                            ElseIf i = 3 Or i = 4 Or i = 5 Or i = 6 Then
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = dR2.Item(i + 1)
                            End If
                        Next

                        Rowcnt = Rowcnt + 1
                        ' nL counts contributor rows so the formula row knows how far up the
                        ' percentage account lies.
                        nL = nL + 1
                    End While

                    'ENTER % CALC FORMULAS
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Actual/Assumed %'s:"

                    ' Formulas cover columns 9 to 59, the numeric figures; with no contributor
                    ' rows (nL = 0) only the label is written.
                    For i = 8 To dR2.FieldCount - 2

                        ss.ActiveSheet.Cells(Rowcnt, i + 1).CellType = pctcell

                        ' Example with nL = 3: the percentage row is at r, contributors are at r+1
                        ' to r+3 and the formula at r+4 reads R[-4]C/Sum(R[-1]C:R[-3]C).
                        If nL = 1 Then
                            ss.ActiveSheet.Cells(Rowcnt, i + 1).Formula = "R[-2]C/R[-1]C"
                        ElseIf nL > 1 Then
                            ss.ActiveSheet.Cells(Rowcnt, i + 1).Formula = "R[-" & nL + 1 & "]C/Sum(R[-1]C:R[-" & nL & "]C)"
                        End If


                    Next

                    ' The contributor reader is closed before the next main row, because the next
                    ' group opens a new command and reader on the same connection.
                    dR2.Close()
                    ar2.Dispose()

                    ' Skips past the formula row and leaves one blank row before the next group.
                    Rowcnt = Rowcnt + 2

                End While

            End If

        End Using

        ' Trims the sheet to the rows used plus one, discarding the remainder of the 500 preset
        ' rows.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1

        'hide Assum & Act columns
        For i = 1 To 12
            ' Hides columns 8 to 19, the twelve PYACT months, leaving the PriorYr total in column
            ' 20 visible.
            ss.ActiveSheet.SetColumnVisible(i + 7, False)

        Next

        For i = 1 To 12
            ' Hides columns 21 to 32, the twelve LYACT months, leaving the LastYr total in column
            ' 33 and all forecast columns visible.
            ss.ActiveSheet.SetColumnVisible(i + 20, False)
        Next


    End Sub

End Module
