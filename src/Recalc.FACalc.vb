' Projects fixed-asset cost, monthly depreciation and accumulated depreciation for each NL row
' whose TYPE starts with BFA in the CCTemp cost-centre filter, and writes the results back to the
' same table. For each asset row FACalc parses the comma-separated Inv1, Inv2 and Inv3 strings
' into monthly arrays, reconciles months before nPer against actual columns, and rewrites those
' strings. It then sums the existing figures of the accounts listed in the row's Cdays column and
' loads the account named in Ddays, and rolls cost, charge and accumulated balance forward from
' month nPer to Mnthsfwd. Results go to CYFCT columns nPer to 12 and to twelve columns per later
' year up to Invx. It relies on module state set elsewhere, including strConnection, VER, CCTemp,
' Period, Mnthsfwd, Invx, nTSBYPER, ZeroStr, EnterDep and DEPNINMNTH1.
Partial Module Recalc

    Public Sub FACalc()
        Dim Type1 As String
        Dim BudYtdType As String
        ' Type1 is the column prefix being written; it stays CYFCT through each asset row's
        ' calculation, changes per later year near the end, and is set back before the next row.
        Type1 = "CYFCT"
        ' The BudYtdType _12 column acts as the month-0 figure, read before the month-1 column
        ' wherever a month's movement is taken as a difference.
        BudYtdType = "LYACT"
        Dim ACCT As String
        ' Dim with Mnthsfwd + 1 gives an upper bound of Mnthsfwd + 1, so index Mnthsfwd used by
        ' the roll-forward is in range. In Meth3Dep, Meth3DepPY, Meth3DepCty, Inv1 and BegBal,
        ' index k holds month k + 1; AccDep and CumDep are indexed by month number, with CumDep(0)
        ' as an opening balance.
        Dim Meth3Dep(Mnthsfwd + 1) As String
        Dim Meth3DepPY(Mnthsfwd + 1) As String
        Dim Meth3DepCty(Mnthsfwd + 1) As String
        Dim Inv1(Mnthsfwd + 1) As Double
        Dim Balance(Mnthsfwd + 1) As Double
        Dim CumDep(Mnthsfwd + 1) As Double
        Dim BegBal(Mnthsfwd + 1) As Double
        Dim AccDep(Mnthsfwd + 1) As Double

        Using Conn As New System.Data.OleDb.OleDbConnection(strConnection)
            Conn.Open()

            ' Months 1 to nPer - 1 are taken from actual columns; projection starts at month nPer.
            nPer = Period + 1
            Dim cmdSql As New System.Data.OleDb.OleDbCommand
            cmdSql.Connection = Conn

            ' Columns 0 to 11 are read by fixed position, 12 is the _12 column and 13 onward come
            ' from nTSBYPER, so reader(12 + k) is the figure paired with month k. Rows whose Meth1
            ' is ENTER are not processed.
            SQL = "Select ACCT, Meth3, Ddays, Cdays, Meth1, Meth2, Inv2,Inv1,Inv3,Inv4,SDays, TYPE, " & BudYtdType & "_12, " & nTSBYPER & " from NL" & VER & _
              " WHERE left(TYPE,3)='BFA' and CC like ? and (Meth1<>'ENTER');"
            Dim cmd As New System.Data.OleDb.OleDbCommand(SQL, Conn)
            cmd.Parameters.AddWithValue("?", CCTemp)
            Dim reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()

            Do While (reader.Read())


                ACCT = reader(0)

                If IsDBNull(reader(7)) Then
                    vartext = ZeroStr
                Else
                    ' The length difference counts commas: 71 commas means 72 values and 119 means
                    ' 120; a null or any other count falls back to ZeroStr before splitting.
                    If Len(reader(7)) - Len(Replace(CStr(reader(7)), ",", "")) = 71 Or Len(reader(7)) - Len(Replace(CStr(reader(7)), ",", "")) = 119 Then
                        vartext = CStr(reader(7))
                    Else
                        vartext = ZeroStr
                    End If
                End If
                Dim words() As String = vartext.Split(","c)

                For i = 0 To Mnthsfwd - 1
                    Meth3Dep(i) = words(i)
                    ' Blank entries are set to 0 so the numeric comparisons and sums below work on
                    ' every month.
                    If Meth3Dep(i) = "" Or IsDBNull((Meth3Dep(i))) Then Meth3Dep(i) = 0
                Next i

                If IsDBNull(reader(6)) Then
                    vartext = ZeroStr
                Else
                    If Len(reader(6)) - Len(Replace(CStr(reader(6)), ",", "")) = 71 Or Len(reader(6)) - Len(Replace(CStr(reader(6)), ",", "")) = 119 Then
                        vartext = CStr(reader(6))
                    Else
                        vartext = ZeroStr
                    End If
                End If

                words = vartext.Split(","c)

                For i = 0 To Mnthsfwd - 1
                    Meth3DepPY(i) = words(i)
                    If Meth3DepPY(i) = "" Or IsDBNull((Meth3DepPY(i))) Or Meth3DepPY(i) = " " Then Meth3DepPY(i) = 0
                Next i

                'Set PY to new YTD if depreciation leads Hist, else leave PY depreciation
                For i = 0 To nPer - 2

                    ' A rise between consecutive columns fills only a zero entry. Example: 1000
                    ' then 1500 with Meth3Dep(0) = 0 sets Meth3Dep(0) to 500, and the next line
                    ' gives Meth3DepPY(0) = 1000 + 500 - 1500 = 0; with Meth3Dep(0) already 300 it
                    ' gives -200.
                    If ((reader(i + 13) - reader(i + 12)) > 0 And Meth3Dep(i) = 0) Then
                        Meth3Dep(i) = reader(i + 13) - reader(i + 12)
                    End If
                    Meth3DepPY(i) = reader(i + 12) + Meth3Dep(i) - reader(i + 13)
                Next i

                Dim strtext1 As String = ""
                Dim strtext2 As String = ""
                ' Each array is rejoined as exactly Mnthsfwd comma-separated whole numbers with no
                ' trailing comma. Positive values are floored (200.5 becomes 200), and a negative
                ' value is written as -Int(x), so -200.5 becomes 201.
                For i = 0 To Mnthsfwd - 1
                    If Meth3Dep(i) < 0 Then
                        If i = (Mnthsfwd - 1) Then
                            strtext1 = strtext1 + Trim(-Int((Meth3Dep(i))))
                        Else
                            strtext1 = strtext1 + Trim(-Int((Meth3Dep(i)))) + ","
                        End If
                    Else
                        If i = (Mnthsfwd - 1) Then
                            strtext1 = strtext1 + Trim(Int((Meth3Dep(i))))
                        Else
                            strtext1 = strtext1 + Trim(Int((Meth3Dep(i)))) + ","
                        End If
                    End If

                    If Meth3DepPY(i) < 0 Then
                        If i = (Mnthsfwd - 1) Then
                            strtext2 = strtext2 + Trim(-Int((Meth3DepPY(i))))
                        Else
                            strtext2 = strtext2 + Trim(-Int((Meth3DepPY(i)))) + ","
                        End If
                    Else
                        If i = (Mnthsfwd - 1) Then
                            strtext2 = strtext2 + Trim(Int(Meth3DepPY(i)))
                        Else
                            strtext2 = strtext2 + Trim(Int(Meth3DepPY(i))) + ","
                        End If
                    End If


                Next i

                ' Both strings go back to the same asset row, matched on an exact CC, whereas the
                ' read used LIKE.
                cmdSql.CommandText = "Update NL" & VER & " Set Inv1='" & strtext1 & "' where ACCT=? and CC = ?"
                cmdSql.Parameters.Clear()
                cmdSql.Parameters.AddWithValue("?", ACCT)
                cmdSql.Parameters.AddWithValue("?", CCTemp)
                cmdSql.ExecuteNonQuery()
                cmdSql.CommandText = "Update NL" & VER & " Set Inv2='" & strtext2 & "' where ACCT=? and CC = ?"
                cmdSql.Parameters.Clear()
                cmdSql.Parameters.AddWithValue("?", ACCT)
                cmdSql.Parameters.AddWithValue("?", CCTemp)
                cmdSql.ExecuteNonQuery()

                If IsDBNull(reader(8)) Then
                    vartext = ZeroStr
                Else
                    If Len(reader(8)) - Len(Replace(CStr(reader(8)), ",", "")) = 71 Or Len(reader(8)) - Len(Replace(CStr(reader(8)), ",", "")) = 119 Then
                        vartext = CStr(reader(8))
                    Else
                        vartext = ZeroStr
                    End If
                End If
                words = vartext.Split(","c)

                For i = 0 To Mnthsfwd - 1
                    ' Type1 is always CYFCT at this point, so without DEPNINMNTH1 the first
                    ' month's Inv3 value is forced to 0.
                    If DEPNINMNTH1 Then
                        Meth3DepCty(i) = words(i)
                    Else
                        If Type1 = "CYFCT" And i = 0 Then
                            Meth3DepCty(i) = 0
                        Else
                            Meth3DepCty(i) = words(i)
                        End If
                    End If
                    If Meth3DepCty(i) = "" Or IsDBNull((Meth3DepCty(i))) Or Meth3DepCty(i) = " " Then Meth3DepCty(i) = 0
                Next i


                ' Calculate Accum Depn
                For i = 0 To Mnthsfwd
                    AccDep(i) = 0
                    CumDep(i) = 0
                Next i

                'add to cum depn, PY depn from NL table PY values.

                Dim depAccts() As String = RTrim(reader(3)).Split(","c)
                ' Builds one placeholder per listed account. For Cdays "A,B" the clause is (ACCT =
                ' ? or ACCT=?) and CC like ?, with parameters added in that order because OleDb
                ' binds them by position.
                SQL1 = "Select Ref, ACCT, TYPE, Ddays, Cdays, Meth1, " & BudYtdType & "_12, " & nTSBYPER & " from NL" & VER & _
                    " WHERE (ACCT = " & String.Join(" or ACCT=", Enumerable.Repeat("?", depAccts.Length)) & ") and CC like ?;"

                Dim Cmd2 As New System.Data.OleDb.OleDbCommand(SQL1, Conn)
                For Each depAcct As String In depAccts
                    Cmd2.Parameters.AddWithValue("?", depAcct)
                Next
                Cmd2.Parameters.AddWithValue("?", CCTemp)
                Dim reader1 As System.Data.OleDb.OleDbDataReader = Cmd2.ExecuteReader()

                Do While (reader1.Read())
                    For i = 1 To Mnthsfwd
                        ' Column i + 6 is the month-i figure, so AccDep(i) totals month i over all
                        ' listed accounts. From month nPer on, these totals stay in place whenever
                        ' no method calculates a charge below.
                        AccDep(i) += reader1(i + 6)
                    Next i

                Loop
                reader1.Close()


                For i = 0 To Mnthsfwd
                    Balance(i) = 0
                Next i


                'Calculate Accum Depn as at the previous month'
                SQL1 = "Select ACCT,Inv1,Inv2,Inv3,Inv4,Inv5,Inv6," & BudYtdType & "_12, " & Type1 & "_1, " & Type1 & "_2, " & Type1 & "_3, " & Type1 & "_4, " & Type1 & "_5, " & Type1 & "_6, " & Type1 & "_7, " & Type1 & "_8, " & Type1 & "_9, " & Type1 & "_10, " & Type1 & "_11, " & Type1 & "_12 from NL" & VER & _
                    " WHERE ACCT = ? and CC like ?;"

                Dim Cmd3 As New System.Data.OleDb.OleDbCommand(SQL1, Conn)
                ' The Ddays column holds the account code of the row read here, which also
                ' receives the Inv3 string and the accumulated balances.
                Cmd3.Parameters.AddWithValue("?", reader(2).ToString())
                Cmd3.Parameters.AddWithValue("?", CCTemp)
                Dim reader2 As System.Data.OleDb.OleDbDataReader = Cmd3.ExecuteReader()

                Do While (reader2.Read())

                    ' Column 8 is CYFCT_1, so column nPer + 6 is the month-Period figure; with
                    ' nPer = 1 it is the _12 column, the same as CumDepBalbf.
                    CumDepBalbfcy = reader2(nPer + 6)
                    CumDepBalbf = reader2(7)
                    If IsDBNull(reader2(3)) Then
                        vartext = ZeroStr
                    Else
                        If Len(reader2(3)) - Len(Replace(CStr(reader2(3)), ",", "")) = 71 Or Len(reader2(3)) - Len(Replace(CStr(reader2(3)), ",", "")) = 119 Then
                            vartext = CStr(reader2(3))
                        Else
                            vartext = ZeroStr
                        End If
                    End If
                    words = vartext.Split(","c)
                    For i = 1 To nPer - 1
                        ' CumDep(i) takes the actual CYFCT_i balance for every month before nPer,
                        ' which the roll-forward continues from.
                        CumDep(i) = reader2(i + 7)
                    Next i

                    For i = 0 To Mnthsfwd - 1
                        Inv1(i) = words(i)
                        If Inv1(i) = Nothing Or IsDBNull(Inv1(i)) Then Inv1(i) = 0
                    Next i


                    For i = 0 To (nPer - 2)
                        ' Months before nPer are replaced by the depreciation total plus the
                        ' balance movement. Example: AccDep(1) = 100, _12 = -5000, CYFCT_1 = -5100
                        ' gives Inv1(0) = 100 - 5100 + 5000 = 0.
                        Inv1(i) = AccDep(i + 1) + reader2(i + 8) - reader2(i + 7)
                    Next i

                    Dim Inv2Str As String
                    Inv2Str = ""

                    For i = 0 To Mnthsfwd - 1
                        If Inv1(i) < 0 Then
                            If i = (Mnthsfwd - 1) Then
                                Inv2Str = Inv2Str + Trim(-Int(Inv1(i)))
                            Else
                                Inv2Str = Inv2Str + Trim(-Int(Inv1(i))) + ","
                            End If
                        Else
                            If i = (Mnthsfwd - 1) Then
                                Inv2Str = Inv2Str + Trim(Int(Inv1(i)))
                            Else
                                Inv2Str = Inv2Str + Trim(Int(Inv1(i))) + ","
                            End If
                        End If
                    Next i

                    ' If several rows match, each rewrites Inv3 and the last row's Inv1 values are
                    ' used below.
                    cmdSql.CommandText = "Update NL" & VER & " Set Inv3='" & Inv2Str & "' where ACCT=? and CC = ?"
                    cmdSql.Parameters.Clear()
                    cmdSql.Parameters.AddWithValue("?", reader(2).ToString())
                    cmdSql.Parameters.AddWithValue("?", CCTemp)
                    cmdSql.ExecuteNonQuery()


                Loop

                reader2.Close()

                ' Floored running total of Inv1 by month: Inv1 values 10.5, 20 and 5 give 10, 30
                ' and 35.
                For i = 0 To Mnthsfwd - 1
                    If i > 0 Then
                        Balance(i) = Int(Balance(i - 1) + Inv1(i))
                    Else
                        Balance(i) = Int(Inv1(i))
                    End If
                Next i


                Dim BegBalBf As Object
                Dim CumDepBf As Object
                ' Month nPer starts from actuals; each later month starts from the values this
                ' loop produced for the month before.
                For i = (nPer) To Mnthsfwd
                    If i = nPer Then
                        ' With Period = 0 the openings are the _12 columns of the asset and Ddays
                        ' accounts, and CumDep(0) is seeded for the first CumDep step.
                        If i = 1 Then
                            BegBalBf = reader(12)
                            CumDepBf = CumDepBalbf
                            CumDep(0) = CumDepBalbf
                        Else
                            ' Column nPer + 11 is the month nPer - 1 figure of the asset row, for
                            ' example column 13 when nPer is 2.
                            BegBalBf = reader(nPer + 11)
                            CumDepBf = CumDepBalbfcy
                        End If

                    Else
                        ' BegBal(i - 2) is the previous month's cost because BegBal is shifted
                        ' down by one.
                        BegBalBf = BegBal(i - 2)
                        CumDepBf = CumDep(i - 1)

                    End If

                    ' Example: opening 48000, Meth3Dep 2000 and Meth3DepPY 500 give a month cost
                    ' of 49500.
                    BegBal(i - 1) = Int(BegBalBf + Meth3Dep(i - 1) - Meth3DepPY(i - 1))

                    ' When this is skipped, AccDep(i) keeps the total read from the Cdays
                    ' accounts, so those figures flow into CumDep and the updates unchanged.
                    If Not EnterDep And reader(4) <> "Enter Dep" Then
                        If reader(4) = "Straight Line" Then
                            ' DEPNINMNTH1 takes this month's cost from this pass, BegBal(i - 1),
                            ' instead of the previous month's, BegBalBf.
                            If DEPNINMNTH1 Then
                                ' The charge is Meth2 percent a year over twelve months on cost
                                ' less Meth3 and Meth3DepCty. Example: rate 20 on 60000 gives
                                ' 1000; if BegBal + CumDepBf + Meth3DepPY is below that, say 60000
                                ' - 59600 = 400, the charge becomes BegBal + CumDepBf, here 400.
                                AccDep(i) = If(BegBal(i - 1) + CumDepBf + Meth3DepPY(i - 1) < Int(reader(5) * (BegBal(i - 1) - reader(1)) / 100 / 12), BegBal(i - 1) + CumDepBf, Int(reader(5) * (BegBal(i - 1) - reader(1) - Meth3DepCty(i - 1)) / 100 / 12))

                            Else
                                AccDep(i) = If(BegBal(i - 1) + CumDepBf + Meth3DepPY(i - 1) < Int(reader(5) * (BegBalBf - reader(1)) / 100 / 12), BegBal(i - 1) + CumDepBf, Int(reader(5) * (BegBalBf - reader(1) - Meth3DepCty(i - 1)) / 100 / 12))
                            End If
                        Else
                            ' Any other method applies the rate to the previous month's cost from
                            ' this pass, BegBalBf, plus accumulated depreciation plus the running
                            ' total; rate 25 on 48000 gives 1000 a month.
                            AccDep(i) = Int((reader(5) * (BegBalBf + CumDep(i - 1) + Balance(i - 1)) / 100 / 12))
                        End If
                    End If

                    ' Example: previous balance -10000, charge 1000 and Inv1 0 give -11000; the
                    ' charge lowers the balance and Inv1 is added back.
                    CumDep(i) = CumDep(i - 1) - AccDep(i) + Inv1(i - 1)

                Next


                If Type1 = "CYFCT" Then
                    ' Only the remaining months of the current year are written; earlier CYFCT
                    ' columns keep their actuals.
                    For i = nPer To 12
                        If EnterDep = False Then
                            ' The charge goes to the first account in the Cdays list, or the whole
                            ' trimmed value when there is no comma.
                            If InStr(reader(3), ",") = 0 Then
                                cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_" & i & " = " & AccDep(i) & " where ACCT = ? and CC = ?"
                                cmdSql.Parameters.Clear()
                                cmdSql.Parameters.AddWithValue("?", Trim(reader(3)))
                                cmdSql.Parameters.AddWithValue("?", CCTemp)
                                cmdSql.ExecuteNonQuery()
                            Else
                                cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_" & i & " = " & AccDep(i) & " where ACCT = ? and CC = ?"
                                cmdSql.Parameters.Clear()
                                cmdSql.Parameters.AddWithValue("?", Left(reader(3), InStr(reader(3), ",") - 1))
                                cmdSql.Parameters.AddWithValue("?", CCTemp)
                                cmdSql.ExecuteNonQuery()
                            End If

                        End If

                        'Do as below - in following line - to prevent summation issues
                        vartext = Type1 & "_" & i

                        If i = 1 Then
                            vartext1 = BudYtdType & "_12"
                        Else
                            vartext1 = Type1 & "_" & i - 1
                        End If

                        ' The balance is built in SQL from the column written in the previous
                        ' pass, so months must run in ascending order. Example: CYFCT_3 = CYFCT_2
                        ' + (Inv1(2) - AccDep(3)); month 1 builds on the _12 column.
                        cmdSql.CommandText = "UPDATE NL" & VER & " Set " & vartext & " = " & vartext1 & " + " & (Inv1(i - 1) - AccDep(i)) & " where ACCT = ? and CC = ?"
                        cmdSql.Parameters.Clear()
                        cmdSql.Parameters.AddWithValue("?", Trim(reader(2)))
                        cmdSql.Parameters.AddWithValue("?", CCTemp)
                        cmdSql.ExecuteNonQuery()
                        ' BegBal(i - 1) is month i's cost, written to the asset row itself.
                        cmdSql.CommandText = "UPDATE NL" & VER & " Set " & vartext & " = " & BegBal(i - 1) & " where ACCT = ? and CC = ?"
                        cmdSql.Parameters.Clear()
                        cmdSql.Parameters.AddWithValue("?", Trim(reader(0)))
                        cmdSql.Parameters.AddWithValue("?", CCTemp)
                        cmdSql.ExecuteNonQuery()

                    Next i

                End If

                '  Auto Calculation finishes for CYFCT.'
                For y = 2 To Invx
                    ' Year 2 writes NYFCT, year 3 FYFCT and year y beyond that FCT followed by y.
                    If y = 2 Then
                        Type1 = "NYFCT"
                    ElseIf y = 3 Then
                        Type1 = "FYFCT"
                    Else
                        Type1 = "FCT" & y
                    End If
                    If Not EnterDep Then
                        If InStr(reader(3), ",") = 0 Then

                            ' Year y takes months 12(y - 1) + 1 to 12y, so NYFCT_1 to NYFCT_12 get
                            ' AccDep(13) to AccDep(24); Invx years must fit within the arrays'
                            ' upper bound of Mnthsfwd + 1.
                            cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_1 = " & AccDep(1 + ((y - 1) * 12)) & "," & Type1 & "_2 = " & AccDep(2 + ((y - 1) * 12)) & "," & Type1 & "_3 = " & AccDep(3 + ((y - 1) * 12)) & "," & Type1 & "_4 = " & AccDep(4 + ((y - 1) * 12)) & "," & Type1 & "_5 = " & AccDep(5 + ((y - 1) * 12)) & "," & Type1 & "_6 = " & AccDep(6 + ((y - 1) * 12)) & "," & Type1 & "_7 = " & AccDep(7 + ((y - 1) * 12)) & "," & Type1 & "_8 = " & AccDep(8 + ((y - 1) * 12)) & "," & Type1 & "_9 = " & AccDep(9 + ((y - 1) * 12)) & "," & Type1 & "_10 = " & AccDep(10 + ((y - 1) * 12)) & "," & Type1 & "_11 = " & AccDep(11 + ((y - 1) * 12)) & "," & Type1 & "_12 = " & AccDep(12 + ((y - 1) * 12)) & " where ACCT = ? and CC = ?"
                            cmdSql.Parameters.Clear()
                            cmdSql.Parameters.AddWithValue("?", Trim(reader(3)))
                            cmdSql.Parameters.AddWithValue("?", CCTemp)
                            cmdSql.ExecuteNonQuery()

                        Else
                            cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_1 = " & AccDep(1 + ((y - 1) * 12)) & "," & Type1 & "_2 = " & AccDep(2 + ((y - 1) * 12)) & "," & Type1 & "_3 = " & AccDep(3 + ((y - 1) * 12)) & "," & Type1 & "_4 = " & AccDep(4 + ((y - 1) * 12)) & "," & Type1 & "_5 = " & AccDep(5 + ((y - 1) * 12)) & "," & Type1 & "_6 = " & AccDep(6 + ((y - 1) * 12)) & "," & Type1 & "_7 = " & AccDep(7 + ((y - 1) * 12)) & "," & Type1 & "_8 = " & AccDep(8 + ((y - 1) * 12)) & "," & Type1 & "_9 = " & AccDep(9 + ((y - 1) * 12)) & "," & Type1 & "_10 = " & AccDep(10 + ((y - 1) * 12)) & "," & Type1 & "_11 = " & AccDep(11 + ((y - 1) * 12)) & "," & Type1 & "_12 = " & AccDep(12 + ((y - 1) * 12)) & " where ACCT = ? and CC = ?"
                            cmdSql.Parameters.Clear()
                            cmdSql.Parameters.AddWithValue("?", Left(reader(3), (InStr(reader(3), ",") - 1)))
                            cmdSql.Parameters.AddWithValue("?", CCTemp)
                            cmdSql.ExecuteNonQuery()
                        End If

                    End If
                    ' Later years write the computed CumDep values directly instead of building
                    ' them from the previous column in SQL.
                    cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_1 = " & CumDep(1 + ((y - 1) * 12)) & "," & Type1 & "_2 = " & CumDep(2 + ((y - 1) * 12)) & "," & Type1 & "_3 = " & CumDep(3 + ((y - 1) * 12)) & "," & Type1 & "_4 = " & CumDep(4 + ((y - 1) * 12)) & "," & Type1 & "_5 = " & CumDep(5 + ((y - 1) * 12)) & "," & Type1 & "_6 = " & CumDep(6 + ((y - 1) * 12)) & "," & Type1 & "_7 = " & CumDep(7 + ((y - 1) * 12)) & "," & Type1 & "_8 = " & CumDep(8 + ((y - 1) * 12)) & "," & Type1 & "_9 = " & CumDep(9 + ((y - 1) * 12)) & "," & Type1 & "_10 = " & CumDep(10 + ((y - 1) * 12)) & "," & Type1 & "_11 = " & CumDep(11 + ((y - 1) * 12)) & "," & Type1 & "_12 = " & CumDep(12 + ((y - 1) * 12)) & " where ACCT = ? and CC = ?"
                    cmdSql.Parameters.Clear()
                    cmdSql.Parameters.AddWithValue("?", Trim(reader(2)))
                    cmdSql.Parameters.AddWithValue("?", CCTemp)
                    cmdSql.ExecuteNonQuery()
                    ' Because BegBal is shifted by one, index 12(y - 1) holds the first month of
                    ' year y, so NYFCT_1 gets BegBal(12).
                    cmdSql.CommandText = "UPDATE NL" & VER & " Set " & Type1 & "_1 = " & BegBal(0 + ((y - 1) * 12)) & "," & Type1 & "_2 = " & BegBal(1 + ((y - 1) * 12)) & "," & Type1 & "_3 = " & BegBal(2 + ((y - 1) * 12)) & "," & Type1 & "_4 = " & BegBal(3 + ((y - 1) * 12)) & "," & Type1 & "_5 = " & BegBal(4 + ((y - 1) * 12)) & "," & Type1 & "_6 = " & BegBal(5 + ((y - 1) * 12)) & "," & Type1 & "_7 = " & BegBal(6 + ((y - 1) * 12)) & "," & Type1 & "_8 = " & BegBal(7 + ((y - 1) * 12)) & "," & Type1 & "_9 = " & BegBal(8 + ((y - 1) * 12)) & "," & Type1 & "_10 = " & BegBal(9 + ((y - 1) * 12)) & "," & Type1 & "_11 = " & BegBal(10 + ((y - 1) * 12)) & "," & Type1 & "_12 = " & BegBal(11 + ((y - 1) * 12)) & " where ACCT = ? and CC = ?"
                    cmdSql.Parameters.Clear()
                    cmdSql.Parameters.AddWithValue("?", Trim(reader(0)))
                    cmdSql.Parameters.AddWithValue("?", CCTemp)
                    cmdSql.ExecuteNonQuery()
                Next y


                ' Restores the current-year prefix so the next asset row starts from CYFCT.
                Type1 = "CYFCT"

            Loop
            reader.Close()
            Conn.Close()

        End Using
    End Sub


End Module
