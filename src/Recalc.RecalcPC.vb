' Recalculates the percentage-driven, cash-factor and repeat rows of the NL table for one cost
' centre and one forecast series, then writes the changed month values back. The row query's
' column order is fixed: Ref, ACCT, Meth2, Meth3, Meth1, the twelve monthly columns at ordinals 5
' to 16, Ass1, Ass2, and the prior series' month 12 at 19. For each row, a per-month percentage is
' parsed from Meth3 and a base total is summed into the shared Pur array. The row's months are
' then set from these two values, from the cash balance, or by carrying a value forward.
' Everything runs on one open connection, and the adapter's Update pushes the edited DataSet back
' in a single call.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Color
Imports FarPoint.Win
Imports FarPoint.Excel
Imports FarPoint.CalcEngine
Partial Module Recalc
    ''' <summary>
    ''' nTS is the prefix of the monthly columns being recalculated. bfTS is the prefix whose month
    ''' 12 column seeds REPEAT rows. Only months from index nPer-1 onward are rewritten.
    ''' </summary>
    Public Sub RecalcPC(ByVal nTS, ByVal bfTS)
        Dim myrow As DataRow
        Dim MyDS As New DataSet
        Dim MyData1 As DataTable
        Dim MyAdapter1 As OleDbDataAdapter
        Dim MyReader As OleDbDataReader
        Dim strArray() As String
        ' Both arrays have 13 slots, but only indices 0 to 11 (one per month) are used.
        Dim CYPbt(12), BFPbt(12) As Object
        ' For the current-year series, only months after Period are recalculated, e.g. Period=3
        ' gives nPer=4 and the loops start at index 3 (month 4). Every other series starts at
        ' month 1.
        If nTS = "CYFCT" Then
            nPer = Period + 1
        Else
            nPer = 1
        End If
        For i = 0 To 11
            CYPbt(i) = 0
            BFPbt(i) = 0
            Pur(i) = 0
        Next i

        Using myConnection As New OleDbConnection(strConnection)
            myConnection.Open()
            ' The WHERE clause picks the rows this routine edits: any Meth1 starting with '%',
            ' FACTOR with a non-zero Meth3, STOCK%, REPEAT, or PCENT=-1.
            SQL = "Select Ref,ACCT,Meth2,Meth3,Meth1, " & nTS & "_1, " & nTS & "_2, " & nTS & "_3, " & nTS & "_4, " _
                & nTS & "_5, " & nTS & "_6, " & nTS & "_7, " & nTS & "_8, " & nTS _
                & "_9, " & nTS & "_10, " & nTS & "_11, " & nTS & "_12,Ass1,Ass2," & bfTS & "_12" _
                & " from NL" & VER & " where (Left(Meth1,1)='%' or (Meth1='FACTOR' and Meth3<>'0') or Meth1 = 'STOCK%' " _
                & "or Meth1 = 'REPEAT' or PCENT = -1) and CC = ? order by TYPE;"
            MyAdapter1 = New OleDbDataAdapter(SQL, myConnection)
            ' OleDb binds parameters by position, so this single value fills the CC placeholder. A
            ' Nothing CCTemp is sent as an empty string.
            MyAdapter1.SelectCommand.Parameters.AddWithValue("?", If(CCTemp, ""))
            ' Set the command builder so we can update the data changes in the DataSet
            Dim MyCmd As New OleDbCommandBuilder(MyAdapter1)

            'Fill dataset with table called MyData
            MyAdapter1.Fill(MyDS, "MyData1")

            'Set a variable to be the special table in this dataset
            'that was generated through MyAdapter1.Fill
            MyData1 = MyDS.Tables("MyData1")
            For Each myrow In MyData1.Rows
                ' REPEAT rows need no percentage or base total. They only copy values further
                ' down.
                If RTrim(CStr(myrow(4))) = "REPEAT" Then
                    'do nothing
                Else
                    Dim AcctList() As String = Nothing
                    vartext = myrow(3)
                    ' Meth3 holds comma-separated monthly percentages, twelve per series laid end
                    ' to end: CYFCT uses entries 0-11, NYFCT 12-23, FYFCT 24-35, FCT4 36-47, FCT5
                    ' 48-59, FCT6 60-71.
                    strArray = vartext.Split(",")
                    ' A Meth3 of "0", or one with no comma, gives zero for every month. Inside a
                    ' series, an empty entry also becomes zero, because comparing a string with
                    ' Nothing treats Nothing as "".
                    For j = 0 To 11
                        If myrow(3) = "0" Then
                            BFPbt(j) = 0
                        ElseIf InStr(CStr(myrow(3)), ",") = 0 Then
                            BFPbt(j) = 0
                        ElseIf nTS = "CYFCT" Then
                            If strArray(j) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j)
                            End If
                        ElseIf nTS = "NYFCT" Then
                            If strArray(j + 12) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j + 12)
                            End If
                        ElseIf nTS = "FYFCT" Then
                            If strArray(j + 24) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j + 24)
                            End If
                        ElseIf nTS = "FCT4" Then
                            If strArray(j + 36) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j + 36)
                            End If
                        ElseIf nTS = "FCT5" Then
                            If strArray(j + 48) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j + 48)
                            End If
                        ElseIf nTS = "FCT6" Then
                            If strArray(j + 60) = Nothing Then
                                BFPbt(j) = 0
                            Else
                                BFPbt(j) = strArray(j + 60)
                            End If
                        Else
                            BFPbt(j) = strArray(j)
                        End If
                    Next j
                    ' The base query is chosen from Meth1, or from Meth2 for %SALES and %EMP. Each
                    ' query repeats its group key twice, so the twelve sums always begin at reader
                    ' ordinal 2.
                    If RTrim(CStr(myrow(4))) = "%SALES" Or RTrim(CStr(myrow(2))) = "%SALES" Then
                        SQL1 = "Select " & DistinctStr & " left(TYPE,1), left(TYPE,1), Sum(" & nTS _
                               & "_1), Sum(" & nTS & "_2), Sum(" & nTS & "_3), Sum(" & nTS & "_4), Sum(" & nTS & "_5), Sum(" & nTS _
                               & "_6), Sum(" & nTS & "_7), Sum(" & nTS & "_8), Sum(" & nTS & "_9), Sum(" & nTS & "_10), Sum(" & nTS _
                               & "_11), Sum(" & nTS & "_12) from NL" & VER & " where left(TYPE,3)='INC' and CC=? GROUP BY left(TYPE,1);"
                    ElseIf RTrim(CStr(myrow(4))) = "%EMP" Or RTrim(CStr(myrow(2))) = "%EMP" Then
                        SQL1 = "Select " & DistinctStr & " Curr, Curr, Sum(" & nTS _
                               & "_1), Sum(" & nTS & "_2), Sum(" & nTS & "_3), Sum(" & nTS & "_4), Sum(" & nTS & "_5), Sum(" & nTS _
                               & "_6), Sum(" & nTS & "_7), Sum(" & nTS & "_8), Sum(" & nTS & "_9), Sum(" & nTS & "_10), Sum(" & nTS _
                               & "_11), Sum(" & nTS & "_12) from NL" & VER & " where (left(TYPE,3)='OVE' or Meth1='EMPLOY') and CC=? GROUP BY Curr;"
                    ElseIf RTrim(CStr(myrow(4))) = "%PBT" Then
                        SQL1 = "Select " & DistinctStr & " Curr, Curr, Sum(" & nTS _
                               & "_1), Sum(" & nTS & "_2), Sum(" & nTS & "_3), Sum(" & nTS & "_4), Sum(" & nTS & "_5), Sum(" & nTS _
                               & "_6), Sum(" & nTS & "_7), Sum(" & nTS & "_8), Sum(" & nTS & "_9), Sum(" & nTS & "_10), Sum(" & nTS _
                               & "_11), Sum(" & nTS & "_12) from NL" & VER & " where (left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,2)='OV' or left(TYPE,3)='DEP' " _
                               & "or left(TYPE,3)='INT' or left(TYPE,3)='XCT' or ACCT='PBTADJ') and CC=? GROUP BY Curr;"
                    Else
                        ' In the default case, Meth2 is a comma-separated account list. Each
                        ' account gets its own ACCT=? placeholder, e.g. "A,B" becomes (ACCT=? or
                        ' ACCT=?).
                        AcctList = Split(RTrim(CStr(myrow(2))), ",")
                        SQL1 = "Select " & DistinctStr & " left(TYPE,1), left(TYPE,1), Sum(" & nTS _
                           & "_1), Sum(" & nTS & "_2), Sum(" & nTS & "_3), Sum(" & nTS & "_4), Sum(" & nTS & "_5), Sum(" & nTS _
                           & "_6), Sum(" & nTS & "_7), Sum(" & nTS & "_8), Sum(" & nTS & "_9), Sum(" & nTS & "_10), Sum(" & nTS _
                           & "_11), Sum(" & nTS & "_12) from NL" & VER & " where (" & String.Join(" or ", Enumerable.Repeat("ACCT=?", AcctList.Length)) & ") and CC=? GROUP BY left(TYPE,1);"
                    End If
                    Dim MyCommand = New OleDbCommand(SQL1, myConnection)
                    ' Accounts are added before CC to match the placeholder order in SQL1. For the
                    ' %SALES, %EMP and %PBT queries AcctList stays Nothing, so only CC is bound.
                    If AcctList IsNot Nothing Then
                        For Each Acct As String In AcctList
                            MyCommand.Parameters.AddWithValue("?", Acct)
                        Next
                    End If
                    MyCommand.Parameters.AddWithValue("?", If(CCTemp, ""))

                    ' Pur is shared module state and is cleared here, so a query that returns no
                    ' rows leaves a zero base.
                    For i = 0 To 11
                        Pur(i) = 0
                    Next i
                    MyReader = MyCommand.ExecuteReader()
                    ' Each result row overwrites all twelve Pur entries, so when the grouping
                    ' returns several rows, the last one read is kept.
                    Do While MyReader.Read()
                        For i = 0 To 11
                            If IsDBNull(MyReader(i + 2)) = True Then
                                Pur(i) = 0
                            ElseIf RTrim(CStr(myrow(4))) = "%SALES" Or RTrim(CStr(myrow(4))) = "%PBT" Then
                                Pur(i) = -MyReader(i + 2)
                            ElseIf RTrim(CStr(myrow(4))) = "%EMP" Then
                                Pur(i) = MyReader(i + 2)
                            ElseIf MyReader(1) = "I" Then
                                Pur(i) = -MyReader(i + 2)
                            Else
                                Pur(i) = MyReader(i + 2)
                            End If
                        Next i

                    Loop
                    MyReader.Close()
                End If

                ' FACTOR rows use the Pur and percentages computed above, plus the 1CASH balance.
                If RTrim(CStr(myrow(4))) = "FACTOR" Then
                    ' This query has only one key column, so the month sums start at ordinal 1
                    ' rather than 2.
                    SQL1 = "Select " & DistinctStr & " left(TYPE,1), Sum(" & nTS & "_1), Sum(" & nTS _
                           & "_2), Sum(" & nTS & "_3), Sum(" & nTS & "_4), Sum(" & nTS & "_5), Sum(" & nTS _
                           & "_6), Sum(" & nTS & "_7), Sum(" & nTS & "_8), Sum(" & nTS & "_9), Sum(" & nTS & "_10), Sum(" & nTS _
                           & "_11), Sum(" & nTS & "_12) from NL" & VER & " where ACCT='1CASH' and CC=? GROUP BY left(TYPE,1);"
                    Dim MyCommand = New OleDbCommand(SQL1, myConnection)
                    MyCommand.Parameters.AddWithValue("?", If(CCTemp, ""))
                    MyReader = MyCommand.ExecuteReader()
                    Do While MyReader.Read()
                        For i = nPer - 1 To 11
                            ' The cash total for the month is added to the row's current value for
                            ' that month and rounded. Math.Round with no midpoint mode rounds
                            ' halves to even.
                            CYPbt(i) = Math.Round(MyReader(i + 1) + myrow(i + 5), 0)
                        Next i
                    Loop
                    MyReader.Close()
                    ' Months whose percentage was parsed as zero keep their value. After the Ass1
                    ' branch, the result is floored at -Ass2 when Ass2 is non-zero. For example,
                    ' Ass2=4000 turns -5000 into -4000. This floor also applies in mode 2.
                    For i = nPer - 1 To 11
                        If Not BFPbt(i) = Nothing Then
                            'Multiple PBT/CashIn % with Last Month
                            If myrow(17) = 1 Then '=1 = No Limit
                                ' Take percentage 10 and Pur -50000, which give -5000. A CYPbt of
                                ' -3000 is kept, -8000 becomes -5000, and any positive CYPbt sets
                                ' the month to zero.
                                If CYPbt(i) > 0 Then
                                    myrow(i + 5) = 0
                                ElseIf CYPbt(i) > (BFPbt(i) * Pur(i)) / 100 Then
                                    myrow(i + 5) = CYPbt(i)
                                Else
                                    myrow(i + 5) = Math.Round((BFPbt(i) * Pur(i)) / 100, 0)
                                End If
                            ElseIf myrow(17) = 2 Then '2 = No Addition into cashflow - Surplus or Deficit Bank Account (nothing need be added to cashflow)
                            Else '0 = Straight 
                                ' Straight mode: the percentage of the base, e.g. 20 of -10000
                                ' gives -2000.
                                myrow(i + 5) = Math.Round((BFPbt(i) * Pur(i)) / 100, 0)
                            End If
                            'Calculate limit if not no limit
                            If myrow(i + 5) < -myrow(18) And myrow(18) <> 0 Then myrow(i + 5) = -myrow(18)
                        End If
                    Next i
                ElseIf RTrim(CStr(myrow(4))) = "REPEAT" Then
                    For i = nPer - 1 To 11
                        ' The loop runs upward and reads the column before, so month Period's
                        ' value cascades forward. With Period=3, months 4 to 12 all take month 3's
                        ' value. Otherwise every month takes the bfTS month 12 value at ordinal
                        ' 19.
                        If nTS = "CYFCT" And Period <> 0 Then
                            myrow(i + 5) = myrow(i + 4)
                        Else
                            myrow(i + 5) = myrow(19)
                        End If
                    Next i
                Else
                    ' %, STOCK% and PCENT=-1 rows become the rounded percentage of the base.
                    ' Months with no percentage are set to zero.
                    For i = nPer - 1 To 11
                        If Not BFPbt(i) = Nothing Then
                            myrow(i + 5) = Math.Round((BFPbt(i) * Pur(i)) / 100, 0)
                        Else
                            myrow(i + 5) = 0
                        End If
                    Next i
                End If
            Next

            'THIS WILL INITIATE THE UPDATE
            Try
                ' The command builder created after the adapter supplies the UPDATE statement, so
                ' only rows edited above are written back.
                MyAdapter1.Update(MyDS, "MyData1")
            Catch MyException As DBConcurrencyException
                ' The message names the series and the first column (Ref) of the row that failed
                ' to update.
                MessageBox.Show("A file lock prevented update of database. Please rerun Recalc." & vbCrLf & nTS & MyException.Row.Item(0))
            End Try
            MyData1.Clear()
            MyAdapter1.Dispose()
        End Using
    End Sub

End Module
