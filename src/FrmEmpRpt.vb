' Builds an employer-cost forecast in a FarPoint spread, with 72 period columns grouped into six
' twelve-column year blocks. Load sets up the sheet and the block selector. List then reads every
' matching row of the Emp table and writes six rows per employee: a growth-percent row, Gross,
' Bonus & Other Pay, ErPension, ErNIC and Total er Cost. While it does, it adds each period's
' amounts into class-level arrays, which become a totals block and then year-total formula
' columns. Hidecols shows only the block picked in the toolbar combo. Every formula uses R1C1
' references, so the reference style set in Load must be in place before List runs.
Imports System.Data.OleDb
Imports System.Math
Imports FarPoint

Public Class FrmEmpRpt
    Dim SQL As String
    ''' <summary>
    ''' i and r are shared class fields: i is the counter of every loop in List and Hidecols, and r
    ''' is the sheet row List is currently writing.
    ''' </summary>
    Dim i, r As Integer
    Dim Vartext As String
    ''' <summary>
    ''' Formats the amount cells; Load sets it to whole numbers with separators.
    ''' </summary>
    ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    ReadOnly pctcell As New FarPoint.Win.Spread.CellType.PercentCellType
    ''' <summary>
    ''' Emp, Bonus, Pen and ernic hold per-period totals summed over all employees; only indices 1
    ''' to 72 are used, matching period columns 13 to 84.
    ''' </summary>
    ReadOnly Emp(73) As Double
    ReadOnly Bonus(73) As Double
    ReadOnly Pen(73) As Double
    ReadOnly ernic(73) As Double
    ''' <summary>
    ''' 72 growth-percentage columns; after the 13 fixed fields they land at reader positions 13 to
    ''' 84, so Item(i + 12) is period i.
    ''' </summary>
    ReadOnly PCString As String = "CY_EMP1,CY_EMP2,CY_EMP3,CY_EMP4,CY_EMP5,CY_EMP6,CY_EMP7,CY_EMP8,CY_EMP9,CY_EMP10,CY_EMP11,CY_EMP12,NY_EMP1,NY_EMP2,NY_EMP3,NY_EMP4,NY_EMP5,NY_EMP6,NY_EMP7,NY_EMP8,NY_EMP9,NY_EMP10,NY_EMP11,NY_EMP12,FY_EMP1,FY_EMP2,FY_EMP3,FY_EMP4,FY_EMP5,FY_EMP6,FY_EMP7,FY_EMP8,FY_EMP9,FY_EMP10,FY_EMP11,FY_EMP12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12"
    ''' <summary>
    ''' Bonus columns at reader positions 85 to 156, read as Item(i + 84) for period i.
    ''' </summary>
    ReadOnly BonusString As String = "BFCT1_1,BFCT1_2,BFCT1_3,BFCT1_4,BFCT1_5,BFCT1_6,BFCT1_7,BFCT1_8,BFCT1_9,BFCT1_10,BFCT1_11,BFCT1_12,BFCT2_1,BFCT2_2,BFCT2_3,BFCT2_4,BFCT2_5,BFCT2_6,BFCT2_7,BFCT2_8,BFCT2_9,BFCT2_10,BFCT2_11,BFCT2_12,BFCT3_1,BFCT3_2,BFCT3_3,BFCT3_4,BFCT3_5,BFCT3_6,BFCT3_7,BFCT3_8,BFCT3_9,BFCT3_10,BFCT3_11,BFCT3_12,BFCT4_1,BFCT4_2,BFCT4_3,BFCT4_4,BFCT4_5,BFCT4_6,BFCT4_7,BFCT4_8,BFCT4_9,BFCT4_10,BFCT4_11,BFCT4_12,BFCT5_1,BFCT5_2,BFCT5_3,BFCT5_4,BFCT5_5,BFCT5_6,BFCT5_7,BFCT5_8,BFCT5_9,BFCT5_10,BFCT5_11,BFCT5_12,BFCT6_1,BFCT6_2,BFCT6_3,BFCT6_4,BFCT6_5,BFCT6_6,BFCT6_7,BFCT6_8,BFCT6_9,BFCT6_10,BFCT6_11,BFCT6_12"
    ''' <summary>
    ''' Columns at reader positions 157 to 228, read as Item(i + 156); only the flat-pay branch
    ''' (Salary = 0) uses them.
    ''' </summary>
    ReadOnly OtherString As String = "OFCT1_1,OFCT1_2,OFCT1_3,OFCT1_4,OFCT1_5,OFCT1_6,OFCT1_7,OFCT1_8,OFCT1_9,OFCT1_10,OFCT1_11,OFCT1_12,OFCT2_1,OFCT2_2,OFCT2_3,OFCT2_4,OFCT2_5,OFCT2_6,OFCT2_7,OFCT2_8,OFCT2_9,OFCT2_10,OFCT2_11,OFCT2_12,OFCT3_1,OFCT3_2,OFCT3_3,OFCT3_4,OFCT3_5,OFCT3_6,OFCT3_7,OFCT3_8,OFCT3_9,OFCT3_10,OFCT3_11,OFCT3_12,OFCT4_1,OFCT4_2,OFCT4_3,OFCT4_4,OFCT4_5,OFCT4_6,OFCT4_7,OFCT4_8,OFCT4_9,OFCT4_10,OFCT4_11,OFCT4_12,OFCT5_1,OFCT5_2,OFCT5_3,OFCT5_4,OFCT5_5,OFCT5_6,OFCT5_7,OFCT5_8,OFCT5_9,OFCT5_10,OFCT5_11,OFCT5_12,OFCT6_1,OFCT6_2,OFCT6_3,OFCT6_4,OFCT6_5,OFCT6_6,OFCT6_7,OFCT6_8,OFCT6_9,OFCT6_10,OFCT6_11,OFCT6_12"
    Private Sub FrmEmpRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Every formula List writes, such as "(RC[2])" or "R[-1]C+R[-2]C", is relative R1C1 text,
        ' so it only resolves under this reference style.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0R
        dbct.MinimumValue = -9999999999999.0R
        ' 91 columns: 0 to 12 for employee fields, 13 to 84 for the 72 periods, 85 to 90 for the
        ' year totals.
        ss.ActiveSheet.Columns.Count = 91
        ss.ActiveSheet.SetColumnVisible(0, False)
        ' Column 12 holds Endmnth, which column 10 shows again through a formula, so the raw
        ' column is hidden.
        ss.ActiveSheet.SetColumnVisible(12, False)
        ss.ActiveSheet.SetColumnWidth(11, 120)
        If TS = "" Then TS = "CYFCT"
        ToolStripComboBox1.Items.Add("CYFCT")
        ToolStripComboBox1.Items.Add("FCT2")
        ToolStripComboBox1.Items.Add("FCT3")
        ToolStripComboBox1.Items.Add("FCT4")
        ToolStripComboBox1.Items.Add("FCT5")
        ToolStripComboBox1.Items.Add("FCT6")
        ToolStripComboBox1.Items.Add("All-TS")

        ' NYFCT and FYFCT select FCT2 and FCT3. Any other TS value leaves nothing selected, so no
        ' Hidecols branch matches and no period columns get hidden. Setting SelectedIndex raises
        ' SelectedIndexChanged, so Hidecols already runs here.
        If TS = "CYFCT" Then
            ToolStripComboBox1.SelectedIndex = 0
        ElseIf TS = "NYFCT" Then
            ToolStripComboBox1.SelectedIndex = 1
        ElseIf TS = "FYFCT" Then
            ToolStripComboBox1.SelectedIndex = 2
        ElseIf TS = "FCT4" Then
            ToolStripComboBox1.SelectedIndex = 3
        ElseIf TS = "FCT5" Then
            ToolStripComboBox1.SelectedIndex = 4
        ElseIf TS = "FCT6" Then
            ToolStripComboBox1.SelectedIndex = 5
        End If

        List()
        Hidecols()
    End Sub
    Public Sub List()
        ' Step 2
        Dim Ind(73), SF(73) As Double
        ' SF(i) is the compounded growth factor up to period i, and Ind(i) is 1 when the employee
        ' counts in period i. Both are rebuilt for each employee.
        For i = 1 To 72 : Ind(i) = 0 : SF(i) = 0 : Next
        ' Chosen per period from the two NIC rate and threshold pairs, split at nicper.
        Dim ernicpc As Double
        Dim Ernicst As Double
        ' Rows are preallocated here, grown while reading and trimmed once the totals are written. Each employee takes
        ' six rows and the totals block six more, so 500 rows hold 82 employees.
        ss.ActiveSheet.Rows.Count = 500
        Dim cnn As New OleDbConnection(strConnection)
        Try
            '''Year Last Year This Year plus 5
            ' Step 3
            SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," + PCString + "," + BonusString + "," + OtherString + " from Emp" + VER + " WHERE CC like ? " + Acc + ""
            ' Step 4
            cnn.Open()
            ' OleDb binds parameters by position, so "@CC" is just a label for the single ?
            ' placeholder.
            Dim cmdEP As New OleDbCommand(SQL, cnn)
            cmdEP.Parameters.AddWithValue("@CC", CC)
            Dim rdrEP As OleDbDataReader = cmdEP.ExecuteReader
            ' Labels for columns 0 to 10 come from the reader's field names; the four lines after
            ' overwrite the columns whose content differs from that field.
            For i = 0 To 10
                ss.ActiveSheet.SetColumnLabel(0, i, rdrEP.GetName(i))
            Next
            ss.ActiveSheet.SetColumnLabel(0, 5, "Dept")
            ss.ActiveSheet.SetColumnLabel(0, 8, "PerMnth")
            ss.ActiveSheet.SetColumnLabel(0, 10, "EndMnth")
            ss.ActiveSheet.SetColumnLabel(0, 11, "Component")
            For i = 1 To 72
                ss.ActiveSheet.SetColumnLabel(0, i + 12, Periods(i))
            Next i
            ss.ActiveSheet.SetColumnLabel(0, 85, "Yr1-Total")
            ss.ActiveSheet.SetColumnLabel(0, 86, "Yr2-Total")
            ss.ActiveSheet.SetColumnLabel(0, 87, "Yr3-Total")
            ss.ActiveSheet.SetColumnLabel(0, 88, "Yr4-Total")
            ss.ActiveSheet.SetColumnLabel(0, 89, "Yr5-Total")
            ss.ActiveSheet.SetColumnLabel(0, 90, "Yr6-Total")
            ss.ActiveSheet.Columns(6).CellType = dbct
            ss.ActiveSheet.Columns(7).CellType = pctcell
            ss.ActiveSheet.Columns(8).CellType = dbct
            ss.ActiveSheet.Columns(9).CellType = dbct
            ss.ActiveSheet.Columns(10).CellType = dbct
            ss.ActiveSheet.Columns(12).CellType = dbct
            ' Clears the totals so a second call to List does not add onto the previous run's
            ' sums.
            For i = 1 To 72
                Emp(i) = 0
                Pen(i) = 0
                Bonus(i) = 0
                ernic(i) = 0
            Next
            If rdrEP.HasRows Then
                r = 0
                While rdrEP.Read
                    ' Adds 500 rows whenever fewer than 12 remain past r, leaving space for the
                    ' six rows one employee needs.
                    If ss.ActiveSheet.Rows.Count < r + 12 Then ss.ActiveSheet.Rows.Count += 500
                    ' Each employee's first row shows growth rates, so its period cells take the
                    ' percent type.
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = pctcell
                    ' Copies reader position i - 1 into column i - 1 for columns 0 to 84. Columns
                    ' 8, 10 and 11 are skipped because formulas or labels fill them later.
                    For i = 1 To 85
                        ' Pensionpc and the growth columns show "0" when null. Growth values are
                        ' divided by 100 so the percent cell shows a stored 3 as 3%.
                        If i = 8 Or i > 13 Then
                            If Not IsDBNull(rdrEP.Item(i - 1)) Then
                                If i > 13 Then
                                    ss.ActiveSheet.Cells(r, i - 1).Text = rdrEP.Item(i - 1) / 100
                                Else
                                    ss.ActiveSheet.Cells(r, i - 1).Text = rdrEP.Item(i - 1)
                                End If
                            Else
                                ss.ActiveSheet.Cells(r, i - 1).Text = "0"
                            End If
                        ElseIf i = 9 Or i = 11 Or i = 12 Then
                            ' NOTHING
                        ElseIf i = 7 Or i = 10 Or i = 13 Then
                            If Not IsDBNull(rdrEP.Item(i - 1)) Then
                                ss.ActiveSheet.Cells(r, i - 1).Text = rdrEP.Item(i - 1)
                            Else
                                ss.ActiveSheet.Cells(r, i - 1).Text = ""
                            End If
                        Else
                            If Not IsDBNull(rdrEP.Item(i - 1)) Then
                                ss.ActiveSheet.Cells(r, i - 1).Text = rdrEP.Item(i - 1)
                            Else
                                ss.ActiveSheet.Cells(r, i - 1).Text = ""
                            End If
                        End If
                    Next i
                    ' Shows the hidden Endmnth value from column 12 under the "EndMnth" label.
                    ss.ActiveSheet.Cells(r, 10).Formula = "(RC[2])"
                    r += 1
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
                    ' Monthly salary from the row above, e.g. a Salary of 36000 gives 3000.
                    ss.ActiveSheet.Cells(r, 8).Formula = "(R[-1]C[-2])/12"
                    ss.ActiveSheet.Cells(r, 11).Text = "Gross"
                    ' Compounds the growth rates. With 2% in period 1 and 3% in period 2, SF(1) =
                    ' 1.02 and SF(2) = 1.02 * 1.03 = 1.0506.
                    SF(1) = 1 + (rdrEP.Item(13) / 100)
                    For i = 2 To 72
                        SF(i) = (1 + (rdrEP.Item(i + 12) / 100)) * SF(i - 1)
                    Next i
                    For i = 1 To 72
                        ' Sets Ind(i) = 1 exactly when Startmnth <= i <= Endmnth. With Startmnth 3
                        ' and Endmnth 14, periods 3 to 14 count and periods 2 and 15 do not.
                        If rdrEP.Item(9) < i + 1 Then
                            If rdrEP.Item(12) > i - 1 Then
                                Ind(i) = 1
                            Else
                                Ind(i) = 0
                            End If
                        Else
                            Ind(i) = 0
                        End If
                    Next i
                    For i = 1 To 72
                        If rdrEP.Item(6) = 0 Then ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++ FLAT
                            ss.ActiveSheet.Cells(r, i + 12).Text = Math.Round((rdrEP.Item(11) * NullToZero(rdrEP.Item(i + 156)) * SF(i) * rdrEP.Item(10)) * Ind(i), 0)
                            ' The running total and the cell above both leave out the Item(i + 84)
                            ' term. That amount is shown and added to Bonus(i) in the next row
                            ' instead.
                            Emp(i) += Math.Round((rdrEP.Item(11) * NullToZero(rdrEP.Item(i + 156)) * SF(i) * rdrEP.Item(10)) * Ind(i), 0)
                        Else
                            ' Salaried pay is Salary * SF * Incmnth / 12 for active periods, e.g.
                            ' 36000 * 1.02 * 1 / 12 = 3060. Math.Round with 0 digits rounds halves
                            ' to even.
                            ss.ActiveSheet.Cells(r, i + 12).Text = Math.Round(((rdrEP.Item(6) * SF(i) * rdrEP.Item(10) / 12) * Ind(i)), 0)
                            Emp(i) += Math.Round(((rdrEP.Item(6) * SF(i) * rdrEP.Item(10) / 12) * Ind(i)), 0)
                        End If
                    Next i
                    ' In the Gross row, column 12 repeats the monthly salary from column 8.
                    ss.ActiveSheet.Cells(r, 12).Formula = "(RC[-4])"
                    r += 1
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
                    ss.ActiveSheet.Cells(r, 11).Text = "Bonus & Other Pay"
                    For i = 1 To 72
                        ' A null bonus is shown as 0 and adds nothing to Bonus(i).
                        If IsDBNull(rdrEP.Item(i + 84)) Then
                            ss.ActiveSheet.Cells(r, i + 12).Text = 0
                            Bonus(i) = Bonus(i)
                        Else
                            ss.ActiveSheet.Cells(r, i + 12).Text = rdrEP.Item(i + 84)
                            Bonus(i) += rdrEP.Item(i + 84)
                        End If
                    Next i
                    r += 1
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
                    ss.ActiveSheet.Cells(r, 11).Text = "ErPension"
                    For i = 1 To 72
                        If rdrEP.Item(6) = 0 Then
                            ' Pension is the same gross product times Pensionpc, rounded once from
                            ' the unrounded product. It can therefore differ by one from rounding
                            ' the already rounded Gross cell times Pensionpc.
                            ss.ActiveSheet.Cells(r, i + 12).Text = Math.Round((rdrEP.Item(11) * NullToZero(rdrEP.Item(i + 156)) * SF(i) * rdrEP.Item(10)) * Ind(i) * rdrEP.Item(7), 0)
                            Pen(i) += Math.Round((rdrEP.Item(11) * NullToZero(rdrEP.Item(i + 156)) * SF(i) * rdrEP.Item(10)) * Ind(i) * rdrEP.Item(7), 0)
                        Else
                            ss.ActiveSheet.Cells(r, i + 12).Text = Math.Round(((rdrEP.Item(6) * SF(i) * rdrEP.Item(10) * Ind(i)) / 12) * rdrEP.Item(7), 0)
                            Pen(i) += Math.Round(((rdrEP.Item(6) * SF(i) * rdrEP.Item(10) * Ind(i)) / 12) * rdrEP.Item(7), 0)
                        End If
                    Next i
                    ' Step 12 NIC
                    r += 1
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
                    ss.ActiveSheet.Cells(r, 11).Text = "ErNIC"
                    For i = 1 To 72
                        ' Periods before nicper use the first rate and threshold; nicper and later
                        ' use the second.
                        If i < nicper Then
                            ernicpc = ernicpc1
                            Ernicst = nicST1
                        Else
                            ernicpc = ernicpc2
                            Ernicst = nicST2
                        End If
                        ' NIC applies to Gross plus Bonus (three and two rows up) above the weekly
                        ' threshold turned monthly by * 52 / 12. With a threshold of 175, the
                        ' limit is 758.33; at 13.8% and pay of 3000, the cell is (3000 - 758.33) *
                        ' 0.138 = 309.35.
                        ss.ActiveSheet.Cells(r, i + 12).Formula = "(IF((R[-3]C+R[-2]C)>" & Ernicst * 52 / 12 & ",((R[-3]C+R[-2]C)-" & Ernicst * 52 / 12 & ")*" & ernicpc / 100 & ",0))"
                        Vartext = ss.ActiveSheet.Cells(r, i + 12).Text
                        ' The ernic total adds the cell's Text for the formula just set, converted
                        ' implicitly to Double, instead of recomputing the amount in code.
                        ernic(i) += Vartext
                    Next i
                    ' end nic
                    r += 1
                    ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
                    ss.ActiveSheet.Cells(r, 11).Text = "Total er Cost"
                    For i = 1 To 72
                        ' Total employer cost for the period is the sum of the Gross, Bonus,
                        ' Pension and NIC rows above.
                        ss.ActiveSheet.Cells(r, i + 12).Formula = "R[-1]C+R[-2]C+R[-3]C+R[-4]C"
                    Next i
                    ' Leaves r on the first free row, where the next employee's percent row goes.
                    r += 1
                End While

            End If
            cnn.Close()
        Finally
            ' Runs even when the query or a cell write throws, so the connection is released on
            ' every path.
            If cnn IsNot Nothing Then DirectCast(cnn, IDisposable).Dispose()
        End Try
        ' r already points at a free row, so this increment leaves one empty row between the last
        ' employee and the totals.
        r += 1
        ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
        ss.ActiveSheet.Cells(r, 11).Text = "Total Gross"
        For i = 1 To 72
            ' The totals are fixed values taken from the arrays, not formulas, so editing an
            ' employee cell does not change them.
            ss.ActiveSheet.Cells(r, i + 12).Text = Emp(i)
        Next
        r += 1
        ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
        ss.ActiveSheet.Cells(r, 11).Text = "Total Bonus"
        For i = 1 To 72
            ss.ActiveSheet.Cells(r, i + 12).Text = Bonus(i)
        Next
        r += 1
        ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
        ss.ActiveSheet.Cells(r, 11).Text = "Total erPension"
        For i = 1 To 72
            ss.ActiveSheet.Cells(r, i + 12).Text = Pen(i)
        Next
        r += 1
        ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
        ss.ActiveSheet.Cells(r, 11).Text = "Total erNIC"
        For i = 1 To 72
            ss.ActiveSheet.Cells(r, i + 12).Text = ernic(i)
        Next
        r += 1
        ss.ActiveSheet.Cells(r, 13, r, 90).CellType = dbct
        ss.ActiveSheet.Cells(r, 11).Text = "Total er Cost"
        For i = 1 To 72
            ss.ActiveSheet.Cells(r, i + 12).Text = Emp(i) + Bonus(i) + Pen(i) + ernic(i)
        Next
        ' Drops the unused rows that were preallocated.
        ss.ActiveSheet.Rows.Count = r + 1
        ' Each year column sums its twelve period columns in the same row: column 85 covers 13 to
        ' 24, column 86 covers 25 to 36, and so on up to column 90 with 73 to 84. The range starts
        ' at row 1, so row 0 gets no year totals. Later employees' percent rows get sums of their
        ' rates.
        ss.ActiveSheet.Cells(1, 85, r, 85).Formula = "Sum(RC[-72]:RC[-61])"
        ss.ActiveSheet.Cells(1, 86, r, 86).Formula = "Sum(RC[-61]:RC[-50])"
        ss.ActiveSheet.Cells(1, 87, r, 87).Formula = "Sum(RC[-50]:RC[-39])"
        ss.ActiveSheet.Cells(1, 88, r, 88).Formula = "Sum(RC[-39]:RC[-28])"
        ss.ActiveSheet.Cells(1, 89, r, 89).Formula = "Sum(RC[-28]:RC[-17])"
        ss.ActiveSheet.Cells(1, 90, r, 90).Formula = "Sum(RC[-17]:RC[-6])"
    End Sub

    ''' <summary>
    ''' Turns a database null into 0, so a missing flat-pay value yields 0 pay instead of an error
    ''' in the arithmetic.
    ''' </summary>
    Private Function NullToZero(v As Object) As Double
        If IsDBNull(v) Then Return 0
        Return CDbl(v)
    End Function

    ''' <summary>
    ''' Switching the selected block only changes which columns are visible; List is not run again.
    ''' </summary>
    Protected Sub ToolStripCombobox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Hidecols()
    End Sub
    ''' <summary>
    ''' Each option shows one twelve-column period block and its year-total column and hides the
    ''' other period and year columns. All-TS shows columns 13 to 90. Text that matches no option
    ''' changes nothing.
    ''' </summary>
    Sub Hidecols()
        ' CYFCT is the first year: periods in columns 13 to 24 and the total in column 85.
        If ToolStripComboBox1.Text = "CYFCT" Then
            For i = 25 To 84
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 13 To 24
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            ss.ActiveSheet.SetColumnVisible(85, True)
            For i = 86 To 90
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
        ElseIf ToolStripComboBox1.Text = "FCT2" Then
            For i = 13 To 24
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 25 To 36
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            For i = 37 To 84
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            ss.ActiveSheet.SetColumnVisible(85, False)
            ss.ActiveSheet.SetColumnVisible(86, True)
            For i = 87 To 90
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
        ElseIf ToolStripComboBox1.Text = "FCT3" Then
            For i = 13 To 36
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 37 To 48
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            For i = 49 To 84
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            ss.ActiveSheet.SetColumnVisible(85, False)
            ss.ActiveSheet.SetColumnVisible(86, False)
            ss.ActiveSheet.SetColumnVisible(87, True)
            For i = 88 To 90
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
        ElseIf ToolStripComboBox1.Text = "FCT4" Then
            For i = 13 To 48
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 49 To 60
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            For i = 61 To 84
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            ss.ActiveSheet.SetColumnVisible(85, False)
            ss.ActiveSheet.SetColumnVisible(86, False)
            ss.ActiveSheet.SetColumnVisible(87, False)
            ss.ActiveSheet.SetColumnVisible(88, True)
            For i = 89 To 90
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
        ElseIf ToolStripComboBox1.Text = "FCT5" Then
            For i = 13 To 60
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 61 To 72
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            For i = 73 To 84
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            ss.ActiveSheet.SetColumnVisible(85, False)
            ss.ActiveSheet.SetColumnVisible(86, False)
            ss.ActiveSheet.SetColumnVisible(87, False)
            ss.ActiveSheet.SetColumnVisible(88, False)
            ss.ActiveSheet.SetColumnVisible(89, True)
            ss.ActiveSheet.SetColumnVisible(90, False)
        ElseIf ToolStripComboBox1.Text = "FCT6" Then
            For i = 13 To 72
                ss.ActiveSheet.SetColumnVisible(i, False)
            Next
            For i = 73 To 84
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
            ss.ActiveSheet.SetColumnVisible(85, False)
            ss.ActiveSheet.SetColumnVisible(86, False)
            ss.ActiveSheet.SetColumnVisible(87, False)
            ss.ActiveSheet.SetColumnVisible(88, False)
            ss.ActiveSheet.SetColumnVisible(89, False)
            ss.ActiveSheet.SetColumnVisible(90, True)
        ElseIf ToolStripComboBox1.Text = "All-TS" Then
            For i = 13 To 90
                ss.ActiveSheet.SetColumnVisible(i, True)
            Next
        End If
    End Sub
End Class
