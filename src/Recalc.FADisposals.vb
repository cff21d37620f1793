' Builds monthly fixed-asset disposal forecasts for one cost centre and writes them back to the
' versioned NL table. FADisposals adds up three monthly series over the cost centre's BFA rows
' into arrays indexed by month from the start of the forecast. It then writes the first series
' minus the other two into the 1DISP row, and stores each series on its own account row. FArecalc
' steps through the matching cost centres and sets the shared CCTemp before each FACalc call, and
' FADisposals reads CCTemp for every query.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Partial Module Recalc

    Public Sub FADisposals()

        Dim i As Integer
        ' Code to update the Disposal Forecasts in the OvData Table.
        Dim MyRow As DataRow
        Dim ds As DataSet = New DataSet()
        Dim tbl As DataTable
        Dim adsql As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim sqlCmd1 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        ' Each array has Mnthsfwd+2 slots, but the loops fill only indexes 0 to Mnthsfwd-1. Later
        ' reads beyond that range get the default 0 (or Nothing).
        Dim MyArray(Mnthsfwd + 1) As String
        Dim CostArray(Mnthsfwd + 1) As Integer
        Dim MyArray_1(Mnthsfwd + 1) As String
        Dim CostArray_1(Mnthsfwd + 1) As Double
        Dim ReplArray(Mnthsfwd + 1) As Integer
        Dim ReplDeprArray(Mnthsfwd + 1) As Integer
        Dim FieldList() As String

        ' nPer is the first month still to be forecast. For example, Period 4 gives nPer 5, so
        ' only CYFCT_5 to CYFCT_12 are overwritten below.
        nPer = CInt(Period + 1)

        Dim CurrentMonth As String
        Dim M As Integer
        Dim y As Integer
        Dim InvTotal As Integer

        ' Create an OleDbconnection object.
        Using conn As OleDbConnection = New OleDbConnection(strConnection)

            ' Open connection
            conn.Open()

            sqlCmd1 = New OleDbCommand
            sqlCmd1.Connection = conn
            ' The command text of sqlCmd1 is replaced for every UPDATE below. This one parameter
            ' stays bound, so each UPDATE's single ? placeholder receives CCTemp.
            sqlCmd1.Parameters.AddWithValue("@CC", CCTemp)

            For M = 0 To Mnthsfwd - 1
                CostArray(M) = 0
                ReplDeprArray(M) = 0
                ReplArray(M) = 0

            Next M

            ' VER is appended to the table name to choose which NL table is read and updated. Rows
            ' whose Meth1 is ENTER are left out of the totals.
            SQL = "Select ACCT, Meth3, Ddays, Cdays, Meth1, Meth2, Inv2, Inv1, Inv3, Inv4, Inv5, Inv6, SDays, TYPE from NL" & VER & " WHERE left(TYPE,3)='BFA' and CC like ? and (Meth1<>'ENTER');"
            Dim command As OleDbCommand = New OleDbCommand(SQL, conn)
            command.Parameters.AddWithValue("@CC", CCTemp)
            reader = command.ExecuteReader()
            ' read the retrieved information row by row
            'calculating monthly depreciation
            While reader.Read()
                If IsDBNull(reader.Item(6)) Then
                    vartext = ZeroStr
                Else
                    ' A series is accepted only with exactly 71 or 119 commas, which means 72 or
                    ' 120 values. Any other shape, or a null, is replaced by ZeroStr, so that row
                    ' adds nothing.
                    If Len(reader.Item(6)) - Len(Replace(reader.Item(6), ",", "")) = 71 Or Len(reader.Item(6)) - Len(Replace(reader.Item(6), ",", "")) = 119 Then
                        vartext = reader.Item(6)
                    Else
                        vartext = ZeroStr
                    End If
                End If
                FieldList = vartext.Split(","c)
                For y = 0 To Mnthsfwd - 1
                    MyArray(y) = FieldList(y)
                    ' Empty or single-space entries become 0 before they are added. Option Strict
                    ' Off lets the string be converted implicitly into the Integer total.
                    If MyArray(y) = Nothing Or IsDBNull(MyArray(y)) Or MyArray(y) = " " Then
                        MyArray(y) = 0
                    End If
                    CostArray(y) = CostArray(y) + MyArray(y)
                Next

                If IsDBNull(reader.Item(12)) Then
                    vartext = ZeroStr
                Else
                    If Len(reader.Item(12)) - Len(Replace(reader.Item(12), ",", "")) = 71 Or Len(reader.Item(12)) - Len(Replace(reader.Item(12), ",", "")) = 119 Then
                        vartext = reader.Item(12)
                    Else
                        vartext = ZeroStr
                    End If
                End If

                FieldList = vartext.Split(","c)
                For y = 0 To Mnthsfwd - 1
                    ' Blank entries are forced to "0" so that the implicit numeric conversion on
                    ' the sum below does not fail.
                    If Trim(FieldList(y)) = "" Then FieldList(y) = "0"

                    If IsDBNull(reader.Item(12)) = False Then
                        If reader.Item(12) = "0" Then
                            MyArray_1(y) = 0
                        Else
                            MyArray_1(y) = FieldList(y)
                        End If
                    Else
                        MyArray_1(y) = 0
                    End If
                    ReplDeprArray(y) = ReplDeprArray(y) + MyArray_1(y)
                Next
                ' The lookup key for the inner query is the outer row's column 2 (Ddays), not its
                ' ACCT. The inner rows' Inv3 series is summed into ReplArray.
                SQL1 = "Select ACCT,Inv1,Inv2,Inv3,Inv4,Inv5,Inv6 from NL" & VER & " WHERE ACCT = ? and CC like ?;"
                Dim command1 As OleDbCommand = New OleDbCommand(SQL1, conn)
                command1.Parameters.AddWithValue("@ACCT", reader.Item(2).ToString())
                command1.Parameters.AddWithValue("@CC", CCTemp)
                reader1 = command1.ExecuteReader()
                ' read the retrieved information row by row
                Do While reader1.Read
                    If IsDBNull(reader1.Item(3)) Then
                        vartext = ZeroStr
                    Else
                        If Len(reader1.Item(3)) - Len(Replace(reader1.Item(3), ",", "")) = 71 Or Len(reader1.Item(3)) - Len(Replace(reader1.Item(3), ",", "")) = 119 Then
                            vartext = reader1.Item(3)
                        Else
                            vartext = ZeroStr
                        End If
                    End If

                    FieldList = vartext.Split(","c)
                    For y = 0 To Mnthsfwd - 1
                        If Trim(FieldList(y)) = "" Then FieldList(y) = "0"
                        ' CostArray_1 holds Doubles, but ReplArray holds Integers. Any fractional
                        ' value is rounded when it is added on the next step.
                        CostArray_1(y) = FieldList(y)
                        If CostArray_1(y) = Nothing Or IsDBNull(CostArray_1(y)) Then
                            CostArray_1(y) = 0
                        End If
                        ReplArray(y) = ReplArray(y) + CostArray_1(y)
                    Next
                Loop 'reader1.Read
                reader1.Close()
            End While ' rows in reader.read
            reader.Close()

            'PUT IN OVDATA TABLE
            CurrentMonth = "CYFCT"
            For M = nPer To 12
                ' The month number picks the column, and the array index is M-1. For example, M=5
                ' writes CostArray(4) - ReplArray(4) - ReplDeprArray(4) into CYFCT_5. The value is
                ' concatenated into the SQL text, and only CC is passed as a parameter.
                sqlCmd1.CommandText = "UPDATE NL" & VER & " Set " & CurrentMonth & "_" & M & " = " & CostArray(M - 1) - ReplArray(M - 1) - ReplDeprArray(M - 1) & " where ACCT = '1DISP' and CC = ?"
                sqlCmd1.ExecuteNonQuery()
            Next

            InvTotal = Invx
            ' Each later estimate year takes the next block of twelve array slots. For example,
            ' i=3 writes FYFCT_1 from index 24. Slots at or past Mnthsfwd add nothing.
            For i = 2 To InvTotal  ' for each estimate version set up
                If i = 2 Then
                    CurrentMonth = "NYFCT"
                ElseIf i = 3 Then
                    CurrentMonth = "FYFCT"
                Else
                    CurrentMonth = "FCT" & i
                End If

                For M = 1 To 12
                    sqlCmd1.CommandText = "UPDATE NL" & VER & " Set " & CurrentMonth & "_" & M & " = " & CostArray(M - 1 + (i - 1) * 12) - ReplArray(M - 1 + (i - 1) * 12) - ReplDeprArray(M - 1 + (i - 1) * 12) & " where ACCT = '1DISP' and CC = ?"
                    sqlCmd1.ExecuteNonQuery()
                Next M
            Next i

            'only do the original estimate for the next 5 total years to save processing time.
            If Yrsfwd < 7 Then
                ' Columns 0 to 2 are Ref, ACCT and TYPE, so the period columns from nTSBYPER start
                ' at index 3. The loop below writes item y+2, which means nTSBYPER must supply at
                ' least Mnthsfwd columns.
                SQL = "Select Ref, ACCT, TYPE, " & nTSBYPER & " from NL" & VER & " WHERE (ACCT = '1DISCOST' or ACCT = '1DISDEPN' or ACCT = '1DISSP') and CC like ?;"
                adsql = New OleDbDataAdapter(SQL, conn)
                adsql.SelectCommand.Parameters.AddWithValue("@CC", CCTemp)
                ' The command builder generates the UPDATE that adsql.Update runs, using the
                ' Select above. Without it, writing the edited rows back would have no command to
                ' use.
                cb = New OleDbCommandBuilder(adsql)
                adsql.Fill(ds, "MyData3")
                tbl = ds.Tables("MyData3")
                'Cycle through each budget sheet for each year

                For Each MyRow In tbl.Rows
                    For y = 1 To Mnthsfwd
                        If MyRow.Item(1) = "1DISCOST" Then
                            MyRow.Item(y + 2) = CostArray(y - 1)
                        ElseIf MyRow.Item(1) = "1DISSP" Then
                            MyRow.Item(y + 2) = ReplDeprArray(y - 1)
                        Else
                            MyRow.Item(y + 2) = ReplArray(y - 1)
                        End If
                    Next
                Next
                adsql.Update(ds, "MyData3")
                tbl.Clear()
                adsql.Dispose()
                ' Exit Sub leaves from inside the Using block, so the connection is still
                ' disposed.
                Exit Sub
            Else 'just forecast out for this year.
                ' Beyond the year limit above, each series is handed to FillAllTS for its account
                ' with offset 0, instead of through the adapter.
                Call FillAllTS("1DISCOST", CostArray, 0)
                Call FillAllTS("1DISDEPN", ReplArray, 0)
                Call FillAllTS("1DISSP", ReplDeprArray, 0)
                Exit Sub
            End If

        End Using
    End Sub

    Public Sub FArecalc()

        ' An underscore in CC is treated as a LIKE pattern, narrowed further by CCNodeTest and
        ' ordered by CC. Without an underscore, only an exact match is returned.
        If InStr(CC, "_") > 0 Then
            SQL = "Select CC,Name,FXCC from CC where CC LIKE ? and " & CCNodeTest & " Order by CC;"
        Else
            SQL = "Select CC,Name,FXCC from CC where CC=?"
        End If

        Using openconn2 As OleDbConnection = New OleDbConnection(strConnection)
            openconn2.Open()
            Dim command1 As OleDbCommand = New OleDbCommand(SQL, openconn2)
            command1.Parameters.AddWithValue("@CC", CC)
            Dim reader As OleDbDataReader = command1.ExecuteReader()
            Do While reader.Read
                ' CCTemp is the shared cost-centre value that FACalc works on. It must be set
                ' before each call, and it keeps the last cost centre's value after the loop ends.
                CCTemp = reader.Item(0)
                Call FACalc()
            Loop 'reader.Read
            reader.Close()
            openconn2.Close()
        End Using

    End Sub
End Module
