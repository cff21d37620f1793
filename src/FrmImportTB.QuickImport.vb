' Imports a trial balance from an Excel sheet into the NL table for the company chosen in the
' toolbar, or for every company when the choice contains an underscore. QuickImpTB first zeroes
' the target period column and CYIMP_1 for the chosen company's rows. It then loads NL rows
' holding the target column and a PREV total of earlier periods. Each sheet line is matched by
' account, and profit and loss balances are turned into a single-period movement by subtracting
' PREV. Sheet lines with no matching account are copied to the ss grid for manual entry before the
' unshown recalculation routines run.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Company code taken from the combo box; it is compared with the CC column and also shown in
    ''' the final message.
    ''' </summary>
    Dim CC1 As String
    Dim SQL1 As String
    ''' <summary>
    ''' Balance read from the current sheet line; an empty cell counts as 0.
    ''' </summary>
    Dim balce As Double
    ''' <summary>
    ''' Set to 1 when any NL row takes the current sheet line's balance; 0 sends the line to the
    ''' grid.
    ''' </summary>
    Dim Match As Integer
    Dim row As DataRow
    ''' <summary>
    ''' ds is a field kept across calls, so its tables are cleared at the end to stop the next Fill
    ''' merging into old rows.
    ''' </summary>
    Dim ds As New DataSet
    Dim dt As New DataTable
    Dim da As OleDbDataAdapter
    Dim i, Cnt, Rowcnt As Integer
    Dim strConn As String
    ''' <summary>
    ''' Column ordinals of the account and balance headers in the sheet; as fields they keep earlier
    ''' values if a header is missing.
    ''' </summary>
    Dim zAcc, zBal As Integer
    Sub QuickImpTB()
        Dim IMP As Boolean = False
        ' Leaves room for unmatched lines before any are written; the count is cut back to the
        ' lines actually used once the import finishes.
        ss.ActiveSheet.Rows.Count = 10000
        'get the selected Company name, which is the worksheet
        CC1 = ToolStripComboBox1.Text

        'Make sure a File has been chosen
        If ToolStripTextBox1.Text = "" Then
            MsgBox("Please Choose File using 'Get File'")
            Exit Sub
        End If

        Label4.Text = "Please add any Accounts below not imported via COA and run Quick import again: "

        ToolStripProgressBar1.Visible = True
        'Open the Excel Spreadsheet (the template)
        'Connect to the Excel File
        strConn = "PROVIDER=Microsoft.ACE.OLEDB.12.0;" & _
         "DATA SOURCE=" & ToolStripTextBox1.Text & ";" & _
         "Extended Properties='Excel 12.0 Xml;HDR=YES';"
        Using cnnXL As New OleDbConnection(strConn)
            cnnXL.Open()


            Using con As New OleDbConnection(strConnection)
                con.Open()
                'Open the Data to be compared to
                If Period = 0 Then
                    ' OleDb binds the ? marker by position, so the @CC name is ignored; LIKE lets
                    ' wildcards in the combo text select several companies.
                    SQL = "SELECT Ref,ACCT,CC,TYPE,LYACT_12,CYIMP_1 FROM NL " & "where TYPE<>" & "'" & "STA" & "'" & " and Left(ACCT,4)<>" & "'" & "1VAT" & "'" & " and ACCT<>" & "'" & "VATCONTRA" & "'" & " and CC like ?;"
                Else
                    ' Period is concatenated into the column name, so a value of 5 reads CYFCT_5
                    ' as column 4.
                    SQL = "SELECT Ref,ACCT,CC,TYPE,CYFCT_" & Period & ",CYIMP_1 FROM NL " & "where NL.TYPE<>" & "'" & "STA" & "'" & " and Left(ACCT,4)<>" & "'" & "1VAT" & "'" & " and ACCT<>" & "'" & "VATCONTRA" & "'" & " and CC like ?;"
                End If

                da = New OleDbDataAdapter(SQL, con)
                da.SelectCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                da.Fill(ds, "MyData")
                dt = ds.Tables("MyData")

                ' In this query row(4) is the period column (LYACT_12 or CYFCT_n) and row(5) is
                ' CYIMP_1.
                For Each row In dt.Rows  'This loop clears the IMPORT COL a(5) and the PREV COL a(4).  This in case no match when importing new TB and these values are from the previous Company
                    row(4) = 0
                    row(5) = 0
                Next

                ' The command builder creates the UPDATE from the SELECT and needs a key among the
                ' selected columns; Ref is selected but never read here.
                da.Update(ds, "MyData")
                dt.Clear()
                'Now import the Data from the comp.tbs you need from Excel

                If Period = 0 Then
                    ' Columns are ACCT(0), CC(1), TYPE(2), target(3), PREV(4), CYIMP_1(5) and
                    ' ref(6). There is no CC filter, so company matching happens in the loop.
                    SQL = "SELECT ACCT,CC,TYPE,LYACT_12,LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 1 Then
                    ' For period 1, column 4 is never subtracted, so it only fills the PREV slot.
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_1,CYFCT_2,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 2 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_2,CYFCT_1,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 3 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_3,CYFCT_1+CYFCT_2 as [PREV],CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 4 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_4,CYFCT_1+CYFCT_2+CYFCT_3 as [PREV],CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 5 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_5,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4 as [PREV],CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 6 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_6,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 7 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_7,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 8 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_8,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 9 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_9,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 10 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_10,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 11 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_11,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                ElseIf Period = 12 Then
                    SQL = "SELECT ACCT,CC,TYPE,CYFCT_12,CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11 as PREV,CYIMP_1,ref FROM NL where TYPE<>" & "'" & "STA" & "'" & ";"
                End If

                da = New OleDbDataAdapter(SQL, con)
                cb = New OleDbCommandBuilder(da)
                da.Fill(ds, "MyData1")
                dt = ds.Tables("MyData1")

                'open the Excel to read the trial balance
                SQL1 = "SELECT * from [Sheet1$];"
                Dim objCmd As New OleDbCommand(SQL1, cnnXL)
                Dim objDR As OleDbDataReader : objDR = objCmd.ExecuteReader
                Cnt = 0
                ' The reader only moves forward, so the sheet is read once to count lines for the
                ' progress bar and again to import them.
                While objDR.Read
                    Cnt += 1
                End While
                objDR.Close() 'need to do this here to establish end of file
                ToolStripProgressBar1.Minimum = 0
                ToolStripProgressBar1.Maximum = Cnt
                ToolStripProgressBar1.Value = 0
                Rowcnt = 0 'to establish the block on the blc where the data to go

                objDR = objCmd.ExecuteReader 'to reopen and read from beginning

                'First find the positions of the column headers:

                For i = 0 To objDR.FieldCount - 1
                    ' Header names come from the first sheet row because of HDR=YES; BAL is taken
                    ' as the balance column when BALANCE is absent.
                    If objDR.GetName(i) = "ACCT" Then
                        zAcc = i
                    ElseIf objDR.GetName(i) = "BALANCE" Then
                        zBal = i
                    ElseIf objDR.GetName(i) = "BAL" Then
                        zBal = i
                    End If
                Next i

                'Now cycle through the trial balance to find relevent COMPANY
                If InStr(CC1, "_") > 0 Then
                    If MsgBox("Are you sure you want to import into multiple companies?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        IMP = True
                    Else
                        ' Exit Sub here leaves through both Using blocks, which close the
                        ' connections before anything is written.
                        Exit Sub
                    End If
                End If

                While objDR.Read 'this will cycle thru the excel file a line at a time

                    If IsDBNull(objDR(zAcc)) Then Continue While
                    If IsDBNull(objDR(zBal)) Then balce = 0 Else balce = objDR(zBal)
                    Match = 0

                    For Each row In dt.Rows      'to find the same acct in the datatable
                        ' Prefixing "R" makes both sides strings, so an account that Excel returns
                        ' as a number still compares as text with the NL value.
                        If "R" & row(0) = "R" & Trim(objDR(zAcc)) Then  'look for match in the account and Company
                            ' With IMP set, every NL row with this account is updated whatever its
                            ' company, so one sheet line can fill several companies.
                            If IMP Then 'so to import into all COs in the excel then just match on account ignoring CO on excel
                                ' Types starting with B or E take the balance as it stands. For
                                ' period 0 the import column stays 0 because the value goes to
                                ' LYACT_12.
                                If Microsoft.VisualBasic.Left(row(2), 1) = "B" Or Microsoft.VisualBasic.Left(row(2), 1) = "E" Then
                                    row(3) = balce
                                    If Period = 0 Then row(5) = 0 Else row(5) = balce
                                ElseIf Period = 0 Then
                                    ' Any other type is converted from a cumulative balance to a
                                    ' movement. For example, a balance of 1200 minus LYACT_1..11
                                    ' of 1100 stores 100 in LYACT_12.
                                    row(3) = balce - row(4)
                                    row(5) = 0
                                ElseIf Period = 1 Then
                                    row(3) = balce
                                    row(5) = balce
                                Else
                                    ' For period 3, a year-to-date balance of 900 less
                                    ' CYFCT_1+CYFCT_2 of 600 stores 300 in both CYFCT_3 and
                                    ' CYIMP_1.
                                    row(3) = balce - row(4)
                                    row(5) = balce - row(4)
                                End If
                                Match = 1
                            ElseIf row(1) = CC1 Then 'import only selected Co
                                If Microsoft.VisualBasic.Left(row(2), 1) = "B" Or Microsoft.VisualBasic.Left(row(2), 1) = "E" Then
                                    row(3) = balce
                                    If Period = 0 Then row(5) = 0 Else row(5) = balce
                                ElseIf Period = 0 Then 'LY+no movement
                                    row(3) = balce - row(4)
                                    row(5) = 0
                                ElseIf Period = 1 Then 'PTD
                                    row(3) = balce
                                    row(5) = balce
                                Else 'period>1
                                    row(3) = balce - row(4)
                                    row(5) = balce - row(4)
                                End If
                                Match = 1
                            End If
                        End If
                    Next

                    ' Every field of the unmatched line goes into the next free grid row, in the
                    ' sheet's own column order.
                    If Match = 0 Then  'No match found in trial so put acct in spreadsheet to be entered manually
                        For i = 0 To objDR.FieldCount - 1
                            ss.ActiveSheet.Cells(Rowcnt, i).Text = objDR(i)
                        Next
                        Rowcnt += 1
                    End If
                    ToolStripProgressBar1.Value += 1
                End While

                ' All balances changed in the loop are written back in one batch after the whole
                ' sheet has been read.
                da.Update(ds, "MyData1")

                ds.Tables.Clear()
                dt.Clear()
            End Using
        End Using

        ' Trims the grid to the unmatched lines written; it is 0 when every account matched.
        ss.ActiveSheet.Rows.Count = Rowcnt


        RemoveBlanks()
        UpdateSort()

        CCTemp = ToolStripComboBox1.Text
        FACalc()
        ' Period 0 writes last year's period 12, so TS is set to LYACT only for that recalculation
        ' and then put back to CYFCT.
        If Period = 0 Then
            TS = "LYACT"
            TSBSRecalc("BS")
            TS = "CYFCT"
            MsgBox("The TB for Company " & CC1 & " ; period 12 Last Year has been imported")
        Else
            BSrecalc()
            MsgBox("The TB for Company " & CC1 & " ; period " & Period & "  has been imported")
        End If

        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = False

    End Sub

    ''' <summary>
    ''' The toolbar button runs the import; no other caller is shown.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        QuickImpTB()
    End Sub
End Class
