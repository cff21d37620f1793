' Maintains per-customer sales forecast records in the Vol table of the current version and posts
' their totals into the NL ledger. Load fills the cost-centre, view and year pickers while Loading
' is set, so their change events stay quiet, then List queries Vol and draws one grid row per
' record plus a formula Totals row. Picker changes update shared Main settings (CC, TS) or the
' Criteria1 filter and call List again. The add, delete, save and Excel import handlers write to
' Vol and then call List, while the post button sums Vol by product into NL income and cost rows.
Imports System.Data.OleDb
Public Class FrmSales
    ''' <summary>
    ''' Scratch query text shared by the handlers. Each method assigns SQL, SQL2, SQL3 or SQLex
    ''' before running it, so no method depends on text left behind by an earlier call.
    ''' </summary>
    Dim SQL, SQL2, SQL3, SQLex As String
    ''' <summary>
    ''' Form-level loop counters. List, FillProdDropdown, the grid save and the NL posting each
    ''' restart i in their own For loops, and X is used only by the NL posting loops.
    ''' </summary>
    Dim i, X As Integer
    ''' <summary>
    ''' One DataSet shared by every adapter fill. The tables MyData, MyData3, MyData4 and MyData5
    ''' live in it, and each is cleared after use because Fill adds rows to whatever a table already
    ''' holds.
    ''' </summary>
    Dim ds As New DataSet
    Dim dt As DataTable
    ''' <summary>
    ''' Adapter reused by FillProdDropdown, the grid save and both NL posting passes; each use
    ''' creates a new one with its own select command before filling.
    ''' </summary>
    Dim da As OleDbDataAdapter
    Dim row As DataRow
    ''' <summary>
    ''' Grid row cursor. List counts records into it, so when reading ends it is the index of the
    ''' Totals row; the grid save reuses it to pair DataTable row n with grid row n.
    ''' </summary>
    Dim RowCnt As Integer
    ''' <summary>
    ''' Whole-number format with thousands separators for the period and total columns. Its limits
    ''' of plus or minus 9999999999999 are set in Load and bound what can be typed into those cells.
    ''' </summary>
    Dim ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    ''' <summary>
    ''' Two-decimal format for the sell price column, and for the cost column when Main.UseCP is on.
    ''' </summary>
    Dim ReadOnly dbct2 As New FarPoint.Win.Spread.CellType.NumberCellType
    ''' <summary>
    ''' Percentage format for Probability (column 4) and, when Main.UseCP is off, the COS% cost
    ''' column (column 9).
    ''' </summary>
    Dim ReadOnly pctcell As New FarPoint.Win.Spread.CellType.PercentCellType
    ''' <summary>
    ''' Drop-down cell type for the Product column. FillProdDropdown fills its items from NL income
    ''' account names, and List assigns this same object to the data rows of column 3.
    ''' </summary>
    Dim ReadOnly cmbbx1 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
    ''' <summary>
    ''' Product name of the income account being posted by the NL posting handler; it is matched
    ''' against Vol.Product.
    ''' </summary>
    Dim Prodt As String
    ''' <summary>
    ''' NL key for the row being posted. The sales pass sets it from ACCT, the cost pass from the
    ''' account's CCName field.
    ''' </summary>
    Dim Accnt As String
    ''' <summary>
    ''' Connection string for the Excel workbook read by the import handler.
    ''' </summary>
    Dim strConn As String
    ''' <summary>
    ''' Display text of one cost-centre entry while Load builds the picker.
    ''' </summary>
    Dim Vartext As String
    ''' <summary>
    ''' True while Load sets up the pickers. Every SelectedIndexChanged handler checks it, so the
    ''' selections made in Load do not trigger List or FillProdDropdown before the pickers and grid
    ''' are ready.
    ''' </summary>
    Dim Loading As Boolean
    ''' <summary>
    ''' Extra WHERE text for the product filter, appended after "CC like ?" by List and the grid
    ''' save. It is empty for all products and is built only by the product filter handler.
    ''' </summary>
    Dim Criteria1 As String
    ''' <summary>
    ''' Prepares cell formats, defaults and the pickers, then draws the grid. Loading is raised
    ''' first so that setting SelectedIndex or SelectedValue below does not run List once per
    ''' picker; it is lowered only after List and FillProdDropdown have each run once.
    ''' </summary>
    Private Sub FrmSales_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        'Spread cell formats
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        ' The limits apply to every cell given this type, so typed values outside the range are
        ' refused by the cell rather than reaching the save code.
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        dbct2.ShowSeparator = True
        dbct2.DecimalPlaces = 2
        dbct2.MaximumValue = 9999999999999.0
        dbct2.MinimumValue = -9999999999999.0
        ' Defaults when nothing is set. In a LIKE pattern each '_' matches one character, so six
        ' underscores select every six-character cost centre; this wildcard CC also hides the add
        ' button in List and is refused by the NL posting.
        If Main.CC = Nothing Then Main.CC = "______"
        If Main.TS = Nothing Then Main.TS = "CYFCT"
        If Main.UserDept = Nothing Then
            Main.DeptFilter = ""
        Else
            Main.DeptFilter = "and INDIR Like '" & Main.UserDept & "'"
        End If
        'Get company list
        Using strCon As New OleDbConnection(Main.strConnection)
            strCon.Open()
            SQL = Main.CCSQLStr
            Dim dict As New Dictionary(Of String, String)
            Dim strCom As New OleDbCommand(SQL, strCon)
            Dim readerP As OleDbDataReader
            readerP = strCom.ExecuteReader()
            While readerP.Read()
                ' The "~-1" tag is shown as "~A" and "~0" is dropped, so "120-Sales~-1" displays
                ' as "120-Sales~A"; the cost-centre handler reads that "~A" ending to set
                ' Main.ADJCC.
                Vartext = Replace(readerP(1), "~-1", "~A")
                Vartext = Replace(Vartext, "~0", "")
                ' Display texts must be unique, since Dictionary.Add throws on a repeated key and
                ' Load would stop here.
                dict.Add(Vartext, readerP(0))
            End While
            readerP.Close()
            ' Binding the dictionary exposes each entry as a KeyValuePair, so DisplayMember "Key"
            ' shows the text and ValueMember "Value" returns the CC code.
            ToolStripComboBox1.ComboBox.DataSource = New BindingSource(dict, Nothing)
            ToolStripComboBox1.ComboBox.DisplayMember = "Key"
            ToolStripComboBox1.ComboBox.ValueMember = "Value"
            ' Select the entry for the current Main.CC; Loading keeps the change handler from
            ' running for this.
            ToolStripComboBox1.ComboBox.SelectedValue = Main.CC
            ' CCentName is the text after the first hyphen, up to 20 characters: "120-North
            ' Region" gives "North Region". With no hyphen InStr returns 0 and Mid starts at
            ' character 1, taking the whole text.
            Main.CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
            strCon.Close()
        End Using

        ' Quantity mode forces the current-year forecast and puts QTY first, so SelectedIndex 0
        ' below selects QTY; without it SALES is the first view.
        If Main.UseQty Then
            Main.TS = "CYFCT"
            ToolStripComboBox4.Items.Add("QTY")
        End If
        ToolStripComboBox4.Items.Add("SALES")
        ToolStripComboBox4.Items.Add("ProbablisedSales")
        ToolStripComboBox4.Items.Add("5YrPlan")
        ToolStripComboBox4.Items.Add("ActualsvBudget")
        ToolStripComboBox4.SelectedIndex = 0

        ' Year picker: three forecast years always, then one more each for Yrsfwd above 3, 4 and
        ' 5, and four more together above 6, giving at most ten forecast entries. Actuals and
        ' budgets are offered only outside quantity mode.
        ToolStripComboBox2.Items.Add("CurrentYr(CYFCT)")
        ToolStripComboBox2.Items.Add("ForecastYr2(NYFCT)")
        ToolStripComboBox2.Items.Add("ForecastYr3(FYFCT)")
        If Main.Yrsfwd > 3 Then
            ToolStripComboBox2.Items.Add("ForecastYr4(FCT4)")
        End If
        If Main.Yrsfwd > 4 Then
            ToolStripComboBox2.Items.Add("ForecastYr5(FCT5)")
        End If
        If Main.Yrsfwd > 5 Then
            ToolStripComboBox2.Items.Add("ForecastYr6(FCT6)")
        End If
        If Main.Yrsfwd > 6 Then
            ToolStripComboBox2.Items.Add("ForecastYr7(FCT7)")
            ToolStripComboBox2.Items.Add("ForecastYr8(FCT8)")
            ToolStripComboBox2.Items.Add("ForecastYr9(FCT9)")
            ToolStripComboBox2.Items.Add("ForecastYr10(FCT10)")
        End If
        If Not Main.UseQty Then
            ToolStripComboBox2.Items.Add("LastYr(LYACT)")
            ToolStripComboBox2.Items.Add("PriorYr(PYACT)")
            ToolStripComboBox2.Items.Add("Budget(CYBUD)")
            ToolStripComboBox2.Items.Add("Budget2(CYBUD2)")
        End If
        ' Forecast years sit at fixed indices 0 to 9, which exist only when Yrsfwd added them.
        ' Actual and budget entries follow the last forecast entry, so Main.Invx has to equal the
        ' number of forecast entries added above; with Yrsfwd = 5 there are five, and LYACT sits
        ' at index 5.
        If Main.TS = "NYFCT" Then
            ToolStripComboBox2.SelectedIndex = 1
        ElseIf Main.TS = "FYFCT" Then
            ToolStripComboBox2.SelectedIndex = 2
        ElseIf Main.TS = "FCT4" Then
            ToolStripComboBox2.SelectedIndex = 3
        ElseIf Main.TS = "FCT5" Then
            ToolStripComboBox2.SelectedIndex = 4
        ElseIf Main.TS = "FCT6" Then
            ToolStripComboBox2.SelectedIndex = 5
        ElseIf Main.TS = "FCT7" Then
            ToolStripComboBox2.SelectedIndex = 6
        ElseIf Main.TS = "FCT8" Then
            ToolStripComboBox2.SelectedIndex = 7
        ElseIf Main.TS = "FCT9" Then
            ToolStripComboBox2.SelectedIndex = 8
        ElseIf Main.TS = "FCT10" Then
            ToolStripComboBox2.SelectedIndex = 9
        ElseIf Main.TS = "LYACT" Then
            ToolStripComboBox2.SelectedIndex = Main.Invx
        ElseIf Main.TS = "PYACT" Then
            ToolStripComboBox2.SelectedIndex = Main.Invx + 1
        ElseIf Main.TS = "CYBUD" Then
            ToolStripComboBox2.SelectedIndex = Main.Invx + 2
        ElseIf Main.TS = "CYBUD2" Then
            ToolStripComboBox2.SelectedIndex = Main.Invx + 3
        Else
            ' Any other TS value selects the current-year entry without changing Main.TS itself.
            ToolStripComboBox2.SelectedIndex = 0
        End If
        'Context Menu set up

        ' Add copy and paste menu items.
        Dim MyContextMenu = New System.Windows.Forms.ContextMenu()
        ' Right-click menu on the grid, routed to the two handlers below, which act on the active
        ' sheet.
        MyContextMenu.MenuItems.Add("&Copy", New EventHandler(AddressOf ContextMenu_Copy))
        MyContextMenu.MenuItems.Add("&Paste", New EventHandler(AddressOf ContextMenu_Paste))
        ' Associate the context menu with the spreadsheet.
        ss.ContextMenu = MyContextMenu
        ' List runs before FillProdDropdown, so on first load column 3 receives the shared cmbbx1
        ' object before FillProdDropdown puts items into it.
        List()
        FillProdDropdown()
        ' From here on, picker changes redraw the grid.
        Loading = False
    End Sub
    ''' <summary>
    ''' Copies the selected cells to the clipboard, then clears the selection.
    ''' </summary>
    Private Sub ContextMenu_Copy(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ss.ActiveSheet.ClipboardCopy()
        ss.ActiveSheet.ClearSelection()
    End Sub
    Private Sub ContextMenu_Paste(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ss.ActiveSheet.ClipboardPaste()
    End Sub
    ''' <summary>
    ''' Rebuilds the product filter picker and the grid's product drop-down from NL income accounts
    ''' (TYPE starting INC, Meth1 ENTER or LINK) of the current CC, ordered by TYPE. Called at load
    ''' and after each cost-centre change so both lists follow Main.CC.
    ''' </summary>
    Sub FillProdDropdown()
        ToolStripComboBox3.Items.Clear()
        ' Both lists are emptied first so a cost-centre change does not keep the previous CC's
        ' products.
        cmbbx1.Clear()
        'Populate Product dropdowns
        Using strCon As New OleDbConnection(Main.strConnection)
            strCon.Open()
            ' CC is matched with LIKE, so a wildcard CC collects accounts from every matching cost
            ' centre. The NL posting reads accounts with the same conditions.
            SQL = "Select ACCTname,ACCT,TYPE from NL WHERE " &
                  "CC like ? and CCName<>'0' and CCname <> 'ENTERRATE' and left(Type,3)='INC' and (Meth1='ENTER' or Meth1='LINK') Order by TYPE"
            da = New OleDbDataAdapter(SQL, strCon)
            ' OLE DB binds values to the '?' markers by position; the parameter name is not used
            ' for matching.
            da.SelectCommand.Parameters.AddWithValue("@CC", Main.CC)
            da.Fill(ds, "MyData")
            dt = ds.Tables("MyData")
            ' Trimmed account names for the drop-down, later copied into a String array because
            ' the combo cell type takes an array.
            Dim lineitems As New ArrayList(ds.Tables("MyData").Rows.Count)
            For i = 0 To dt.Rows.Count - 1
                lineitems.Add(Trim(dt.Rows(i)(0)))
            Next i
            ' "All" at index 0 is the text the filter handler treats as no filter. Setting index 0
            ' raises that handler; outside Load it clears Criteria1 and redraws, so a cost-centre
            ' change drops any product filter.
            ToolStripComboBox3.Items.Add("All")
            For Each row In dt.Rows
                ToolStripComboBox3.Items.Add(row(0))
            Next row
            ToolStripComboBox3.SelectedIndex = 0
            ' ToArray with GetType(String) returns an array typed as String(), which the combo
            ' cell type accepts as its item list.
            Dim arr() As String = lineitems.ToArray(GetType(String))
            cmbbx1.Items = arr
            ' Cleared so the next call's Fill into MyData does not add to these rows.
            dt.Clear()
            strCon.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Redraws the grid for the current view, year (Main.TS), CC and product filter. Layout: column
    ''' 0 Ref (hidden), 1 to 9 the record fields, 10 onward the period values, then formula total
    ''' columns, with a locked Totals row after the data. Locks and tints are applied last,
    ''' depending on Main.Period, quantity mode and edit rights. Each add, delete, save, import and
    ''' picker change ends by calling it.
    ''' </summary>
    Sub List()
        ' Reset clears data, formulas, cell types and locks left from the previous view; 500 rows
        ' is a working size that is trimmed to the record count once reading ends.
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.Rows.Count = 500
        ' R1C1 style is needed because the column and Totals formulas below use relative RC
        ' offsets.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        ss.ActiveSheet.LockBackColor = Color.BlanchedAlmond
        ' ActualsvBudget: probability-weighted forecast months in 10 to 21, budget months in 22 to
        ' 33, then totals. In column 34, RC[-24]:RC[-13] covers columns 10 to 21; in column 35,
        ' RC[-13]:RC[-2] covers 22 to 33.
        If ToolStripComboBox4.Text = "ActualsvBudget" Then
            ss.ActiveSheet.Columns.Count = 36
            ss.ActiveSheet.Cells(0, 10, 499, 35).CellType = dbct
            ss.ActiveSheet.ColumnHeader.Cells(0, 34).Text = "ActForTotal"
            ss.ActiveSheet.Columns(34).Formula = "Sum(RC[-24]:RC[-13])"
            ss.ActiveSheet.ColumnHeader.Cells(0, 35).Text = "BudgetTotal"
            ss.ActiveSheet.Columns(35).Formula = "Sum(RC[-13]:RC[-2])"
        ElseIf ToolStripComboBox4.Text = "5YrPlan" Then
            ' 5YrPlan has six yearly totals in columns 10 to 15 and no total column.
            ss.ActiveSheet.Columns.Count = 16
            ss.ActiveSheet.Cells(0, 10, 499, 15).CellType = dbct
        Else
            ' Other views: months in 10 to 21 and a row Total in column 22, where RC[-12]:RC[-1]
            ' covers 10 to 21.
            ss.ActiveSheet.Columns.Count = 23
            ss.ActiveSheet.ColumnHeader.Cells(0, 22).Text = "Total"
            ss.ActiveSheet.Cells(0, 10, 499, 22).CellType = dbct
            ss.ActiveSheet.Columns(22).Formula = "Sum(RC[-12]:RC[-1])"
        End If
        ss.ActiveSheet.ColumnHeader.RowCount = 1
        ' Blank automatic headers, so the texts set from the reader below are the only headings.
        ss.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank ' Headings off
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(2).Width = 120
        ss.ActiveSheet.Columns(3).Width = 180
        ss.ActiveSheet.Columns(8).Width = 180
        ss.ActiveSheet.Columns(9).Width = 180
        ss.ActiveSheet.RowHeaderVisible = False
        ' Ref stays hidden but is still the key used by delete and import. Sell price (column 8)
        ' is shown only in quantity mode.
        ss.ActiveSheet.SetColumnVisible(0, False)
        If Not Main.UseQty Then ss.ActiveSheet.SetColumnVisible(8, False)
        ' Column 9 is a cost price under Main.UseCP and a cost percentage otherwise; the grid save
        ' divides it by 100 only in the percentage case.
        ss.ActiveSheet.Columns(4).CellType = pctcell
        ss.ActiveSheet.Columns(8).CellType = dbct2
        If Main.UseCP Then
            ss.ActiveSheet.Columns(9).CellType = dbct2
        Else
            ss.ActiveSheet.Columns(9).CellType = pctcell
        End If

        ' InStr returns the position of '_', and any non-zero position counts as True. A wildcard
        ' CC hides adding, because the add handler stores Main.CC itself as the new record's CC.
        If InStr(Main.CC, "_") Then
            ToolStripButton1.Visible = False
            ToolStripTextBox1.Visible = False
        Else
            ToolStripButton1.Visible = True
            ToolStripTextBox1.Visible = True
        End If

        Using strCon As New OleDbConnection(Main.strConnection)
            strCon.Open()
            ' Each query returns the same ten leading fields, Ref to ProductCostPrice, then the
            ' view's value columns, so reader fields map one to one onto grid columns. TS is
            ' joined into the column names, so it must be one of the prefixes the year picker
            ' sets. QTY reads the _Q_ quantity columns for the chosen year.
            If ToolStripComboBox4.Text = "QTY" Then
                SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                "(" & Main.TS & "_Q_1) as [Per1],(" & Main.TS & "_Q_2) as [Per2],(" & Main.TS & "_Q_3) as [Per3],(" & Main.TS & "_Q_4) as [Per4],(" & Main.TS & "_Q_5) as [Per5],(" & Main.TS & "_Q_6) as [Per6],(" & Main.TS & "_Q_7) as Per7,(" & Main.TS & "_Q_8) as [Per8],(" & Main.TS & "_Q_9) as [Per9],(" & Main.TS & "_Q_10) as Per10,(" & Main.TS & "_Q_11) as [Per11],(" & Main.TS & "_Q_12) as [Per12] " &
                "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                " order by Customercode"
            ElseIf ToolStripComboBox4.Text = "ProbablisedSales" Then
                ' ProbablisedSales multiplies each month by Probability: 1000 at a probability of
                ' 0.4 shows as 400. The view is locked below, and the grid save refuses it.
                SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                "(" & Main.TS & "_1)*Probability as [Per1],(" & Main.TS & "_2)*Probability as [Per2],(" & Main.TS & "_3)*Probability as [Per3],(" & Main.TS & "_4)*Probability as [Per4],(" & Main.TS & "_5)*Probability as [Per5],(" & Main.TS & "_6)*Probability as [Per6],(" & Main.TS & "_7)*Probability as Per7,(" & Main.TS & "_8)*Probability as [Per8],(" & Main.TS & "_9)*Probability as [Per9],(" & Main.TS & "_10)*Probability as Per10,(" & Main.TS & "_11)*Probability as [Per11],(" & Main.TS & "_12)*Probability as [Per12] " &
                "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                " order by Customercode"
            ElseIf ToolStripComboBox4.Text = "5YrPlan" Then
                ' 5YrPlan adds the twelve months of each of six years and weights the sum by
                ' Probability, ignoring the year picker.
                SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                "(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12)*Probability AS [CYFCT], (NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12)*Probability AS [FCT2], (FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12)*Probability AS [FCT3], " &
                "(FCT4_1+FCT4_2+FCT4_3+FCT4_4+FCT4_5+FCT4_6+FCT4_7+FCT4_8+FCT4_9+FCT4_10+FCT4_11+FCT4_12)*Probability AS [FCT4], (FCT5_1+FCT5_2+FCT5_3+FCT5_4+FCT5_5+FCT5_6+FCT5_7+FCT5_8+FCT5_9+FCT5_10+FCT5_11+FCT5_12)*Probability AS [FCT5], (FCT6_1+FCT6_2+FCT6_3+FCT6_4+FCT6_5+FCT6_6+FCT6_7+FCT6_8+FCT6_9+FCT6_10+FCT6_11+FCT6_12)*Probability AS [FCT6] " &
                "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                " order by Customercode"
            ElseIf ToolStripComboBox4.Text = "ActualsvBudget" Then
                ' ActualsvBudget always compares the probability-weighted CYFCT months with
                ' unweighted CYBUD months, whatever TS holds.
                SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                "(CYFCT_1)*Probability as [Per1],(CYFCT_2)*Probability as [Per2],(CYFCT_3)*Probability as [Per3],(CYFCT_4)*Probability as [Per4],(CYFCT_5)*Probability as [Per5],(CYFCT_6)*Probability as [Per6],(CYFCT_7)*Probability as Per7,(CYFCT_8)*Probability as [Per8],(CYFCT_9)*Probability as [Per9],(CYFCT_10)*Probability as Per10,(CYFCT_11)*Probability as [Per11],(CYFCT_12)*Probability as [Per12]," &
                "CYBUD_1,CYBUD_2,CYBUD_3,CYBUD_4,CYBUD_5,CYBUD_6,CYBUD_7,CYBUD_8,CYBUD_9,CYBUD_10,CYBUD_11,CYBUD_12 " &
                "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                " order by Customercode"
            Else
                ' SALES and any other view show the raw value columns of the year in TS.
                SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                "(" & Main.TS & "_1) as [Per1],(" & Main.TS & "_2) as [Per2],(" & Main.TS & "_3) as [Per3],(" & Main.TS & "_4) as [Per4],(" & Main.TS & "_5) as [Per5],(" & Main.TS & "_6) as [Per6],(" & Main.TS & "_7) as Per7,(" & Main.TS & "_8) as [Per8],(" & Main.TS & "_9) as [Per9],(" & Main.TS & "_10) as Per10,(" & Main.TS & "_11) as [Per11],(" & Main.TS & "_12) as [Per12] " &
                "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                " order by Customercode"
            End If
            Dim strCom As New OleDbCommand(SQL, strCon)
            ' The CC pattern is the only bound parameter; Criteria1 carries the product filter as
            ' literal text.
            strCom.Parameters.AddWithValue("@CC", Main.CC)
            Dim reader As OleDbDataReader
            reader = strCom.ExecuteReader()
            ' Headers 0 to 9 take the reader's field names; column 7 is then relabelled Spare2
            ' and, without UseCP, column 9 becomes COS%.
            For i = 0 To 9
                ss.ActiveSheet.ColumnHeader.Cells(0, i).Text = reader.GetName(i)
            Next i
            ss.ActiveSheet.ColumnHeader.Cells(0, 7).Text = "Spare2"
            If Not Main.UseCP Then ss.ActiveSheet.ColumnHeader.Cells(0, 9).Text = "COS%"
            If ToolStripComboBox4.Text = "5YrPlan" Then
                For i = 1 To 6
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = "Yr" & i
                Next i
            Else
                ' Month headings come from Main.Periods, twelve per year: year n (CYFCT being year
                ' 1) uses index i + 12 × (n − 1), so NYFCT month 1 reads Periods(13) and FCT10
                ' month 12 reads Periods(120). Actual years use their own arrays, and budgets fall
                ' back to names such as CYBUD_3.
                For i = 1 To 12
                    If Main.TS = "CYFCT" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i)
                    ElseIf Main.TS = "NYFCT" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 12)
                    ElseIf Main.TS = "FYFCT" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 24)
                    ElseIf Main.TS = "FCT4" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 36)
                    ElseIf Main.TS = "FCT5" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 48)
                    ElseIf Main.TS = "FCT6" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 60)
                    ElseIf Main.TS = "FCT7" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 72)
                    ElseIf Main.TS = "FCT8" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 84)
                    ElseIf Main.TS = "FCT9" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 96)
                    ElseIf Main.TS = "FCT10" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.Periods(i + 108)
                    ElseIf Main.TS = "LYACT" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.PeriodsLY(i)
                    ElseIf Main.TS = "PYACT" Then
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.PeriodsPY(i)
                    Else
                        ss.ActiveSheet.ColumnHeader.Cells(0, i + 9).Text = Main.TS & "_" & i
                    End If
                Next i
            End If
            If ToolStripComboBox4.Text = "ActualsvBudget" Then
                ' Budget columns 22 to 33 are headed Bud1 to Bud12.
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 21).Text = "Bud" & i
                Next i
            End If
            ' With no records the sheet gets zero rows and no Totals row; the lock steps below
            ' test Rows.Count for this case.
            If Not reader.HasRows Then
                ss.ActiveSheet.Rows.Count = 0
            Else
                ' RowCnt counts records and ends as the index where the Totals row is written.
                RowCnt = 0
                While reader.Read()
                    For i = 1 To reader.FieldCount
                        ' Field i−1 goes to column i−1. Nulls show blank, except Probability (i =
                        ' 5) always and the cost column (i = 10) when UseCP is off, which show 0:
                        ' And binds tighter than Or, so the test reads i = 5 Or (i = 10 And Not
                        ' UseCP).
                        If i = 5 Or i = 10 And Not Main.UseCP Then
                            If Not IsDBNull(reader(i - 1)) Then
                                ss.ActiveSheet.Cells(RowCnt, i - 1).Text() = reader(i - 1)
                            Else
                                ss.ActiveSheet.Cells(RowCnt, i - 1).Text() = 0
                            End If
                        Else
                            If Not IsDBNull(reader(i - 1)) Then
                                ss.ActiveSheet.Cells(RowCnt, i - 1).Text() = reader(i - 1)
                            Else
                                ss.ActiveSheet.Cells(RowCnt, i - 1).Text() = ""
                            End If
                        End If
                    Next i
                    RowCnt += 1
                End While
                ' The Totals row carries Ref 0 and "Totals" in the CC column; the import tests
                ' that text to skip it. Its formula runs from R[-RowCnt] to R[-1], so with 5
                ' records the Totals row is row 5 and sums rows 0 to 4.
                ss.ActiveSheet.Cells(RowCnt, 0).Text = 0
                ss.ActiveSheet.Cells(RowCnt, 1).Text = "Totals"
                ss.ActiveSheet.Rows(RowCnt).Locked = True
                ' Totals cover columns 10 to 35 for ActualsvBudget (including its two total
                ' columns), 10 to 21 for monthly views (column 22 already holds each row's total)
                ' and 10 to 15 for 5YrPlan.
                If ToolStripComboBox4.Text = "ActualsvBudget" Then
                    ss.ActiveSheet.Cells(RowCnt, 10, RowCnt, 35).Formula = "Sum(R[" & -RowCnt & "]C:R[-1]C)"
                ElseIf ToolStripComboBox4.Text <> "5YrPlan" Then
                    ss.ActiveSheet.Cells(RowCnt, 10, RowCnt, 21).Formula = "Sum(R[" & -RowCnt & "]C:R[-1]C)"
                Else
                    ss.ActiveSheet.Cells(RowCnt, 10, RowCnt, 15).Formula = "Sum(R[" & -RowCnt & "]C:R[-1]C)"
                End If
                ' Trim the preset 500 rows to the records plus the Totals row.
                ss.ActiveSheet.Rows.Count = RowCnt + 1
            End If
            strCon.Close()
        End Using

        ' For the current-year forecast, months before Main.Period are locked and the current
        ' month is tinted: with Period = 4, columns 10 to 12 (months 1 to 3) lock and column 13
        ' turns light yellow. The unlock button clears the same range.
        If Main.TS = "CYFCT" And Main.Period > 1 And ss.ActiveSheet.Rows.Count > 0 And ToolStripComboBox4.Text <> "5YrPlan" Then
            ss.ActiveSheet.Cells(0, 10, ss.ActiveSheet.Rows.Count - 1, Main.Period + 8).Locked = True
            ss.ActiveSheet.Cells(0, Main.Period + 9, ss.ActiveSheet.Rows.Count - 1, Main.Period + 9).BackColor = Color.LightYellow
        End If

        ' In quantity mode the SALES view is not editable beyond the current month: for CYFCT,
        ' columns from Period + 10 onward lock (Period = 4 locks 14 to the end); for any other
        ' year the whole sheet locks. The grid save also refuses this view.
        If ToolStripComboBox4.Text = "SALES" And Main.UseQty Then
            If Main.TS = "CYFCT" Then
                ss.ActiveSheet.Cells(0, Main.Period + 10, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = True
            Else
                ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = True
            End If
        End If
        ' Lock every cell for users without Main.ChangeData, and for the two weighted views, whose
        ' values are derived and which the grid save refuses.
        If (Not Main.ChangeData And ss.ActiveSheet.Rows.Count > 0) Or ToolStripComboBox4.Text = "ProbablisedSales" Or ToolStripComboBox4.Text = "5YrPlan" Then ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = True
        If ss.ActiveSheet.Rows.Count > 0 Then
            ' Product drop-down for data rows only; Rows.Count − 2 stops one row above the Totals
            ' row.
            ss.ActiveSheet.Cells(0, 3, ss.ActiveSheet.Rows.Count - 2, 3).CellType = cmbbx1
        End If
    End Sub

    ''' <summary>
    ''' Adds a Vol record for the current CC with the typed customer code, then redraws. Apostrophes
    ''' are removed and the code is cut to 30 characters; SMAN, Spare1 and Curr start as '-'. List
    ''' hides this button for wildcard CCs.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If Not Main.ChangeData Then
            MsgBox("User rights do not allow you to add records")
        Else
            'Add a blank vol record to the Vol table
            Using oleCon As New OleDbConnection(Main.strConnection)
                oleCon.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = oleCon
                cmd.CommandText = "INSERT INTO VOL" & Main.VER & " (Customercode,CC,SMAN,Spare1,Curr) VALUES(?,?,'-','-','-');"
                cmd.Parameters.AddWithValue("@Customercode", Microsoft.VisualBasic.Left(Replace(ToolStripTextBox1.Text, "'", ""), 30))
                cmd.Parameters.AddWithValue("@CC", Main.CC)
                cmd.ExecuteNonQuery()
                oleCon.Close()
            End Using
            ' The blank-record check runs after the insert and before List, so the redraw shows
            ' the table as that check leaves it.
            Dbchecks.RemoveBlanksVol()
            List()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the Vol record whose Ref is in hidden column 0 of the active row, after a
    ''' confirmation naming the customer code in column 2. The key is the cell text, so the active
    ''' row needs to be a data row; the Totals row holds Ref 0.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If Not Main.ChangeData Then
            MsgBox("User rights do not allow you to delete records")
        Else
            ' Nothing is deleted or redrawn unless the user answers Yes.
            If MsgBox("Are you sure you want to delete " & ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 2).Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Using oleCon As New OleDbConnection(Main.strConnection)
                    oleCon.Open()
                    Dim cmd As New OleDbCommand
                    cmd.Connection = oleCon
                    cmd.CommandText = "DELETE * FROM VOL" & Main.VER & " where Ref = ?;"
                    cmd.Parameters.AddWithValue("@Ref", ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 0).Text)
                    cmd.ExecuteNonQuery()
                    oleCon.Close()
                End Using
                List()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes edited grid cells back to Vol. It reruns the query List used for this view, with the
    ''' same CC and Criteria1, and pairs DataTable row n with grid row n by position, so both
    ''' queries must return the same rows in the same Customercode order for each value to reach its
    ''' own record. An unregistered copy or a user without edit rights gets a message instead.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        If Main.Register = "UnReg" Then
            MsgBox("Your trial period has expired - changes not saved")
        Else
            If Not Main.ChangeData Then
                MsgBox("User rights do not allow you to update records")
            Else
                ' Derived or locked views leave silently: the two weighted views, ActualsvBudget,
                ' and SALES in quantity mode.
                If ToolStripComboBox4.Text = "ProbablisedSales" Or ToolStripComboBox4.Text = "5YrPlan" Or ToolStripComboBox4.Text = "ActualsvBudget" Or (Main.UseQty And ToolStripComboBox4.Text = "SALES") Then Exit Sub
                ' Indexes 1 to 21 are used, matching DataTable columns 1 (CC) to 21 (Per12); Ref
                ' in column 0 is never written.
                Dim values(22) As String
                Using strCon As New OleDbConnection(Main.strConnection)
                    strCon.Open()
                    If ToolStripComboBox4.Text = "QTY" Then
                        SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                        "(" & Main.TS & "_Q_1) as [Per1],(" & Main.TS & "_Q_2) as [Per2],(" & Main.TS & "_Q_3) as [Per3],(" & Main.TS & "_Q_4) as [Per4],(" & Main.TS & "_Q_5) as [Per5],(" & Main.TS & "_Q_6) as [Per6],(" & Main.TS & "_Q_7) as Per7,(" & Main.TS & "_Q_8) as [Per8],(" & Main.TS & "_Q_9) as [Per9],(" & Main.TS & "_Q_10) as Per10,(" & Main.TS & "_Q_11) as [Per11],(" & Main.TS & "_Q_12) as [Per12] " &
                        "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                        " order by Customercode"
                    Else
                        SQL = "Select Ref,CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice," &
                        "(" & Main.TS & "_1) as [Per1],(" & Main.TS & "_2) as [Per2],(" & Main.TS & "_3) as [Per3],(" & Main.TS & "_4) as [Per4],(" & Main.TS & "_5) as [Per5],(" & Main.TS & "_6) as [Per6],(" & Main.TS & "_7) as Per7,(" & Main.TS & "_8) as [Per8],(" & Main.TS & "_9) as [Per9],(" & Main.TS & "_10) as Per10,(" & Main.TS & "_11) as [Per11],(" & Main.TS & "_12) as [Per12] " &
                        "from Vol" & Main.VER & " WHERE CC like ? " & Criteria1 &
                        " order by Customercode"
                    End If

                    ' Values are assigned by column index, so the select here must keep Ref and
                    ' the following 21 columns in the same order as the grid.
                    da = New OleDbDataAdapter(SQL, strCon)
                    da.SelectCommand.Parameters.AddWithValue("@CC", Main.CC)
                    ' The command builder supplies the UPDATE that da.Update runs for each changed
                    ' row, derived from the adapter's select.
                    Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    da.Fill(ds, "MyData5")
                    dt = ds.Tables("MyData5")
                    RowCnt = 0
                    ' Row n of the DataTable takes the text of grid row n, column by column.
                    For Each row In dt.Rows
                        For i = 1 To 21
                            values(i) = Trim(ss.ActiveSheet.Cells(RowCnt, i).Text)
                            ' Blank cells store 0. Percent columns (4 always, 9 without UseCP)
                            ' lose the '%' and are divided by 100, so "25%" becomes 0.25. Month
                            ' columns lose separators and are floored with Int, so "1,234.56"
                            ' becomes 1234. The other record fields are stored as typed.
                            If IsDBNull(values(i)) Or values(i) = "" Then
                                row(i) = 0
                            ElseIf i = 4 Or (i = 9 And Not Main.UseCP) Then
                                row(i) = CDbl(Replace(values(i), "%", "")) / 100
                            ElseIf i > 9 Then
                                row(i) = Int(Replace(values(i), ",", ""))
                            Else
                                row(i) = values(i)
                            End If
                        Next i
                        RowCnt += 1
                    Next row
                    ' Update sends the changed rows to Vol; Clear then empties MyData5 so the next
                    ' save starts from a fresh fill rather than adding to these rows.
                    da.Update(ds, "MyData5")
                    dt.Clear()
                    strCon.Close()
                End Using
                ' The confirmation and redraw come only after Update has returned.
                MsgBox("Changes Saved")
                List()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Posts Vol forecasts into NL for one concrete CC. Pass one: for each income account of the
    ''' CC, Vol records whose Product equals the account name are summed per month and written
    ''' negated into that account's NL row. Pass two: the same products are summed with the cost
    ''' factor and written positive into the NL row whose ACCT equals the account's CCName. Months
    ''' up to Main.Period keep their NL values in both passes.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        If Not Main.ChangeData Then
            MsgBox("User rights do not allow you to update records")
        ElseIf Microsoft.VisualBasic.Right(Main.CC, 3) = "___" Then
            MsgBox("Data can only be saved at individual CC level")
        Else
            ' An empty grid posts nothing and shows no message.
            If ss.ActiveSheet.Rows.Count = 0 Then
            Else
                Using strCon As New OleDbConnection(Main.strConnection)
                    strCon.Open()
                    ' Holds one summed product row: index 0 is Product, 1 to 12 the current year,
                    ' 13 to 24 the second year and so on, up to 120 when Yrsfwd exceeds 6; March
                    ' of the second year is index 15. The same buffer serves every account and
                    ' both passes.
                    Dim myvalue(120) As Object
                    SQL = "Select ACCT,ACCTname,TYPE from NL WHERE " &
                    "CC like ? and CCName <> '0' and CCname <> 'ENTERRATE' and left(Type,3)='INC' and (Meth1='ENTER' or Meth1='LINK') Order by TYPE"
                    ' The outer reader stays open while each product's sum query and the NL
                    ' adapter run on the same connection.
                    Dim strCom As New OleDbCommand(SQL, strCon)
                    strCom.Parameters.AddWithValue("@CC", Main.CC)
                    Dim reader As OleDbDataReader
                    reader = strCom.ExecuteReader()
                    While reader.Read()
                        ' Each income account is used twice: its name (field 1) as the Vol
                        ' product, its ACCT (field 0) as the NL row key.
                        Prodt = reader(1)
                        Accnt = reader(0)

                        ' Quantity mode values each month as quantity × ProductSellPrice ×
                        ' Probability; otherwise as stored value × Probability. Six years of
                        ' months are summed, or ten when Yrsfwd exceeds 6; the write loop reads
                        ' myvalue up to Main.Mnthsfwd, which must not go past the months summed
                        ' here.
                        If Main.UseQty Then
                            If Main.Yrsfwd > 6 Then
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*ProductSellPrice*Probability) AS [Jan], Sum(CYFCT_Q_2*ProductSellPrice*Probability) AS [Feb], Sum(CYFCT_Q_3*ProductSellPrice*Probability) AS [Mar], Sum(CYFCT_Q_4*ProductSellPrice*Probability) AS [Apr], Sum(CYFCT_Q_5*ProductSellPrice*Probability) AS [May], Sum(CYFCT_Q_6*ProductSellPrice*Probability) AS [Jun], Sum(CYFCT_Q_7*ProductSellPrice*Probability) AS [Jul], Sum(CYFCT_Q_8*ProductSellPrice*Probability) AS [Aug], Sum(CYFCT_Q_9*ProductSellPrice*Probability) AS [Sep], Sum(CYFCT_Q_10*ProductSellPrice*Probability) AS [Oct], Sum(CYFCT_Q_11*ProductSellPrice*Probability) AS [Nov], Sum(CYFCT_Q_12*ProductSellPrice*Probability) AS [Dec], " &
              "Sum(NYFCT_Q_1*ProductSellPrice*Probability) AS [JanNY], Sum(NYFCT_Q_2*ProductSellPrice*Probability) AS [FebNY], Sum(NYFCT_Q_3*ProductSellPrice*Probability) AS [MarNY], Sum(NYFCT_Q_4*ProductSellPrice*Probability) AS [AprNY], Sum(NYFCT_Q_5*ProductSellPrice*Probability) AS [MayNY], Sum(NYFCT_Q_6*ProductSellPrice*Probability) AS [JunNY], Sum(NYFCT_Q_7*ProductSellPrice*Probability) AS [JulNY], Sum(NYFCT_Q_8*ProductSellPrice*Probability) AS [AugNY], Sum(NYFCT_Q_9*ProductSellPrice*Probability) AS [SepNY], Sum(NYFCT_Q_10*ProductSellPrice*Probability) AS [OctNY], Sum(NYFCT_Q_11*ProductSellPrice*Probability) AS [NovNY], Sum(NYFCT_Q_12*ProductSellPrice*Probability) AS [DecNY], " &
              "Sum(FYFCT_Q_1*ProductSellPrice*Probability) AS [JanFY], Sum(FYFCT_Q_2*ProductSellPrice*Probability) AS [FebFY], Sum(FYFCT_Q_3*ProductSellPrice*Probability) AS [MarFY],Sum(FYFCT_Q_4*ProductSellPrice*Probability) AS [AprFY], Sum(FYFCT_Q_5*ProductSellPrice*Probability) AS [MayFY], Sum(FYFCT_Q_6*ProductSellPrice*Probability) AS [JunFY], Sum(FYFCT_Q_7*ProductSellPrice*Probability) AS [JulFY], Sum(FYFCT_Q_8*ProductSellPrice*Probability) AS [AugFY], Sum(FYFCT_Q_9*ProductSellPrice*Probability) AS [SepFY], Sum(FYFCT_Q_10*ProductSellPrice*Probability) AS [OctFY], Sum(FYFCT_Q_11*ProductSellPrice*Probability) AS [NovFY], Sum(FYFCT_Q_12*ProductSellPrice*Probability) AS [DecFY], " &
              "Sum(FCT4_Q_1*ProductSellPrice*Probability) AS [Jan4], Sum(FCT4_Q_2*ProductSellPrice*Probability) AS [Feb4], Sum(FCT4_Q_3*ProductSellPrice*Probability) AS [Mar4],Sum(FCT4_Q_4*ProductSellPrice*Probability) AS [Apr4], Sum(FCT4_Q_5*ProductSellPrice*Probability) AS [May4], Sum(FCT4_Q_6*ProductSellPrice*Probability) AS [Jun4], Sum(FCT4_Q_7*ProductSellPrice*Probability) AS [Jul4], Sum(FCT4_Q_8*ProductSellPrice*Probability) AS [Aug4], Sum(FCT4_Q_9*ProductSellPrice*Probability) AS [Sep4], Sum(FCT4_Q_10*ProductSellPrice*Probability) AS [Oct4], Sum(FCT4_Q_11*ProductSellPrice*Probability) AS [Nov4], Sum(FCT4_Q_12*ProductSellPrice*Probability) AS [Dec4], " &
              "Sum(FCT5_Q_1*ProductSellPrice*Probability) AS [Jan5], Sum(FCT5_Q_2*ProductSellPrice*Probability) AS [Feb5], Sum(FCT5_Q_3*ProductSellPrice*Probability) AS [Mar5],Sum(FCT5_Q_4*ProductSellPrice*Probability) AS [Apr5], Sum(FCT5_Q_5*ProductSellPrice*Probability) AS [May5], Sum(FCT5_Q_6*ProductSellPrice*Probability) AS [Jun5], Sum(FCT5_Q_7*ProductSellPrice*Probability) AS [Jul5], Sum(FCT5_Q_8*ProductSellPrice*Probability) AS [Aug5], Sum(FCT5_Q_9*ProductSellPrice*Probability) AS [Sep5], Sum(FCT5_Q_10*ProductSellPrice*Probability) AS [Oct5], Sum(FCT5_Q_11*ProductSellPrice*Probability) AS [Nov5], Sum(FCT5_Q_12*ProductSellPrice*Probability) AS [Dec5], " &
              "Sum(FCT6_Q_1*ProductSellPrice*Probability) AS [Jan6], Sum(FCT6_Q_2*ProductSellPrice*Probability) AS [Feb6], Sum(FCT6_Q_3*ProductSellPrice*Probability) AS [Mar6],Sum(FCT6_Q_4*ProductSellPrice*Probability) AS [Apr6], Sum(FCT6_Q_5*ProductSellPrice*Probability) AS [May6], Sum(FCT6_Q_6*ProductSellPrice*Probability) AS [Jun6], Sum(FCT6_Q_7*ProductSellPrice*Probability) AS [Jul6], Sum(FCT6_Q_8*ProductSellPrice*Probability) AS [Aug6], Sum(FCT6_Q_9*ProductSellPrice*Probability) AS [Sep6], Sum(FCT6_Q_10*ProductSellPrice*Probability) AS [Oct6], Sum(FCT6_Q_11*ProductSellPrice*Probability) AS [Nov6], Sum(FCT6_Q_12*ProductSellPrice*Probability) AS [Dec6], " &
             "Sum(FCT7_Q_1*ProductSellPrice*Probability) AS [Jan7], Sum(FCT7_Q_2*ProductSellPrice*Probability) AS [Feb7], Sum(FCT7_Q_3*ProductSellPrice*Probability) AS [Mar7],Sum(FCT7_Q_4*ProductSellPrice*Probability) AS [Apr7], Sum(FCT7_Q_5*ProductSellPrice*Probability) AS [May7], Sum(FCT7_Q_6*ProductSellPrice*Probability) AS [Jun7], Sum(FCT7_Q_7*ProductSellPrice*Probability) AS [Jul7], Sum(FCT7_Q_8*ProductSellPrice*Probability) AS [Aug7], Sum(FCT7_Q_9*ProductSellPrice*Probability) AS [Sep7], Sum(FCT7_Q_10*ProductSellPrice*Probability) AS [Oct7], Sum(FCT7_Q_11*ProductSellPrice*Probability) AS [Nov7], Sum(FCT7_Q_12*ProductSellPrice*Probability) AS [Dec7], " &
             "Sum(FCT8_Q_1*ProductSellPrice*Probability) AS [Jan8], Sum(FCT8_Q_2*ProductSellPrice*Probability) AS [Feb8], Sum(FCT8_Q_3*ProductSellPrice*Probability) AS [Mar8],Sum(FCT8_Q_4*ProductSellPrice*Probability) AS [Apr8], Sum(FCT8_Q_5*ProductSellPrice*Probability) AS [May8], Sum(FCT8_Q_6*ProductSellPrice*Probability) AS [Jun8], Sum(FCT8_Q_7*ProductSellPrice*Probability) AS [Jul8], Sum(FCT8_Q_8*ProductSellPrice*Probability) AS [Aug8], Sum(FCT8_Q_9*ProductSellPrice*Probability) AS [Sep8], Sum(FCT8_Q_10*ProductSellPrice*Probability) AS [Oct8], Sum(FCT8_Q_11*ProductSellPrice*Probability) AS [Nov8], Sum(FCT8_Q_12*ProductSellPrice*Probability) AS [Dec8], " &
             "Sum(FCT9_Q_1*ProductSellPrice*Probability) AS [Jan9], Sum(FCT9_Q_2*ProductSellPrice*Probability) AS [Feb9], Sum(FCT9_Q_3*ProductSellPrice*Probability) AS [Mar9],Sum(FCT9_Q_4*ProductSellPrice*Probability) AS [Apr9], Sum(FCT9_Q_5*ProductSellPrice*Probability) AS [May9], Sum(FCT9_Q_6*ProductSellPrice*Probability) AS [Jun9], Sum(FCT9_Q_7*ProductSellPrice*Probability) AS [Jul9], Sum(FCT9_Q_8*ProductSellPrice*Probability) AS [Aug9], Sum(FCT9_Q_9*ProductSellPrice*Probability) AS [Sep9], Sum(FCT9_Q_10*ProductSellPrice*Probability) AS [Oct9], Sum(FCT9_Q_11*ProductSellPrice*Probability) AS [Nov9], Sum(FCT9_Q_12*ProductSellPrice*Probability) AS [Dec9], " &
             "Sum(FCT10_Q_1*ProductSellPrice*Probability) AS [Jan10], Sum(FCT10_Q_2*ProductSellPrice*Probability) AS [Feb10], Sum(FCT10_Q_3*ProductSellPrice*Probability) AS [Mar10],Sum(FCT10_Q_4*ProductSellPrice*Probability) AS [Apr10], Sum(FCT10_Q_5*ProductSellPrice*Probability) AS [May10], Sum(FCT10_Q_6*ProductSellPrice*Probability) AS [Jun10], Sum(FCT10_Q_7*ProductSellPrice*Probability) AS [Jul10], Sum(FCT10_Q_8*ProductSellPrice*Probability) AS [Aug10], Sum(FCT10_Q_9*ProductSellPrice*Probability) AS [Sep10], Sum(FCT10_Q_10*ProductSellPrice*Probability) AS [Oct10], Sum(FCT10_Q_11*ProductSellPrice*Probability) AS [Nov10], Sum(FCT10_Q_12*ProductSellPrice*Probability) AS [Dec10] " &
              "FROM VOL" & Main.VER & " WHERE " &
              " CC=? and Product=? GROUP BY Product;"
                            Else
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*ProductSellPrice*Probability) AS [Jan], Sum(CYFCT_Q_2*ProductSellPrice*Probability) AS [Feb], Sum(CYFCT_Q_3*ProductSellPrice*Probability) AS [Mar], Sum(CYFCT_Q_4*ProductSellPrice*Probability) AS [Apr], Sum(CYFCT_Q_5*ProductSellPrice*Probability) AS [May], Sum(CYFCT_Q_6*ProductSellPrice*Probability) AS [Jun], Sum(CYFCT_Q_7*ProductSellPrice*Probability) AS [Jul], Sum(CYFCT_Q_8*ProductSellPrice*Probability) AS [Aug], Sum(CYFCT_Q_9*ProductSellPrice*Probability) AS [Sep], Sum(CYFCT_Q_10*ProductSellPrice*Probability) AS [Oct], Sum(CYFCT_Q_11*ProductSellPrice*Probability) AS [Nov], Sum(CYFCT_Q_12*ProductSellPrice*Probability) AS [Dec], " &
              "Sum(NYFCT_Q_1*ProductSellPrice*Probability) AS [JanNY], Sum(NYFCT_Q_2*ProductSellPrice*Probability) AS [FebNY], Sum(NYFCT_Q_3*ProductSellPrice*Probability) AS [MarNY], Sum(NYFCT_Q_4*ProductSellPrice*Probability) AS [AprNY], Sum(NYFCT_Q_5*ProductSellPrice*Probability) AS [MayNY], Sum(NYFCT_Q_6*ProductSellPrice*Probability) AS [JunNY], Sum(NYFCT_Q_7*ProductSellPrice*Probability) AS [JulNY], Sum(NYFCT_Q_8*ProductSellPrice*Probability) AS [AugNY], Sum(NYFCT_Q_9*ProductSellPrice*Probability) AS [SepNY], Sum(NYFCT_Q_10*ProductSellPrice*Probability) AS [OctNY], Sum(NYFCT_Q_11*ProductSellPrice*Probability) AS [NovNY], Sum(NYFCT_Q_12*ProductSellPrice*Probability) AS [DecNY], " &
              "Sum(FYFCT_Q_1*ProductSellPrice*Probability) AS [JanFY], Sum(FYFCT_Q_2*ProductSellPrice*Probability) AS [FebFY], Sum(FYFCT_Q_3*ProductSellPrice*Probability) AS [MarFY],Sum(FYFCT_Q_4*ProductSellPrice*Probability) AS [AprFY], Sum(FYFCT_Q_5*ProductSellPrice*Probability) AS [MayFY], Sum(FYFCT_Q_6*ProductSellPrice*Probability) AS [JunFY], Sum(FYFCT_Q_7*ProductSellPrice*Probability) AS [JulFY], Sum(FYFCT_Q_8*ProductSellPrice*Probability) AS [AugFY], Sum(FYFCT_Q_9*ProductSellPrice*Probability) AS [SepFY], Sum(FYFCT_Q_10*ProductSellPrice*Probability) AS [OctFY], Sum(FYFCT_Q_11*ProductSellPrice*Probability) AS [NovFY], Sum(FYFCT_Q_12*ProductSellPrice*Probability) AS [DecFY], " &
              "Sum(FCT4_Q_1*ProductSellPrice*Probability) AS [Jan4], Sum(FCT4_Q_2*ProductSellPrice*Probability) AS [Feb4], Sum(FCT4_Q_3*ProductSellPrice*Probability) AS [Mar4],Sum(FCT4_Q_4*ProductSellPrice*Probability) AS [Apr4], Sum(FCT4_Q_5*ProductSellPrice*Probability) AS [May4], Sum(FCT4_Q_6*ProductSellPrice*Probability) AS [Jun4], Sum(FCT4_Q_7*ProductSellPrice*Probability) AS [Jul4], Sum(FCT4_Q_8*ProductSellPrice*Probability) AS [Aug4], Sum(FCT4_Q_9*ProductSellPrice*Probability) AS [Sep4], Sum(FCT4_Q_10*ProductSellPrice*Probability) AS [Oct4], Sum(FCT4_Q_11*ProductSellPrice*Probability) AS [Nov4], Sum(FCT4_Q_12*ProductSellPrice*Probability) AS [Dec4], " &
              "Sum(FCT5_Q_1*ProductSellPrice*Probability) AS [Jan5], Sum(FCT5_Q_2*ProductSellPrice*Probability) AS [Feb5], Sum(FCT5_Q_3*ProductSellPrice*Probability) AS [Mar5],Sum(FCT5_Q_4*ProductSellPrice*Probability) AS [Apr5], Sum(FCT5_Q_5*ProductSellPrice*Probability) AS [May5], Sum(FCT5_Q_6*ProductSellPrice*Probability) AS [Jun5], Sum(FCT5_Q_7*ProductSellPrice*Probability) AS [Jul5], Sum(FCT5_Q_8*ProductSellPrice*Probability) AS [Aug5], Sum(FCT5_Q_9*ProductSellPrice*Probability) AS [Sep5], Sum(FCT5_Q_10*ProductSellPrice*Probability) AS [Oct5], Sum(FCT5_Q_11*ProductSellPrice*Probability) AS [Nov5], Sum(FCT5_Q_12*ProductSellPrice*Probability) AS [Dec5], " &
              "Sum(FCT6_Q_1*ProductSellPrice*Probability) AS [Jan6], Sum(FCT6_Q_2*ProductSellPrice*Probability) AS [Feb6], Sum(FCT6_Q_3*ProductSellPrice*Probability) AS [Mar6],Sum(FCT6_Q_4*ProductSellPrice*Probability) AS [Apr6], Sum(FCT6_Q_5*ProductSellPrice*Probability) AS [May6], Sum(FCT6_Q_6*ProductSellPrice*Probability) AS [Jun6], Sum(FCT6_Q_7*ProductSellPrice*Probability) AS [Jul6], Sum(FCT6_Q_8*ProductSellPrice*Probability) AS [Aug6], Sum(FCT6_Q_9*ProductSellPrice*Probability) AS [Sep6], Sum(FCT6_Q_10*ProductSellPrice*Probability) AS [Oct6], Sum(FCT6_Q_11*ProductSellPrice*Probability) AS [Nov6], Sum(FCT6_Q_12*ProductSellPrice*Probability) AS [Dec6] " &
              "FROM VOL" & Main.VER & " WHERE " &
              " CC=? and Product=? GROUP BY Product;"
                            End If
                        Else
                            If Main.Yrsfwd > 6 Then
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_1*Probability) AS [Jan], Sum(CYFCT_2*Probability) AS [Feb], Sum(CYFCT_3*Probability) AS [Mar], Sum(CYFCT_4*Probability) AS [Apr], Sum(CYFCT_5*Probability) AS [May], Sum(CYFCT_6*Probability) AS [Jun], Sum(CYFCT_7*Probability) AS [Jul], Sum(CYFCT_8*Probability) AS [Aug], Sum(CYFCT_9*Probability) AS [Sep], Sum(CYFCT_10*Probability) AS [Oct], Sum(CYFCT_11*Probability) AS [Nov], Sum(CYFCT_12*Probability) AS [Dec], " &
              "Sum(NYFCT_1*Probability) AS [JanNY], Sum(NYFCT_2*Probability) AS [FebNY], Sum(NYFCT_3*Probability) AS [MarNY], Sum(NYFCT_4*Probability) AS [AprNY], Sum(NYFCT_5*Probability) AS [MayNY], Sum(NYFCT_6*Probability) AS [JunNY], Sum(NYFCT_7*Probability) AS [JulNY], Sum(NYFCT_8*Probability) AS [AugNY], Sum(NYFCT_9*Probability) AS [SepNY], Sum(NYFCT_10*Probability) AS [OctNY], Sum(NYFCT_11*Probability) AS [NovNY], Sum(NYFCT_12*Probability) AS [DecNY], " &
              "Sum(FYFCT_1*Probability) AS [JanFY], Sum(FYFCT_2*Probability) AS [FebFY], Sum(FYFCT_3*Probability) AS [MarFY],Sum(FYFCT_4*Probability) AS [AprFY], Sum(FYFCT_5*Probability) AS [MayFY], Sum(FYFCT_6*Probability) AS [JunFY], Sum(FYFCT_7*Probability) AS [JulFY], Sum(FYFCT_8*Probability) AS [AugFY], Sum(FYFCT_9*Probability) AS [SepFY], Sum(FYFCT_10*Probability) AS [OctFY], Sum(FYFCT_11*Probability) AS [NovFY], Sum(FYFCT_12*Probability) AS [DecFY], " &
              "Sum(FCT4_1*Probability) AS [Jan4], Sum(FCT4_2*Probability) AS [Feb4], Sum(FCT4_3*Probability) AS [Mar4],Sum(FCT4_4*Probability) AS [Apr4], Sum(FCT4_5*Probability) AS [May4], Sum(FCT4_6*Probability) AS [Jun4], Sum(FCT4_7*Probability) AS [Jul4], Sum(FCT4_8*Probability) AS [Aug4], Sum(FCT4_9*Probability) AS [Sep4], Sum(FCT4_10*Probability) AS [Oct4], Sum(FCT4_11*Probability) AS [Nov4], Sum(FCT4_12*Probability) AS [Dec4], " &
              "Sum(FCT5_1*Probability) AS [Jan5], Sum(FCT5_2*Probability) AS [Feb5], Sum(FCT5_3*Probability) AS [Mar5],Sum(FCT5_4*Probability) AS [Apr5], Sum(FCT5_5*Probability) AS [May5], Sum(FCT5_6*Probability) AS [Jun5], Sum(FCT5_7*Probability) AS [Jul5], Sum(FCT5_8*Probability) AS [Aug5], Sum(FCT5_9*Probability) AS [Sep5], Sum(FCT5_10*Probability) AS [Oct5], Sum(FCT5_11*Probability) AS [Nov5], Sum(FCT5_12*Probability) AS [Dec5], " &
              "Sum(FCT6_1*Probability) AS [Jan6], Sum(FCT6_2*Probability) AS [Feb6], Sum(FCT6_3*Probability) AS [Mar6],Sum(FCT6_4*Probability) AS [Apr6], Sum(FCT6_5*Probability) AS [May6], Sum(FCT6_6*Probability) AS [Jun6], Sum(FCT6_7*Probability) AS [Jul6], Sum(FCT6_8*Probability) AS [Aug6], Sum(FCT6_9*Probability) AS [Sep6], Sum(FCT6_10*Probability) AS [Oct6], Sum(FCT6_11*Probability) AS [Nov6], Sum(FCT6_12*Probability) AS [Dec6], " &
             "Sum(FCT7_1*Probability) AS [Jan7], Sum(FCT7_2*Probability) AS [Feb7], Sum(FCT7_3*Probability) AS [Mar7],Sum(FCT7_4*Probability) AS [Apr7], Sum(FCT7_5*Probability) AS [May7], Sum(FCT7_6*Probability) AS [Jun7], Sum(FCT7_7*Probability) AS [Jul7], Sum(FCT7_8*Probability) AS [Aug7], Sum(FCT7_9*Probability) AS [Sep7], Sum(FCT7_10*Probability) AS [Oct7], Sum(FCT7_11*Probability) AS [Nov7], Sum(FCT7_12*Probability) AS [Dec7], " &
             "Sum(FCT8_1*Probability) AS [Jan8], Sum(FCT8_2*Probability) AS [Feb8], Sum(FCT8_3*Probability) AS [Mar8],Sum(FCT8_4*Probability) AS [Apr8], Sum(FCT8_5*Probability) AS [May8], Sum(FCT8_6*Probability) AS [Jun8], Sum(FCT8_7*Probability) AS [Jul8], Sum(FCT8_8*Probability) AS [Aug8], Sum(FCT8_9*Probability) AS [Sep8], Sum(FCT8_10*Probability) AS [Oct8], Sum(FCT8_11*Probability) AS [Nov8], Sum(FCT8_12*Probability) AS [Dec8], " &
             "Sum(FCT9_1*Probability) AS [Jan9], Sum(FCT9_2*Probability) AS [Feb9], Sum(FCT9_3*Probability) AS [Mar9],Sum(FCT9_4*Probability) AS [Apr9], Sum(FCT9_5*Probability) AS [May9], Sum(FCT9_6*Probability) AS [Jun9], Sum(FCT9_7*Probability) AS [Jul9], Sum(FCT9_8*Probability) AS [Aug9], Sum(FCT9_9*Probability) AS [Sep9], Sum(FCT9_10*Probability) AS [Oct9], Sum(FCT9_11*Probability) AS [Nov9], Sum(FCT9_12*Probability) AS [Dec9], " &
             "Sum(FCT10_1*Probability) AS [Jan10], Sum(FCT10_2*Probability) AS [Feb10], Sum(FCT10_3*Probability) AS [Mar10],Sum(FCT10_4*Probability) AS [Apr10], Sum(FCT10_5*Probability) AS [May10], Sum(FCT10_6*Probability) AS [Jun10], Sum(FCT10_7*Probability) AS [Jul10], Sum(FCT10_8*Probability) AS [Aug10], Sum(FCT10_9*Probability) AS [Sep10], Sum(FCT10_10*Probability) AS [Oct10], Sum(FCT10_11*Probability) AS [Nov10], Sum(FCT10_12*Probability) AS [Dec10] " &
              "FROM VOL" & Main.VER & " WHERE " &
              " CC=? and Product=? GROUP BY Product;"
                            Else
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_1*Probability) AS [Jan], Sum(CYFCT_2*Probability) AS [Feb], Sum(CYFCT_3*Probability) AS [Mar], Sum(CYFCT_4*Probability) AS [Apr], Sum(CYFCT_5*Probability) AS [May], Sum(CYFCT_6*Probability) AS [Jun], Sum(CYFCT_7*Probability) AS [Jul], Sum(CYFCT_8*Probability) AS [Aug], Sum(CYFCT_9*Probability) AS [Sep], Sum(CYFCT_10*Probability) AS [Oct], Sum(CYFCT_11*Probability) AS [Nov], Sum(CYFCT_12*Probability) AS [Dec], " &
              "Sum(NYFCT_1*Probability) AS [JanNY], Sum(NYFCT_2*Probability) AS [FebNY], Sum(NYFCT_3*Probability) AS [MarNY], Sum(NYFCT_4*Probability) AS [AprNY], Sum(NYFCT_5*Probability) AS [MayNY], Sum(NYFCT_6*Probability) AS [JunNY], Sum(NYFCT_7*Probability) AS [JulNY], Sum(NYFCT_8*Probability) AS [AugNY], Sum(NYFCT_9*Probability) AS [SepNY], Sum(NYFCT_10*Probability) AS [OctNY], Sum(NYFCT_11*Probability) AS [NovNY], Sum(NYFCT_12*Probability) AS [DecNY], " &
              "Sum(FYFCT_1*Probability) AS [JanFY], Sum(FYFCT_2*Probability) AS [FebFY], Sum(FYFCT_3*Probability) AS [MarFY],Sum(FYFCT_4*Probability) AS [AprFY], Sum(FYFCT_5*Probability) AS [MayFY], Sum(FYFCT_6*Probability) AS [JunFY], Sum(FYFCT_7*Probability) AS [JulFY], Sum(FYFCT_8*Probability) AS [AugFY], Sum(FYFCT_9*Probability) AS [SepFY], Sum(FYFCT_10*Probability) AS [OctFY], Sum(FYFCT_11*Probability) AS [NovFY], Sum(FYFCT_12*Probability) AS [DecFY], " &
              "Sum(FCT4_1*Probability) AS [Jan4], Sum(FCT4_2*Probability) AS [Feb4], Sum(FCT4_3*Probability) AS [Mar4],Sum(FCT4_4*Probability) AS [Apr4], Sum(FCT4_5*Probability) AS [May4], Sum(FCT4_6*Probability) AS [Jun4], Sum(FCT4_7*Probability) AS [Jul4], Sum(FCT4_8*Probability) AS [Aug4], Sum(FCT4_9*Probability) AS [Sep4], Sum(FCT4_10*Probability) AS [Oct4], Sum(FCT4_11*Probability) AS [Nov4], Sum(FCT4_12*Probability) AS [Dec4], " &
              "Sum(FCT5_1*Probability) AS [Jan5], Sum(FCT5_2*Probability) AS [Feb5], Sum(FCT5_3*Probability) AS [Mar5],Sum(FCT5_4*Probability) AS [Apr5], Sum(FCT5_5*Probability) AS [May5], Sum(FCT5_6*Probability) AS [Jun5], Sum(FCT5_7*Probability) AS [Jul5], Sum(FCT5_8*Probability) AS [Aug5], Sum(FCT5_9*Probability) AS [Sep5], Sum(FCT5_10*Probability) AS [Oct5], Sum(FCT5_11*Probability) AS [Nov5], Sum(FCT5_12*Probability) AS [Dec5], " &
              "Sum(FCT6_1*Probability) AS [Jan6], Sum(FCT6_2*Probability) AS [Feb6], Sum(FCT6_3*Probability) AS [Mar6],Sum(FCT6_4*Probability) AS [Apr6], Sum(FCT6_5*Probability) AS [May6], Sum(FCT6_6*Probability) AS [Jun6], Sum(FCT6_7*Probability) AS [Jul6], Sum(FCT6_8*Probability) AS [Aug6], Sum(FCT6_9*Probability) AS [Sep6], Sum(FCT6_10*Probability) AS [Oct6], Sum(FCT6_11*Probability) AS [Nov6], Sum(FCT6_12*Probability) AS [Dec6] " &
              "FROM VOL" & Main.VER & " WHERE " &
              " CC=? and Product=? GROUP BY Product;"
                            End If
                        End If
                        ' CC is matched exactly here, while the account list used LIKE.
                        Dim strCom2 As New OleDbCommand(SQL2, strCon)
                        strCom2.Parameters.AddWithValue("@CC", Main.CC)
                        strCom2.Parameters.AddWithValue("@Product", Prodt)
                        Dim reader2 As OleDbDataReader
                        reader2 = strCom2.ExecuteReader()
                        ' With no Vol rows for the product every month becomes 0, so its future NL
                        ' months are overwritten with zero instead of keeping earlier figures.
                        If Not reader2.HasRows Then
                            For X = 1 To reader2.FieldCount - 1
                                myvalue(X) = 0
                            Next X
                        Else
                            ' GROUP BY Product gives at most one row per product; a Sum over only
                            ' null values arrives as DBNull and is written as 0 below.
                            While reader2.Read()
                                For X = 1 To reader2.FieldCount - 1
                                    myvalue(X) = reader2(X)
                                Next X
                            End While
                        End If

                        ' Reads this CC's NL row for the account: ACCT at 0, the period columns
                        ' listed by Main.nTSBYPER from 1, then LinkFile, LinkUpdated and Ref.
                        ' Writing LinkFile and LinkUpdated at 73/74, or 121/122 with more than six
                        ' years, needs nTSBYPER to list exactly 72 or 120 columns.
                        SQL3 = "Select ACCT, " & Main.nTSBYPER & ",LinkFile,LinkUpdated,Ref from NL" & Main.VER & " where CC=? and ACCT=?"
                        da = New OleDbDataAdapter(SQL3, strCon)
                        da.SelectCommand.Parameters.AddWithValue("@CC", Main.CC)
                        da.SelectCommand.Parameters.AddWithValue("@ACCT", Accnt)
                        Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                        da.Fill(ds, "MyData3")
                        dt = ds.Tables("MyData3")
                        For Each row In dt.Rows
                            ' Only months after Main.Period are written, so with Period = 3 months
                            ' 1 to 3 keep their NL values. Sales are floored, then negated: 1234.7
                            ' is written as −1234.
                            For i = 1 + Main.Period To Main.Mnthsfwd
                                If IsDBNull(myvalue(i)) Then
                                    row(i) = 0
                                Else
                                    row(i) = -Int(myvalue(i))
                                End If
                            Next i
                            ' LinkFile is stamped "SalesForecast" and LinkUpdated gets the local
                            ' time, marking this row as last written by the posting.
                            If Main.Yrsfwd > 6 Then
                                row(121) = "SalesForecast"
                                row(122) = Date.Now
                            Else
                                row(73) = "SalesForecast"
                                row(74) = Date.Now
                            End If
                        Next row
                        ' Update writes the changed NL row; Clear empties MyData3 so the next
                        ' account's Fill does not add to this one's rows.
                        da.Update(ds, "MyData3")
                        dt.Clear()
                    End While
                    'Amend Cost % Direct - linked CC
                    SQL = "Select ACCT,ACCTname,TYPE,CCName from NL WHERE " &
                    "CC like ? and CCName <> '0' and CCname <> 'ENTERRATE' and left(Type,3)='INC' and (Meth1='ENTER' or Meth1='LINK') Order by TYPE"
                    ' Pass two reruns the account list with CCName added; that field becomes the
                    ' NL key for the cost figures.
                    Dim strCom3 As New OleDbCommand(SQL, strCon)
                    strCom3.Parameters.AddWithValue("@CC", Main.CC)
                    Dim reader3 As OleDbDataReader
                    reader3 = strCom3.ExecuteReader()
                    While reader3.Read()
                        Prodt = reader3(1)
                        ' Accnt takes CCName (field 3), not ACCT, so a product's cost lands in the
                        ' NL row whose ACCT equals that account's CCName.
                        Accnt = reader3(3)
                        ' Cost per month: in quantity mode with UseCP, quantity × Probability ×
                        ' ProductCostPrice; in quantity mode without UseCP, quantity ×
                        ' ProductSellPrice × Probability × ProductCostPrice, where the cost column
                        ' holds the fraction saved from COS%: 10 units at 50, probability 1, COS
                        ' 0.6 gives 300. Outside quantity mode, value × Probability ×
                        ' ProductCostPrice, e.g. 1000 × 0.5 × 0.6 = 300. This pass matches CC with
                        ' LIKE.
                        If Main.UseQty Then
                            If Main.Yrsfwd > 6 Then
                                If Main.UseCP Then
                                    SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*Probability*ProductCostPrice) AS [Jan], Sum(CYFCT_Q_2*Probability*ProductCostPrice) AS [Feb], Sum(CYFCT_Q_3*Probability*ProductCostPrice) AS [Mar], Sum(CYFCT_Q_4*Probability*ProductCostPrice) AS [Apr], Sum(CYFCT_Q_5*Probability*ProductCostPrice) AS [May], Sum(CYFCT_Q_6*Probability*ProductCostPrice) AS [Jun], Sum(CYFCT_Q_7*Probability*ProductCostPrice) AS [Jul], Sum(CYFCT_Q_8*Probability*ProductCostPrice) AS [Aug], Sum(CYFCT_Q_9*Probability*ProductCostPrice) AS [Sep], Sum(CYFCT_Q_10*Probability*ProductCostPrice) AS [Oct], Sum(CYFCT_Q_11*Probability*ProductCostPrice) AS [Nov], Sum(CYFCT_Q_12*Probability*ProductCostPrice) AS [Dec]," &
            "Sum(NYFCT_Q_1*Probability*ProductCostPrice) AS [JanNY], Sum(NYFCT_Q_2*Probability*ProductCostPrice) AS [FebNY], Sum(NYFCT_Q_3*Probability*ProductCostPrice) AS [MarNY], Sum(NYFCT_Q_4*Probability*ProductCostPrice) AS [AprNY],Sum(NYFCT_Q_5*Probability*ProductCostPrice) AS [MayNY],Sum(NYFCT_Q_6*Probability*ProductCostPrice) AS [JunNY], Sum(NYFCT_Q_7*Probability*ProductCostPrice) AS [JulNY], Sum(NYFCT_Q_8*Probability*ProductCostPrice) AS [AugNY], Sum(NYFCT_Q_9*Probability*ProductCostPrice) AS [SepNY], Sum(NYFCT_Q_10*Probability*ProductCostPrice) AS [OctNY], Sum(NYFCT_Q_11*Probability*ProductCostPrice) AS [NovNY], Sum(NYFCT_Q_12*Probability*ProductCostPrice) AS [DecNY]," &
            "Sum(FYFCT_Q_1*Probability*ProductCostPrice) AS [JanFY], Sum(FYFCT_Q_2*Probability*ProductCostPrice) AS [FebFY], Sum(FYFCT_Q_3*Probability*ProductCostPrice) AS [MarFY], Sum(FYFCT_Q_4*Probability*ProductCostPrice) AS [AprFY],Sum(FYFCT_Q_5*Probability*ProductCostPrice) AS [MayFY],Sum(FYFCT_Q_6*Probability*ProductCostPrice) AS [JunFY], Sum(FYFCT_Q_7*Probability*ProductCostPrice) AS [JulFY], Sum(FYFCT_Q_8*Probability*ProductCostPrice) AS [AugFY], Sum(FYFCT_Q_9*Probability*ProductCostPrice) AS [SepFY], Sum(FYFCT_Q_10*Probability*ProductCostPrice) AS [OctFY], Sum(FYFCT_Q_11*Probability*ProductCostPrice) AS [NovFY], Sum(FYFCT_Q_12*Probability*ProductCostPrice) AS [DecFY]," &
            "Sum(FCT4_Q_1*Probability*ProductCostPrice) AS [Jan4], Sum(FCT4_Q_2*Probability*ProductCostPrice) AS [Feb4], Sum(FCT4_Q_3*Probability*ProductCostPrice) AS [Mar4], Sum(FCT4_Q_4*Probability*ProductCostPrice) AS [Apr4],Sum(FCT4_Q_5*Probability*ProductCostPrice) AS [May4],Sum(FCT4_Q_6*Probability*ProductCostPrice) AS [Jun4], Sum(FCT4_Q_7*Probability*ProductCostPrice) AS [Jul4], Sum(FCT4_Q_8*Probability*ProductCostPrice) AS [Aug4], Sum(FCT4_Q_9*Probability*ProductCostPrice) AS [Sep4], Sum(FCT4_Q_10*Probability*ProductCostPrice) AS [Oct4], Sum(FCT4_Q_11*Probability*ProductCostPrice) AS [Nov4], Sum(FCT4_Q_12*Probability*ProductCostPrice) AS [Dec4]," &
            "Sum(FCT5_Q_1*Probability*ProductCostPrice) AS [Jan5], Sum(FCT5_Q_2*Probability*ProductCostPrice) AS [Feb5], Sum(FCT5_Q_3*Probability*ProductCostPrice) AS [Mar5], Sum(FCT5_Q_4*Probability*ProductCostPrice) AS [Apr5],Sum(FCT5_Q_5*Probability*ProductCostPrice) AS [May5],Sum(FCT5_Q_6*Probability*ProductCostPrice) AS [Jun5], Sum(FCT5_Q_7*Probability*ProductCostPrice) AS [Jul5], Sum(FCT5_Q_8*Probability*ProductCostPrice) AS [Aug5], Sum(FCT5_Q_9*Probability*ProductCostPrice) AS [Sep5], Sum(FCT5_Q_10*Probability*ProductCostPrice) AS [Oct5], Sum(FCT5_Q_11*Probability*ProductCostPrice) AS [Nov5], Sum(FCT5_Q_12*Probability*ProductCostPrice) AS [Dec5]," &
            "Sum(FCT6_Q_1*Probability*ProductCostPrice) AS [Jan6], Sum(FCT6_Q_2*Probability*ProductCostPrice) AS [Feb6], Sum(FCT6_Q_3*Probability*ProductCostPrice) AS [Mar6], Sum(FCT6_Q_4*Probability*ProductCostPrice) AS [Apr6],Sum(FCT6_Q_5*Probability*ProductCostPrice) AS [May6],Sum(FCT6_Q_6*Probability*ProductCostPrice) AS [Jun6], Sum(FCT6_Q_7*Probability*ProductCostPrice) AS [Jul6], Sum(FCT6_Q_8*Probability*ProductCostPrice) AS [Aug6], Sum(FCT6_Q_9*Probability*ProductCostPrice) AS [Sep6], Sum(FCT6_Q_10*Probability*ProductCostPrice) AS [Oct6], Sum(FCT6_Q_11*Probability*ProductCostPrice) AS [Nov6], Sum(FCT6_Q_12*Probability*ProductCostPrice) AS [Dec6]," &
            "Sum(FCT7_Q_1*Probability*ProductCostPrice) AS [Jan7], Sum(FCT7_Q_2*Probability*ProductCostPrice) AS [Feb7], Sum(FCT7_Q_3*Probability*(ProductCostPrice)) AS [Mar7],Sum(FCT7_Q_4*Probability*(ProductCostPrice)) AS [Apr7], Sum(FCT7_Q_5*Probability*(ProductCostPrice)) AS [May7],Sum(FCT7_Q_6*Probability*(ProductCostPrice)) AS [Jun7], Sum(FCT7_Q_7*Probability*(ProductCostPrice)) AS [Jul7], Sum(FCT7_Q_8*Probability*(ProductCostPrice)) AS [Aug7], Sum(FCT7_Q_9*Probability*(ProductCostPrice)) AS [Sep7], Sum(FCT7_Q_10*Probability*(ProductCostPrice)) AS [Oct7], Sum(FCT7_Q_11*Probability*(ProductCostPrice)) AS [Nov7], Sum(FCT7_Q_12*Probability*(ProductCostPrice)) AS [Dec7]," &
            "Sum(FCT8_Q_1*Probability*ProductCostPrice) AS [Jan8], Sum(FCT8_Q_2*Probability*ProductCostPrice) AS [Feb8], Sum(FCT8_Q_3*Probability*(ProductCostPrice)) AS [Mar8],Sum(FCT8_Q_4*Probability*(ProductCostPrice)) AS [Apr8], Sum(FCT8_Q_5*Probability*(ProductCostPrice)) AS [May8],Sum(FCT8_Q_6*Probability*(ProductCostPrice)) AS [Jun8], Sum(FCT8_Q_7*Probability*(ProductCostPrice)) AS [Jul8], Sum(FCT8_Q_8*Probability*(ProductCostPrice)) AS [Aug8], Sum(FCT8_Q_9*Probability*(ProductCostPrice)) AS [Sep8], Sum(FCT8_Q_10*Probability*(ProductCostPrice)) AS [Oct8], Sum(FCT8_Q_11*Probability*(ProductCostPrice)) AS [Nov8], Sum(FCT8_Q_12*Probability*(ProductCostPrice)) AS [Dec8]," &
            "Sum(FCT9_Q_1*Probability*ProductCostPrice) AS [Jan9], Sum(FCT9_Q_2*Probability*ProductCostPrice) AS [Feb9], Sum(FCT9_Q_3*Probability*(ProductCostPrice)) AS [Mar9],Sum(FCT9_Q_4*Probability*(ProductCostPrice)) AS [Apr9], Sum(FCT9_Q_5*Probability*(ProductCostPrice)) AS [May9],Sum(FCT9_Q_6*Probability*(ProductCostPrice)) AS [Jun9], Sum(FCT9_Q_7*Probability*(ProductCostPrice)) AS [Jul9], Sum(FCT9_Q_8*Probability*(ProductCostPrice)) AS [Aug9], Sum(FCT9_Q_9*Probability*(ProductCostPrice)) AS [Sep9], Sum(FCT9_Q_10*Probability*(ProductCostPrice)) AS [Oct9], Sum(FCT9_Q_11*Probability*(ProductCostPrice)) AS [Nov9], Sum(FCT9_Q_12*Probability*(ProductCostPrice)) AS [Dec9]," &
            "Sum(FCT10_Q_1*Probability*ProductCostPrice) AS [Jan10], Sum(FCT10_Q_2*Probability*ProductCostPrice) AS [Feb10], Sum(FCT10_Q_3*Probability*(ProductCostPrice)) AS [Mar10],Sum(FCT10_Q_4*Probability*(ProductCostPrice)) AS [Apr10], Sum(FCT10_Q_5*Probability*(ProductCostPrice)) AS [May10], Sum(FCT10_Q_6*Probability*(ProductCostPrice)) AS [Jun10], Sum(FCT10_Q_7*Probability*(ProductCostPrice)) AS [Jul10], Sum(FCT10_Q_8*Probability*(ProductCostPrice)) AS [Aug10], Sum(FCT10_Q_9*Probability*(ProductCostPrice)) AS [Sep10], Sum(FCT10_Q_10*Probability*(ProductCostPrice)) AS [Oct10], Sum(FCT10_Q_11*Probability*(ProductCostPrice)) AS [Nov10], Sum(FCT10_Q_12*Probability*(ProductCostPrice)) AS [Dec10] " &
            " FROM VOL" & Main.VER & " WHERE " &
            "CC like ? and Product=? GROUP BY Product;"
                                Else
                                    SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan], Sum(CYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb], Sum(CYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar], Sum(CYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr], Sum(CYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May], Sum(CYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun], Sum(CYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul], Sum(CYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug], Sum(CYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep], Sum(CYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct], Sum(CYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov], Sum(CYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec]," &
            "Sum(NYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [JanNY], Sum(NYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [FebNY], Sum(NYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [MarNY], Sum(NYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [AprNY],Sum(NYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [MayNY],Sum(NYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [JunNY], Sum(NYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [JulNY], Sum(NYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [AugNY], Sum(NYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [SepNY], Sum(NYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [OctNY], Sum(NYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [NovNY], Sum(NYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [DecNY]," &
            "Sum(FYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [JanFY], Sum(FYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [FebFY], Sum(FYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [MarFY], Sum(FYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [AprFY],Sum(FYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [MayFY],Sum(FYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [JunFY], Sum(FYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [JulFY], Sum(FYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [AugFY], Sum(FYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [SepFY], Sum(FYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [OctFY], Sum(FYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [NovFY], Sum(FYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [DecFY]," &
            "Sum(FCT4_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan4], Sum(FCT4_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb4], Sum(FCT4_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar4], Sum(FCT4_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr4],Sum(FCT4_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May4],Sum(FCT4_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun4], Sum(FCT4_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul4], Sum(FCT4_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug4], Sum(FCT4_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep4], Sum(FCT4_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct4], Sum(FCT4_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov4], Sum(FCT4_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec4]," &
            "Sum(FCT5_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan5], Sum(FCT5_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb5], Sum(FCT5_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar5], Sum(FCT5_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr5],Sum(FCT5_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May5],Sum(FCT5_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun5], Sum(FCT5_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul5], Sum(FCT5_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug5], Sum(FCT5_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep5], Sum(FCT5_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct5], Sum(FCT5_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov5], Sum(FCT5_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec5]," &
            "Sum(FCT6_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan6], Sum(FCT6_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb6], Sum(FCT6_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar6], Sum(FCT6_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr6],Sum(FCT6_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May6],Sum(FCT6_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun6], Sum(FCT6_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul6], Sum(FCT6_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug6], Sum(FCT6_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep6], Sum(FCT6_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct6], Sum(FCT6_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov6], Sum(FCT6_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec6]," &
            "Sum(FCT7_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan7], Sum(FCT7_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb7], Sum(FCT7_Q_3*ProductSellPrice*Probability*(ProductCostPrice)) AS [Mar7],Sum(FCT7_Q_4*ProductSellPrice*Probability*(ProductCostPrice)) AS [Apr7], Sum(FCT7_Q_5*ProductSellPrice*Probability*(ProductCostPrice)) AS [May7],Sum(FCT7_Q_6*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jun7], Sum(FCT7_Q_7*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jul7], Sum(FCT7_Q_8*ProductSellPrice*Probability*(ProductCostPrice)) AS [Aug7], Sum(FCT7_Q_9*ProductSellPrice*Probability*(ProductCostPrice)) AS [Sep7], Sum(FCT7_Q_10*ProductSellPrice*Probability*(ProductCostPrice)) AS [Oct7], Sum(FCT7_Q_11*ProductSellPrice*Probability*(ProductCostPrice)) AS [Nov7], Sum(FCT7_Q_12*ProductSellPrice*Probability*(ProductCostPrice)) AS [Dec7]," &
            "Sum(FCT8_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan8], Sum(FCT8_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb8], Sum(FCT8_Q_3*ProductSellPrice*Probability*(ProductCostPrice)) AS [Mar8],Sum(FCT8_Q_4*ProductSellPrice*Probability*(ProductCostPrice)) AS [Apr8], Sum(FCT8_Q_5*ProductSellPrice*Probability*(ProductCostPrice)) AS [May8],Sum(FCT8_Q_6*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jun8], Sum(FCT8_Q_7*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jul8], Sum(FCT8_Q_8*ProductSellPrice*Probability*(ProductCostPrice)) AS [Aug8], Sum(FCT8_Q_9*ProductSellPrice*Probability*(ProductCostPrice)) AS [Sep8], Sum(FCT8_Q_10*ProductSellPrice*Probability*(ProductCostPrice)) AS [Oct8], Sum(FCT8_Q_11*ProductSellPrice*Probability*(ProductCostPrice)) AS [Nov8], Sum(FCT8_Q_12*ProductSellPrice*Probability*(ProductCostPrice)) AS [Dec8]," &
            "Sum(FCT9_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan9], Sum(FCT9_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb9], Sum(FCT9_Q_3*ProductSellPrice*Probability*(ProductCostPrice)) AS [Mar9],Sum(FCT9_Q_4*ProductSellPrice*Probability*(ProductCostPrice)) AS [Apr9], Sum(FCT9_Q_5*ProductSellPrice*Probability*(ProductCostPrice)) AS [May9],Sum(FCT9_Q_6*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jun9], Sum(FCT9_Q_7*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jul9], Sum(FCT9_Q_8*ProductSellPrice*Probability*(ProductCostPrice)) AS [Aug9], Sum(FCT9_Q_9*ProductSellPrice*Probability*(ProductCostPrice)) AS [Sep9], Sum(FCT9_Q_10*ProductSellPrice*Probability*(ProductCostPrice)) AS [Oct9], Sum(FCT9_Q_11*ProductSellPrice*Probability*(ProductCostPrice)) AS [Nov9], Sum(FCT9_Q_12*ProductSellPrice*Probability*(ProductCostPrice)) AS [Dec9]," &
            "Sum(FCT10_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan10], Sum(FCT10_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb10], Sum(FCT10_Q_3*ProductSellPrice*Probability*(ProductCostPrice)) AS [Mar10],Sum(FCT10_Q_4*ProductSellPrice*Probability*(ProductCostPrice)) AS [Apr10], Sum(FCT10_Q_5*ProductSellPrice*Probability*(ProductCostPrice)) AS [May10], Sum(FCT10_Q_6*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jun10], Sum(FCT10_Q_7*ProductSellPrice*Probability*(ProductCostPrice)) AS [Jul10], Sum(FCT10_Q_8*ProductSellPrice*Probability*(ProductCostPrice)) AS [Aug10], Sum(FCT10_Q_9*ProductSellPrice*Probability*(ProductCostPrice)) AS [Sep10], Sum(FCT10_Q_10*ProductSellPrice*Probability*(ProductCostPrice)) AS [Oct10], Sum(FCT10_Q_11*ProductSellPrice*Probability*(ProductCostPrice)) AS [Nov10], Sum(FCT10_Q_12*ProductSellPrice*Probability*(ProductCostPrice)) AS [Dec10] " &
            " FROM VOL" & Main.VER & " WHERE " &
            "CC like ? and Product=? GROUP BY Product;"
                                End If
                            Else
                                If Main.UseCP Then
                                    SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*Probability*ProductCostPrice) AS [Jan], Sum(CYFCT_Q_2*Probability*ProductCostPrice) AS [Feb], Sum(CYFCT_Q_3*Probability*ProductCostPrice) AS [Mar], Sum(CYFCT_Q_4*Probability*ProductCostPrice) AS [Apr], Sum(CYFCT_Q_5*Probability*ProductCostPrice) AS [May], Sum(CYFCT_Q_6*Probability*ProductCostPrice) AS [Jun], Sum(CYFCT_Q_7*Probability*ProductCostPrice) AS [Jul], Sum(CYFCT_Q_8*Probability*ProductCostPrice) AS [Aug], Sum(CYFCT_Q_9*Probability*ProductCostPrice) AS [Sep], Sum(CYFCT_Q_10*Probability*ProductCostPrice) AS [Oct], Sum(CYFCT_Q_11*Probability*ProductCostPrice) AS [Nov], Sum(CYFCT_Q_12*Probability*ProductCostPrice) AS [Dec]," &
            "Sum(NYFCT_Q_1*Probability*ProductCostPrice) AS [JanNY], Sum(NYFCT_Q_2*Probability*ProductCostPrice) AS [FebNY], Sum(NYFCT_Q_3*Probability*ProductCostPrice) AS [MarNY], Sum(NYFCT_Q_4*Probability*ProductCostPrice) AS [AprNY],Sum(NYFCT_Q_5*Probability*ProductCostPrice) AS [MayNY],Sum(NYFCT_Q_6*Probability*ProductCostPrice) AS [JunNY], Sum(NYFCT_Q_7*Probability*ProductCostPrice) AS [JulNY], Sum(NYFCT_Q_8*Probability*ProductCostPrice) AS [AugNY], Sum(NYFCT_Q_9*Probability*ProductCostPrice) AS [SepNY], Sum(NYFCT_Q_10*Probability*ProductCostPrice) AS [OctNY], Sum(NYFCT_Q_11*Probability*ProductCostPrice) AS [NovNY], Sum(NYFCT_Q_12*Probability*ProductCostPrice) AS [DecNY]," &
            "Sum(FYFCT_Q_1*Probability*ProductCostPrice) AS [JanFY], Sum(FYFCT_Q_2*Probability*ProductCostPrice) AS [FebFY], Sum(FYFCT_Q_3*Probability*ProductCostPrice) AS [MarFY], Sum(FYFCT_Q_4*Probability*ProductCostPrice) AS [AprFY],Sum(FYFCT_Q_5*Probability*ProductCostPrice) AS [MayFY],Sum(FYFCT_Q_6*Probability*ProductCostPrice) AS [JunFY], Sum(FYFCT_Q_7*Probability*ProductCostPrice) AS [JulFY], Sum(FYFCT_Q_8*Probability*ProductCostPrice) AS [AugFY], Sum(FYFCT_Q_9*Probability*ProductCostPrice) AS [SepFY], Sum(FYFCT_Q_10*Probability*ProductCostPrice) AS [OctFY], Sum(FYFCT_Q_11*Probability*ProductCostPrice) AS [NovFY], Sum(FYFCT_Q_12*Probability*ProductCostPrice) AS [DecFY]," &
            "Sum(FCT4_Q_1*Probability*ProductCostPrice) AS [Jan4], Sum(FCT4_Q_2*Probability*ProductCostPrice) AS [Feb4], Sum(FCT4_Q_3*Probability*ProductCostPrice) AS [Mar4], Sum(FCT4_Q_4*Probability*ProductCostPrice) AS [Apr4],Sum(FCT4_Q_5*Probability*ProductCostPrice) AS [May4],Sum(FCT4_Q_6*Probability*ProductCostPrice) AS [Jun4], Sum(FCT4_Q_7*Probability*ProductCostPrice) AS [Jul4], Sum(FCT4_Q_8*Probability*ProductCostPrice) AS [Aug4], Sum(FCT4_Q_9*Probability*ProductCostPrice) AS [Sep4], Sum(FCT4_Q_10*Probability*ProductCostPrice) AS [Oct4], Sum(FCT4_Q_11*Probability*ProductCostPrice) AS [Nov4], Sum(FCT4_Q_12*Probability*ProductCostPrice) AS [Dec4]," &
            "Sum(FCT5_Q_1*Probability*ProductCostPrice) AS [Jan5], Sum(FCT5_Q_2*Probability*ProductCostPrice) AS [Feb5], Sum(FCT5_Q_3*Probability*ProductCostPrice) AS [Mar5], Sum(FCT5_Q_4*Probability*ProductCostPrice) AS [Apr5],Sum(FCT5_Q_5*Probability*ProductCostPrice) AS [May5],Sum(FCT5_Q_6*Probability*ProductCostPrice) AS [Jun5], Sum(FCT5_Q_7*Probability*ProductCostPrice) AS [Jul5], Sum(FCT5_Q_8*Probability*ProductCostPrice) AS [Aug5], Sum(FCT5_Q_9*Probability*ProductCostPrice) AS [Sep5], Sum(FCT5_Q_10*Probability*ProductCostPrice) AS [Oct5], Sum(FCT5_Q_11*Probability*ProductCostPrice) AS [Nov5], Sum(FCT5_Q_12*Probability*ProductCostPrice) AS [Dec5]," &
            "Sum(FCT6_Q_1*Probability*ProductCostPrice) AS [Jan6], Sum(FCT6_Q_2*Probability*ProductCostPrice) AS [Feb6], Sum(FCT6_Q_3*Probability*ProductCostPrice) AS [Mar6], Sum(FCT6_Q_4*Probability*ProductCostPrice) AS [Apr6],Sum(FCT6_Q_5*Probability*ProductCostPrice) AS [May6],Sum(FCT6_Q_6*Probability*ProductCostPrice) AS [Jun6], Sum(FCT6_Q_7*Probability*ProductCostPrice) AS [Jul6], Sum(FCT6_Q_8*Probability*ProductCostPrice) AS [Aug6], Sum(FCT6_Q_9*Probability*ProductCostPrice) AS [Sep6], Sum(FCT6_Q_10*Probability*ProductCostPrice) AS [Oct6], Sum(FCT6_Q_11*Probability*ProductCostPrice) AS [Nov6], Sum(FCT6_Q_12*Probability*ProductCostPrice) AS [Dec6] FROM VOL" & Main.VER & " WHERE " &
            "CC like ? and Product=? GROUP BY Product;"
                                Else
                                    SQL2 = "SELECT Distinct Product, Sum(CYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan], Sum(CYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb], Sum(CYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar], Sum(CYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr], Sum(CYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May], Sum(CYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun], Sum(CYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul], Sum(CYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug], Sum(CYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep], Sum(CYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct], Sum(CYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov], Sum(CYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec]," &
            "Sum(NYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [JanNY], Sum(NYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [FebNY], Sum(NYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [MarNY], Sum(NYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [AprNY],Sum(NYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [MayNY],Sum(NYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [JunNY], Sum(NYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [JulNY], Sum(NYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [AugNY], Sum(NYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [SepNY], Sum(NYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [OctNY], Sum(NYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [NovNY], Sum(NYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [DecNY]," &
            "Sum(FYFCT_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [JanFY], Sum(FYFCT_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [FebFY], Sum(FYFCT_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [MarFY], Sum(FYFCT_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [AprFY],Sum(FYFCT_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [MayFY],Sum(FYFCT_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [JunFY], Sum(FYFCT_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [JulFY], Sum(FYFCT_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [AugFY], Sum(FYFCT_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [SepFY], Sum(FYFCT_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [OctFY], Sum(FYFCT_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [NovFY], Sum(FYFCT_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [DecFY]," &
            "Sum(FCT4_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan4], Sum(FCT4_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb4], Sum(FCT4_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar4], Sum(FCT4_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr4],Sum(FCT4_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May4],Sum(FCT4_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun4], Sum(FCT4_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul4], Sum(FCT4_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug4], Sum(FCT4_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep4], Sum(FCT4_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct4], Sum(FCT4_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov4], Sum(FCT4_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec4]," &
            "Sum(FCT5_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan5], Sum(FCT5_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb5], Sum(FCT5_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar5], Sum(FCT5_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr5],Sum(FCT5_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May5],Sum(FCT5_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun5], Sum(FCT5_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul5], Sum(FCT5_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug5], Sum(FCT5_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep5], Sum(FCT5_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct5], Sum(FCT5_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov5], Sum(FCT5_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec5]," &
            "Sum(FCT6_Q_1*ProductSellPrice*Probability*ProductCostPrice) AS [Jan6], Sum(FCT6_Q_2*ProductSellPrice*Probability*ProductCostPrice) AS [Feb6], Sum(FCT6_Q_3*ProductSellPrice*Probability*ProductCostPrice) AS [Mar6], Sum(FCT6_Q_4*ProductSellPrice*Probability*ProductCostPrice) AS [Apr6],Sum(FCT6_Q_5*ProductSellPrice*Probability*ProductCostPrice) AS [May6],Sum(FCT6_Q_6*ProductSellPrice*Probability*ProductCostPrice) AS [Jun6], Sum(FCT6_Q_7*ProductSellPrice*Probability*ProductCostPrice) AS [Jul6], Sum(FCT6_Q_8*ProductSellPrice*Probability*ProductCostPrice) AS [Aug6], Sum(FCT6_Q_9*ProductSellPrice*Probability*ProductCostPrice) AS [Sep6], Sum(FCT6_Q_10*ProductSellPrice*Probability*ProductCostPrice) AS [Oct6], Sum(FCT6_Q_11*ProductSellPrice*Probability*ProductCostPrice) AS [Nov6], Sum(FCT6_Q_12*ProductSellPrice*Probability*ProductCostPrice) AS [Dec6] FROM VOL" & Main.VER & " WHERE " &
            "CC like ? and Product=? GROUP BY Product;"
                                End If
                            End If
                        Else
                            If Main.Yrsfwd > 6 Then
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_1*Probability*(ProductCostPrice)) AS [Jan], Sum(CYFCT_2*Probability*(ProductCostPrice)) AS [Feb], Sum(CYFCT_3*Probability*(ProductCostPrice)) AS [Mar], Sum(CYFCT_4*Probability*(ProductCostPrice)) AS [Apr], Sum(CYFCT_5*Probability*(ProductCostPrice)) AS [May], Sum(CYFCT_6*Probability*(ProductCostPrice)) AS [Jun], Sum(CYFCT_7*Probability*(ProductCostPrice)) AS [Jul], Sum(CYFCT_8*Probability*(ProductCostPrice)) AS [Aug], Sum(CYFCT_9*Probability*(ProductCostPrice)) AS [Sep], Sum(CYFCT_10*Probability*(ProductCostPrice)) AS [Oct], Sum(CYFCT_11*Probability*(ProductCostPrice)) AS [Nov], Sum(CYFCT_12*Probability*(ProductCostPrice)) AS [Dec]," &
               "Sum(NYFCT_1*Probability*(ProductCostPrice)) AS [JanNY], Sum(NYFCT_2*Probability*(ProductCostPrice)) AS [FebNY], Sum(NYFCT_3*Probability*(ProductCostPrice)) AS [MarNY], Sum(NYFCT_4*Probability*(ProductCostPrice)) AS [AprNY],Sum(NYFCT_5*Probability*(ProductCostPrice)) AS [MayNY],Sum(NYFCT_6*Probability*(ProductCostPrice)) AS [JunNY], Sum(NYFCT_7*Probability*(ProductCostPrice)) AS [JulNY], Sum(NYFCT_8*Probability*(ProductCostPrice)) AS [AugNY], Sum(NYFCT_9*Probability*(ProductCostPrice)) AS [SepNY], Sum(NYFCT_10*Probability*(ProductCostPrice)) AS [OctNY], Sum(NYFCT_11*Probability*(ProductCostPrice)) AS [NovNY], Sum(NYFCT_12*Probability*(ProductCostPrice)) AS [DecNY]," &
               "Sum(FYFCT_1*Probability*(ProductCostPrice)) AS [JanFY], Sum(FYFCT_2*Probability*(ProductCostPrice)) AS [FebFY], Sum(FYFCT_3*Probability*(ProductCostPrice)) AS [MarFY], Sum(FYFCT_4*Probability*(ProductCostPrice)) AS [AprFY],Sum(FYFCT_5*Probability*(ProductCostPrice)) AS [MayFY],Sum(FYFCT_6*Probability*(ProductCostPrice)) AS [JunFY], Sum(FYFCT_7*Probability*(ProductCostPrice)) AS [JulFY], Sum(FYFCT_8*Probability*(ProductCostPrice)) AS [AugFY], Sum(FYFCT_9*Probability*(ProductCostPrice)) AS [SepFY], Sum(FYFCT_10*Probability*(ProductCostPrice)) AS [OctFY], Sum(FYFCT_11*Probability*(ProductCostPrice)) AS [NovFY], Sum(FYFCT_12*Probability*(ProductCostPrice)) AS [DecFY]," &
               "Sum(FCT4_1*Probability*(ProductCostPrice)) AS [Jan4], Sum(FCT4_2*Probability*(ProductCostPrice)) AS [Feb4], Sum(FCT4_3*Probability*(ProductCostPrice)) AS [Mar4], Sum(FCT4_4*Probability*(ProductCostPrice)) AS [Apr4],Sum(FCT4_5*Probability*(ProductCostPrice)) AS [May4],Sum(FCT4_6*Probability*(ProductCostPrice)) AS [Jun4], Sum(FCT4_7*Probability*(ProductCostPrice)) AS [Jul4], Sum(FCT4_8*Probability*(ProductCostPrice)) AS [Aug4], Sum(FCT4_9*Probability*(ProductCostPrice)) AS [Sep4], Sum(FCT4_10*Probability*(ProductCostPrice)) AS [Oct4], Sum(FCT4_11*Probability*(ProductCostPrice)) AS [Nov4], Sum(FCT4_12*Probability*(ProductCostPrice)) AS [Dec4]," &
               "Sum(FCT5_1*Probability*(ProductCostPrice)) AS [Jan5], Sum(FCT5_2*Probability*(ProductCostPrice)) AS [Feb5], Sum(FCT5_3*Probability*(ProductCostPrice)) AS [Mar5], Sum(FCT5_4*Probability*(ProductCostPrice)) AS [Apr5],Sum(FCT5_5*Probability*(ProductCostPrice)) AS [May5],Sum(FCT5_6*Probability*(ProductCostPrice)) AS [Jun5], Sum(FCT5_7*Probability*(ProductCostPrice)) AS [Jul5], Sum(FCT5_8*Probability*(ProductCostPrice)) AS [Aug5], Sum(FCT5_9*Probability*(ProductCostPrice)) AS [Sep5], Sum(FCT5_10*Probability*(ProductCostPrice)) AS [Oct5], Sum(FCT5_11*Probability*(ProductCostPrice)) AS [Nov5], Sum(FCT5_12*Probability*(ProductCostPrice)) AS [Dec5]," &
               "Sum(FCT6_1*Probability*(ProductCostPrice)) AS [Jan6], Sum(FCT6_2*Probability*(ProductCostPrice)) AS [Feb6], Sum(FCT6_3*Probability*(ProductCostPrice)) AS [Mar6], Sum(FCT6_4*Probability*(ProductCostPrice)) AS [Apr6],Sum(FCT6_5*Probability*(ProductCostPrice)) AS [May6],Sum(FCT6_6*Probability*(ProductCostPrice)) AS [Jun6], Sum(FCT6_7*Probability*(ProductCostPrice)) AS [Jul6], Sum(FCT6_8*Probability*(ProductCostPrice)) AS [Aug6], Sum(FCT6_9*Probability*(ProductCostPrice)) AS [Sep6], Sum(FCT6_10*Probability*(ProductCostPrice)) AS [Oct6], Sum(FCT6_11*Probability*(ProductCostPrice)) AS [Nov6], Sum(FCT6_12*Probability*(ProductCostPrice)) AS [Dec6]," &
               "Sum(FCT7_1*Probability*(ProductCostPrice)) AS [Jan7], Sum(FCT7_2*Probability*(ProductCostPrice)) AS [Feb7], Sum(FCT7_3*Probability*(ProductCostPrice)) AS [Mar7],Sum(FCT7_4*Probability*(ProductCostPrice)) AS [Apr7], Sum(FCT7_5*Probability*(ProductCostPrice)) AS [May7],Sum(FCT7_6*Probability*(ProductCostPrice)) AS [Jun7], Sum(FCT7_7*Probability*(ProductCostPrice)) AS [Jul7], Sum(FCT7_8*Probability*(ProductCostPrice)) AS [Aug7], Sum(FCT7_9*Probability*(ProductCostPrice)) AS [Sep7], Sum(FCT7_10*Probability*(ProductCostPrice)) AS [Oct7], Sum(FCT7_11*Probability*(ProductCostPrice)) AS [Nov7], Sum(FCT7_12*Probability*(ProductCostPrice)) AS [Dec7]," &
               "Sum(FCT8_1*Probability*(ProductCostPrice)) AS [Jan8], Sum(FCT8_2*Probability*(ProductCostPrice)) AS [Feb8], Sum(FCT8_3*Probability*(ProductCostPrice)) AS [Mar8],Sum(FCT8_4*Probability*(ProductCostPrice)) AS [Apr8], Sum(FCT8_5*Probability*(ProductCostPrice)) AS [May8],Sum(FCT8_6*Probability*(ProductCostPrice)) AS [Jun8], Sum(FCT8_7*Probability*(ProductCostPrice)) AS [Jul8], Sum(FCT8_8*Probability*(ProductCostPrice)) AS [Aug8], Sum(FCT8_9*Probability*(ProductCostPrice)) AS [Sep8], Sum(FCT8_10*Probability*(ProductCostPrice)) AS [Oct8], Sum(FCT8_11*Probability*(ProductCostPrice)) AS [Nov8], Sum(FCT8_12*Probability*(ProductCostPrice)) AS [Dec8]," &
               "Sum(FCT9_1*Probability*(ProductCostPrice)) AS [Jan9], Sum(FCT9_2*Probability*(ProductCostPrice)) AS [Feb9], Sum(FCT9_3*Probability*(ProductCostPrice)) AS [Mar9],Sum(FCT9_4*Probability*(ProductCostPrice)) AS [Apr9], Sum(FCT9_5*Probability*(ProductCostPrice)) AS [May9],Sum(FCT9_6*Probability*(ProductCostPrice)) AS [Jun9], Sum(FCT9_7*Probability*(ProductCostPrice)) AS [Jul9], Sum(FCT9_8*Probability*(ProductCostPrice)) AS [Aug9], Sum(FCT9_9*Probability*(ProductCostPrice)) AS [Sep9], Sum(FCT9_10*Probability*(ProductCostPrice)) AS [Oct9], Sum(FCT9_11*Probability*(ProductCostPrice)) AS [Nov9], Sum(FCT9_12*Probability*(ProductCostPrice)) AS [Dec9]," &
               "Sum(FCT10_1*Probability*(ProductCostPrice)) AS [Jan10], Sum(FCT10_2*Probability*(ProductCostPrice)) AS [Feb10], Sum(FCT10_3*Probability*(ProductCostPrice)) AS [Mar10],Sum(FCT10_4*Probability*(ProductCostPrice)) AS [Apr10], Sum(FCT10_5*Probability*(ProductCostPrice)) AS [May10], Sum(FCT10_6*Probability*(ProductCostPrice)) AS [Jun10], Sum(FCT10_7*Probability*(ProductCostPrice)) AS [Jul10], Sum(FCT10_8*Probability*(ProductCostPrice)) AS [Aug10], Sum(FCT10_9*Probability*(ProductCostPrice)) AS [Sep10], Sum(FCT10_10*Probability*(ProductCostPrice)) AS [Oct10], Sum(FCT10_11*Probability*(ProductCostPrice)) AS [Nov10], Sum(FCT10_12*Probability*(ProductCostPrice)) AS [Dec10] " &
              " FROM VOL" & Main.VER & " WHERE " &
              "CC like ? and Product=? GROUP BY Product;"
                            Else
                                SQL2 = "SELECT Distinct Product, Sum(CYFCT_1*Probability*(ProductCostPrice)) AS [Jan], Sum(CYFCT_2*Probability*(ProductCostPrice)) AS [Feb], Sum(CYFCT_3*Probability*(ProductCostPrice)) AS [Mar], Sum(CYFCT_4*Probability*(ProductCostPrice)) AS [Apr], Sum(CYFCT_5*Probability*(ProductCostPrice)) AS [May], Sum(CYFCT_6*Probability*(ProductCostPrice)) AS [Jun], Sum(CYFCT_7*Probability*(ProductCostPrice)) AS [Jul], Sum(CYFCT_8*Probability*(ProductCostPrice)) AS [Aug], Sum(CYFCT_9*Probability*(ProductCostPrice)) AS [Sep], Sum(CYFCT_10*Probability*(ProductCostPrice)) AS [Oct], Sum(CYFCT_11*Probability*(ProductCostPrice)) AS [Nov], Sum(CYFCT_12*Probability*(ProductCostPrice)) AS [Dec]," &
               "Sum(NYFCT_1*Probability*(ProductCostPrice)) AS [JanNY], Sum(NYFCT_2*Probability*(ProductCostPrice)) AS [FebNY], Sum(NYFCT_3*Probability*(ProductCostPrice)) AS [MarNY], Sum(NYFCT_4*Probability*(ProductCostPrice)) AS [AprNY],Sum(NYFCT_5*Probability*(ProductCostPrice)) AS [MayNY],Sum(NYFCT_6*Probability*(ProductCostPrice)) AS [JunNY], Sum(NYFCT_7*Probability*(ProductCostPrice)) AS [JulNY], Sum(NYFCT_8*Probability*(ProductCostPrice)) AS [AugNY], Sum(NYFCT_9*Probability*(ProductCostPrice)) AS [SepNY], Sum(NYFCT_10*Probability*(ProductCostPrice)) AS [OctNY], Sum(NYFCT_11*Probability*(ProductCostPrice)) AS [NovNY], Sum(NYFCT_12*Probability*(ProductCostPrice)) AS [DecNY]," &
               "Sum(FYFCT_1*Probability*(ProductCostPrice)) AS [JanFY], Sum(FYFCT_2*Probability*(ProductCostPrice)) AS [FebFY], Sum(FYFCT_3*Probability*(ProductCostPrice)) AS [MarFY], Sum(FYFCT_4*Probability*(ProductCostPrice)) AS [AprFY],Sum(FYFCT_5*Probability*(ProductCostPrice)) AS [MayFY],Sum(FYFCT_6*Probability*(ProductCostPrice)) AS [JunFY], Sum(FYFCT_7*Probability*(ProductCostPrice)) AS [JulFY], Sum(FYFCT_8*Probability*(ProductCostPrice)) AS [AugFY], Sum(FYFCT_9*Probability*(ProductCostPrice)) AS [SepFY], Sum(FYFCT_10*Probability*(ProductCostPrice)) AS [OctFY], Sum(FYFCT_11*Probability*(ProductCostPrice)) AS [NovFY], Sum(FYFCT_12*Probability*(ProductCostPrice)) AS [DecFY]," &
               "Sum(FCT4_1*Probability*(ProductCostPrice)) AS [Jan4], Sum(FCT4_2*Probability*(ProductCostPrice)) AS [Feb4], Sum(FCT4_3*Probability*(ProductCostPrice)) AS [Mar4], Sum(FCT4_4*Probability*(ProductCostPrice)) AS [Apr4],Sum(FCT4_5*Probability*(ProductCostPrice)) AS [May4],Sum(FCT4_6*Probability*(ProductCostPrice)) AS [Jun4], Sum(FCT4_7*Probability*(ProductCostPrice)) AS [Jul4], Sum(FCT4_8*Probability*(ProductCostPrice)) AS [Aug4], Sum(FCT4_9*Probability*(ProductCostPrice)) AS [Sep4], Sum(FCT4_10*Probability*(ProductCostPrice)) AS [Oct4], Sum(FCT4_11*Probability*(ProductCostPrice)) AS [Nov4], Sum(FCT4_12*Probability*(ProductCostPrice)) AS [Dec4]," &
               "Sum(FCT5_1*Probability*(ProductCostPrice)) AS [Jan5], Sum(FCT5_2*Probability*(ProductCostPrice)) AS [Feb5], Sum(FCT5_3*Probability*(ProductCostPrice)) AS [Mar5], Sum(FCT5_4*Probability*(ProductCostPrice)) AS [Apr5],Sum(FCT5_5*Probability*(ProductCostPrice)) AS [May5],Sum(FCT5_6*Probability*(ProductCostPrice)) AS [Jun5], Sum(FCT5_7*Probability*(ProductCostPrice)) AS [Jul5], Sum(FCT5_8*Probability*(ProductCostPrice)) AS [Aug5], Sum(FCT5_9*Probability*(ProductCostPrice)) AS [Sep5], Sum(FCT5_10*Probability*(ProductCostPrice)) AS [Oct5], Sum(FCT5_11*Probability*(ProductCostPrice)) AS [Nov5], Sum(FCT5_12*Probability*(ProductCostPrice)) AS [Dec5]," &
               "Sum(FCT6_1*Probability*(ProductCostPrice)) AS [Jan6], Sum(FCT6_2*Probability*(ProductCostPrice)) AS [Feb6], Sum(FCT6_3*Probability*(ProductCostPrice)) AS [Mar6], Sum(FCT6_4*Probability*(ProductCostPrice)) AS [Apr6],Sum(FCT6_5*Probability*(ProductCostPrice)) AS [May6],Sum(FCT6_6*Probability*(ProductCostPrice)) AS [Jun6], Sum(FCT6_7*Probability*(ProductCostPrice)) AS [Jul6], Sum(FCT6_8*Probability*(ProductCostPrice)) AS [Aug6], Sum(FCT6_9*Probability*(ProductCostPrice)) AS [Sep6], Sum(FCT6_10*Probability*(ProductCostPrice)) AS [Oct6], Sum(FCT6_11*Probability*(ProductCostPrice)) AS [Nov6], Sum(FCT6_12*Probability*(ProductCostPrice)) AS [Dec6] FROM VOL" & Main.VER & " WHERE " &
              "CC like ? and Product=? GROUP BY Product;"
                            End If
                        End If
                        Dim strCom4 As New OleDbCommand(SQL2, strCon)
                        strCom4.Parameters.AddWithValue("@CC", Main.CC)
                        strCom4.Parameters.AddWithValue("@Product", Prodt)
                        Dim reader4 As OleDbDataReader
                        reader4 = strCom4.ExecuteReader()
                        ' Same zero fill and copy as the sales pass, into the same myvalue buffer,
                        ' so values from the sales pass are overwritten field by field.
                        If Not reader4.HasRows Then
                            For X = 1 To reader4.FieldCount - 1
                                myvalue(X) = 0
                            Next X
                        Else
                            While reader4.Read()
                                For X = 1 To reader4.FieldCount - 1
                                    myvalue(X) = reader4(X)
                                Next X
                            End While
                        End If

                        SQL3 = "Select ACCT, " & Main.nTSBYPER & ",LinkFile,LinkUpdated,Ref from NL" & Main.VER & " where CC=? and ACCT=?"
                        da = New OleDbDataAdapter(SQL3, strCon)
                        da.SelectCommand.Parameters.AddWithValue("@CC", Main.CC)
                        da.SelectCommand.Parameters.AddWithValue("@ACCT", Accnt)
                        Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                        da.Fill(ds, "MyData4")
                        dt = ds.Tables("MyData4")
                        ' Cost months after Main.Period are written positive and floored: 300.9
                        ' becomes 300, the opposite sign to the sales pass.
                        For Each row In dt.Rows
                            For X = 1 + Main.Period To Main.Mnthsfwd
                                If IsDBNull(myvalue(X)) Then
                                    row(X) = 0
                                Else
                                    row(X) = Int(myvalue(X))
                                End If
                            Next X
                            If Main.Yrsfwd > 6 Then
                                row(121) = "SalesForecast"
                                row(122) = Date.Now
                            Else
                                row(73) = "SalesForecast"
                                row(74) = Date.Now
                            End If
                        Next row
                        ' MyData4 is cleared after each account for the same reason as MyData3.
                        da.Update(ds, "MyData4")
                        dt.Clear()
                    End While
                    ' Shown once both passes have finished, with no count of rows changed.
                    MsgBox("Data Saved")
                    strCon.Close()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the grid to Import\sales.xlsx under Main.ProPath, the same file the import button
    ''' reads, and opens it with Openxlsx. Sheet protection is turned off and A1 reference style is
    ''' set for the save; R1C1 is set back afterwards on both the success and the failure path,
    ''' since List builds its formulas in R1C1.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Dim xlFile As String = Main.ProPath & "\Import\sales.xlsx"
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        ss.ActiveSheet.Protect = False
        Try
            ' Saved in .xlsx format with values as displayed and the custom header texts, so the
            ' first row holds headers, which the import's HDR=YES treats as column names.
            ss.SaveExcel(xlFile, FarPoint.Excel.ExcelSaveFlags.UseOOXMLFormat + FarPoint.Excel.ExcelSaveFlags.SaveAsViewed + FarPoint.Excel.ExcelSaveFlags.SaveCustomColumnHeaders)
        Catch ex As Exception
            ' A failed save shows the error and the file is not opened.
            MsgBox(ex.Message)
            ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            Exit Sub
        End Try
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Call Openxlsx(xlFile)
    End Sub
    ''' <summary>
    ''' Reads Sheet1 of Import\sales.xlsx through the Excel OLE DB provider and applies it to Vol by
    ''' position: column 0 Ref, 1 to 9 the record fields, 10 to 21 twelve months. Rows with a Ref
    ''' update that record, always into CYFCT_1 to CYFCT_12 whatever year is on screen; rows without
    ''' a Ref are inserted with the record fields only; a Ref not found in Vol is skipped.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Indexes 1 to 9 are used, one per record field.
        Dim value(11) As Object
        If Not Main.ChangeData Then
            MsgBox("User rights do not allow you to import records")
        Else
            If MsgBox("Do you wish to import sales from " & Main.ProPath & "\Import\sales.xlsx?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    ' HDR=YES makes the first sheet row the column names, so data starts at the
                    ' second row.
                    strConn = "PROVIDER=Microsoft.ACE.OLEDB.12.0;" _
                    & "DATA SOURCE=" & Main.ProPath & "\Import\" & "sales.xlsx" & ";" _
                    & "Extended Properties='Excel 12.0 Xml;HDR=YES';"
                    Using strCon As New OleDbConnection(Main.strConnection)
                        strCon.Open()
                        Using strCon2 As New OleDbConnection(strConn)
                            strCon2.Open()
                            Dim cmd As New OleDbCommand
                            ' cmd runs on the Vol connection while reader2 streams the workbook on
                            ' a connection of its own; the same command object serves every row,
                            ' which is why AddVolParameters clears its parameters first.
                            cmd.Connection = strCon
                            SQLex = "SELECT * from [Sheet1$];"
                            Dim strCom2 As New OleDbCommand(SQLex, strCon2)
                            Dim reader2 As OleDbDataReader
                            reader2 = strCom2.ExecuteReader()
                            ' An empty sheet writes nothing but still redraws.
                            If Not reader2.HasRows Then
                            Else
                                While reader2.Read()
                                    ' Empty record fields become '-', the same placeholder the add
                                    ' button stores.
                                    For i = 1 To 9
                                        If IsDBNull(reader2(i)) Then
                                            value(i) = "-"
                                        Else
                                            value(i) = reader2(i)
                                        End If
                                    Next i
                                    ' A Ref in column 0 marks an exported record; a row with no
                                    ' Ref is a new record to insert.
                                    If Not IsDBNull(reader2(0)) Then
                                        ' The exported Totals row has Ref 0 and "Totals" in column
                                        ' 1, so this test keeps it out of Vol.
                                        If reader2(1) <> "Totals" Then
                                            'Check if Vol record exists and then amend
                                            SQL = "SELECT CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice FROM Vol" & Main.VER & " where Ref = ?"
                                            Dim strCom As New OleDbCommand(SQL, strCon)
                                            strCom.Parameters.AddWithValue("@Ref", reader2(0))
                                            ' The existence check only needs HasRows, and its
                                            ' reader is closed before the update runs on the same
                                            ' connection.
                                            Dim reader As OleDbDataReader = strCom.ExecuteReader
                                            Dim refFound As Boolean = reader.HasRows
                                            reader.Close()
                                            If refFound Then
                                                ' OLE DB binds '?' by position: the nine record
                                                ' fields, then the twelve months from columns 10 to
                                                ' 21, then Ref, matching the order of the SET list
                                                ' and WHERE clause.
                                                cmd.CommandText = "Update Vol" & Main.VER & " Set CC = ?,Customercode = ?,Product = ?,Probability = ?,SMAN = ?,Spare1 = ?,Curr = ?,ProductSellPrice = ?," &
                "ProductCostPrice = ?,CYFCT_1 = ?,CYFCT_2 = ?,CYFCT_3 = ?,CYFCT_4 = ?,CYFCT_5 = ?" &
                ",CYFCT_6 = ?,CYFCT_7 = ?,CYFCT_8 = ?,CYFCT_9 = ?,CYFCT_10 = ?,CYFCT_11 = ?,CYFCT_12 = ? Where Ref = ?;"
                                                AddVolParameters(cmd, value)
                                                ' Month cells are passed as read, without the '-'
                                                ' placeholder or '%' removal applied to fields 1 to
                                                ' 9.
                                                For p As Integer = 10 To 21
                                                    cmd.Parameters.AddWithValue("@p" & p, reader2(p))
                                                Next p
                                                cmd.Parameters.AddWithValue("@Ref", reader2(0))
                                                cmd.ExecuteNonQuery()
                                            End If
                                        End If
                                    Else
                                        ' New rows get only the nine record fields; their month
                                        ' cells in the sheet are not read.
                                        cmd.CommandText = "INSERT INTO Vol" & Main.VER & " (CC,Customercode,Product,Probability,SMAN,Spare1,Curr,ProductSellPrice,ProductCostPrice) VALUES(?,?,?,?,?,?,?,?,?);"
                                        AddVolParameters(cmd, value)
                                        cmd.ExecuteNonQuery()
                                    End If
                                End While
                            End If
                            strCon2.Close()
                        End Using
                        strCon.Close()
                    End Using
                    ' The redraw runs only after both connections have closed and every row has
                    ' been applied.
                    List()
                Catch ex As Exception
                    ' Any error, such as a missing file, another sheet name or a value the update
                    ' rejects, lands here with the same message and skips the redraw; rows applied
                    ' before the error remain in Vol.
                    MsgBox("Check if file exists and is in correct format")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears cmd's parameters and adds value(1) to value(9) in order, the nine record fields
    ''' shared by the update and the insert. Fields 4 (Probability) and 9 (the cost column) have any
    ''' '%' removed, so "25%" is passed as "25"; the others pass unchanged, including '-'
    ''' placeholders.
    ''' </summary>
    Private Sub AddVolParameters(ByVal cmd As OleDbCommand, ByVal value() As Object)
        cmd.Parameters.Clear()
        For p As Integer = 1 To 9
            If p = 4 Or p = 9 Then
                cmd.Parameters.AddWithValue("@p" & p, Replace(value(p), "%", ""))
            Else
                cmd.Parameters.AddWithValue("@p" & p, value(p))
            End If
        Next p
    End Sub

    ''' <summary>
    ''' Unlocks the current-year months before Main.Period that List locked, columns 10 to Period +
    ''' 8 (10 to 12 when Period = 4). The unlock lasts until the next List call, which applies the
    ''' locks again.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        ss.ActiveSheet.Cells(0, 10, ss.ActiveSheet.Rows.Count - 1, Main.Period + 8).Locked = False
    End Sub

    ''' <summary>
    ''' Sets Main.Action1 to "ProductMargins" first, then hands over to Main's close and open
    ''' helpers with FrmRpt.
    ''' </summary>
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        Main.Action1 = "ProductMargins"
        Main.FrmCloseMgt()
        Main.FrmOpenMgt(FrmRpt)
    End Sub
    ''' <summary>
    ''' Sets Main.CC and ADJCC (and DeptFilter for a department user), then refills the product list
    ''' and redraws.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Skipped while Load selects the initial CC.
        If Not Loading Then
            ' SelectedValue is the CC code bound as ValueMember in Load.
            Main.CC = ToolStripComboBox1.ComboBox.SelectedValue
            ' Same text-after-hyphen rule as in Load.
            Main.CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
            ' Only entries whose source text ended in "~-1", shown with "~A" by Load, set
            ' Main.ADJCC.
            If Microsoft.VisualBasic.Right(ToolStripComboBox1.ComboBox.Text, 2) = "~A" Then
                Main.ADJCC = True
            Else
                Main.ADJCC = False
            End If
            If Main.UserDept <> Nothing Then
                ' For a department user the filter is rebuilt on Main.Dept, replacing the INDIR
                ' form Load built.
                Main.DeptFilter = "and " & Main.Dept & " Like '" & Main.UserDept & "'"
            End If
            ' Products are refilled first; that resets the filter picker to All, which redraws on
            ' its own, and List then draws again with the new CC.
            FillProdDropdown()
            List()
        End If
    End Sub

    ''' <summary>
    ''' Maps the picked year text back to its TS prefix, which List joins into column names and uses
    ''' to choose month headings. Text that matches no entry leaves Main.TS unchanged but still
    ''' redraws.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Not Loading Then
            If ToolStripComboBox2.Text = "CurrentYr(CYFCT)" Then
                Main.TS = "CYFCT"
            ElseIf ToolStripComboBox2.Text = "ForecastYr2(NYFCT)" Then
                Main.TS = "NYFCT"
            ElseIf ToolStripComboBox2.Text = "ForecastYr3(FYFCT)" Then
                Main.TS = "FYFCT"
            ElseIf ToolStripComboBox2.Text = "ForecastYr4(FCT4)" Then
                Main.TS = "FCT4"
            ElseIf ToolStripComboBox2.Text = "ForecastYr5(FCT5)" Then
                Main.TS = "FCT5"
            ElseIf ToolStripComboBox2.Text = "ForecastYr6(FCT6)" Then
                Main.TS = "FCT6"
            ElseIf ToolStripComboBox2.Text = "ForecastYr7(FCT7)" Then
                Main.TS = "FCT7"
            ElseIf ToolStripComboBox2.Text = "ForecastYr8(FCT8)" Then
                Main.TS = "FCT8"
            ElseIf ToolStripComboBox2.Text = "ForecastYr9(FCT9)" Then
                Main.TS = "FCT9"
            ElseIf ToolStripComboBox2.Text = "ForecastYr10(FCT10)" Then
                Main.TS = "FCT10"
            ElseIf ToolStripComboBox2.Text = "LastYr(LYACT)" Then
                Main.TS = "LYACT"
            ElseIf ToolStripComboBox2.Text = "PriorYr(PYACT)" Then
                Main.TS = "PYACT"
            ElseIf ToolStripComboBox2.Text = "Budget(CYBUD)" Then
                Main.TS = "CYBUD"
            ElseIf ToolStripComboBox2.Text = "Budget2(CYBUD2)" Then
                Main.TS = "CYBUD2"
            End If
            List()
        End If

    End Sub

    ''' <summary>
    ''' Builds Criteria1 for List and the grid save. Apostrophes are doubled because the name is
    ''' placed inside a quoted SQL literal: O'Brien becomes 'O''Brien'.
    ''' </summary>
    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Not Loading Then
            If ToolStripComboBox3.Text = "All" Then
                Criteria1 = ""
            Else
                Criteria1 = "and Product = '" & Replace(ToolStripComboBox3.Text, "'", "''") & "'"
            End If
            List()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the year list for the new view, leaving out actuals and budgets for QTY, then
    ''' redraws. Main.TS is not changed here, so the grid keeps the current year prefix until a year
    ''' is picked.
    ''' </summary>
    Private Sub ToolStripComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox4.SelectedIndexChanged
        If Not Loading Then
            ToolStripComboBox2.Items.Clear()
            ToolStripComboBox2.Items.Add("CurrentYr(CYFCT)")
            ToolStripComboBox2.Items.Add("ForecastYr2(NYFCT)")
            ToolStripComboBox2.Items.Add("ForecastYr3(FYFCT)")
            If Main.Yrsfwd > 3 Then
                ToolStripComboBox2.Items.Add("ForecastYr4(FCT4)")
            End If
            If Main.Yrsfwd > 4 Then
                ToolStripComboBox2.Items.Add("ForecastYr5(FCT5)")
            End If
            If Main.Yrsfwd > 5 Then
                ToolStripComboBox2.Items.Add("ForecastYr6(FCT6)")
            End If
            If Main.Yrsfwd > 6 Then
                ToolStripComboBox2.Items.Add("ForecastYr7(FCT7)")
                ToolStripComboBox2.Items.Add("ForecastYr8(FCT8)")
                ToolStripComboBox2.Items.Add("ForecastYr9(FCT9)")
                ToolStripComboBox2.Items.Add("ForecastYr10(FCT10)")
            End If
            If ToolStripComboBox4.Text <> "QTY" Then
                ToolStripComboBox2.Items.Add("LastYr(LYACT)")
                ToolStripComboBox2.Items.Add("PriorYr(PYACT)")
                ToolStripComboBox2.Items.Add("Budget(CYBUD)")
                ToolStripComboBox2.Items.Add("Budget2(CYBUD2)")
            End If
            List()
        End If
    End Sub
    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        ' Help is looked for on the drive the program runs from: an executable on D: gives
        ' D:\torriRen\torriRen.chm.
        Dim helpPathProd As String = System.IO.Path.Combine(Microsoft.VisualBasic.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        ' Opens the Vol.htm topic of that help file, with the form's parent as owner.
        Help.ShowHelp(ParentForm, helpPathProd, HelpNavigator.Topic, "Vol.htm")
    End Sub

End Class
