' Loads nominal-ledger period totals for one cost centre and shows them in a FarPoint Spread grid
' and on a chart. Main.Action1 picks one of three modes: monthly profit bars, cumulative profit
' lines, or cumulative actual against budget and last year. Load sets the chart table's columns
' for the mode, fills the three tool-strip combos and calls DrawGraph, which routes to BarProfit,
' LineCumProfit or LinevBud. Each of those clears the shared month arrays and dtTest, queries the
' ledger through Main.cn, writes the grid, rebuilds dtTest and binds it to chart series 0 to 2.
' Changing the period set, measure or cost centre updates Main.TS or Main.CC and reruns DrawGraph,
' while the Loading flag keeps those handlers idle during load.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports FarPoint.Win.Spread

Public Class FrmGraph
    Private SQL As String
    Dim i As Integer
    Private Vartext As String
    Private Vartext1 As Integer
    Private Vartext2 As Integer
    Private Vartext3 As Integer
    ''' <summary>
    ''' Chart source with one row per month: a three-letter month label and three values. Its column
    ''' names are fixed once at load and must match the names the draw routines bind.
    ''' </summary>
    Dim dtTest As New DataTable
    ''' <summary>
    ''' Per-month working totals indexed 1 to 12, with slots 0 and 13 unused. LinevBud reuses COS
    ''' and OVH for its budget and last-year running totals.
    ''' </summary>
    Dim Sales(13), COS(13), Dep(13), OVH(13) As Double
    Private Data As String
    ''' <summary>
    ''' True while Load fills and selects the combos, so their SelectedIndexChanged handlers do not
    ''' redraw before setup is complete.
    ''' </summary>
    Dim Loading As Boolean
    ''' <summary>
    ''' Whole-number format with thousands separators, applied to the amount rows of the grid.
    ''' </summary>
    Private ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    ''' <summary>
    ''' Percent format, applied to the three ratio rows written by BarProfit and LineCumProfit.
    ''' </summary>
    Private ReadOnly pctcell As New FarPoint.Win.Spread.CellType.PercentCellType
    ''' <summary>
    ''' Order matters here: the cost-centre default and combo bindings come before DrawGraph, and
    ''' Loading is cleared only after the first draw.
    ''' </summary>
    Private Sub FrmGraph_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999
        dbct.MinimumValue = -9999999999999

        ' A blank or default code becomes six underscores, which the queries pass to LIKE as the
        ' cost-centre pattern. The company name is then used as the centre name.
        If Main.CC = "" Or Main.CC = "______" Then
            Main.CC = "______"
            Main.CCentName = Main.Company
        End If
        GetCC()
        ' Selecting by value works because GetCC bound the combo with the code as its ValueMember.
        ' Loading stops this from triggering a redraw.
        ToolStripComboBox3.ComboBox.SelectedValue = Main.CC

        ' Integer columns turn the Double totals into whole numbers as rows are added.
        If Main.Action1 = "LinevBud" Then
            dtTest.Columns.Add("Month", GetType(String))
            dtTest.Columns.Add("Actual", GetType(Integer))
            dtTest.Columns.Add("Budget", GetType(Integer))
            dtTest.Columns.Add("LY", GetType(Integer))
            ' The draw routines address series indexes 0, 1 and 2, and these two Adds supply
            ' indexes 1 and 2.
            Chart1.Series.Add("Budget")
            Chart1.Series.Add("LY")
        Else
            dtTest.Columns.Add("Month", GetType(String))
            dtTest.Columns.Add("Sales", GetType(Integer))
            dtTest.Columns.Add("Gross Profit", GetType(Integer))
            dtTest.Columns.Add("Op. Profit", GetType(Integer))
            Chart1.Series.Add("Gross Profit")
            Chart1.Series.Add("Op. Profit")
        End If

        SS.ActiveSheet.Columns.Count = 13
        SS.ActiveSheet.Rows.Count = 10

        ' Rows 0 to 6, columns 1 to 12, hold amounts, and column 0 holds the row captions.
        SS.ActiveSheet.Cells(0, 1, 6, 12).CellType = dbct

        SS.ActiveSheet.Columns(0).Width = 200
        ' When no period set has been chosen, the current-year forecast is used.
        If Main.TS = Nothing Then
            Main.TS = "CYFCT"
        End If
        ' Item order fixes the indexes used below: Budget 0, Budget2 1, LastYear 2, PriorYear 3,
        ' CurrentYear 4, and forecast years from 5 onward.
        ToolStripComboBox1.Items.Add("Budget")
        ToolStripComboBox1.Items.Add("Budget2")
        ToolStripComboBox1.Items.Add("LastYear")
        ToolStripComboBox1.Items.Add("PriorYear")
        ToolStripComboBox1.Items.Add("CurrentYear")

        ToolStripComboBox2.Items.Add("SALES")
        ToolStripComboBox2.Items.Add("GP")
        ToolStripComboBox2.Items.Add("OP. PROFIT")
        ToolStripComboBox2.SelectedIndex = 0

        ' Adds ForecastYr2 up to ForecastYrN for N = Yrsfwd. With Yrsfwd 4 that adds items 5 and
        ' 6, and a value below 2 adds nothing.
        For i = 2 To CInt(Main.Yrsfwd)
            ToolStripComboBox1.Items.Add("ForecastYr" & i)
        Next
        ' This is the inverse of the mapping in ToolStripComboBox1_SelectedIndexChanged. A
        ' forecast index exists only if Yrsfwd reached that year, so FCT6 needs a Yrsfwd of at
        ' least 6.
        If Main.TS = "CYBUD" Then
            ToolStripComboBox1.SelectedIndex = 0
        ElseIf Main.TS = "CYBUD2" Then
            ToolStripComboBox1.SelectedIndex = 1
        ElseIf Main.TS = "LYACT" Then
            ToolStripComboBox1.SelectedIndex = 2
        ElseIf Main.TS = "PYACT" Then
            ToolStripComboBox1.SelectedIndex = 3
        ElseIf Main.TS = "CYFCT" Then
            ToolStripComboBox1.SelectedIndex = 4
        ElseIf Main.TS = "NYFCT" Then
            ToolStripComboBox1.SelectedIndex = 5
        ElseIf Main.TS = "FYFCT" Then
            ToolStripComboBox1.SelectedIndex = 6
        ElseIf Main.TS = "FCT4" Then
            ToolStripComboBox1.SelectedIndex = 7
        ElseIf Main.TS = "FCT5" Then
            ToolStripComboBox1.SelectedIndex = 8
        ElseIf Main.TS = "FCT6" Then
            ToolStripComboBox1.SelectedIndex = 9
        End If
        If Main.Action1 = "BarProfit" Then
            Chart1.Titles.Add("Month by Month Results")
        ElseIf Main.Action1 = "LinevBud" Then
            Chart1.Titles.Add("Current Year - ActualvBudgetvLY")
            ToolStripLabel2.Text = "View:"
        Else
            Chart1.Titles.Add("Cumulative Results")
        End If

        DrawGraph()
        Loading = False
    End Sub

    ''' <summary>
    ''' Dispatches on Main.Action1 and hides the combo that mode does not use. It then relabels the
    ''' grid's month headers for the current Main.TS.
    ''' </summary>
    Private Sub DrawGraph()
        If Main.Action1 = "BarProfit" Then
            ToolStripComboBox2.Visible = False
            BarProfit()
        ElseIf Main.Action1 = "LinevBud" Then
            ToolStripComboBox1.Visible = False
            ToolStripLabel1.Visible = False
            LinevBud()
        Else
            ToolStripComboBox2.Visible = False
            LineCumProfit()
        End If
        ' Forecast sets take month names from Main.Periods in blocks of twelve: CYFCT uses 1 to
        ' 12, NYFCT 13 to 24, and so on up to FCT6 at 61 to 72. Any other set shows its code plus
        ' the month number, for example CYBUD3.
        For i = 1 To 12
            If Main.TS = "CYFCT" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i)
            ElseIf Main.TS = "NYFCT" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i + 12)
            ElseIf Main.TS = "FYFCT" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i + 24)
            ElseIf Main.TS = "FCT4" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i + 36)
            ElseIf Main.TS = "FCT5" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i + 48)
            ElseIf Main.TS = "FCT6" Then
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.Periods(i + 60)
            Else
                SS.ActiveSheet.ColumnHeader.Cells(0, i).Text = Main.TS & i
            End If
        Next
        SS.ActiveSheet.ColumnHeader.Cells(0, 1, 0, 12).HorizontalAlignment = CellHorizontalAlignment.Left

    End Sub

    ''' <summary>
    ''' Fills grid rows 0 to 9 with one month per column for Main.TS, then rebuilds the chart table
    ''' and draws bars.
    ''' </summary>
    Private Sub BarProfit()
        SS.ActiveSheet.ColumnHeader.Cells(0, 0).Text = " "
        ' Shared state is reset first so a redraw for another period set or cost centre keeps no
        ' old months. The formula rows are rewritten further down.
        dtTest.Clear()
        Array.Clear(Sales, 0, Sales.Length)
        Array.Clear(COS, 0, COS.Length)
        Array.Clear(Dep, 0, Dep.Length)
        Array.Clear(OVH, 0, OVH.Length)
        SS.ActiveSheet.Cells(0, 1, 4, 12).Value = Nothing
        Try
        SQL = "Select " & Main.DistinctStr & " left(TYPE,1), Sum(" & Main.TS & "_1) AS [Per1], Sum(" & Main.TS & "_2) AS [Per2], Sum(" & Main.TS & "_3) AS [Per3], Sum(" & Main.TS & "_4) AS [Per4], Sum(" & Main.TS & "_5) AS [Per5], Sum(" & Main.TS & "_6) AS [Per6], Sum(" & Main.TS & "_7) AS [Per7], Sum(" & Main.TS & "_8) AS [Per8], Sum(" & Main.TS & "_9) AS [Per9], Sum(" & Main.TS & "_10) AS [Per10], Sum(" & Main.TS & "_11) AS [Per11], Sum(" & Main.TS & "_12) AS [Per12] from NL" & Main.VER & " WHERE (left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,1)='O' or left(TYPE,2)='DE') and CC like ? GROUP BY left(TYPE,1);"
        Main.cn.Open()
        Dim cmdLY As New OleDbCommand(SQL, Main.cn)
        cmdLY.Parameters.AddWithValue("@CC", Main.CC)
        Dim drLY As OleDbDataReader = cmdLY.ExecuteReader()
        While drLY.Read
            ' Income totals are negated so sales show with the opposite sign to the cost rows.
            If drLY(0) = "I" Then
                SS.ActiveSheet.Cells(0, 0).Text = "Sales"
                For i = 1 To 12
                    ' A null sum leaves the cell blank and the array slot at zero.
                    If Not IsDBNull(drLY(i)) Then
                        SS.ActiveSheet.Cells(0, i).Text = -drLY(i)
                        Sales(i) = -drLY(i)
                    End If
                Next
            ElseIf drLY(0) = "C" Then
                SS.ActiveSheet.Cells(1, 0).Text = "COS"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        SS.ActiveSheet.Cells(1, i).Text = drLY(i)
                        COS(i) = drLY(i)
                    End If
                Next
            ElseIf drLY(0) = "D" Then
                SS.ActiveSheet.Cells(4, 0).Text = "Depreciation"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        SS.ActiveSheet.Cells(4, i).Text = drLY(i)
                        Dep(i) = drLY(i)
                    End If
                Next
            Else
                ' Any other letter is the O group. Chart rows are added only in this branch, once
                ' per month, using whatever Sales, COS and Dep hold at that moment.
                SS.ActiveSheet.Cells(3, 0).Text = "Overheads"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        SS.ActiveSheet.Cells(3, i).Text = drLY(i)
                        OVH(i) = drLY(i)
                    End If
                    ' For example, Sales 1000, COS 600, OVH 150 and Dep 50 give the values 1000,
                    ' 400 and 200.
                    dtTest.Rows.Add(Strings.Left(Main.Periods(i), 3), Sales(i), Sales(i) - COS(i), Sales(i) - COS(i) - OVH(i) - Dep(i))
                Next
            End If
        End While

        ' R1C1 style lets each formula refer to rows by their offset from its own row, so one
        ' formula string serves all twelve columns.
        SS.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        SS.ActiveSheet.Cells(2, 0).Text = "GP"
        For i = 1 To 12
            ' Row 2 is row 0 minus row 1, so 1000 - 600 = 400.
            SS.ActiveSheet.Cells(2, i).Formula = "R[-2]C-R[-1]C"
        Next

        SS.ActiveSheet.Cells(5, 0).Text = "Total Overheads"
        For i = 1 To 12
            ' Row 5 is overheads in row 3 plus depreciation in row 4, so 150 + 50 = 200.
            SS.ActiveSheet.Cells(5, i).Formula = "R[-2]C+R[-1]C"
        Next
        SS.ActiveSheet.Cells(6, 0).Text = "Op.Profit"
        For i = 1 To 12
            ' Row 6 is GP in row 2 minus total overheads in row 5, so 400 - 200 = 200.
            SS.ActiveSheet.Cells(6, i).Formula = "R[-4]C-R[-1]C"
        Next
        SS.ActiveSheet.Cells(7, 0).Text = "Return On Sales%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(7, i).CellType = pctcell
            ' Row 7 is operating profit over sales, so 200/1000 shows 20%.
            SS.ActiveSheet.Cells(7, i).Formula = "R[-1]C/R[-7]C"
        Next
        SS.ActiveSheet.Cells(8, 0).Text = "GM%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(8, i).CellType = pctcell
            ' Row 8 is GP over sales, so 400/1000 shows 40%.
            SS.ActiveSheet.Cells(8, i).Formula = "R[-6]C/R[-8]C"
        Next
        SS.ActiveSheet.Cells(9, 0).Text = "Overhead%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(9, i).CellType = pctcell
            ' Row 9 is total overheads over sales, so 200/1000 shows 20%.
            SS.ActiveSheet.Cells(9, i).Formula = "R[-4]C/R[-9]C"
        Next
        Finally
        ' Closing in Finally releases the shared connection even when the query throws.
        Main.cn.Close()
        End Try
        ' The chart is redrawn only if the block above finished without an exception.
        DrawGraphBar()
    End Sub
    ''' <summary>
    ''' Uses the same query and grid layout as BarProfit, but each month holds the running total
    ''' from month 1. The formula rows therefore give cumulative GP, overheads and ratios.
    ''' </summary>
    Private Sub LineCumProfit()
        SS.ActiveSheet.ColumnHeader.Cells(0, 0).Text = " "
        dtTest.Clear()
        Array.Clear(Sales, 0, Sales.Length)
        Array.Clear(COS, 0, COS.Length)
        Array.Clear(Dep, 0, Dep.Length)
        Array.Clear(OVH, 0, OVH.Length)
        SS.ActiveSheet.Cells(0, 1, 4, 12).Value = Nothing
        Try
        SQL = "Select " & Main.DistinctStr & " left(TYPE,1), Sum(" & Main.TS & "_1) AS [Per1], Sum(" & Main.TS & "_2) AS [Per2], Sum(" & Main.TS & "_3) AS [Per3], Sum(" & Main.TS & "_4) AS [Per4], Sum(" & Main.TS & "_5) AS [Per5], Sum(" & Main.TS & "_6) AS [Per6], Sum(" & Main.TS & "_7) AS [Per7], Sum(" & Main.TS & "_8) AS [Per8], Sum(" & Main.TS & "_9) AS [Per9], Sum(" & Main.TS & "_10) AS [Per10], Sum(" & Main.TS & "_11) AS [Per11], Sum(" & Main.TS & "_12) AS [Per12] from NL" & Main.VER & " WHERE (left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,1)='O' or left(TYPE,2)='DE') and CC like ? GROUP BY left(TYPE,1);"
        Main.cn.Open()
        Dim cmdLY As New OleDbCommand(SQL, Main.cn)
        cmdLY.Parameters.AddWithValue("@CC", Main.CC)
        Dim drLY As OleDbDataReader = cmdLY.ExecuteReader()

        While drLY.Read
            If drLY(0) = "I" Then
                SS.ActiveSheet.Cells(0, 0).Text = "Cum.Sales"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        ' Month 1 seeds the total, and each later month adds to the previous slot.
                        ' Sales sums of -500 and -300 become 500 and 800. A null month leaves its
                        ' slot at zero, so the next month builds on zero.
                        If i = 1 Then
                            SS.ActiveSheet.Cells(0, i).Text = -drLY(i)
                            Sales(i) = -drLY(i)
                        Else
                            SS.ActiveSheet.Cells(0, i).Text = Sales(i - 1) - drLY(i)
                            Sales(i) = Sales(i - 1) - drLY(i)
                        End If
                    End If
                Next
            ElseIf drLY(0) = "C" Then
                SS.ActiveSheet.Cells(1, 0).Text = "Cum.COS"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        If i = 1 Then
                            SS.ActiveSheet.Cells(1, i).Text = drLY(i)
                            COS(i) = drLY(i)
                        Else
                            SS.ActiveSheet.Cells(1, i).Text = COS(i - 1) + drLY(i)
                            COS(i) = COS(i - 1) + drLY(i)
                        End If
                    End If
                Next
            ElseIf drLY(0) = "D" Then
                SS.ActiveSheet.Cells(4, 0).Text = "Cum.Depreciation"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        If i = 1 Then
                            SS.ActiveSheet.Cells(4, i).Text = drLY(i)
                            Dep(i) = drLY(i)
                        Else
                            SS.ActiveSheet.Cells(4, i).Text = Dep(i - 1) + drLY(i)
                            Dep(i) = Dep(i - 1) + drLY(i)
                        End If
                    End If
                Next
            Else
                SS.ActiveSheet.Cells(3, 0).Text = "Cum.Overheads"
                For i = 1 To 12
                    If Not IsDBNull(drLY(i)) Then
                        If i = 1 Then
                            SS.ActiveSheet.Cells(3, i).Text = drLY(i)
                            OVH(i) = drLY(i)
                        Else
                            SS.ActiveSheet.Cells(3, i).Text = OVH(i - 1) + drLY(i)
                            OVH(i) = OVH(i - 1) + drLY(i)
                        End If
                    End If
                    ' As in BarProfit, chart rows are added only while the overheads group is
                    ' read.
                    dtTest.Rows.Add(Strings.Left(Main.Periods(i), 3), Sales(i), Sales(i) - COS(i), Sales(i) - COS(i) - OVH(i) - Dep(i))

                Next
            End If

        End While

        SS.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        SS.ActiveSheet.Cells(2, 0).Text = "Cum GP"
        For i = 1 To 12
            SS.ActiveSheet.Cells(2, i).Formula = "R[-2]C-R[-1]C"
        Next

        SS.ActiveSheet.Cells(5, 0).Text = "Cum Total Overheads"
        For i = 1 To 12
            SS.ActiveSheet.Cells(5, i).Formula = "R[-2]C+R[-1]C"
        Next
        SS.ActiveSheet.Cells(6, 0).Text = "Cum Op.Profit"
        For i = 1 To 12
            SS.ActiveSheet.Cells(6, i).Formula = "R[-4]C-R[-1]C"
        Next
        SS.ActiveSheet.Cells(7, 0).Text = "Return On Sales%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(7, i).CellType = pctcell
            ' These ratios use cumulative figures, so row 7 is year-to-date operating profit over
            ' year-to-date sales.
            SS.ActiveSheet.Cells(7, i).Formula = "R[-1]C/R[-7]C"
        Next
        SS.ActiveSheet.Cells(8, 0).Text = "GM%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(8, i).CellType = pctcell
            SS.ActiveSheet.Cells(8, i).Formula = "R[-6]C/R[-8]C"
        Next
        SS.ActiveSheet.Cells(9, 0).Text = "Overhead%"
        For i = 1 To 12
            SS.ActiveSheet.Cells(9, i).CellType = pctcell
            SS.ActiveSheet.Cells(9, i).Formula = "R[-4]C/R[-9]C"
        Next
        Finally
        Main.cn.Close()
        End Try
        DrawGraphLine()
    End Sub

    ''' <summary>
    ''' Draws three cumulative lines for one measure: actual or forecast (CYFCT), budget (CYBUD) and
    ''' last year (LYACT). It always reads the current-year columns, whatever Main.TS holds.
    ''' </summary>
    Private Sub LinevBud()
        dtTest.Clear()
        Array.Clear(Sales, 0, Sales.Length)
        Array.Clear(COS, 0, COS.Length)
        ' Dep is not used in this mode.
        Array.Clear(OVH, 0, OVH.Length)

        ' Only three grid rows are used in this mode.
        SS.ActiveSheet.Rows.Count = 3
        SS.ActiveSheet.Cells(0, 1, 2, 12).Value = Nothing
        ' The measure combo picks which TYPE groups are summed: income only, income plus cost of
        ' sales, or those plus overheads and depreciation. All groups are summed together, so GP
        ' and operating profit come out as one net total. The negation below turns that total
        ' positive when income exceeds costs.
        If ToolStripComboBox2.Text = "SALES" Then
            Data = "left(TYPE,3)='INC'"
            SS.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "SALES-£'000"
        ElseIf ToolStripComboBox2.Text = "GP" Then
            Data = "(left(TYPE,3)='INC' or left(TYPE,3)='COS')"
            SS.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "GP-£'000"
        Else
            Data = "(left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,1)='O' or left(TYPE,2)='DE')"
            SS.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "Op.Profit-£'000"
        End If
        Try
        ' Reader column 0 is Curr, 1 to 12 are the CYFCT months, 13 to 24 are CYBUD and 25 to 36
        ' are LYACT. That is why drLY(i + 12) and drLY(i + 24) pick the same month from the other
        ' sets. One row comes back per Curr value.
        SQL = "Select Distinct Curr, Sum(CYFCT_1) AS [Per1], Sum(CYFCT_2) AS [Per2], Sum(CYFCT_3) AS [Per3], Sum(CYFCT_4) AS [Per4], Sum(CYFCT_5) AS [Per5], Sum(CYFCT_6) AS [Per6], Sum(CYFCT_7) AS [Per7], Sum(CYFCT_8) AS [Per8], Sum(CYFCT_9) AS [Per9], Sum(CYFCT_10) AS [Per10], Sum(CYFCT_11) AS [Per11], Sum(CYFCT_12) AS [Per12], Sum(CYBUD_1) AS [Per13], Sum(CYBUD_2) AS [Per14], Sum(CYBUD_3) AS [Per15], Sum(CYBUD_4) AS [Per16], Sum(CYBUD_5) AS [Per17], Sum(CYBUD_6) AS [Per18], Sum(CYBUD_7) AS [Per19], Sum(CYBUD_8) AS [Per20], Sum(CYBUD_9) AS [Per21], Sum(CYBUD_10) AS [Per22], Sum(CYBUD_11) AS [Per23], Sum(CYBUD_12) AS [Per24], Sum(LYACT_1) AS [Per25], Sum(LYACT_2) AS [Per26], Sum(LYACT_3) AS [Per27], Sum(LYACT_4) AS [Per28], Sum(LYACT_5) AS [Per29], Sum(LYACT_6) AS [Per30], Sum(LYACT_7) AS [Per31], Sum(LYACT_8) AS [Per32], Sum(LYACT_9) AS [Per33], Sum(LYACT_10) AS [Per34], Sum(LYACT_11) AS [Per35], Sum(LYACT_12) AS [Per36] from NL" & Main.VER & " WHERE " & Data & " and CC like ? Group by Curr;"
        Main.cn.Open()

        Dim cmdLY As New OleDbCommand(SQL, Main.cn)
        cmdLY.Parameters.AddWithValue("@CC", Main.CC)
        Dim drLY As OleDbDataReader = cmdLY.ExecuteReader()

        While drLY.Read
            ' Each of the three loops negates the sums and accumulates month by month, as
            ' LineCumProfit does.
            SS.ActiveSheet.Cells(0, 0).Text = "Cum Actual/Fct"
            For i = 1 To 12
                If Not IsDBNull(drLY(i)) Then
                    If i = 1 Then
                        SS.ActiveSheet.Cells(0, i).Text = -drLY(i)
                        Sales(i) = -drLY(i)
                    Else
                        SS.ActiveSheet.Cells(0, i).Text = Sales(i - 1) - drLY(i)
                        Sales(i) = Sales(i - 1) - drLY(i)
                    End If
                End If
            Next
            SS.ActiveSheet.Cells(1, 0).Text = "Cum. Budgeted"
            For i = 1 To 12
                If Not IsDBNull(drLY(i + 12)) Then
                    If i = 1 Then
                        SS.ActiveSheet.Cells(1, i).Text = -drLY(i + 12)
                        COS(i) = -drLY(i + 12)
                    Else
                        SS.ActiveSheet.Cells(1, i).Text = COS(i - 1) - drLY(i + 12)
                        COS(i) = COS(i - 1) - drLY(i + 12)
                    End If
                End If
            Next
            SS.ActiveSheet.Cells(2, 0).Text = "Cum. Last Yr"
            For i = 1 To 12
                If Not IsDBNull(drLY(i + 24)) Then
                    If i = 1 Then
                        SS.ActiveSheet.Cells(2, i).Text = -drLY(i + 24)
                        OVH(i) = -drLY(i + 24)
                    Else
                        SS.ActiveSheet.Cells(2, i).Text = OVH(i - 1) - drLY(i + 24)
                        OVH(i) = OVH(i - 1) - drLY(i + 24)
                    End If
                End If
                ' Twelve chart rows are added per reader row, inside the last-year loop, so each
                ' row carries all three running totals for its month.
                dtTest.Rows.Add(Strings.Left(Main.Periods(i), 3), Sales(i), COS(i), OVH(i))
            Next
        End While

        Finally
        Main.cn.Close()
        End Try
        DrawGraphLine1()
    End Sub
    ''' <summary>
    ''' Binds the three value columns of dtTest to series 0 to 2 and styles them. Each series keeps
    ''' the chart type it already has.
    ''' </summary>
    Private Sub DrawGraphBar()

        With Chart1.Series(0)
            ' Renaming series 0 sets its legend text, while the other two keep the names given in
            ' Load.
            .Name = "Sales"
            .Font = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Italic)
            .Color = Drawing.Color.LightBlue
            .BackSecondaryColor = Drawing.Color.Blue
            .LabelBackColor = Drawing.Color.Transparent
            .LabelForeColor = Drawing.Color.Blue
            ' DataBind sets both the month labels (X) and the values (Y) on series 0. The other
            ' series bind Y only and line up with it by point order.
            .Points.DataBind(dtTest.DefaultView, "Month", "Sales", Nothing)
        End With

        With Chart1.Series(1)
            .Font = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Italic)
            .BackGradientStyle = GradientStyle.TopBottom
            .Color = Drawing.Color.Red
            .BackSecondaryColor = Drawing.Color.Red
            .LabelBackColor = Drawing.Color.Transparent
            .LabelForeColor = Drawing.Color.Red
            .Points.DataBindY(dtTest.DefaultView, "Gross Profit")
        End With

        With Chart1.Series(2)
            .Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
            .Color = Drawing.Color.Yellow
            .BackSecondaryColor = Drawing.Color.Yellow
            .LabelBackColor = Drawing.Color.Transparent
            .LabelForeColor = Drawing.Color.Yellow
            .Points.DataBindY(dtTest.DefaultView, "Op. Profit")
        End With

        With Chart1.ChartAreas(0)
            ' An interval of 1 labels every month, rotated to vertical so the labels fit.
            .AxisX.Interval = 1
            .AxisX.LabelStyle.Angle = -90
            .AxisX.Title = "Month"
            .AxisY.Title = "£"
            .AxisY.TitleFont = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
        End With
    End Sub

    ''' <summary>
    ''' Uses the same bindings as DrawGraphBar, drawn as marker lines, for the cumulative view.
    ''' </summary>
    Private Sub DrawGraphLine()
        With Chart1.Series(0)
            .Name = "Sales"
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Red
            .MarkerBorderColor = Drawing.Color.Red
            .Color = Drawing.Color.Blue
            .Points.DataBind(dtTest.DefaultView, "Month", "Sales", Nothing)
        End With

        With Chart1.Series(1)
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Blue
            .MarkerBorderColor = Drawing.Color.Blue
            .Color = Drawing.Color.Red
            .Points.DataBindY(dtTest.DefaultView, "Gross Profit")
        End With

        With Chart1.Series(2)
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Yellow
            .MarkerBorderColor = Drawing.Color.Yellow
            .Color = Drawing.Color.LightGreen
            .Points.DataBindY(dtTest.DefaultView, "Op. Profit")
        End With

        With Chart1.ChartAreas(0)
            .AxisX.Interval = 1
            .AxisX.LabelStyle.Angle = -90
            .AxisX.Title = "Month"
            .AxisY.Title = "£"
            .AxisY.TitleFont = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
        End With

    End Sub
    ''' <summary>
    ''' Binds the Actual, Budget and LY columns that Load creates in LinevBud mode, so these names
    ''' must match those columns.
    ''' </summary>
    Private Sub DrawGraphLine1()

        With Chart1.Series(0)
            .Name = "Actual"
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Red
            .MarkerBorderColor = Drawing.Color.Red
            .Color = Drawing.Color.Blue
            .Points.DataBind(dtTest.DefaultView, "Month", "Actual", Nothing)
        End With

        With Chart1.Series(1)
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Blue
            .MarkerBorderColor = Drawing.Color.Blue
            .Color = Drawing.Color.Red
            .Points.DataBindY(dtTest.DefaultView, "Budget")
        End With

        With Chart1.Series(2)
            .ChartType = SeriesChartType.Line
            .MarkerStyle = MarkerStyle.Circle
            .MarkerSize = 3
            .MarkerColor = Drawing.Color.Yellow
            .MarkerBorderColor = Drawing.Color.Yellow
            .Color = Drawing.Color.LightGreen
            .Points.DataBindY(dtTest.DefaultView, "LY")
        End With

        With Chart1.ChartAreas(0)
            .AxisX.Interval = 1
            .AxisX.LabelStyle.Angle = -90
            .AxisX.Title = "Month"
            .AxisY.Title = "£"
            .AxisY.TitleFont = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
        End With

    End Sub
    Private Sub FrmGraph1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Keeps the grid 530 pixels shorter and 20 pixels narrower than the form.
        SS.Height = Me.Height - 530
        SS.Width = Me.Width - 20
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading = False Then
            ' Maps the chosen label back to the Main.TS column prefix used in the queries. An
            ' unmatched text keeps the previous prefix.
            If ToolStripComboBox1.Text = "CurrentYear" Then
                Main.TS = "CYFCT"
            ElseIf ToolStripComboBox1.Text = "ForecastYr2" Then
                Main.TS = "NYFCT"
            ElseIf ToolStripComboBox1.Text = "ForecastYr3" Then
                Main.TS = "FYFCT"
            ElseIf ToolStripComboBox1.Text = "ForecastYr4" Then
                Main.TS = "FCT4"
            ElseIf ToolStripComboBox1.Text = "ForecastYr5" Then
                Main.TS = "FCT5"
            ElseIf ToolStripComboBox1.Text = "ForecastYr6" Then
                Main.TS = "FCT6"
            ElseIf ToolStripComboBox1.Text = "LastYear" Then
                Main.TS = "LYACT"
            ElseIf ToolStripComboBox1.Text = "PriorYear" Then
                Main.TS = "PYACT"
            ElseIf ToolStripComboBox1.Text = "Budget" Then
                Main.TS = "CYBUD"
            ElseIf ToolStripComboBox1.Text = "Budget2" Then
                Main.TS = "CYBUD2"
            End If

            DrawGraph()
        End If
    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Loading = False Then
            ' Redraws with the new measure, which only LinevBud reads.
            DrawGraph()
        End If
    End Sub


    ''' <summary>
    ''' Fills the cost-centre combo from Main.CCSQLStr. Reader column 1 becomes the display text,
    ''' and column 0 becomes the value that is later stored in Main.CC.
    ''' </summary>
    Private Sub GetCC()
        'Populate Cost Centres
        Try
        Main.cn.Open()
        Dim CCDict As New Dictionary(Of String, String)
        SQL = Main.CCSQLStr
        Dim CCcmd As New OleDbCommand(SQL, Main.cn)
        Dim CCdr As OleDbDataReader = CCcmd.ExecuteReader()
        While CCdr.Read()
            ' Text with ~-1 is rewritten to keep a ~A marker, and ~0 is dropped, so only the first
            ' kind keeps a tilde. The selection handler reads that tilde into ADJCC. Duplicate
            ' display texts after these replacements make Dictionary.Add throw.
            Vartext = Replace(CCdr(1), "~-1", "~A")
            Vartext = Replace(Vartext, "~0", "")
            CCDict.Add(Vartext, CCdr(0))
        End While
        CCdr.Close()

        ' Binding the dictionary through a BindingSource exposes each pair's Key and Value as the
        ' display and value members.
        ToolStripComboBox3.ComboBox.DataSource = New BindingSource(CCDict, Nothing)
        ToolStripComboBox3.ComboBox.DisplayMember = "Key"
        ToolStripComboBox3.ComboBox.ValueMember = "Value"
        Finally
        Main.cn.Close()
        End Try
    End Sub

    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Loading = False Then
            Main.CC = ToolStripComboBox3.ComboBox.SelectedValue
            ' Takes up to 20 characters after the first hyphen as the name, so "100-Sales" gives
            ' "Sales". With no hyphen, InStr returns 0 and the text is used from its start.
            Main.CCentName = Mid(ToolStripComboBox3.Text, InStr(1, ToolStripComboBox3.Text, "-") + 1, 20)
            ' A tilde survives only on entries GetCC rewrote to ~A, and the flag is kept as the
            ' string "True" or "False".
            If InStr(1, ToolStripComboBox3.Text, "~") > 0 Then
                Main.ADJCC = "True"
            Else
                Main.ADJCC = "False"
            End If
            DrawGraph()
        End If
    End Sub


End Class
