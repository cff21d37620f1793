' Shows one fixed-asset cost account, with its accumulated-depreciation account and depreciation
' accounts, as a monthly forecast grid. The grid has a brought-forward column and one column per
' month, with sections for cost, accumulated depreciation and disposal profit. Load lays out and
' locks the sheet; List then reads the account row and the linked rows from the NL table, fills
' stored month lists and ledger balances, and writes formulas for carry-forwards, balancing
' disposals in closed months, forecast depreciation, net book value and profit. ss_Change writes
' each edit to an input row straight back as a comma-separated list, while SaveData stores
' settings and forecast depreciation, runs FACalc and TSCalcLoop, and calls List again to redraw.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports System.IO

Public Class FrmFAAcct
    ''' <summary>
    ''' Loop counters live at class level and are shared by List, Depnformula and SaveData; List
    ''' calls Depnformula only after its own loops finish, so i is not overwritten mid-loop.
    ''' </summary>
    Dim i, j, x As Integer
    Dim DepAcc, Vartext As String
    Dim VarAdd, VarDis As Integer
    Dim Inv(Mnthsfwd) As String
    Dim ndis, nadd, nFDA, ndisdep, SQL As String
    ''' <summary>
    ''' Fully-depreciated amount from the Meth3 field; the straight-line formulas embed it as a
    ''' literal, so they must be rebuilt whenever it changes.
    ''' </summary>
    Dim FDA As Integer
    ''' <summary>
    ''' Additions for the first twelve months; List reads them back when it infers additions from
    ''' ledger movement in closed months.
    ''' </summary>
    Dim Add(13) As String
    ''' <summary>
    ''' Accumulated-depreciation disposals for the first twelve months, kept with the same negated
    ''' sign as row 10.
    ''' </summary>
    Dim DepDis(13) As String
    ''' <summary>
    ''' Summed monthly charge across all depreciation accounts, indexed 1 to Mnthsfwd; its size is
    ''' fixed from Mnthsfwd when the form is created.
    ''' </summary>
    Dim Dep(Mnthsfwd + 1) As Object
    ''' <summary>
    ''' Whole-number cells with thousands separators, limited to plus or minus 9,999,999,999,999.
    ''' </summary>
    ReadOnly dbct As New NumberCellType
    ''' <summary>
    ''' Drawn on each year-end month column.
    ''' </summary>
    ReadOnly bord As New LineBorder(Color.Black, 1, False, False, True, False)
    Private Sub FrmFAAcct_Load(sender As Object, e As EventArgs) Handles Me.Load
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ss.ActiveSheet.LockBackColor = Color.BlanchedAlmond
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(2).Width = 200
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        ss.ActiveSheet.Rows.Count = 17
        ' Column 3 is brought forward and month i sits in column i + 3; column 1, hidden, holds
        ' the depreciation rate in row 9.
        ss.ActiveSheet.Columns.Count = Mnthsfwd + 4
        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = " "
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = " "
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = " "
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "B/f"
        For i = 1 To Mnthsfwd
            ss.ActiveSheet.ColumnHeader.Cells(0, i + 3).Text = Periods(i)
        Next i
        ' Row 0 holds ledger cost balances and row 7 ledger accumulated depreciation; they stay
        ' hidden but feed the closed-month formulas.
        ss.ActiveSheet.SetColumnVisible(0, False)
        ss.ActiveSheet.SetColumnVisible(1, False)
        ss.ActiveSheet.SetRowVisible(0, False)
        ss.ActiveSheet.SetRowVisible(7, False)
        ' The fully-depreciated row and the net C/f row below it are shown only for straight line,
        ' the only method whose formula subtracts FDA.
        If Meth <> "Straight Line" Then
            ss.ActiveSheet.SetRowVisible(5, False)
            ss.ActiveSheet.SetRowVisible(6, False)
        End If
        ' The number type reaches column 75, the 72nd month.
        ss.ActiveSheet.Cells(0, 3, 16, 75).CellType = dbct
        ss.ActiveSheet.Columns(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        ' Month 12 lands in column 15, so every twelfth column from there marks a year end; four
        ' more are marked when forecasting beyond six years.
        ss.ActiveSheet.Columns(15).Border = bord
        ss.ActiveSheet.Columns(27).Border = bord
        ss.ActiveSheet.Columns(39).Border = bord
        ss.ActiveSheet.Columns(51).Border = bord
        ss.ActiveSheet.Columns(63).Border = bord
        If Yrsfwd > 6 Then
            ss.ActiveSheet.Columns(75).Border = bord
            ss.ActiveSheet.Columns(87).Border = bord
            ss.ActiveSheet.Columns(99).Border = bord
            ss.ActiveSheet.Columns(111).Border = bord
        End If
        ss.ActiveSheet.Cells(0, 2).Text = "Cost per NL:"
        ss.ActiveSheet.Cells(1, 2).Text = "Cost:"
        ss.ActiveSheet.Cells(1, 2).Font = New Font("MS Sans Serif", 10.0!, FontStyle.Bold)
        ss.ActiveSheet.Cells(2, 2).Text = "Additions"
        ss.ActiveSheet.Cells(3, 2).Text = "Disposals"
        ss.ActiveSheet.Cells(4, 2).Text = "C/f for NL"
        ss.ActiveSheet.Cells(5, 2).Text = "Fully Depreciated Assets"
        ss.ActiveSheet.Cells(6, 2).Text = "C/f"
        ss.ActiveSheet.Cells(7, 2).Text = "Accum Dep per NL:"
        ss.ActiveSheet.Cells(8, 2).Text = "Accumulated Depreciation:"
        ss.ActiveSheet.Cells(8, 2).Font = New Font("MS Sans Serif", 10.0!, FontStyle.Bold)
        ss.ActiveSheet.Cells(9, 2).Text = "Depreciation"
        ss.ActiveSheet.Cells(10, 2).Text = "Disposals"
        ss.ActiveSheet.Cells(11, 2).Text = "C/f"
        ss.ActiveSheet.Cells(12, 2).Text = "CumDepnDisp"
        ss.ActiveSheet.Cells(14, 2).Text = "SP:"
        ss.ActiveSheet.Cells(15, 2).Text = "NBV:"
        ss.ActiveSheet.Cells(16, 2).Text = "Profit/(Loss):"
        ss.ActiveSheet.Rows(4).Font = New Font("MS Sans Serif", 10.0!, FontStyle.Bold)
        ss.ActiveSheet.Rows(6).Font = New Font("MS Sans Serif", 10.0!, FontStyle.Bold)
        ss.ActiveSheet.Rows(11).Font = New Font("MS Sans Serif", 10.0!, FontStyle.Bold)
        ' Carry-forward and heading rows are formula or label rows and never take input.
        ss.ActiveSheet.Cells(1, 0, 1, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(4, 0, 4, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(6, 0, 6, Mnthsfwd + 3).Locked = True
        ' In enter-depreciation mode row 9 stays editable so charges can be typed; otherwise it
        ' holds formulas and is locked with the rows above.
        If EnterDep = True Or Meth = "Enter Dep" Then
            ss.ActiveSheet.Cells(7, 0, 8, Mnthsfwd + 3).Locked = True
            ToolStripButton4.Text = "FARegister-Forecast"
        Else
            ss.ActiveSheet.Cells(7, 0, 9, Mnthsfwd + 3).Locked = True
        End If
        ss.ActiveSheet.Cells(11, 0, 13, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(15, 0, 16, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(0, 0, 16, 3).Locked = True
        ' Closed months are locked in every row, then additions and sale proceeds are reopened for
        ' them.
        For i = 1 To Period
            ss.ActiveSheet.Cells(0, i + 3, 16, i + 3).Locked = True
        Next i
        If Period <> 0 Then
            ss.ActiveSheet.Cells(2, 4, 2, Period + 3).Locked = False
            ss.ActiveSheet.Cells(14, 4, 14, Period + 3).Locked = False
        End If
        List()
    End Sub
    Sub List()
        ToolStripLabel3.Text = CCTemp
        ToolStripTextBox1.Text = Acc
        ToolStripLabel2.Text = AcctDesc
        ToolStripTextBox2.Text = Meth
        Using oleDBConnection As _
        New System.Data.OleDb.OleDbConnection(strConnection)
            oleDBConnection.Open()
            ' Field positions drive every index below: 1 to 3 are Inv1 to Inv3, 6 Notes, 7 Ass1, 8
            ' Ass2, 10 Meth2, 11 DDays, 12 CDays, 13 Meth3, 14 SDays, 15 LYACT_12 and 16 onward
            ' the monthly balances.
            SQL = "Select ACCT,Inv1,Inv2,Inv3,Inv4,Inv5,Notes,Ass1,Ass2,Meth1,Meth2,DDays,CDays,Meth3,SDays,LYACT_12," & nTSBYPER & " from NL where ACCT = ? and CC = ? Order by TYPE;"
            Dim objCmdSelect As New Data.OleDb.OleDbCommand(SQL, oleDBConnection)
            ' OleDb binds parameters by position, not name, and appending an empty string turns
            ' Nothing into an empty string.
            objCmdSelect.Parameters.AddWithValue("@ACCT", Acc & "")
            objCmdSelect.Parameters.AddWithValue("@CC", CCTemp & "")
            Dim objReadr As Data.OleDb.OleDbDataReader = objCmdSelect.ExecuteReader()
            If Not objReadr.HasRows Then
                MsgBox("No matching records - " & SQL)
            Else
                While objReadr.Read()
                    If Not IsDBNull(objReadr(6)) Then ToolStripTextBox9.Text = objReadr(6)
                    AccumAcc = objReadr(11)
                    ToolStripTextBox3.Text = AccumAcc
                    ' May hold several comma-separated account codes, split further down.
                    DepAcc = objReadr(12)
                    ToolStripTextBox4.Text = DepAcc
                    FDA = objReadr(13)
                    ToolStripTextBox8.Text = objReadr(13)
                    ' Disposals
                    If IsDBNull(objReadr(2)) Then
                        Vartext = ZeroStr
                    Else
                        ' A count of 71 commas means 72 values and 119 commas means 120; any other
                        ' length is replaced by ZeroStr.
                        If (Len(objReadr(2)) - Len(Replace(objReadr(2), ",", ""))) = 71 Or (Len(objReadr(2)) - Len(Replace(objReadr(2), ",", ""))) = 119 Then
                            Vartext = objReadr(2)
                        Else
                            Vartext = ZeroStr
                        End If
                    End If
                    ' Disposals are stored positive and shown negated so the C/f formula can add
                    ' them; a stored 500 appears as -500, and missing or blank entries show 0.
                    Dim ArrInv1() As String = Vartext.Split(","c)
                    For i = 0 To Mnthsfwd - 1
                        If i > UBound(ArrInv1) OrElse ArrInv1(i) = vbNullString Then
                            ss.ActiveSheet.Cells(3, i + 4).Text = 0
                        Else
                            ss.ActiveSheet.Cells(3, i + 4).Text = -ArrInv1(i)
                        End If
                    Next i
                    ' Additions
                    If IsDBNull(objReadr(1)) Then
                        Vartext = ZeroStr
                    Else
                        If (Len(objReadr(1)) - Len(Replace(objReadr(1), ",", ""))) = 71 Or (Len(objReadr(1)) - Len(Replace(objReadr(1), ",", ""))) = 119 Then
                            Vartext = objReadr(1)
                        Else
                            Vartext = ZeroStr
                        End If
                    End If
                    Dim ArrInv2() As String = Vartext.Split(","c)
                    For i = 0 To Mnthsfwd - 1
                        If i > UBound(ArrInv2) OrElse ArrInv2(i) = vbNullString Then
                            ss.ActiveSheet.Cells(2, i + 4).Text = 0
                            If i < 12 Then Add(i) = 0
                        Else
                            ss.ActiveSheet.Cells(2, i + 4).Text = ArrInv2(i)
                            If i < 12 Then Add(i) = ArrInv2(i)
                        End If
                    Next i
                    ' Fully Depreciated Assets
                    If IsDBNull(objReadr(3)) Then
                        Vartext = ZeroStr
                    Else
                        If (Len(objReadr(3)) - Len(Replace(objReadr(3), ",", ""))) = 71 Or (Len(objReadr(3)) - Len(Replace(objReadr(3), ",", ""))) = 119 Then
                            Vartext = objReadr(3)
                        Else
                            Vartext = ZeroStr
                        End If
                    End If
                    Dim ArrInv3() As String = Vartext.Split(","c)
                    For i = 0 To Mnthsfwd - 1
                        If i > UBound(ArrInv3) OrElse ArrInv3(i) = vbNullString Then
                            ss.ActiveSheet.Cells(5, i + 4).Text = 0
                        Else
                            ss.ActiveSheet.Cells(5, i + 4).Text = ArrInv3(i)
                        End If
                    Next i
                    ' SP
                    If IsDBNull(objReadr(14)) Then
                        Vartext = ""
                    Else
                        Vartext = objReadr(14)
                    End If
                    Dim ArrInv14() As String = Vartext.Split(","c)
                    For i = 0 To Mnthsfwd - 1
                        ' A stored "0" stands for every month being zero, as do months past the
                        ' end of a shorter list (72 months stored, 120 now forecast).
                        If Not IsDBNull(objReadr(14)) Then
                            If objReadr(14) = "0" OrElse i > UBound(ArrInv14) Then
                                ss.ActiveSheet.Cells(14, i + 4).Text = 0
                            Else
                                ss.ActiveSheet.Cells(14, i + 4).Text = ArrInv14(i)
                            End If
                        End If
                    Next i
                    ToolStripTextBox5.Text = objReadr(10)
                    DepRate = objReadr(10)
                    ToolStripTextBox6.Text = objReadr(8)
                    ' Ass1 is stored as a fraction and shown as a percentage, so 0.25 displays as
                    ' 25; SaveData divides by 100 again.
                    ToolStripTextBox7.Text = objReadr(7) * 100
                    ' The depreciation formulas reach this hidden cell through RC[-(i+2)], which
                    ' from month column i + 3 always lands on column 1.
                    ss.ActiveSheet.Cells(9, 1).Text = objReadr(10)
                    ss.ActiveSheet.Cells(4, 3).Text = objReadr(15)
                    ' For i = 1, column 3 takes LYACT_12; for i = 2 and later, column i + 2 takes
                    ' the month balances. In closed months a rise in ledger cost with no stored
                    ' addition becomes the addition, so B/f 800 and month-1 balance 1000 give
                    ' additions of 200.
                    For i = 1 To Mnthsfwd + 1
                        ss.ActiveSheet.Cells(0, i + 2).Text = objReadr(i + 14)
                        If i < Period + 2 And i > 1 Then
                            If (objReadr(i + 14) - objReadr(i + 13)) > 0 And Add(i - 2) = 0 Then
                                ss.ActiveSheet.Cells(2, i + 2).Text = objReadr(i + 14) - objReadr(i + 13)
                            End If
                        End If
                    Next

                End While
            End If
            objReadr.Close()
            ' Cleared before the depreciation accounts are summed into it.
            For i = 1 To Mnthsfwd
                Dep(i) = 0
            Next i
            ' One placeholder per depreciation account, and the loop from 1 adds one per extra
            ' code; parameters must then follow in the order of the depreciation codes, the
            ' accumulated account, then CC.
            Dim DepAccs() As String = Split(RTrim(DepAcc), ",")
            Dim AcctFilter As String = "ACCT=?"
            For n As Integer = 1 To UBound(DepAccs)
                AcctFilter = AcctFilter & " or ACCT=?"
            Next n
            ' Field positions here differ: 3 is Inv3, 7 ACCTName, 12 LYACT_12 and 13 onward the
            ' months.
            SQL = "Select ACCT,Inv1,Inv2,Inv3,Inv4,Inv5,Inv6,ACCTName,Ass1,Meth1,Meth2,Ass2,LYACT_12," & nTSBYPER & " from NL where (" & AcctFilter & " or ACCT=?) and CC = ? Order by TYPE;"
            Dim objComd As New Data.OleDb.OleDbCommand(SQL, oleDBConnection)
            For Each DepA As String In DepAccs
                objComd.Parameters.AddWithValue("@ACCT", DepA)
            Next
            objComd.Parameters.AddWithValue("@ACCT", AccumAcc & "")
            objComd.Parameters.AddWithValue("@CC", CCTemp & "")
            objReadr = objComd.ExecuteReader()
            While objReadr.Read()
                ' The accumulated account supplies disposals and ledger balances; every other row
                ' is a depreciation account whose months are added into Dep, so several accounts
                ' combine into one charge.
                If objReadr(0) = AccumAcc Then
                    'Accumulated depreciation disposals - row 10
                    If IsDBNull(objReadr(3)) Then
                        Vartext = ZeroStr
                    Else
                        If (Len(objReadr(3)) - Len(Replace(objReadr(3), ",", ""))) = 71 Or (Len(objReadr(3)) - Len(Replace(objReadr(3), ",", ""))) = 119 Then
                            Vartext = objReadr(3)
                        Else
                            Vartext = ZeroStr
                        End If
                    End If
                    Dim ArrObj As String() = Vartext.Split(","c)
                    For i = 0 To Mnthsfwd - 1
                        If i > UBound(ArrObj) OrElse ArrObj(i) = vbNullString Then
                            ss.ActiveSheet.Cells(10, i + 4).Text = 0
                            If i < 12 Then DepDis(i) = 0
                        Else
                            ss.ActiveSheet.Cells(10, i + 4).Text = -ArrObj(i)
                            If i < 12 Then DepDis(i) = -ArrObj(i)
                        End If
                    Next i
                    ' Dep month by month 

                    For i = 1 To Mnthsfwd + 1
                        ' Row 7 takes LYACT_12 in column 3 and the month balances after it, and
                        ' the brought-forward accumulated depreciation is its negation.
                        ss.ActiveSheet.Cells(7, i + 2).Text = objReadr(i + 11)
                        ss.ActiveSheet.Cells(11, 3).Text = -objReadr(12)
                    Next i
                    ToolStripLabel4.Text = objReadr(7)
                Else
                    ' Ends holding the name of the last depreciation row read.
                    ToolStripLabel5.Text = objReadr(7)
                    For i = 1 To Mnthsfwd
                        Dep(i) = Dep(i) + objReadr(i + 12)
                    Next i
                End If
            End While

            ' Entered depreciation fills every month from the ledger sums; otherwise only closed
            ' months do and Depnformula writes the forecast months.
            If EnterDep = True Or Meth = "Enter Dep" Then
                For i = 1 To Mnthsfwd
                    ss.ActiveSheet.Cells(9, i + 3).Text = Dep(i)
                Next i
            Else
                For i = 1 To Period
                    ss.ActiveSheet.Cells(9, i + 3).Text = Dep(i)
                Next i
                Call Depnformula()
            End If
        End Using
        '' end datareader
        'formula C/f row 4
        ss.ActiveSheet.Cells(4, Period + 4, 4, Mnthsfwd + 3).Formula = "R[-1]C+R[-2]C+RC[-1]"
        If Period <> 0 Then
            ' In closed months C/f is the ledger balance, and disposals become the balancing
            ' figure of C/f minus previous C/f minus additions: previous 1000, additions 200 and
            ' ledger 1100 give -100. These formulas replace the values loaded into row 3.
            ss.ActiveSheet.Cells(4, 4, 4, Period + 3).Formula = "R[-4]C"
            ss.ActiveSheet.Cells(3, 4, 3, Period + 3).Formula = "-R[1]C[-1]-R[-1]C+R[1]C"
        End If
        'formula c/f row 6
        ss.ActiveSheet.Cells(6, 4, 6, Mnthsfwd + 3).Formula = "R[-2]C-R[-1]C"
        ' With no fully-depreciated deduction in the B/f column, net C/f there equals gross.
        ss.ActiveSheet.Cells(6, 3).Formula = "R[-2]C"
        'formule CumDepnDissp row 11
        ss.ActiveSheet.Cells(11, Period + 4, 11, Mnthsfwd + 3).Formula = "R[-1]C+R[-2]C+RC[-1]"
        If Period <> 0 Then
            ' Closed months take the negated ledger balance from row 7, and row 10 balances in the
            ' same way as row 3.
            ss.ActiveSheet.Cells(11, 4, 11, Period + 3).Formula = "-R[-4]C"
            ss.ActiveSheet.Cells(10, 4, 10, Period + 3).Formula = "-R[1]C[-1]-R[-1]C+R[1]C"
        End If
        ' Running total of the accumulated-depreciation disposals.
        ss.ActiveSheet.Cells(12, 4, 12, Mnthsfwd + 3).Formula = "R[-2]C+RC[-1]"
        'formule nbv,sp,prof
        ss.ActiveSheet.Cells(15, 4, 15, Mnthsfwd + 3).Formula = "R[-5]C-R[-12]C"
        ss.ActiveSheet.Cells(16, 4, 16, Mnthsfwd + 3).Formula = "R[-2]C-R[-1]C"
    End Sub
    ''' <summary>
    ''' Writes depreciation formulas into row 9 for months after Period only; the outer test repeats
    ''' the caller's check.
    ''' </summary>
    Sub Depnformula()
        If Meth <> "Enter Dep" Then
            'Dep formula after period
            If Meth = "Straight Line" Then
                ' Relative rows are 6 for net cost, 11 for accumulated C/f and 3 for disposals. If
                ' what remains is below a month's charge, the remainder is charged; otherwise
                ' Int((cost - FDA) x rate / 100 / 12), so cost 120000, FDA 0 and rate 20 give
                ' 2000. This branch bases the charge on the current month's cost, so that month's
                ' additions are depreciated at once.
                If DEPNINMNTH1 Then
                    For i = 1 + Period To Mnthsfwd
                        ss.ActiveSheet.Cells(9, i + 3).Formula = "If(R[-3]C[-1]-R[2]C[-1]-R[-6]C<Int((R[-3]C[-1]-" & FDA & ")*RC[" & -(i + 2) & "]/100/12),R[-3]C-R[2]C[-1]-R[-6]C,Int((R[-3]C-" & FDA & ")*RC[" & -(i + 2) & "]/100/12))"
                    Next i
                Else
                    ' Charges on the previous month's cost C/f, so additions start depreciating
                    ' the month after.
                    For i = 1 + Period To Mnthsfwd
                        ss.ActiveSheet.Cells(9, i + 3).Formula = "If(R[-3]C[-1]-R[2]C[-1]-R[-6]C<Int((R[-3]C[-1]-" & FDA & ")*RC[" & -(i + 2) & "]/100/12),R[-3]C-R[2]C[-1]-R[-6]C,Int((R[-3]C[-1]-" & FDA & ")*RC[" & -(i + 2) & "]/100/12))"
                    Next i
                End If
            Else
                ' reducing balance
                Vartext = ss.ActiveSheet.Cells(11, 3).Text
                If IsDBNull(Vartext) Then Vartext = 0
                j = 4
                ' Reducing balance charges Int((previous cost C/f - previous accumulated C/f) x
                ' rate / 100 / 12): 100000 and 20000 at rate 20 give Int(80000 x 20 / 1200) =
                ' 1333.
                For i = 1 + Period To Mnthsfwd
                    ss.ActiveSheet.Cells(9, i + 3).Formula = "Int((R[-3]C[-1] - R[2]C[-1]) * RC[" & -(i + 2) & "]/100/12)"
                Next i
            End If
        End If

    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Saving first means the drill-down form opens on stored figures.
        Call SaveData()
        Call FrmCloseMgt()
        Call FrmOpenMgt(FrmFcastDrill)
    End Sub


    Sub SaveData()
        Using oleDBConnection As _
        New System.Data.OleDb.OleDbConnection(strConnection)
            oleDBConnection.Open()
            Dim objCmd As New _
            System.Data.OleDb.OleDbCommand
            objCmd.Connection = oleDBConnection
            objCmd.CommandText = "Update NL Set Ass1=?,Ass2=?,Meth2=?,Meth3=? where ACCT=? and CC like ?"
            ' Values are added in the same order as the placeholders, because OleDb ignores the
            ' names.
            objCmd.Parameters.AddWithValue("@Ass1", CStr(ToolStripTextBox7.Text / 100))
            objCmd.Parameters.AddWithValue("@Ass2", ToolStripTextBox6.Text)
            objCmd.Parameters.AddWithValue("@Meth2", ToolStripTextBox5.Text)
            objCmd.Parameters.AddWithValue("@Meth3", ToolStripTextBox8.Text)
            objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
            objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
            objCmd.ExecuteNonQuery()
            ' The command object is reused, so the old parameters must go before the Notes update.
            objCmd.Parameters.Clear()

            ' Blank notes are stored as NULL; only the other branch adds a Notes parameter,
            ' keeping positions aligned with the placeholders.
            If Trim(ToolStripTextBox9.Text) = vbNullString Then
                objCmd.CommandText = "Update NL" & VER & " Set Notes = NULL where ACCT=? and CC like ?"
            Else : objCmd.CommandText = "Update NL" & VER & " Set Notes=? where ACCT=? and CC like ?"
                objCmd.Parameters.AddWithValue("@Notes", Trim(ToolStripTextBox9.Text))
            End If
            objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
            objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
            objCmd.ExecuteNonQuery()

            ' Forecast charges are written only to the first depreciation account, the code before
            ' the first comma.
            If EnterDep = False Then
                Dim DsNL As New System.Data.DataSet
                Dim DepAcct As String
                If InStr(ToolStripTextBox4.Text, ",") = 0 Then
                    DepAcct = ToolStripTextBox4.Text
                Else : DepAcct = Strings.Left(ToolStripTextBox4.Text, InStr(ToolStripTextBox4.Text, ",") - 1)
                End If
                ' Ref and TYPE come first, so month x sits at column index x + 1.
                SQL = "Select Ref, TYPE, " & nTSBYPER & " from NL" & VER & " where ACCT=? and CC = ?;"
                Dim daNL As New System.Data.OleDb.OleDbDataAdapter(SQL, oleDBConnection)
                daNL.SelectCommand.Parameters.AddWithValue("@ACCT", DepAcct)
                daNL.SelectCommand.Parameters.AddWithValue("@CC", CCTemp & "")
                ' The command builder generates the update statement that daNL.Update runs.
                Dim cbNL As New System.Data.OleDb.OleDbCommandBuilder(daNL)
                daNL.Fill(DsNL, "MyData3")
                Dim dtNL As Data.DataTable = DsNL.Tables("MyData3")

                For Each drNL In dtNL.Rows
                    ' Only forecast months are written; closed months keep their ledger figures,
                    ' and Int drops any fraction from the formula result.
                    For x = Period + 1 To Mnthsfwd
                        If IsDBNull(1 * ss.ActiveSheet.Cells(9, x + 3).Text) Then
                            drNL(x + 1) = 0
                        Else : drNL(x + 1) = Int(1 * ss.ActiveSheet.Cells(9, x + 3).Text)
                        End If
                    Next x
                Next
                daNL.Update(DsNL, "MyData3")
                dtNL.Clear()
            End If
        End Using
        ' Recalculation runs after the connection closes, then List redraws the sheet from the new
        ' figures.
        Call FACalc()
        Call TSCalcLoop()
        List()
    End Sub


    ''' <summary>
    ''' Any edit rewrites the whole edited row to its field, not just the changed cell.
    ''' </summary>
    Private Sub ss_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles ss.Change

        Using oleDBConnection As _
        New System.Data.OleDb.OleDbConnection(strConnection)
            oleDBConnection.Open()
            Dim objCmd As New _
            System.Data.OleDb.OleDbCommand
            objCmd.Connection = oleDBConnection
            Dim NL(Mnthsfwd + 1) As Object
            ' TryParse leaves 0 for blank or non-numeric cells, so they are stored as 0.
            For i = 1 To Mnthsfwd
                Double.TryParse(ss.ActiveSheet.Cells(e.Row.ToString, i + 3).Text, NL(i))
            Next i
            ' Rows map to fields as 2 to Inv1, 3 to Inv2, 5 to Inv3, 10 to the accumulated
            ' account's Inv3 and 14 to SDays.
            Select Case e.Row.ToString
                Case 2 ' Add
                    nadd = ""
                    For i = 0 To Mnthsfwd - 1
                        If i = Mnthsfwd - 1 Then
                            nadd = nadd & Trim(Int(NL(i + 1)))
                        Else : nadd = nadd & Trim(Int(NL(i + 1))) & ","
                        End If
                    Next i
                    objCmd.CommandText = "Update NL Set Inv1=? where ACCT=? and CC = ?"
                    objCmd.Parameters.AddWithValue("@Inv1", nadd)
                    objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
                    objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
                    objCmd.ExecuteNonQuery()
                ' Shown disposals are negative, so they are negated back to the stored positive
                ' form.
                Case 3 'Dis
                    ndis = ""
                    For i = 0 To Mnthsfwd - 1
                        If i = Mnthsfwd - 1 Then
                            ndis = ndis & Trim(-Int(NL(i + 1)))
                        Else
                            ndis = ndis & Trim(-Int(NL(i + 1))) & ","
                        End If
                    Next i
                    objCmd.CommandText = "Update NL Set Inv2=? where ACCT=? and CC = ?"
                    objCmd.Parameters.AddWithValue("@Inv2", ndis)
                    objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
                    objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
                    objCmd.ExecuteNonQuery()
                Case 5 'FD Assets
                    nFDA = ""
                    For i = 0 To Mnthsfwd - 1
                        If i = Mnthsfwd - 1 Then
                            nFDA = nFDA & Trim(Int(NL(i + 1)))
                        Else : nFDA = nFDA & Trim(Int(NL(i + 1))) & ","
                        End If
                    Next i
                    objCmd.CommandText = "Update NL Set Inv3=? where ACCT=? and CC = ?"
                    objCmd.Parameters.AddWithValue("@Inv3", nFDA)
                    objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
                    objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
                    objCmd.ExecuteNonQuery()

                ' Written against the account code in ToolStripTextBox3, the
                ' accumulated-depreciation account.
                Case 10 ' Dep disposals
                    ndisdep = ""
                    For i = 0 To Mnthsfwd - 1
                        If i = Mnthsfwd - 1 Then
                            ndisdep = ndisdep & Trim(-Int(NL(i + 1)))
                        Else
                            ndisdep = ndisdep & Trim(-Int(NL(i + 1))) & ","
                        End If
                    Next i
                    objCmd.CommandText = "Update NL Set Inv3=? where ACCT=? and CC = ?"
                    objCmd.Parameters.AddWithValue("@Inv3", ndisdep)
                    objCmd.Parameters.AddWithValue("@ACCT", ToolStripTextBox3.Text)
                    objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
                    objCmd.ExecuteNonQuery()
                Case 14
                    Vartext = ""
                    For i = 0 To Mnthsfwd - 1
                        If i = Mnthsfwd - 1 Then
                            Vartext = Vartext & Trim(Int(NL(i + 1)))
                        Else
                            Vartext = Vartext & Trim(Int(NL(i + 1))) & ","
                        End If
                    Next i
                    objCmd.CommandText = "Update NL Set SDays=? where ACCT=? and CC like ?"
                    objCmd.Parameters.AddWithValue("@SDays", Vartext)
                    objCmd.Parameters.AddWithValue("@ACCT", Acc & "")
                    objCmd.Parameters.AddWithValue("@CC", CCTemp & "")
                    objCmd.ExecuteNonQuery()
            End Select
        End Using

        ' Edits in closed months of these rows change inferred and balancing figures, so the sheet
        ' is reloaded.
        If (e.Row.ToString = 2 Or e.Row.ToString = 10) And e.Column.ToString < Period + 4 Then
            List()
        End If

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' Fm1 is set before the lookup form opens; the two buttons differ only in the value
        ' stored.
        Fm1 = "FrmFAAcct3"
        FrmAccLookup.Show()
    End Sub


    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Fm1 = "FrmFAAcct4"
        FrmAccLookup.Show()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' In enter-depreciation mode this opens a per-account workbook; otherwise it shows FrmFADrill.
    ''' The form closes in both cases.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        If EnterDep = True Or Meth = "Enter Dep" Then
            ' Workbooks are kept in a folder named after the database file under Custom.
            Dim FSPath As String = ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "")
            Dim XlsTemp As String = ProPath & "\Custom\FAF.xlsx"
            Dim Xls As String = FSPath & "\" & "FAF-" & CCTemp & "-" & Acc & ".xlsx"
            If Not (Directory.Exists(FSPath)) Then
                Directory.CreateDirectory(FSPath)
            End If
            ' From here on a failing statement is skipped and the rest still runs.
            On Error Resume Next
            CC = CCTemp
            ' An existing workbook is opened as it is, without being refilled.
            If (File.Exists(Xls)) Then
                File1 = "FAF-" & CCTemp & "-" & Acc & ".xlsx"
                Rptsect = "Openxls"
                Call FrmOpenMgt(FrmStatRpt)
            Else
                If (File.Exists(XlsTemp)) Then
                    ' The template is copied only when it exists.
                    FileCopy(XlsTemp, Xls)
                End If
                Cursor.Current = Cursors.WaitCursor
                Dim XL As Microsoft.Office.Interop.Excel.Application = CType(CreateObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
                Dim xWb As Microsoft.Office.Interop.Excel.Workbook
                xWb = XL.Workbooks.Open(Xls)
                Dim strAppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                With XL.Workbooks
                    .Open(strAppDataPath & "\Microsoft\Addins\quabeRix.xla")
                End With

                'NL Sheet
                XL.Range("NL")(3, 2) = ""
                ' The named range NL receives the context: CC, Period, paths, description and the
                ' account codes.
                XL.Range("NL")(3, 3) = ""
                XL.Range("NL")(3, 5) = CCTemp
                XL.Range("NL")(2, 1) = Period
                XL.Range("NL")(2, 2) = ProPath
                XL.Range("NL")(2, 3) = Dbsource
                XL.Range("NL")(7, 9) = AcctDesc
                XL.Range("NL")(9, 2) = Acc
                XL.Range("NL")(11, 2) = Acc
                XL.Range("NL")(13, 2) = Acc
                XL.Range("NL")(10, 2) = DepAcc
                XL.Range("NL")(12, 2) = AccumAcc
                ' Headers for 72 months go in six blocks of twelve, starting at column 24 of the
                ' range.
                For i = 1 To 12
                    XL.Range("NL")(18, i + 23) = Periods(i)
                    XL.Range("NL")(18, i + 35) = Periods(i + 12)
                    XL.Range("NL")(18, i + 47) = Periods(i + 24)
                    XL.Range("NL")(18, i + 59) = Periods(i + 36)
                    XL.Range("NL")(18, i + 71) = Periods(i + 48)
                    XL.Range("NL")(18, i + 83) = Periods(i + 60)
                Next
                ' The workbook is saved and Excel quit before the COM references are released,
                ' then the file is handed to FrmStatRpt.
                xWb.Save()
                xWb.Close()
                XL.Application.Quit()
                ReleaseObject(XL)
                ReleaseObject(xWb)
                File1 = "FAF-" & CCTemp & "-" & Acc & ".xlsx"
                Rptsect = "Openxls"
                Call FrmOpenMgt(FrmStatRpt)
                Cursor.Current = Cursors.Default
            End If
        Else
            FrmFADrill.MdiParent = MDIParent1
            FrmFADrill.Show()
        End If
        Me.Close()

    End Sub
End Class
