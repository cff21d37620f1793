' Lets the user plan account totals for one cost centre and one account category across the
' forecast years, then spreads those totals into monthly figures in the NL table. Load fills the
' cost-centre list and option combos, and List then reads annual totals into the grid, flipping
' the sign of income rows for display. The rate button compounds year totals for ticked rows from
' the chosen starting year. The save button re-queries the same rows with the same filter and
' ACCT, CC order, pairs them with grid rows by position, and writes monthly values through a data
' adapter. The report button swaps the grid to a summary built by PlanRpt and back again, and all
' steps read shared settings such as CC, Invx and Yrsfwd.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbCommand
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data
Imports FarPoint.Excel
Imports FarPoint.Win.Spread

''' <summary>
''' In tool view the grid columns are fixed: 0 tick box, 1 hidden Ref, 2 TYPE, 3 CC, 4 ACCT, 5
''' ACCTName, 6 prior year, 7 last year, and 8 onward plan years 1 to Invx. Every method below
''' addresses cells by these indexes, so moving a column means changing all of them.
''' </summary>
Public Class Frm5Plan
    ''' <summary>
    ''' Scratch query text, reused by List and by both passes of the save routine.
    ''' </summary>
    Private SQL As String
    ''' <summary>
    ''' In List this counts the rows read and becomes the sheet's row count. In the save routine it
    ''' is the grid row paired with each data row, which relies on both queries returning rows in
    ''' the same order.
    ''' </summary>
    Private RowCnt As Integer
    ''' <summary>
    ''' A form-level loop counter used by every loop here. Each handler finishes its loops before it
    ''' calls List, so the values never collide.
    ''' </summary>
    Private i As Integer
    Private Ser, Tbl As String
    ''' <summary>
    ''' rate holds the growth percentage per plan year, with index 1 for year 1; index 0 is never
    ''' set. Vartext and Vartext1 hold cell text before it is converted for arithmetic or
    ''' comparison.
    ''' </summary>
    Private rate(Invx) As Object, Vartext, Vartext1 As String
    ''' <summary>
    ''' Cell type for the total columns, configured once in Load and assigned to each total cell as
    ''' it is filled.
    ''' </summary>
    Private ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    Private ReadOnly txtcell As New FarPoint.Win.Spread.CellType.TextCellType
    ''' <summary>
    ''' Tick-box type for column 0; a ticked cell's Text reads "True", which is what the rate and
    ''' save loops test.
    ''' </summary>
    Private ReadOnly chkbx As New CellType.CheckBoxCellType
    ''' <summary>
    ''' Raised during Load so that setting SelectedIndex and SelectedValue does not make the change
    ''' handlers call List before setup has finished.
    ''' </summary>
    Private Loading As Boolean
    ''' <summary>
    ''' The current data row of the save loops' For Each statements.
    ''' </summary>
    Private row As DataRow
    ''' <summary>
    ''' Kept for the life of the form; the save routine fills tables MyData and MyData1 into it and
    ''' clears them after each update.
    ''' </summary>
    Private ds As New DataSet
    Private dt As DataTable
    ''' <summary>
    ''' Rebuilt for each save query; its Update relies on the command builder created with it.
    ''' </summary>
    Private da As OleDbDataAdapter
    ''' <summary>
    ''' Ratio of a target year total to the previous year total, used to scale last year's months
    ''' under "Spread as Prev Yr".
    ''' </summary>
    Private fraction As Object
    ''' <summary>
    ''' Copy and paste menu, attached to the grid each time List runs.
    ''' </summary>
    Private custommenu As New ContextMenu


    ''' <summary>
    ''' Configures cell types, defaults and combo lists with Loading raised, then clears it and
    ''' loads the grid once, so the combo handlers do not each reload it during setup.
    ''' </summary>
    Private Sub Frm5Plan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        ' Total cells show thousands separators and whole numbers, within plus or minus
        ' 9,999,999,999,999.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ' For a String, = Nothing is also true for an empty string, so a blank CC gets this
        ' default as well. CC is bound as the LIKE pattern in every query below, so this value is
        ' used as a pattern.
        If CC = Nothing Then CC = "______"
        If TS = Nothing Then TS = "CYFCT"
        Using conn As New OleDbConnection(strConnection)
            conn.Open()

            ' Maps each cost centre's display text to its code. Dictionary.Add throws
            ' ArgumentException if two rows give the same display text after the replacements
            ' below.
            Dim h As New Dictionary(Of String, String)
            SQL = CCSQLStr
            Dim cmd As New OleDbCommand(SQL, conn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            While dr.Read
                ' A name ending "~-1" is shown ending "~A", and "~0" is removed, so "Sales~-1"
                ' shows as "Sales~A" and "Sales~0" as "Sales". The ComboBox1 handler sets ADJCC
                ' from that "~A" ending.
                Vartext = Replace(dr(1), "~-1", "~A")
                Vartext = Replace(Vartext, "~0", "")
                h.Add(Vartext, dr(0))
            End While
            dr.Close()
            ' A BindingSource over the dictionary exposes KeyValuePair items, which is why
            ' DisplayMember is "Key" and ValueMember is "Value".
            Dim bs As New BindingSource(h, Nothing)
            ToolStripComboBox1.ComboBox.DataSource = bs
            ToolStripComboBox1.ComboBox.DisplayMember = "Key"
            ToolStripComboBox1.ComboBox.ValueMember = "Value"
            ' Loading is still true here, so the selection handler is skipped and CCentName and
            ' ADJCC are not updated by this assignment.
            ToolStripComboBox1.ComboBox.SelectedValue = CC
        End Using
        ' Index 0 spreads a year total evenly over its months; index 1 scales last year's months.
        ' The save routine tests SelectedIndex, not the text.
        ToolStripComboBox4.Items.Add("Spread Evenly")
        ToolStripComboBox4.Items.Add("Spread as Prev Yr")
        ToolStripComboBox4.SelectedIndex = 0
        ' The first plan year the user works on; index 1 selects "2". The value decides which year
        ' columns are locked and which years the rate and save buttons recompute.
        ToolStripComboBox2.Items.Add("1")
        ToolStripComboBox2.Items.Add("2")
        ToolStripComboBox2.Items.Add("3")
        ToolStripComboBox2.SelectedIndex = 1
        ' Rate box 1 starts disabled to match the default start year 2; the ComboBox2 handler
        ' keeps it in step after that.
        ToolStripTextBox1.Enabled = False
        ' Account categories; List and the save routine map them to TYPE prefixes INC, COS, OVE
        ' and OVH.
        ToolStripComboBox3.Items.Add("INCOME")
        ToolStripComboBox3.Items.Add("COS")
        ToolStripComboBox3.Items.Add("EMPLOYMENT")
        ToolStripComboBox3.Items.Add("OVERHEADS")
        ToolStripComboBox3.SelectedIndex = 0
        '======= Context Menu ===============
        custommenu.MenuItems.Add("&Copy", AddressOf ContextMenu_Copy)
        custommenu.MenuItems.Add("&Paste", AddressOf ContextMenu_Paste)
        ' Loading is cleared before the single List call so later combo changes reload the grid.
        Loading = False
        List()
    End Sub

    Private Sub ContextMenu_Copy(sender As Object, e As EventArgs)
        ' Copies the selected cells, then clears the selection so the copied range is no longer
        ' highlighted.
        ss.ActiveSheet.ClipboardCopy()
        ss.ActiveSheet.ClearSelection()
    End Sub
    Private Sub ContextMenu_Paste(sender As Object, e As EventArgs)
        ss.ActiveSheet.ClipboardPaste()
    End Sub

    ''' <summary>
    ''' Rebuilds the tool grid for the current CC and category: sets up the columns, unlocks the
    ''' plan columns, reads totals from the NL table, then relocks the columns before the start
    ''' year.
    ''' </summary>
    Sub List()

        ss.EditModeReplace = True
        ' Eight fixed columns plus one per plan year. With Invx 10 there are 18 columns, index 17
        ' being the last, which is the highest column the ten-year query writes (field 16 goes to
        ' column 17).
        ss.ActiveSheet.Columns.Count = Invx + 8
        ss.ActiveSheet.LockBackColor = Color.BlanchedAlmond
        ss.ContextMenu = custommenu

        ss.ActiveSheet.Columns(0).CellType = chkbx
        ss.ActiveSheet.Columns(4).CellType = txtcell
        ss.ActiveSheet.Columns(0).Width = 50
        ss.ActiveSheet.Columns(2).Width = 70
        ss.ActiveSheet.Columns(3).Width = 70
        ss.ActiveSheet.Columns(4).Width = 70
        ss.ActiveSheet.Columns(5).Width = 200
        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = " "
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "Ref"
        ' Ref stays in the grid but hidden, so each row keeps its key alongside the shown fields.
        ss.ActiveSheet.SetColumnVisible(1, False)
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "TYPE"
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "CC"
        ss.ActiveSheet.ColumnHeader.Cells(0, 4).Text = "ACCT"
        ss.ActiveSheet.ColumnHeader.Cells(0, 5).Text = "ACCTName"
        ss.ActiveSheet.ColumnHeader.Cells(0, 6).Text = "PriorYr"
        ss.ActiveSheet.ColumnHeader.Cells(0, 7).Text = "LastYr"
        For i = 1 To Invx
            ss.ActiveSheet.ColumnHeader.Cells(0, i + 7).Text = "Yr" & i
        Next i

        ' Columns 2 to 9 are unlocked first so the relock at the end reflects the current start
        ' year. Without this, switching from start year 3 back to 1 would leave Yr1 and Yr2 locked
        ' from the previous run.
        If ss.ActiveSheet.Rows.Count > 0 Then ss.ActiveSheet.Cells(0, 2, ss.ActiveSheet.Rows.Count - 1, 9).Locked = False

        ' The table name carries the VER suffix, so every query in this form reads and writes the
        ' same versioned table.
        Tbl = "NL" & VER
        Ser = TS
        ' The sheet is oversized while reading and trimmed to the rows actually read once the
        ' reader is done.
        ss.ActiveSheet.Rows.Count = 1000
        YTD()
        Using conn As New OleDbConnection(strConnection)       'Read the Plan tot (TS) values
            conn.Open()

            ' Ten-year mode selects 17 fields, including FCT7 to FCT10 totals; otherwise 13 fields
            ' are read and rate boxes 7 to 10 are hidden.
            If Yrsfwd > 6 Then
                ' Each category selects the same columns, filtered on the first three letters of
                ' TYPE, with EMPLOYMENT mapping to OVE and OVERHEADS to OVH. If the text matches
                ' none of them, SQL keeps its previous value.
                If ToolStripComboBox3.Text = "INCOME" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & ", " & FCT7TOT & ", " & FCT8TOT & ", " & FCT9TOT & ", " & FCT10TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='INC' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "COS" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & ", " & FCT7TOT & ", " & FCT8TOT & ", " & FCT9TOT & ", " & FCT10TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='COS' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "EMPLOYMENT" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & ", " & FCT7TOT & ", " & FCT8TOT & ", " & FCT9TOT & ", " & FCT10TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVE' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "OVERHEADS" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & ", " & FCT7TOT & ", " & FCT8TOT & ", " & FCT9TOT & ", " & FCT10TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVH' Order by ACCT,CC;"
                End If
            Else
                ' Hidden in six-year mode; the rate button also skips these boxes whenever Yrsfwd
                ' is 6 or less.
                ToolStripTextBox7.Visible = False
                ToolStripTextBox8.Visible = False
                ToolStripTextBox9.Visible = False
                ToolStripTextBox10.Visible = False
                If ToolStripComboBox3.Text = "INCOME" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='INC' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "COS" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='COS' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "EMPLOYMENT" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVE' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "OVERHEADS" Then
                    SQL = "SELECT Ref,TYPE,CC,ACCT,ACCTName, " & PYACTTOT & ", " & LYACTTOT & ", " & CYFCTTOT & ", " & NYFCTTOT & ", " & FYFCTTOT & ", " & FCT4TOT & ", " & FCT5TOT & ", " & FCT6TOT & " FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVH' Order by ACCT,CC;"
                End If
            End If
            Dim cmd As New OleDbCommand(SQL, conn)
            ' OLE DB parameters are positional, so the single "?" takes CC; a Nothing CC is passed
            ' as an empty string.
            cmd.Parameters.AddWithValue("?", If(CC, ""))
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            RowCnt = 0
            While dr.Read()
                ' Reader field i goes to grid column i + 1, so Ref lands in hidden column 1.
                ' Fields above 4 are year totals and get the numeric cell type.
                For i = 0 To dr.FieldCount - 1
                    If i > 4 Then
                        ss.ActiveSheet.Cells(RowCnt, i + 1).CellType = dbct
                        ' Income rows are shown with their sign flipped. The save routine negates
                        ' the even spread back and keeps prior-year scaling in stored sign when it
                        ' writes months.
                        If Strings.Left(dr(1), 3) = "INC" Then
                            ss.ActiveSheet.Cells(RowCnt, i + 1).Text = -dr(i)
                        Else
                            ss.ActiveSheet.Cells(RowCnt, i + 1).Text = dr(i)
                        End If
                    Else
                        ss.ActiveSheet.Cells(RowCnt, i + 1).Text = dr(i)
                    End If
                Next
                RowCnt += 1
            End While
            dr.Close()
            conn.Close()
        End Using
        ' Trims the sheet to the rows read; with zero rows the sheet is left empty and the lock
        ' below is skipped.
        ss.ActiveSheet.Rows.Count = RowCnt
        ' Locks columns 2 through start year + 6. Start year 1 locks 2 to 7, leaving Yr1 editable;
        ' start year 2 locks 2 to 8; start year 3 locks 2 to 9, freezing Yr1 and Yr2.
        If RowCnt > 0 Then ss.ActiveSheet.Cells(0, 2, ss.ActiveSheet.Rows.Count - 1, Int(ToolStripComboBox2.SelectedItem) + 6).Locked = True
    End Sub
    ''' <summary>
    ''' Compounds year totals in the grid for ticked rows only; nothing is written to the table
    ''' until the save button is pressed.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' A blank or non-numeric rate is taken as 0, so that year simply repeats the previous
        ' year's total.
        If IsDBNull(Me.ToolStripTextBox1.Text) Or Not IsNumeric(Me.ToolStripTextBox1.Text) Then
            rate(1) = 0
        Else
            rate(1) = Me.ToolStripTextBox1.Text
        End If
        If IsDBNull(Me.ToolStripTextBox2.Text) Or Not IsNumeric(Me.ToolStripTextBox2.Text) Then
            rate(2) = 0
        Else
            rate(2) = Me.ToolStripTextBox2.Text
        End If
        If IsDBNull(Me.ToolStripTextBox3.Text) Or Not IsNumeric(Me.ToolStripTextBox3.Text) Then
            rate(3) = 0
        Else
            rate(3) = Me.ToolStripTextBox3.Text
        End If
        If IsDBNull(Me.ToolStripTextBox4.Text) Or Not IsNumeric(Me.ToolStripTextBox4.Text) Then
            rate(4) = 0
        Else
            rate(4) = Me.ToolStripTextBox4.Text
        End If
        If IsDBNull(Me.ToolStripTextBox5.Text) Or Not IsNumeric(Me.ToolStripTextBox5.Text) Then
            rate(5) = 0
        Else
            rate(5) = Me.ToolStripTextBox5.Text
        End If
        If IsDBNull(Me.ToolStripTextBox6.Text) Or Not IsNumeric(Me.ToolStripTextBox6.Text) Then
            rate(6) = 0
        Else
            rate(6) = Me.ToolStripTextBox6.Text
        End If
        ' Rates 7 to 10 are read only in ten-year mode, matching the columns filled below.
        If Yrsfwd > 6 Then
            If IsDBNull(Me.ToolStripTextBox7.Text) Or Not IsNumeric(Me.ToolStripTextBox7.Text) Then
                rate(7) = 0
            Else
                rate(7) = Me.ToolStripTextBox7.Text
            End If
            If IsDBNull(Me.ToolStripTextBox8.Text) Or Not IsNumeric(Me.ToolStripTextBox8.Text) Then
                rate(8) = 0
            Else
                rate(8) = Me.ToolStripTextBox8.Text
            End If
            If IsDBNull(Me.ToolStripTextBox9.Text) Or Not IsNumeric(Me.ToolStripTextBox9.Text) Then
                rate(9) = 0
            Else
                rate(9) = Me.ToolStripTextBox9.Text
            End If
            If IsDBNull(Me.ToolStripTextBox10.Text) Or Not IsNumeric(Me.ToolStripTextBox10.Text) Then
                rate(10) = 0
            Else
                rate(10) = Me.ToolStripTextBox10.Text
            End If
        End If
        For i = 0 To ss.ActiveSheet.Rows.Count - 1
            Vartext1 = ss.ActiveSheet.Cells(i, 0).Text
            If Vartext1 = "True" Then
                ' Start year 1 rebuilds Yr1 from LastYr, then Yr2 from Yr1. For example, LastYr
                ' 1000 at rate 5 gives 1050, and rate 10 then gives 1155.
                If ToolStripComboBox2.Text = 1 Then
                    Vartext = ss.ActiveSheet.Cells(i, 7).Text
                    ss.ActiveSheet.Cells(i, 8).Text = Math.Round((Vartext) * (1 + rate(1) / 100), 0)
                    Vartext = ss.ActiveSheet.Cells(i, 8).Text
                    ss.ActiveSheet.Cells(i, 9).Text = Math.Round((Vartext) * (1 + rate(2) / 100), 0)
                End If
                ' Start year 2 rebuilds Yr2 from the existing Yr1. Start year 3 skips both,
                ' leaving Yr1 and Yr2 as loaded or typed.
                If ToolStripComboBox2.Text = 2 Then
                    Vartext = ss.ActiveSheet.Cells(i, 8).Text
                    ss.ActiveSheet.Cells(i, 9).Text = Math.Round((Vartext) * (1 + rate(2) / 100), 0)
                End If
                ' Yr3 onward is always rebuilt from the column before it, rounding each year
                ' before the next, so rounding compounds. For example, 1155 at 3% gives 1189.65,
                ' which becomes 1190.
                Vartext = ss.ActiveSheet.Cells(i, 9).Text
                ss.ActiveSheet.Cells(i, 10).Text = Math.Round((Vartext) * (1 + rate(3) / 100), 0)
                Vartext = ss.ActiveSheet.Cells(i, 10).Text
                ss.ActiveSheet.Cells(i, 11).Text = Math.Round((Vartext) * (1 + rate(4) / 100), 0)
                Vartext = ss.ActiveSheet.Cells(i, 11).Text
                ss.ActiveSheet.Cells(i, 12).Text = Math.Round((Vartext) * (1 + rate(5) / 100), 0)
                Vartext = ss.ActiveSheet.Cells(i, 12).Text
                ss.ActiveSheet.Cells(i, 13).Text = Math.Round((Vartext) * (1 + rate(6) / 100), 0)
                ' In ten-year mode the chain continues from Yr6 through Yr10 in columns 14 to 17.
                If Yrsfwd > 6 Then
                    Vartext = ss.ActiveSheet.Cells(i, 13).Text
                    ss.ActiveSheet.Cells(i, 14).Text = Math.Round((Vartext) * (1 + rate(7) / 100), 0)
                    Vartext = ss.ActiveSheet.Cells(i, 14).Text
                    ss.ActiveSheet.Cells(i, 15).Text = Math.Round((Vartext) * (1 + rate(8) / 100), 0)
                    Vartext = ss.ActiveSheet.Cells(i, 15).Text
                    ss.ActiveSheet.Cells(i, 16).Text = Math.Round((Vartext) * (1 + rate(9) / 100), 0)
                    Vartext = ss.ActiveSheet.Cells(i, 16).Text
                    ss.ActiveSheet.Cells(i, 17).Text = Math.Round((Vartext) * (1 + rate(10) / 100), 0)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-reads the monthly columns for the same category and CC, recomputes months for ticked rows
    ''' from the grid's year totals, and writes them back. Rows that are not ticked are left
    ''' unchanged, so Update does not send them.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click

        Using conn As New OleDbConnection(strConnection)       'Only 1 year actuals 
            conn.Open()
            ' Same TYPE prefixes as List, so this query returns the same rows as the grid.
            If ToolStripComboBox3.Text = "INCOME" Then
                Type1 = "left(TYPE,3)='INC'"
            ElseIf ToolStripComboBox3.Text = "COS" Then
                Type1 = "left(TYPE,3)='COS'"
            ElseIf ToolStripComboBox3.Text = "EMPLOYMENT" Then
                Type1 = "left(TYPE,3)='OVE'"
            ElseIf ToolStripComboBox3.Text = "OVERHEADS" Then
                Type1 = "left(TYPE,3)='OVH'"
            End If
            ' Fields 0 to 3 are TYPE, ACCT, CC and ACCTName, and 4 to 15 are last year's months;
            ' TSBYPER follows from 16, then Ref. The loops below treat fields 16 to 87 as six
            ' 12-month blocks for plan years 1 to 6, and i - 12 in the first block reaches last
            ' year's months.
            SQL = "SELECT TYPE,ACCT,CC,ACCTName,LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12," & TSBYPER & ",Ref FROM " & Tbl & " WHERE (" & Type1 & ") and CC like ? Order by ACCT,CC;"
            da = New OleDbDataAdapter(SQL, conn)
            da.SelectCommand.Parameters.AddWithValue("?", If(CC, ""))
            ' The builder generates the UPDATE command from this select, and da.Update uses it to
            ' write the edited rows.
            Dim cb As New OleDbCommandBuilder(da)
            da.Fill(ds, "MyData")
            dt = ds.Tables("MyData")
            RowCnt = 0
            ' Data rows are paired with grid rows by position. This holds because both queries
            ' share the same WHERE and ORDER BY, and the combo handlers reload the grid whenever
            ' CC or category changes.
            For Each row In dt.Rows
                If ss.ActiveSheet.Cells(RowCnt, 0).Text = "True" Then
                    ' The year-1 months are rewritten only when the start year is 1.
                    If ToolStripComboBox2.Text = 1 Then
                        ' Only months after Period are rewritten; with Period 4 the loop runs over
                        ' fields 20 to 27 (months 5 to 12), and fields 16 to 19 keep their values.
                        ' This block has no balancing last month.
                        For i = Period + 16 To 27
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 8).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 7).Text
                            ' A blank or zero previous-year total gives a fraction of 0, so
                            ' "Spread as Prev Yr" produces zero months instead of dividing by
                            ' zero.
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            ' A blank target total sets every month of the block to 0.
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    ' For example, a shown income total of 1200 gives -100 per
                                    ' month.
                                    row(i) = -Math.Round(Vartext / 12, 0)
                                Else
                                    ' For example, last year's month of 90 with totals 1200
                                    ' against 1000 gives a fraction of 1.2, so the month becomes
                                    ' 108.
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        Next
                    End If
                    ' Year 2 months are rebuilt when the start year is 1 or 2, comparing the text
                    ' as a number.
                    If ToolStripComboBox2.Text < 3 Then
                        For i = 28 To 39
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 9).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 8).Text
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                ' The last month takes the remainder so that the twelve months add
                                ' up exactly to the year total despite rounding. An even spread of
                                ' 1000 gives 83 for eleven months (913) and 87 for month 12; for
                                ' income it gives -1000 - (-913) = -87. With a fraction of 0,
                                ' months 1 to 11 are zero and month 12 holds the whole total.
                                If i = 39 Then
                                    row(i) = -Vartext - row(28) - row(29) - row(30) - row(31) - row(32) - row(33) - row(34) - row(35) - row(36) - row(37) - row(38)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = -Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            Else
                                If i = 39 Then
                                    row(i) = Vartext - row(28) - row(29) - row(30) - row(31) - row(32) - row(33) - row(34) - row(35) - row(36) - row(37) - row(38)

                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Year 3 is always rebuilt: its total comes from column 10 and the previous
                    ' year's from column 9, with the same spread and balancing rules.
                    For i = 40 To 51
                        Vartext = ss.ActiveSheet.Cells(RowCnt, 10).Text
                        Vartext1 = ss.ActiveSheet.Cells(RowCnt, 9).Text
                        If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                            fraction = 0
                        Else
                            fraction = CDbl(Vartext) / CDbl(Vartext1)
                        End If
                        If Vartext = "" Then
                            row(i) = 0
                        ElseIf Strings.Left(row(0), 3) = "INC" Then
                            If i = 51 Then
                                row(i) = -Vartext - row(40) - row(41) - row(42) - row(43) - row(44) - row(45) - row(46) - row(47) - row(48) - row(49) - row(50)
                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = -Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        Else
                            If i = 51 Then

                                row(i) = Vartext - row(40) - row(41) - row(42) - row(43) - row(44) - row(45) - row(46) - row(47) - row(48) - row(49) - row(50)

                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        End If
                    Next

                    ' Year 4: column 11 over column 10.
                    For i = 52 To 63
                        Vartext = ss.ActiveSheet.Cells(RowCnt, 11).Text
                        Vartext1 = ss.ActiveSheet.Cells(RowCnt, 10).Text
                        If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                            fraction = 0
                        Else
                            fraction = CDbl(Vartext) / CDbl(Vartext1)
                        End If
                        If Vartext = "" Then
                            row(i) = 0
                        ElseIf Strings.Left(row(0), 3) = "INC" Then
                            If i = 63 Then
                                row(i) = -Vartext - row(52) - row(53) - row(54) - row(55) - row(56) - row(57) - row(58) - row(59) - row(60) - row(61) - row(62)
                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = -Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        Else
                            If i = 63 Then
                                row(i) = Vartext - row(52) - row(53) - row(54) - row(55) - row(56) - row(57) - row(58) - row(59) - row(60) - row(61) - row(62)

                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        End If
                    Next

                    ' Year 5: column 12 over column 11.
                    For i = 64 To 75
                        Vartext = ss.ActiveSheet.Cells(RowCnt, 12).Text
                        Vartext1 = ss.ActiveSheet.Cells(RowCnt, 11).Text
                        If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                            fraction = 0
                        Else
                            fraction = CDbl(Vartext) / CDbl(Vartext1)
                        End If
                        If Vartext = "" Then
                            row(i) = 0
                        ElseIf Strings.Left(row(0), 3) = "INC" Then
                            If i = 75 Then
                                row(i) = -Vartext - row(64) - row(65) - row(66) - row(67) - row(68) - row(69) - row(70) - row(71) - row(72) - row(73) - row(74)
                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = -Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        Else
                            If i = 75 Then
                                row(i) = Vartext - row(64) - row(65) - row(66) - row(67) - row(68) - row(69) - row(70) - row(71) - row(72) - row(73) - row(74)

                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        End If
                    Next

                    ' Year 6: column 13 over column 12; fields 76 to 87 form the last block of
                    ' this query.
                    For i = 76 To 87
                        Vartext = ss.ActiveSheet.Cells(RowCnt, 13).Text
                        Vartext1 = ss.ActiveSheet.Cells(RowCnt, 12).Text
                        If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                            fraction = 0
                        Else
                            fraction = CDbl(Vartext) / CDbl(Vartext1)
                        End If
                        If Vartext = "" Then
                            row(i) = 0
                        ElseIf Strings.Left(row(0), 3) = "INC" Then
                            If i = 87 Then
                                row(i) = -Vartext - row(76) - row(77) - row(78) - row(79) - row(80) - row(81) - row(82) - row(83) - row(84) - row(85) - row(86)
                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = -Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        Else
                            If i = 87 Then
                                row(i) = Vartext - row(76) - row(77) - row(78) - row(79) - row(80) - row(81) - row(82) - row(83) - row(84) - row(85) - row(86)

                            Else
                                If ToolStripComboBox4.SelectedIndex = 0 Then
                                    row(i) = Math.Round(Vartext / 12, 0)
                                Else
                                    row(i) = Math.Round(row(i - 12) * fraction, 0)
                                End If
                            End If
                        End If
                    Next
                End If
                RowCnt += 1
            Next
            ' The first pass is saved before the ten-year query runs, so the FCT6 months that
            ' query reads already reflect this click.
            da.Update(ds, "MyData")
            ' Clearing the table means the next click's Fill into the same named table starts
            ' empty, keeping row positions aligned with grid rows.
            dt.Clear()

            If Yrsfwd > 6 Then
                ' Fields 4 to 15 are FCT6 months, then 16 to 27 FCT7 through 52 to 63 FCT10, then
                ' Ref at 64. Year 7 scaling reaches back via i - 12 to the FCT6 months saved in
                ' the first pass.
                SQL = "SELECT TYPE,ACCT,CC,ACCTName,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12,FCT7_1,FCT7_2,FCT7_3,FCT7_4,FCT7_5,FCT7_6,FCT7_7,FCT7_8,FCT7_9,FCT7_10,FCT7_11,FCT7_12,FCT8_1,FCT8_2,FCT8_3,FCT8_4,FCT8_5,FCT8_6,FCT8_7,FCT8_8,FCT8_9,FCT8_10,FCT8_11,FCT8_12,FCT9_1,FCT9_2,FCT9_3,FCT9_4,FCT9_5,FCT9_6,FCT9_7,FCT9_8,FCT9_9,FCT9_10,FCT9_11,FCT9_12,FCT10_1,FCT10_2,FCT10_3,FCT10_4,FCT10_5,FCT10_6,FCT10_7,FCT10_8,FCT10_9,FCT10_10,FCT10_11,FCT10_12,Ref FROM " & Tbl & " WHERE (" & Type1 & ") and CC like ? Order by ACCT,CC;"
                da = New OleDbDataAdapter(SQL, conn)
                da.SelectCommand.Parameters.AddWithValue("?", If(CC, ""))
                Dim cb1 As New OleDbCommandBuilder(da)
                da.Fill(ds, "MyData1")
                dt = ds.Tables("MyData1")
                RowCnt = 0
                For Each row In dt.Rows
                    If ss.ActiveSheet.Cells(RowCnt, 0).Text = "True" Then
                        ' Year 7: column 14 over column 13.
                        For i = 16 To 27
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 14).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 13).Text
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                If i = 27 Then
                                    row(i) = -Vartext - row(16) - row(17) - row(18) - row(19) - row(20) - row(21) - row(22) - row(23) - row(24) - row(25) - row(26)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = -Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            Else
                                If i = 27 Then
                                    row(i) = Vartext - row(16) - row(17) - row(18) - row(19) - row(20) - row(21) - row(22) - row(23) - row(24) - row(25) - row(26)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            End If
                        Next
                        ' Year 8: column 15 over column 14.
                        For i = 28 To 39
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 15).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 14).Text
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                If i = 39 Then
                                    row(i) = -Vartext - row(28) - row(29) - row(30) - row(31) - row(32) - row(33) - row(34) - row(35) - row(36) - row(37) - row(38)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = -Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            Else
                                If i = 39 Then
                                    row(i) = Vartext - row(28) - row(29) - row(30) - row(31) - row(32) - row(33) - row(34) - row(35) - row(36) - row(37) - row(38)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            End If
                        Next
                        ' Year 9: column 16 over column 15.
                        For i = 40 To 51
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 16).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 15).Text
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                If i = 51 Then
                                    row(i) = -Vartext - row(40) - row(41) - row(42) - row(43) - row(44) - row(45) - row(46) - row(47) - row(48) - row(49) - row(50)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = -Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            Else
                                If i = 51 Then
                                    row(i) = Vartext - row(40) - row(41) - row(42) - row(43) - row(44) - row(45) - row(46) - row(47) - row(48) - row(49) - row(50)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            End If
                        Next
                        ' Year 10: column 17 over column 16.
                        For i = 52 To 63
                            Vartext = ss.ActiveSheet.Cells(RowCnt, 17).Text
                            Vartext1 = ss.ActiveSheet.Cells(RowCnt, 16).Text
                            If Vartext = "" OrElse Vartext1 = "" OrElse Vartext1 = 0 Then
                                fraction = 0
                            Else
                                fraction = CDbl(Vartext) / CDbl(Vartext1)
                            End If
                            If Vartext = "" Then
                                row(i) = 0
                            ElseIf Strings.Left(row(0), 3) = "INC" Then
                                If i = 63 Then
                                    row(i) = -Vartext - row(52) - row(53) - row(54) - row(55) - row(56) - row(57) - row(58) - row(59) - row(60) - row(61) - row(62)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = -Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            Else
                                If i = 63 Then
                                    row(i) = Vartext - row(52) - row(53) - row(54) - row(55) - row(56) - row(57) - row(58) - row(59) - row(60) - row(61) - row(62)
                                Else
                                    If ToolStripComboBox4.SelectedIndex = 0 Then
                                        row(i) = Math.Round(Vartext / 12, 0)
                                    Else
                                        row(i) = Math.Round(row(i - 12) * fraction, 0)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    RowCnt += 1
                Next
                da.Update(ds, "MyData1")
                dt.Clear()
            End If
            conn.Close()
        End Using
        ' The message appears after both passes.
        MsgBox("Data saved")
    End Sub

    ''' <summary>
    ''' Setting Text to True stores "True", which is the value the rate and save loops test.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        For i = 0 To ss.ActiveSheet.Rows.Count - 1
            ss.ActiveSheet.Cells(i, 0).Text = True
        Next
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        For i = 0 To ss.ActiveSheet.Rows.Count - 1
            ss.ActiveSheet.Cells(i, 0).Text = False
        Next
    End Sub

    ''' <summary>
    ''' Reloads the grid for the new category once Load has finished.
    ''' </summary>
    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Loading = False Then List()
    End Sub

    ''' <summary>
    ''' Enables the rate boxes for the years the rate button recomputes: start year 1 enables boxes
    ''' 1 and 2, start year 2 only box 2, start year 3 neither. It then reloads so the locked
    ''' columns follow the new start year.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Loading = False Then
            If ToolStripComboBox2.Text = 2 Then
                ToolStripTextBox1.Enabled = False
                ToolStripTextBox2.Enabled = True
            ElseIf ToolStripComboBox2.Text = 3 Then
                ToolStripTextBox1.Enabled = False
                ToolStripTextBox2.Enabled = False
            Else
                ToolStripTextBox1.Enabled = True
                ToolStripTextBox2.Enabled = True
            End If
            List()
        End If
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading = False Then
            ' CC becomes the selected dictionary value, the code, not the display text.
            CC = ToolStripComboBox1.ComboBox.SelectedValue
            ' Takes up to 20 characters after the first "-", so "100-Sales" gives "Sales". With no
            ' dash, InStr returns 0 and the text is taken from position 1.
            CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
            ' Matches the "~A" suffix that Load puts on names ending "~-1".
            If Strings.Right(ToolStripComboBox1.ComboBox.Text, 2) = "~A" Then
                ADJCC = True
            Else
                ADJCC = False
            End If
            ' The caption "5YrPlanRpt" means the tool view is showing, so the grid is reloaded;
            ' otherwise the report is rebuilt for the new cost centre.
            If ToolStripButton5.Text = "5YrPlanRpt" Then
                List()
                Exit Sub
            End If
            Call PlanRpt()
        End If
    End Sub

    '========= 5 Year Plan Report
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' The caption names the view the button switches to. Entering the report view disables the
        ' rate and save buttons, since the grid no longer has the tool layout they index into.
        If ToolStripButton5.Text = "5YrPlanRpt" Then
            ToolStripButton5.Text = "5YrPlanTool"
            ToolStripButton3.Enabled = False
            ToolStripButton4.Enabled = False
            ' Reset clears the previous view's layout before the other view builds its own.
            ss.Reset()
            Call PlanRpt()
            Exit Sub
        End If
        ToolStripButton5.Text = "5YrPlanRpt"
        ToolStripButton3.Enabled = True
        ToolStripButton4.Enabled = True
        ss.Reset()
        List()
    End Sub

    ''' <summary>
    ''' Builds the report layout: three header rows holding the company, the cost-centre name and
    ''' year labels, then Invx + 4 columns with column 0 hidden, column 1 for row labels and one
    ''' column per year. With Invx 10 there are 14 columns, the last header being FCT-Yr10 at index
    ''' 13.
    ''' </summary>
    Sub PlanRpt()
        ss.ActiveSheet.ColumnHeader.RowCount = 3
        ss.ActiveSheet.Columns.Count = Invx + 4
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(1).Width = 400
        ss.ActiveSheet.Columns(0).Visible = False
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Plan"
        ss.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Prior Yr"
        ss.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Last Year"
        ss.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "CY-Yr1"
        ss.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "FCT-Yr2"
        ss.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "FCT-Yr3"
        ss.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "FCT-Yr4"
        ss.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "FCT-Yr5"
        ss.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "FCT-Yr6"
        ss.ActiveSheet.ColumnHeader.Rows(2).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        If Yrsfwd > 6 Then
            ss.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "FCT-Yr7"
            ss.ActiveSheet.ColumnHeader.Cells(2, 11).Text = "FCT-Yr8"
            ss.ActiveSheet.ColumnHeader.Cells(2, 12).Text = "FCT-Yr9"
            ss.ActiveSheet.ColumnHeader.Cells(2, 13).Text = "FCT-Yr10"
            ' Each year is the sum of its twelve monthly columns under an alias. The first five
            ' years are written out inline and later years come from the FCT*TOT expressions;
            ' ten-year mode adds FCT7 to FCT10.
            fld = "Sum(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) AS [PYACT], Sum(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) AS [LYACT],Sum(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) AS [CYFCT], Sum(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) AS [FCT2], Sum(FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12) AS [FCT3], Sum(" & FCT4TOT & ") AS [FCT4], Sum(" & FCT5TOT & ") AS [FCT5], Sum(" & FCT6TOT & ") AS [FCT6], Sum(" & FCT7TOT & ") AS [FCT7], Sum(" & FCT8TOT & ") AS [FCT8], Sum(" & FCT9TOT & ") AS [FCT9], Sum(" & FCT10TOT & ") AS [FCT10]"
        Else
            fld = "Sum(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) AS [PYACT], Sum(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) AS [LYACT],Sum(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) AS [CYFCT], Sum(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) AS [FCT2], Sum(FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12) AS [FCT3], Sum(" & FCT4TOT & ") AS [FCT4], Sum(" & FCT5TOT & ") AS [FCT5], Sum(" & FCT6TOT & ") AS [FCT6]"
        End If
        Call PLStatFormat(ss, fld, 0)
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        Dim strHelpFile As String
        ' The help file is looked for in \torriRen on the drive the program runs from, for example
        ' D:\torriRen\torriRen.chm when the program is on D:.
        strHelpFile = System.IO.Path.Combine(Microsoft.VisualBasic.Left(System.Windows.Forms.Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        ' Opens topic 5Plan.htm inside the compiled help file, owned by the parent form.
        Help.ShowHelp(Me.ParentForm, strHelpFile, HelpNavigator.Topic, "5Plan.htm")
    End Sub

End Class
