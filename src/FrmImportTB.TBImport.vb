' Imports a trial balance from an Excel workbook into the NL accounts table in one button handler,
' using OleDb over both the workbook and the application database. It validates the BALANCE
' column, adds accounts missing from NL and lists them in the grid, zeroes the chosen period for
' the selected company, then writes each spreadsheet balance into the matching NL row. Balances
' that match no NL row are also listed in the grid. Main.Period chooses the target column: 0 means
' period 12 of last year (LYACT_12), and 1 to 12 mean CYFCT_1 to CYFCT_12. Afterwards it runs the
' sort and recalculation routines.
Imports System.IO
Imports System.Data.OleDb

Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Section label for each new account, derived from its TYPE code and stored in NL.Sect.
    ''' </summary>
    Dim Vartext As String
    ''' <summary>
    ''' Table name used in the FROM clause of both workbook queries. It is not assigned in this
    ''' method.
    ''' </summary>
    Dim nTbl As String

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Dim A As String = "0"
        Dim BB As String = "0"

        ' Gives the grid room for up to 500 listed rows before import. The count is trimmed to
        ' Rowcnt at the end.
        ss.ActiveSheet.Rows.Count = 500
        ' Any runtime error from here on, including a bad range name or a missing column, jumps to
        ' L3. L3 shows the range and column hint and hides the progress bar.
        On Error GoTo L3

        Label1.Text = "New Accounts Imported:"
        If ToolStripTextBox1.Text = "" Then
            MsgBox("Please Choose File using 'Get File'")
        Else

            ToolStripProgressBar1.Visible = True
            FileCheck()

            ' HDR=YES makes the first row of the range supply the column names ACCT, ACCTName, CC
            ' and so on that the queries below refer to.
            strConn = "PROVIDER=" & Main.Provider & ";DATA SOURCE=" & ToolStripTextBox1.Text & ";Extended Properties='Excel 12.0 Xml;HDR=YES';"
            Using connection As New OleDbConnection(strConn)
                connection.Open()
                Using ADOcon As New OleDbConnection(Main.strConnection)
                    ADOcon.Open()
                    Dim tcmd As New OleDbCommand
                    tcmd.Connection = ADOcon

                    Rowcnt = 0
                    CC1 = ToolStripComboBox1.Text
                    SQL = "Select " & "ACCT" & "," & "ACCTName" & "," & "CC" & "," & "ACCTGP0" & "," & "TYPE" & "," & "BALANCE" & " from " & nTbl & " where ACCT is not null;"
                    Dim command As New OleDbCommand(SQL, connection)
                    Dim reader As OleDbDataReader = command.ExecuteReader
                    Cnt = 0
                    ' The first pass only validates. A single non-numeric or blank BALANCE aborts
                    ' the whole import before NL is changed.
                    While reader.Read
                        Cnt += 1
                        If Not (IsNumeric(reader(5))) Then
                            MsgBox("The field " & reader.GetName(5) & " in your TB speadsheet range has data in it that is blank or is not numeric? Please change and try again")
                            ADOcon.Close()
                            connection.Close()
                            Exit Sub
                        End If
                    End While
                    reader.Close()

                    ' The second pass re-runs the same query to find accounts that are not yet in
                    ' NL.
                    reader = command.ExecuteReader
                    If reader.HasRows() = True Then
                        While reader.Read 'If no rows first time then account is missing
                            ' The account is looked up by exact ACCT and by CC with LIKE, so a CC
                            ' cell holding wildcards can match several companies.
                            SQL = "SELECT " & "ACCT" & " FROM NL where ACCT=? and CC like ?"
                            Dim command2 As New OleDbCommand(SQL, ADOcon)
                            command2.Parameters.AddWithValue("?", Trim(reader(0)))
                            command2.Parameters.AddWithValue("?", reader(2) & "")
                            Dim reader2 As OleDbDataReader = command2.ExecuteReader
                            If reader2.HasRows() = False Then
                                ' A blank group or type cell compares equal to Nothing as a
                                ' string. Those rows default to group "Other Creditors" and type
                                ' "BWC".
                                If reader(3) & "" = Nothing Then
                                    A = "Other Creditors"
                                Else
                                    A = reader(3)
                                End If
                                If reader(4) & "" = Nothing Then
                                    BB = "BWC"
                                Else
                                    BB = reader(4)
                                End If

                                ' The section is picked by TYPE code. INC, DEP, XCT, INT, TAX and
                                ' DIV must match exactly, while any code starting with CO or OV
                                ' matches. Anything else, including the BWC default, gets "0".
                                If BB = "INC" Then
                                    Vartext = "Sales"
                                ElseIf Strings.Left(BB, 2) = "CO" Then
                                    Vartext = "Cost of Sales"
                                ElseIf Strings.Left(BB, 2) = "OV" Then
                                    Vartext = "Overheads"
                                ElseIf BB = "DEP" Then
                                    Vartext = "Depreciation"
                                ElseIf BB = "XCT" Then
                                    Vartext = "Exceptionals"
                                ElseIf BB = "INT" Then
                                    Vartext = "Interest"
                                ElseIf BB = "TAX" Then
                                    Vartext = "Corporation Tax"
                                ElseIf BB = "DIV" Then
                                    Vartext = "Dividends"
                                Else
                                    Vartext = "0"
                                End If

                                ' Each added account is listed in the grid. Column 5 carries a
                                ' note that sets these rows apart from unmatched balances listed
                                ' later.
                                ss.ActiveSheet.Cells(Rowcnt, 0).Text = reader(0)
                                ss.ActiveSheet.Cells(Rowcnt, 1).Text = reader(1)
                                ss.ActiveSheet.Cells(Rowcnt, 2).Text = reader(2)
                                ss.ActiveSheet.Cells(Rowcnt, 3).Text = BB
                                ss.ActiveSheet.Cells(Rowcnt, 4).Text = A
                                ss.ActiveSheet.Cells(Rowcnt, 5).Text = "Account Added From TB file"

                                Rowcnt = Rowcnt + 1
                                ' New accounts always get ACCTGP '999'. The name has its
                                ' apostrophes stripped and is cut to fs characters.
                                tcmd.CommandText = "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP,ACCTGP0,Sect) VALUES(?,?,?,?,'999',?,?);"
                                tcmd.Parameters.Clear()
                                tcmd.Parameters.AddWithValue("?", Trim(reader(0)))
                                tcmd.Parameters.AddWithValue("?", reader(2) & "")
                                tcmd.Parameters.AddWithValue("?", BB)
                                tcmd.Parameters.AddWithValue("?", Strings.Left(Replace(reader(1), "'", ""), fs))
                                tcmd.Parameters.AddWithValue("?", A)
                                tcmd.Parameters.AddWithValue("?", Vartext)

                                tcmd.ExecuteNonQuery()
                            End If
                            reader2.Close()
                        End While
                    End If

                    ' Zeroes the target period column and CYIMP_1 for the selected company before
                    ' loading. NL accounts that are absent from the trial balance therefore end up
                    ' at 0. STA types, accounts starting with 1VAT and VATCONTRA are excluded, so
                    ' they keep their values.
                    If Main.Period = 0 Then
                        SQL = "SELECT Ref,ACCT,CC,TYPE,LYACT_12,CYIMP_1 FROM NL where NL.TYPE<>'STA' and Left(ACCT,4)<>'1VAT' and ACCT<>'VATCONTRA' and CC like ?;"
                    Else
                        SQL = "SELECT Ref,ACCT,CC,TYPE,CYFCT_" & Main.Period & ",CYIMP_1 FROM NL where NL.TYPE<>'STA' and Left(ACCT,4)<>'1VAT' and ACCT<>'VATCONTRA' and CC like ?;"
                    End If
                    da = New OleDbDataAdapter(SQL, ADOcon)
                    da.SelectCommand.Parameters.AddWithValue("?", ToolStripComboBox1.Text)
                    ' The command builder creates the UPDATE that da.Update uses. Ref, the first
                    ' selected column, gives it a key to locate each row.
                    Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)

                    da.Fill(ds, "MyData")
                    dt = ds.Tables("MyData")
                    For Each row In dt.Rows
                        row(4) = 0
                        row(5) = 0
                    Next
                    da.Update(ds, "MyData")            ' data adapter Update method sends changes to the original database data Or()
                    dt.Clear()

                    ' Selects the target period as column 3 and the sum of the earlier periods as
                    ' PREV in column 4. In period 1, column 4 is CYFCT_2, which the match loop
                    ' ignores. In period 2, it is just CYFCT_1.
                    If Main.Period = 0 Then
                        SQL = "SELECT ACCT,CC,TYPE,LYACT_12,LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 1 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_1,CYFCT_2,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 2 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_2,CYFCT_1,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 3 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_3,CYFCT_1+CYFCT_2 as [PREV],CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 4 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_4,CYFCT_1+CYFCT_2+CYFCT_3 as [PREV],CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 5 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_5,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4 as [PREV],CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 6 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_6,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 7 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_7,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 8 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_8,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 9 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_9,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 10 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_10,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 11 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_11,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10 as PREV,CYIMP_1,ref FROM NL;"
                    ElseIf Main.Period = 12 Then
                        SQL = "SELECT ACCT,CC,TYPE,CYFCT_12,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11 as PREV,CYIMP_1,ref FROM NL;"
                    End If
                    da = New OleDbDataAdapter(SQL, ADOcon)
                    cb = New OleDbCommandBuilder(da)

                    da.Fill(ds, "MyData1")
                    dt = ds.Tables("MyData1")

                    ' Same range as before without TYPE. Its five fields are copied straight into
                    ' grid columns 0 to 4 for unmatched rows.
                    SQL1 = "Select " & "ACCT" & "," & "ACCTName" & "," & "CC" & "," & "ACCTGP0" & "," & "BALANCE" & " from " & nTbl & " where ACCT is not null;"
                    Dim command1 As New OleDbCommand(SQL1, connection)
                    Dim reader1 As OleDbDataReader
                    Cnt = 0
                    ' Counts the rows first so the progress bar maximum equals the number of rows
                    ' processed in the next pass.
                    reader1 = command1.ExecuteReader
                    While reader1.Read
                        Cnt += 1
                    End While
                    reader1.Close()

                    ToolStripProgressBar1.Minimum = 0
                    ToolStripProgressBar1.Maximum = Cnt
                    ToolStripProgressBar1.Value = 0

                    reader1 = command1.ExecuteReader
                    While reader1.Read
                        ' A blank balance is treated as 0.
                        If reader1(4) = Nothing Then
                            balce = 0
                        Else
                            balce = reader1(4)
                        End If
                        Match = 0
                        ' Scans every loaded NL row without stopping at the first hit, so each row
                        ' with the same ACCT and CC is set. The "R" prefix makes both sides
                        ' compare as text.
                        For Each row In dt.Rows
                            If "R" & row(0) = "R" & Trim(reader1(0)) And row(1) = reader1(2) Then
                                ' Types starting with B or E take the cumulative balance as given.
                                ' Other types store the movement for the period.
                                If Strings.Left(row(2), 1) = "B" Or Strings.Left(row(2), 1) = "E" Then
                                    row(3) = balce                         ' Cy balance value  e.g. 100000
                                    If Main.Period = 0 Then
                                        row(5) = 0                         ' cy variance value  e.g. Read row thru to row they found their balance imp value e.g. 100000
                                    Else
                                        row(5) = balce                         ' cy variance value  e.g. Read row thru to row they found their balance imp value e.g. 100000
                                    End If
                                Else
                                    If Main.Period = 0 Then
                                        ' For last year, period 12 becomes the TB balance minus
                                        ' LYACT_1 to LYACT_11, and CYIMP_1 is cleared.
                                        row(3) = balce - row(4)                         ' Cy balance value  e.g. 100000
                                        row(5) = 0
                                    ElseIf Main.Period = 1 Then
                                        row(3) = balce                         ' Cy balance value  e.g. 100000
                                        row(5) = balce
                                    Else
                                        ' Example for period 3: a balance of 1000 with
                                        ' CYFCT_1+CYFCT_2 = 600 writes 400 to both CYFCT_3 and
                                        ' CYIMP_1.
                                        row(3) = balce - row(4)                         ' Cy balance value  e.g. 100000
                                        row(5) = balce - row(4)                         ' cy variance value  e.g. Read row thru to row they found their balance imp value e.g. 100000
                                    End If
                                End If
                                Match = 1
                            End If
                        Next row
                        ' A spreadsheet row with no NL match is only listed in the grid, with
                        ' column 5 left empty. Nothing is written for it.
                        If Match = 0 Then
                            For i = 0 To reader1.FieldCount - 1
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = If(IsDBNull(reader1(i)), "", reader1(i))
                            Next
                            Rowcnt = Rowcnt + 1
                        End If
                        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1

                    End While

                    ' Writes all the period and CYIMP_1 changes back to NL in one update. Clearing
                    ' the tables lets the next import refill "MyData" and "MyData1" from scratch.
                    da.Update(ds, "MyData1")            ' data adapter Update method sends changes to the original database data Or()
                    ds.Tables.Clear()                    ' removes all dataset.datatables and rows

                    dt.Clear()
                End Using
            End Using

            ' These steps run after both connections are disposed, so they work on the committed
            ' NL data.
            RemoveBlanks()
            UpdateSort()
            ' Stores the imported company in Main.CCTemp before the recalculation calls.
            Main.CCTemp = ToolStripComboBox1.Text
            FACalc()

            ' For last year, Main.TS is switched to "LYACT" only for the balance sheet
            ' recalculation and then set back to "CYFCT".
            If Main.Period = 0 Then
                Main.TS = "LYACT"
                TSBSRecalc("BS")
                Main.TS = "CYFCT"
                MsgBox("The TB for Company " & CC1 & " ; period 12 Last Year has been imported")
            Else
                BSrecalc()
                MsgBox("The TB for Company " & CC1 & " ; period " & Main.Period & "  has been imported")
            End If

            ToolStripProgressBar1.Value = 0
            ToolStripProgressBar1.Visible = False
        End If

        ' Shrinks the grid to the rows actually listed: new accounts followed by unmatched
        ' balances.
        ss.ActiveSheet.Rows.Count = Rowcnt
        Exit Sub

L3:
        ' This handler is reached only through On Error, so one message covers every failure.
        MsgBox("Please Check your import data. Is your input range named 'TB'. Do the following column names exist ACCT,ACCTName,CC,ACCTGP0,TYPE,BALANCE.")
        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = False
        Exit Sub

    End Sub
End Class
