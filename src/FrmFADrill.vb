' Shows the fixed assets of one cost account and cost centre in a spreadsheet grid and lets the
' user edit them. For each asset the grid builds a five-row block: cost, cumulative cost,
' depreciation charge, depreciation on disposal and accumulated depreciation, across 72 monthly
' columns. Total, breakdown and ledger comparison rows follow the blocks. List rebuilds the whole
' sheet from the FA table and fills the class-level Add, Dis and DepDis arrays as it reads, and
' each handler that changes data calls it again afterwards. Grid column equals FA field index plus
' one, and the fixed row order inside a block lets formulas and handlers reach neighbouring rows
' by offset. Account, cost centre, method and rate come from shared values, which the loan and
' account buttons rewrite before handing control to other forms.
Imports System.Data.OleDb
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Public Class FrmFADrill
    ''' <summary>
    ''' SQL and the counters i, j and r are class-level, so List, ss_Change and the post handler all
    ''' overwrite them.
    ''' </summary>
    Dim SQL As String
    Dim i As Integer
    Dim j As Integer
    Dim r As Integer
    Dim RowCnt As Integer
    Private ReadOnly nmbrcell As New FarPoint.Win.Spread.CellType.NumberCellType
    Private ReadOnly bttncell As New FarPoint.Win.Spread.CellType.ButtonCellType
    ''' <summary>
    ''' Index 0 is the brought-forward column and 1 to 72 are the months. List zeroes slots 0 to 72
    ''' on every call and never uses the upper slots.
    ''' </summary>
    Dim Add(74) As Object
    Dim Dis(74) As Object
    Dim DepDis(74) As Object
    Dim acell As Cell
    Public Action2 As String
    ''' <summary>
    ''' Fills the toolbar labels from the shared account and depreciation settings and configures
    ''' the two reusable cell types. It makes sure the FA table exists before List first queries it.
    ''' </summary>
    Private Sub FrmFADrill_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ToolStripLabel1.Text = "CostAcct:" & Acc
        ToolStripLabel2.Text = AcctDesc
        ToolStripLabel3.Text = "AccumDepAcct:" & AccumAcc
        ToolStripLabel4.Text = DepMeth & ":"
        ToolStripLabel5.Text = DepRate & "%"
        nmbrcell.ShowSeparator = True
        nmbrcell.DecimalPlaces = 0
        ' Whole numbers with separators, limited to plus or minus thirteen nines.
        nmbrcell.MaximumValue = 9999999999999
        nmbrcell.MinimumValue = -9999999999999
        bttncell.ButtonColor = Color.Cyan
        bttncell.DarkColor = Color.DarkCyan
        bttncell.LightColor = Color.AliceBlue
        bttncell.TwoState = False
        bttncell.Text = ">"
        bttncell.TextDown = "...>."
        bttncell.ShadowSize = 3
        ' CheckFATbl runs only when DoesTableExist reports FA missing.
        If Not DoesTableExist("FA") Then
            CheckFATbl()
        End If
        List()
    End Sub
    Sub List()
        ' Reset drops every formula, cell type and lock from the previous build, so each call
        ' starts from an empty sheet.
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.RowHeader.Visible = False
        ss.ActiveSheet.LockBackColor = Color.Beige
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
        ss.ActiveSheet.SetColumnWidth(2, 150)
        ss.ActiveSheet.SetColumnWidth(0, 70)
        ' Column 1 holds Ref, which is filled only on COST rows. The delete, change and finance
        ' handlers use a non-empty column 1 to recognise such a row.
        ss.ActiveSheet.Columns(1).Visible = False
        ' The indexes below assume this field order: Ref 0, Description 1, BF 2, the 72 period
        ' fields 3 to 74, Cost 75 up to Balloon 81, LOANACCT 82, BALBF 83.
        SQL = "SELECT Ref,Description,BF, " & TSBYPER & ",Cost,Rate,Term,Deposit,Repayment,IntFreeMnths,Balloon,LOANACCT,BALBF from FA where ACCT=? and CC = ?;"
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim myCommand As New OleDbCommand(SQL, Conn)
            myCommand.Parameters.AddWithValue("?", Acc & "")
            myCommand.Parameters.AddWithValue("?", CCTemp & "")
            Dim Reader As OleDbDataReader = myCommand.ExecuteReader()
            ss.ActiveSheet.Columns.Count = 84
            ' Rows are allocated generously here and trimmed to the used count once the last row
            ' is written.
            ss.ActiveSheet.Rows.Count = 5000
            ss.ActiveSheet.ColumnHeader.Columns(0).Label = " "
            ss.ActiveSheet.ColumnHeader.Columns(2).Label = "Description"
            ss.ActiveSheet.ColumnHeader.Columns(3).Label = "BF"
            ss.ActiveSheet.ColumnHeader.Columns(76).Label = "Cost"
            ss.ActiveSheet.ColumnHeader.Columns(77).Label = "Rate"
            ss.ActiveSheet.ColumnHeader.Columns(78).Label = "Term"
            ss.ActiveSheet.ColumnHeader.Columns(79).Label = "Deposit"
            ss.ActiveSheet.ColumnHeader.Columns(80).Label = "Repayment"
            ss.ActiveSheet.SetColumnWidth(80, 75)
            ss.ActiveSheet.ColumnHeader.Columns(81).Label = "IntFreeMnths"
            ss.ActiveSheet.SetColumnWidth(81, 75)
            ss.ActiveSheet.ColumnHeader.Columns(82).Label = "Balloon"
            ss.ActiveSheet.ColumnHeader.Columns(83).Label = "LoanAcct"
            ' Header columns 4 to 75 are the months. Months up to the current Period get an "A"
            ' suffix.
            For i = 1 To 72
                If i <= Period Then
                    ss.ActiveSheet.ColumnHeader.Columns(i + 3).Label = Periods(i) & "A"
                Else
                    ss.ActiveSheet.ColumnHeader.Columns(i + 3).Label = Periods(i)
                End If
            Next
            For i = 0 To 72
                Add(i) = 0
                Dis(i) = 0
                DepDis(i) = 0
            Next
            RowCnt = 0
            If Reader.HasRows Then
                Do While Reader.Read()
                    ' Stops at LOANACCT, so BALBF is not written into the COST row; it is placed
                    ' separately below.
                    For i = 0 To Reader.FieldCount - 2
                        ' Fields 2 to 81 (BF, the months and Cost through Balloon) become number
                        ' cells; LOANACCT stays text.
                        If i > 1 And i < 82 Then
                            ss.ActiveSheet.Cells(RowCnt, i + 1).CellType = nmbrcell
                            If i < 75 Then
                                ' BF maps to slot 0 and month k to slot k. Positive entries add to
                                ' Add, and others are negated into Dis. For example, field 5
                                ' holding -300 gives Dis(3) += 300, so Add minus Dis is the net
                                ' movement.
                                If Reader(i) > 0 Then
                                    Add(i - 2) += Reader(i)
                                Else
                                    Dis(i - 2) -= Reader(i)
                                End If
                            End If
                        End If
                        If IsDBNull(Reader(i)) = False Then
                            ss.ActiveSheet.Cells(RowCnt, i + 1).Text = Reader(i)
                        End If
                        ' Cost and the finance terms in columns 76 to 83 are display only.
                        ss.ActiveSheet.Cells(RowCnt, 76, RowCnt, 83).Locked = True
                    Next
                    ' BALBF goes four rows down into column 3 of the ACCDEPN row. That row is
                    ' built later in this pass and uses it as the opening accumulated
                    ' depreciation.
                    ss.ActiveSheet.Cells(RowCnt + 4, 3).Text = Reader(83)
                    ss.ActiveSheet.Cells(RowCnt, 0).Text = "COST"
                    ' Only assets with a non-zero Cost get the ">" button that opens the loan
                    ' account. The note shows Cost less Deposit.
                    If Reader(75) <> 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 0).CellType = bttncell
                        acell = ss.ActiveSheet.Cells(RowCnt, 2)
                        acell.Note = "Finance of " & Reader(75) - Reader(78) & " on this asset"
                    End If
                    RowCnt += 1
                    ss.ActiveSheet.Cells(RowCnt, 0).Text = "CUMCOST"
                    ss.ActiveSheet.Cells(RowCnt, 3, RowCnt, 75).CellType = nmbrcell
                    ' Column 3 picks up BF because column 2 of this row is text. Each later month
                    ' adds that month's cost to the running total on its left.
                    ss.ActiveSheet.Cells(RowCnt, 3, RowCnt, 75).Formula = "R[-1]C+RC[-1]"
                    ss.ActiveSheet.Rows(RowCnt).Locked = True
                    RowCnt += 1
                    ss.ActiveSheet.Cells(RowCnt, 0).Text = "DEPN"
                    ss.ActiveSheet.Cells(RowCnt, 2).Text = "Depreciation Charge"
                    ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).CellType = nmbrcell
                    ' Straight line charges rate/100/12 of cumulative cost, using the same month
                    ' when DEPNINMNTH1 is set and the previous month otherwise. Example: 12000 at
                    ' 20 gives 200 a month. When previous cumulative cost less previous charge
                    ' less previous accumulated depreciation drops under 0.01, the charge becomes
                    ' the remaining net book value instead.
                    If DepMeth = "Straight Line" Then
                        If DEPNINMNTH1 = True Then
                            ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).Formula = "If(R[-1]C[-1]-RC[-1]-R[2]C[-1]<0.01,R[-1]C[-1]-R[2]C[-1],Int((R[-1]C)*" & DepRate & "/100/12))"
                        Else
                            ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).Formula = "If(R[-1]C[-1]-RC[-1]-R[2]C[-1]<0.01,R[-1]C[-1]-R[2]C[-1],Int((R[-1]C[-1])*" & DepRate & "/100/12))"
                        End If
                    Else
                        ' j rises by 12 at months 13, 25, 37, 49 and 61, so i - j cycles 1 to 12
                        ' within each year.
                        j = 0
                        For i = 1 To 72
                            If i = 13 Or i = 25 Or i = 37 Or i = 49 Or i = 61 Then
                                j += 12
                            End If
                            If DEPNINMNTH1 = True Then
                                ' The reducing balance base subtracts accumulated depreciation
                                ' from column j + 3, the close of the previous year, which stays
                                ' fixed for all twelve months. Example: month 14 has j = 12,
                                ' offset -2, so column 17 reads column 15.
                                ss.ActiveSheet.Cells(RowCnt, i + 3).Formula = "(R[-1]C - R[2]C[" & 0 - (i - j) & "])*" & DepRate & "/100/12"
                            Else
                                ss.ActiveSheet.Cells(RowCnt, i + 3).Formula = "(R[-1]C[-1] - R[2]C[" & 0 - (i - j) & "])*" & DepRate & "/100/12"
                            End If
                        Next
                    End If
                    ss.ActiveSheet.Rows(RowCnt).Locked = True
                    RowCnt += 1
                    ss.ActiveSheet.Cells(RowCnt, 0).Text = "DISPOSAL"
                    ss.ActiveSheet.Cells(RowCnt, 2).Text = "Depreciation on Disposal"
                    ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).CellType = nmbrcell
                    ' When the COST row three above holds a negative (a disposal), this writes
                    ' back the previous accumulated depreciation plus this month's charge. That
                    ' brings the accumulated total to zero.
                    ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).Formula = "If(R[-3]C<0,-R[1]C[-1]-R[-1]C,0)"
                    ss.ActiveSheet.Rows(RowCnt).Locked = True
                    RowCnt += 1
                    ss.ActiveSheet.Cells(RowCnt, 0).Text = "ACCDEPN"
                    ss.ActiveSheet.Cells(RowCnt, 2).Text = "Accumulated Depreciation c/f"
                    ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).CellType = nmbrcell
                    ' Accumulated depreciation equals disposal, plus charge, plus the previous
                    ' month's balance.
                    ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).Formula = "R[-1]C+R[-2]C+RC[-1]"
                    ss.ActiveSheet.Rows(RowCnt).Locked = True
                    ' Column 3 stays editable so the user can set the opening balance; ss_Change
                    ' saves it to BALBF.
                    ss.ActiveSheet.Cells(RowCnt, 3, RowCnt, 3).Locked = False
                    RowCnt += 1
                    ss.ActiveSheet.Rows(RowCnt).Border = New FarPoint.Win.LineBorder(Color.Black, 1, False, True, False, True)
                Loop
            End If
            ss.ActiveSheet.Rows(RowCnt).Border = New FarPoint.Win.LineBorder(Color.Black, 1, False, True, False, True)
            ss.ActiveSheet.Cells(RowCnt, 2).Text = "Total Net Additions"
            ss.ActiveSheet.Cells(RowCnt, 3, RowCnt, 75).CellType = nmbrcell
            ' Each cell is Add - Dis, i.e. the sum of every asset's entry for that column.
            For i = 0 To 72
                ss.ActiveSheet.Cells(RowCnt, i + 3).Text = Add(i) - Dis(i)
            Next
            ss.ActiveSheet.Rows(RowCnt).Border = New FarPoint.Win.LineBorder(Color.Black, 2, False, True, False, True)
            ss.ActiveSheet.Rows(RowCnt).Locked = True
            RowCnt += 1
            ss.ActiveSheet.Cells(RowCnt, 2).Text = "Cost c/f per breakdown"
            ss.ActiveSheet.Cells(RowCnt, 3, RowCnt, 75).CellType = nmbrcell
            ' Column 3 takes the net BF total and later months accumulate across, matching the
            ' CUMCOST pattern.
            ss.ActiveSheet.Cells(RowCnt, 3).Formula = "R[-1]C"
            ss.ActiveSheet.Cells(RowCnt, 4, RowCnt, 75).Formula = "R[-1]C+RC[-1]"
            ss.ActiveSheet.Rows(RowCnt).Locked = True
            RowCnt += 1
            ' Reads the nominal ledger row for the same account into the next row, with LYACT_12
            ' under BF and the months after it, for comparison with the breakdown. If several rows
            ' match, each overwrites the last.
            SQL = "SELECT Ref,ACCTName,LYACT_12, " & TSBYPER & " from NL" & VER & " where ACCT=? and CC = ?;"
            Dim myCommand2 As New OleDbCommand(SQL, Conn)
            myCommand2.Parameters.AddWithValue("?", Acc & "")
            myCommand2.Parameters.AddWithValue("?", CCTemp & "")
            Dim Reader2 As OleDbDataReader = myCommand2.ExecuteReader()
            If Reader2.HasRows Then
                Do While Reader2.Read()
                    For i = 2 To Reader2.FieldCount - 1
                        ss.ActiveSheet.Cells(RowCnt, i + 1).CellType = nmbrcell
                        ss.ActiveSheet.Cells(RowCnt, i + 1).Text = Reader2(i)
                    Next
                Loop
                ss.ActiveSheet.Cells(RowCnt, 2).Text = "Cost c/f per NL"
            End If
            ss.ActiveSheet.Rows(RowCnt).Locked = True
            ' Trims the sheet to the rows actually written.
            ss.ActiveSheet.Rows.Count = RowCnt + 1
            Conn.Close()
            ' Columns 16, 28, 40, 52 and 64 are months 13, 25, 37, 49 and 61, so these lines mark
            ' the year boundaries used by the reducing balance formula.
            ss.ActiveSheet.Columns(16).Border = New FarPoint.Win.LineBorder(Color.Black, 1, True, False, False, False)
            ss.ActiveSheet.Columns(28).Border = New FarPoint.Win.LineBorder(Color.Black, 1, True, False, False, False)
            ss.ActiveSheet.Columns(40).Border = New FarPoint.Win.LineBorder(Color.Black, 1, True, False, False, False)
            ss.ActiveSheet.Columns(52).Border = New FarPoint.Win.LineBorder(Color.Black, 1, True, False, False, False)
            ss.ActiveSheet.Columns(64).Border = New FarPoint.Win.LineBorder(Color.Black, 1, True, False, False, False)
            ' DepDis(i) collects the negated sum of every DISPOSAL row for month i, read from the
            ' evaluated cell text.
            For r = 1 To ss.ActiveSheet.Rows.Count - 3
                If ss.ActiveSheet.Cells(r, 0).Text = "DISPOSAL" Then
                    For i = 1 To 72
                        DepDis(i) -= ss.ActiveSheet.Cells(r, i + 3).Text
                    Next
                End If
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Yes hands over to the loan form with Action1 set to "Finance"; No inserts a plain asset.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If MsgBox("Do you wish to add a Financed Asset?", vbYesNo) = vbYes Then
            Action1 = "Finance"
            FrmLoan.Show()
        Else
            AddAsset()
        End If
    End Sub
    ''' <summary>
    ''' Inserts a blank asset with only account, cost centre and the description 'New Asset', then
    ''' rebuilds the grid so it appears as a new block.
    ''' </summary>
    Sub AddAsset()
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim myCommand As New OleDbCommand
            myCommand.Connection = Conn
            myCommand.CommandText = "INSERT INTO FA (ACCT,CC,Description) VALUES(?,?,'New Asset');"
            myCommand.Parameters.AddWithValue("?", Acc & "")
            myCommand.Parameters.AddWithValue("?", CCTemp & "")
            myCommand.ExecuteNonQuery()
        End Using
        List()
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' Only a COST row carries a Ref, so a selection on any other row does nothing.
        If ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 1).Text = "" Then Exit Sub
        If MsgBox("Are you sure you want to change to delete selected Asset?", vbYesNo) = vbYes Then
            Using Conn As New OleDbConnection(strConnection)
                Conn.Open()
                Dim myCommand As New OleDbCommand
                myCommand.Connection = Conn
                myCommand.CommandText = "DELETE FROM FA Where Ref = ?;"
                myCommand.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 1).Text))
                myCommand.ExecuteNonQuery()
            End Using
            List()
        End If
    End Sub
    ''' <summary>
    ''' Returns to the account form with the current account and description filled in, then closes
    ''' this form.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        FrmFAAcct.MdiParent = MDIParent1
        FrmFAAcct.Show()
        FrmFAAcct.ToolStripTextBox1.Text = Acc
        FrmFAAcct.ToolStripLabel2.Text = AcctDesc
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fires only on COST rows of financed assets. It replaces the shared Acc with the asset's loan
    ''' account from column 83, so the shared value now points at the loan rather than the asset
    ''' account.
    ''' </summary>
    Private Sub ss_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles ss.ButtonClicked
        Acc = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 83).Text
        Dim AcctGP As String = ""
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            SQL = "Select ACCT,ACCTname,ACCTGP0 from NL" & VER & " where ACCT=? and CC = ?"
            Dim myCommand2 As New OleDbCommand(SQL, Conn)
            myCommand2.Parameters.AddWithValue("?", Acc & "")
            myCommand2.Parameters.AddWithValue("?", CCTemp & "")
            Dim myReader2 As OleDbDataReader = myCommand2.ExecuteReader
            ' If several rows match, the last one wins. If none match, AcctGP stays empty and
            ' AcctDesc keeps its previous value.
            Do While myReader2.Read()
                AcctGP = myReader2(2)
                AcctDesc = myReader2(1)
            Loop
            myReader2.Close()
        End Using
        Type1 = "BLO"
        Meth = "LOAN"
        ' These shared values set the type, method and group filter that FrmNLAcct is opened with.
        Agn = "ACCTGP0='" & AcctGP & "'"
        FrmNLAcct.MdiParent = MDIParent1
        FrmNLAcct.Show()
        FrmNLAcct.ToolStripTextBox2.Text = AcctDesc
        Me.Close()
    End Sub

    Private Sub ss_Change(sender As Object, e As ChangeEventArgs) Handles ss.Change
        ' Only COST rows have a Ref in column 1. The changed cell is copied back to its field among
        ' Ref, Description, BF and months, using the same offset of one between grid column and field. The command
        ' builder turns the changed row into an UPDATE keyed on Ref.
        If e.Column <> 0 And ss.ActiveSheet.Cells(e.Row, 1).Text <> "" Then
            Using Conn As New OleDbConnection(strConnection)
                Conn.Open()
                Dim myData As New DataSet()
                SQL = "SELECT Ref,Description,BF, " & TSBYPER & " from FA where Ref=?;"
                Dim myAdapter = New OleDbDataAdapter(SQL, Conn)
                myAdapter.SelectCommand.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(e.Row, 1).Text))
                Dim mycb = New OleDbCommandBuilder(myAdapter)
                myAdapter.Fill(myData, "MyData")
                Dim myTable = myData.Tables("MyData")
                For Each myRow As DataRow In myTable.Rows
                    For i = 0 To myTable.Columns.Count - 1
                        ' e.Column - 1 is the field index, so an edit in grid column 5 updates
                        ' field 4. An emptied cell becomes 0 for BF and the months, and DBNull for
                        ' Ref and Description. If the edited column lies beyond the selected
                        ' fields, nothing matches and the row is left unchanged.
                        If i = e.Column - 1 Then myRow(i) = If(ss.ActiveSheet.Cells(e.Row, i + 1).Value, If(i > 1, CObj(0), DBNull.Value))
                    Next
                Next
                myAdapter.Update(myData, "MyData")
                myTable.Clear()
            End Using
        End If
        ' ACCDEPN rows have no Ref in column 1, so only this branch runs for them. Column 3 is
        ' their only unlocked cell.
        If ss.ActiveSheet.Cells(e.Row, 0).Text = "ACCDEPN" Then
            Using Conn As New OleDbConnection(strConnection)
                Conn.Open()
                Dim myCommand As New OleDbCommand
                myCommand.Connection = Conn
                myCommand.CommandText = "Update FA Set BALBF = ? where Ref=?;"
                myCommand.Parameters.AddWithValue("?", CDbl(If(ss.ActiveSheet.Cells(e.Row, 3).Value, 0)))
                ' The COST row sits four rows above its ACCDEPN row, and its column 1 holds the
                ' Ref. An empty opening balance is saved as 0.
                myCommand.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(e.Row - 4, 1).Text))
                myCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds first so Add, Dis and DepDis reflect the current data. It then joins months 1 to 72
    ''' into comma lists and leaves out slot 0, the BF value.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        List()
        Dim Dis1 As String = ""
        Dim Add1 As String = ""
        Dim Dep1 As String = ""
        Dis1 = Dis(1)
        Add1 = Add(1)
        Dep1 = DepDis(1)
        For i = 2 To 72
            Add1 += "," & Add(i)
            Dis1 += "," & Dis(i)
            Dep1 += "," & DepDis(i)
        Next
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim myCommand As New OleDbCommand
            myCommand.Connection = Conn
            ' Additions go to Inv1 and disposals to Inv2 on the cost account. Depreciation on
            ' disposal goes to Inv3 on the accumulated depreciation account.
            myCommand.CommandText = "Update NL" & VER & " Set Inv1=? where ACCT=? and CC = ?"
            myCommand.Parameters.AddWithValue("?", Add1 & "")
            myCommand.Parameters.AddWithValue("?", Acc & "")
            myCommand.Parameters.AddWithValue("?", CCTemp & "")
            myCommand.ExecuteNonQuery()
            myCommand.Parameters.Clear()
            myCommand.CommandText = "Update NL" & VER & " Set Inv2=? where ACCT=? and CC = ?"
            myCommand.Parameters.AddWithValue("?", Dis1 & "")
            myCommand.Parameters.AddWithValue("?", Acc & "")
            myCommand.Parameters.AddWithValue("?", CCTemp & "")
            myCommand.ExecuteNonQuery()
            myCommand.Parameters.Clear()
            myCommand.CommandText = "Update NL" & VER & " Set Inv3=? where ACCT=? and CC = ?"
            myCommand.Parameters.AddWithValue("?", Dep1 & "")
            myCommand.Parameters.AddWithValue("?", AccumAcc & "")
            myCommand.Parameters.AddWithValue("?", CCTemp & "")
            myCommand.ExecuteNonQuery()
        End Using
        ' FACalc and TSCalcLoop run after the three updates; List then redraws the grid.
        FACalc()
        TSCalcLoop()
        List()
    End Sub
    ''' <summary>
    ''' Expects the active row to be a COST row, whose column 1 holds the Ref.
    ''' </summary>
    Sub ClearFin()
        Dim myData As New DataSet
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            SQL = "SELECT Ref, Description,Cost,Rate,Term,Deposit,Repayment,IntFreeMnths,Balloon from FA where Ref=?;"
            Dim myAdapter = New OleDbDataAdapter(SQL, Conn)
            myAdapter.SelectCommand.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 1).Text))
            Dim mycb = New OleDbCommandBuilder(myAdapter)
            myAdapter.Fill(myData, "MyData")
            Dim myTable = myData.Tables("MyData")
            For Each myRow As DataRow In myTable.Rows
                ' Zeroes fields 2 to 8, Cost through Balloon. With Cost at 0, the next List leaves
                ' the finance button off the row.
                myRow(2) = 0
                myRow(3) = 0
                myRow(4) = 0
                myRow(5) = 0
                myRow(6) = 0
                myRow(7) = 0
                myRow(8) = 0
            Next
            myAdapter.Update(myData, "MyData")
            myTable.Clear()
        End Using
        MsgBox("Finance Cleared")
        List()
    End Sub
End Class
