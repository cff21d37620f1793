' Builds and shows spreadsheet reports on one form, either from a fixed multi-section workbook
' (PL, BS, FF, CF) or from a custom or generated workbook, as chosen by Main.Rptsect. Load fills
' two tool-strip lists from the database and Main. StatRpt or Openxls then opens the workbook,
' sizes and hides rows and columns from control values kept in its top rows and left columns,
' writes headings, and hands the sheet to RefreshRpt2, RefreshRpt3 or RefreshRpt4. Changing either
' list rewrites Main fields and repeats that path. For CF, WCBals, TradeDebtors and TradeCreditors
' append per-account rows below XLSLAST, and their drill buttons pass row fields back to Main.
' Order matters: CheckRptsection must set the XLS fields before CheckRptFormat, and TradeDebtors
' sets zRow for TradeCreditors.
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports System.Data.OleDb

Public Class FrmStatRpt
    ''' <summary>
    ''' Section boundary rows read by CheckRptsection from the workbook's control cells, truncated
    ''' to whole numbers but stored as strings. Later code does arithmetic on them through VB's
    ''' implicit conversion, so XLSBS1 "60" gives 58 in CInt(XLSBS1 - 2). They only match the open
    ''' sheet after CheckRptsection has run on it, although ToolStripButton1 re-reads XLSCF1 itself.
    ''' </summary>
    Private XLSLAST As String
    Private XLSBS1 As String
    Private XLSFF1 As String
    Private XLSFF2 As String
    Private XLSCF1 As String
    Private XLSCF2 As String
    Dim SQL As String
    ''' <summary>
    ''' Shared counters used by many methods, so a called method can change a caller's i or j. z is
    ''' the heading row for SetPeriodNames but a character offset inside TradeDebtors and
    ''' TradeCreditors. Rowcnt is the next output row in the breakdowns, and zRow is where
    ''' TradeDebtors tells TradeCreditors to start.
    ''' </summary>
    Dim i, j, z, zRow, Rowcnt As Integer

    ''' <summary>
    ''' Number cell type applied to value ranges, set up once in Load: no decimals, thousands
    ''' separators, and limits of plus or minus 9,999,999,999,999.
    ''' </summary>
    ReadOnly dbct As New NumberCellType
    ''' <summary>
    ''' Drill button that CFDetail places in column 0 of breakdown rows; its clicks arrive in
    ''' SS_ButtonClicked.
    ''' </summary>
    ReadOnly btn As New ButtonCellType
    ReadOnly txtcell As New TextCellType
    ''' <summary>
    ''' Border that CheckRptFormat puts on columns 7, 12 and 17 of the CustPL, PLVar and PLDet
    ''' sheets in MgtAccts mode.
    ''' </summary>
    ReadOnly bord As New FarPoint.Win.LineBorder(Color.Black, 1, False, False, True, False)
    ''' <summary>
    ''' True from the middle of Load until the form is activated. Both list handlers test it, so the
    ''' selections Load makes do not start a second report build.
    ''' </summary>
    Dim Loading As Boolean
    ''' <summary>
    ''' Scratch text for reader values that are rewritten or split.
    ''' </summary>
    Dim vartext As String

    Private Sub FrmStatRpt_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Activated follows Load, so clearing the flag here arms the list handlers only after Load
        ' has set their first selections.
        Loading = False
    End Sub

    ''' <summary>
    ''' Configures the shared cell types, fills both tool-strip lists, selects the entries that
    ''' match Main, and builds the first report. Loading stays True throughout so that the
    ''' selections do not rebuild it.
    ''' </summary>
    Private Sub FrmStatRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With dbct
            .ShowSeparator = True
            .DecimalPlaces = 0
            .MaximumValue = 9999999999999.0#
            .MinimumValue = -9999999999999.0#
        End With
        ' Plain push button showing ">" normally and "...>." while pressed, with a three-pixel
        ' shadow.
        With btn
            .ButtonColor = Color.Cyan
            .DarkColor = Color.DarkCyan
            .LightColor = Color.AliceBlue
            .TwoState = False
            .Text = ">"
            .TextDown = "...>."
            .ShadowSize = 3
        End With
        Loading = True
        ' Defaults used when Main has no choice yet. VB's "=" treats a Nothing string as empty, so
        ' an empty value is replaced as well.
        If Main.CC = Nothing Then Main.CC = "______"
        If Main.CCentName = Nothing Then Main.CCentName = "Consolidated"
        If Main.TS = Nothing Then Main.TS = "CYFCT"
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            Dim keypair As New Dictionary(Of String, String)
            ' Main.CCSQLStr supplies the list: column 0 becomes the value and column 1 the display
            ' text. The text is rewritten so that "~-1" reads "~A" and "~0" is dropped; for
            ' example, "X~-1" shows as "X~A", and the ComboBox1 handler later treats a trailing
            ' "~A" as Main.ADJCC. Texts are dictionary keys, so two rows that end up with the same
            ' text make Add throw.
            SQL = Main.CCSQLStr
            Dim cmd1 As OleDbCommand = New OleDbCommand(SQL, conn)
            Dim sdr1 As OleDbDataReader = cmd1.ExecuteReader
            While sdr1.Read
                vartext = Replace(CStr(sdr1(1)), "~-1", "~A")
                vartext = Replace(vartext, "~0", "")
                keypair.Add(vartext, CStr(sdr1(0)))
            End While
            sdr1.Close()
            ' A bound dictionary exposes each pair as Key and Value, hence these member names.
            ' Selecting Main.CC matches it against the column-0 values.
            ToolStripComboBox1.ComboBox.DataSource = New BindingSource(keypair, Nothing)
            ToolStripComboBox1.ComboBox.DisplayMember = "Key"
            ToolStripComboBox1.ComboBox.ValueMember = "Value"
            ToolStripComboBox1.ComboBox.SelectedValue = Main.CC
        End Using
        ' Item order fixes the indices used below: 0 CYFCT, 1 NYFCT, 2 FYFCT, then FCT4 to FCT10
        ' only as far as Main.Yrsfwd allows, then LYACT, PYACT, CYBUD, CYBUD2, then MgtAccts
        ' unless Main.PlanMode. 5YrPlan is added only outside the CF/Period 0 case.
        ToolStripComboBox2.Items.Add("CurrentYr(CYFCT)")
        ToolStripComboBox2.Items.Add("ForecastYr2(NYFCT)")
        ToolStripComboBox2.Items.Add("ForecastYr3(FYFCT)")
        If Main.Yrsfwd > 3 Then ToolStripComboBox2.Items.Add("ForecastYr4(FCT4)")
        If Main.Yrsfwd > 4 Then ToolStripComboBox2.Items.Add("ForecastYr5(FCT5)")
        If Main.Yrsfwd > 5 Then ToolStripComboBox2.Items.Add("ForecastYr6(FCT6)")
        If Main.Yrsfwd > 6 Then
            ToolStripComboBox2.Items.Add("ForecastYr7(FCT7)")
            ToolStripComboBox2.Items.Add("ForecastYr8(FCT8)")
            ToolStripComboBox2.Items.Add("ForecastYr9(FCT9)")
            ToolStripComboBox2.Items.Add("ForecastYr10(FCT10)")
        End If
        ToolStripComboBox2.Items.Add("LastYr(LYACT)")
        ToolStripComboBox2.Items.Add("PriorYr(PYACT)")
        ToolStripComboBox2.Items.Add("Budget(CYBUD)")
        ToolStripComboBox2.Items.Add("Budget2(CYBUD2)")
        If Main.PlanMode = False Then
            ToolStripComboBox2.Items.Add("MgtAccts")
        End If
        ' For CF or Period 0, the current Main.TS picks the item. Forecast years have fixed
        ' positions. LYACT is taken as index Main.Invx, with PYACT, CYBUD and CYBUD2 at +1, +2 and
        ' +3, in the order they were added. Any other series falls back to index 0.
        If Main.Rptsect = "CF" Or Main.Period = 0 Then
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
                ToolStripComboBox2.SelectedIndex = 0
            End If
        Else
            ' Outside that case 5YrPlan is appended last. Plan mode selects index 0; otherwise the
            ' index is Yrsfwd + 4. For example, with Yrsfwd 3 the list is the three forecast
            ' years, LYACT, PYACT, CYBUD, CYBUD2, MgtAccts, 5YrPlan, so index 7 is MgtAccts.
            ToolStripComboBox2.Items.Add("5YrPlan")
            If Main.PlanMode = True Then
                ToolStripComboBox2.SelectedIndex = 0
            Else
                ToolStripComboBox2.SelectedIndex = CInt(Main.Yrsfwd + 4)
            End If
        End If
        ' The help button and the CFDetail breakdown button are only shown for the CF section.
        If Main.Rptsect = "CF" Then
            ToolStripButton5.Visible = True
            ToolStripButton11.Visible = True
        End If
        ' The four fixed sections come from one workbook through StatRpt; any other Rptsect opens
        ' its own workbook through Openxls. Both list handlers repeat this dispatch.
        If Main.Rptsect = "PL" Or Main.Rptsect = "BS" Or Main.Rptsect = "CF" Or Main.Rptsect = "FF" Then
            StatRpt()
        Else
            Openxls()
        End If
    End Sub
    ''' <summary>
    ''' Opens the workbook for a non-fixed section and prepares each sheet in turn: sizes it from
    ''' control cells, writes heading cells, optionally generates and saves a layout, then refreshes
    ''' it. PLVar and PLDet share PLVar.xlsx and need a nonzero Main.Period. Anything else opens
    ''' Main.File1 from ProPath\Custom\ followed by Dbsource without ".mdb"; for example, "Plan.mdb"
    ''' gives the folder Custom\Plan. That case also shows the row, column and save buttons.
    ''' </summary>
    Public Sub Openxls()
        If Main.Rptsect = "PLVar" Or Main.Rptsect = "PLDet" Then
            If Main.Period = 0 Then
                MsgBox("This report not available when Period = 0")
                Exit Sub
            End If
            SS.ActiveSheet.OpenExcel(Main.ProPath & "\PLVar.xlsx", 0)
        Else
            SS.OpenExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1)
            ToolStripButton6.Visible = True
            ToolStripButton7.Visible = True
            ToolStripButton8.Visible = True
            ToolStripButton9.Visible = True
            ToolStripButton10.Visible = True
            ToolStripButton12.Visible = True
            SS.AllowDragFill = True
        End If
        SS.EditModeReplace = True
        Dim b, sh As Integer
        ' The four generated layouts are built on sheet 0 only; other workbooks process every
        ' sheet.
        If Main.Action1 = "StatPL" Or Main.Action1 = "MgtAcctPL" Or Main.Action1 = "SalesForecast" Or Main.Action1 = "OverheadForecast" Then
            b = 0
        Else
            b = SS.Sheets.Count - 1
        End If
        ' The sheet counter is local: z is a class field that CheckRptFormat and SetPeriodNames
        ' use as the heading row, so it cannot also count the sheets.
        For sh = 0 To b
            SS.ActiveSheetIndex = sh
            SS.ActiveSheet.Protect = False
            SS.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
            ' Control cells (3,1) and (4,1) hold the wanted column and row counts, truncated with
            ' Int. An empty cell gives 100 columns or 500 rows, a value of 5 or less gives 10, and
            ' anything larger is used as is, so 37.6 in (4,1) gives 37 rows. The minimum of 10
            ' first keeps those control cells inside the sheet before they are read.
            If SS.ActiveSheet.Columns.Count < 10 Then SS.ActiveSheet.Columns.Count = 10
            If SS.ActiveSheet.Rows.Count < 10 Then SS.ActiveSheet.Rows.Count = 10
            If SS.ActiveSheet.Cells(3, 1).Value = Nothing Then
                SS.ActiveSheet.Columns.Count = 100
            ElseIf Int(SS.ActiveSheet.Cells(3, 1).Value) > 5 Then
                SS.ActiveSheet.Columns.Count = CInt(Int(SS.ActiveSheet.Cells(3, 1).Value))
            Else
                SS.ActiveSheet.Columns.Count = 10
            End If
            If SS.ActiveSheet.Cells(4, 1).Value = Nothing Then
                SS.ActiveSheet.Rows.Count = 500
            ElseIf Int(SS.ActiveSheet.Cells(4, 1).Value) > 5 Then
                SS.ActiveSheet.Rows.Count = CInt(Int(SS.ActiveSheet.Cells(4, 1).Value))
            Else
                SS.ActiveSheet.Rows.Count = 10
            End If
            ' Unless control cell (2,3) holds "N", the heading cells are filled from Main. (2,3)
            ' itself is then overwritten with Main.DeptName, so it stays non-"N" on later passes.
            If SS.ActiveSheet.Cells(2, 3).Value <> "N" Then
                SS.ActiveSheet.Cells(2, 4).Text = Main.CC
                SS.ActiveSheet.Cells(2, 3).Text = Main.DeptName
                SS.ActiveSheet.Cells(2, 7).Text = Main.Company
                SS.ActiveSheet.Cells(2, 8).Text = Main.DeptName
                SS.ActiveSheet.Cells(3, 7).Text = Main.CCentName
            End If
            ' Counts of exactly 500 rows or 100 columns, which the empty-cell defaults above
            ' produce, raise a note about the size limit.
            If Main.Rptsect <> "PLVar" And Main.Rptsect <> "PLDet" Then
                If SS.ActiveSheet.Rows.Count = 500 And SS.ActiveSheet.Columns.Count = 100 Then
                    MsgBox("Use Excel Add-in if you need to load/save more than 500 rows and 100 columns")
                ElseIf SS.ActiveSheet.Rows.Count = 500 Then
                    MsgBox("Use Excel Add-in if you need to save more than 500 rows")
                ElseIf SS.ActiveSheet.Columns.Count = 100 Then
                    MsgBox("Use Excel Add-in if you need to save more than 100 Columns")
                End If
            End If
            ' Each generating action lays its rows onto the freshly sized sheet and writes the
            ' workbook back over Main.File1 with formulas kept. The next open therefore reads the
            ' new layout and the size cells the generator set.
            If Main.Action1 = "StatPL" Then
                TempStatPL()
                SS.SaveExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1, ExcelSaveFlags.NoFlagsSet)
            ElseIf Main.Action1 = "MgtAcctPL" Then
                TempMgtAcctPL()
                SS.SaveExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1, ExcelSaveFlags.NoFlagsSet)
            ElseIf Main.Action1 = "SalesForecast" Then
                TempSalesForecast()
                SS.SaveExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1, ExcelSaveFlags.NoFlagsSet)
            ElseIf Main.Action1 = "OverheadForecast" Then
                TempOverheadForecast()
                SS.SaveExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1, ExcelSaveFlags.NoFlagsSet)
            End If

            ' Sheets flagged "EXPAND" in (2,1), and the CustPL, PLVar and PLDet sections, refresh
            ' through RefreshRpt3, or through RefreshRpt4 for PLDet with column 6 widened to 140.
            ' Those three sections are first reshaped by CheckRptFormat, which depends on
            ' Main.Action1 and Main.TS. Action1 "RefreshnSave" refreshes and then calls Savetodb;
            ' any other case runs RefreshRpt2 alone.
            If SS.ActiveSheet.Cells(2, 1).Text = "EXPAND" Or Main.Rptsect = "CustPL" Or Main.Rptsect = "PLVar" Or Main.Rptsect = "PLDet" Then
                If Main.Rptsect = "CustPL" Or Main.Rptsect = "PLVar" Or Main.Rptsect = "PLDet" Then
                    ToolStripButton4.Visible = False
                    CheckRptFormat()
                End If
                If Main.Rptsect = "PLDet" Then
                    SS.ActiveSheet.Columns(6).Width = 140
                    RefreshRpt4(SS)
                Else
                    RefreshRpt3(SS)
                End If
            ElseIf Main.Action1 = "RefreshnSave" Then
                RefreshRpt2(SS)
                Savetodb(SS)
                MsgBox("RefreshnSave Complete")
            Else
                RefreshRpt2(SS)
            End If
            ' Rows 0–1 and columns 0–5 carry control values and markers, so they are hidden after
            ' processing; ToolStripButton1 shows them again.
            For i = 0 To 1 : SS.ActiveSheet.SetRowVisible(i, False) : Next
            For i = 0 To 5 : SS.ActiveSheet.SetColumnVisible(i, False) : Next
        Next sh
        SS.ActiveSheetIndex = 0
    End Sub
    ''' <summary>
    ''' Reloads the fixed multi-section workbook into the active sheet and prepares it for
    ''' Main.Rptsect. The period goes into (1,0) and (2,8), and Main's CC, company and name go into
    ''' the heading cells. CheckRptsection then reads the row markers and trims rows, and
    ''' CheckRptFormat needs those markers for its heading rows, so the two calls must stay in this
    ''' order. After RefreshRpt2 the sheet is protected.
    ''' </summary>
    Public Sub StatRpt()
        SS.ActiveSheet.OpenExcel(Main.ProPath & "\quabeRixPLStat-8.3.xls", 0)
        SS.ActiveSheet.Cells(1, 0).Text = Main.Period
        SS.ActiveSheet.Cells(2, 8).Text = Main.Period
        SS.ActiveSheet.Cells(2, 4).Text = Main.CC
        SS.ActiveSheet.Cells(2, 7).Text = Main.Company
        SS.ActiveSheet.Cells(3, 7).Text = Main.CCentName
        SS.ActiveSheet.RowHeaderVisible = False
        SS.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        For i = 0 To 1 : SS.ActiveSheet.SetRowVisible(i, False) : Next
        For i = 0 To 6 : SS.ActiveSheet.SetColumnVisible(i, False) : Next
        CheckRptsection()
        CheckRptFormat()
        RefreshRpt2(SS)
        SS.ActiveSheet.Protect = True
        ' For CYFCT with a nonzero period, columns 9 to Period + 8 are shaded on every row,
        ' because month m sits in column 8 + m. For example, Period 3 shades columns 9–11.
        If Main.Period <> 0 And Main.TS = "CYFCT" Then SS.ActiveSheet.Cells(0, 9, SS.ActiveSheet.RowCount - 1, CInt(Main.Period + 8)).BackColor = Color.BlanchedAlmond
    End Sub

    ''' <summary>
    ''' Reads the section boundaries from control cells (2,1) to (4,2), then leaves only the chosen
    ''' section. PL keeps XLSBS1 - 2 rows, for example 58 when XLSBS1 is 60. BS cuts at XLSFF1 - 2
    ''' rows and hides rows 2 to XLSBS1 - 2. FF keeps XLSLAST rows but hides rows 2 to XLSFF1 - 2
    ''' and XLSFF2 onward. CF hides rows 1 to XLSCF1 - 2 and eight rows at fixed offsets from XLSCF2
    ''' and XLSCF1, then WCBals appends its breakdown below XLSLAST.
    ''' </summary>
    Public Sub CheckRptsection()
        XLSLAST = CStr(Int(SS.ActiveSheet.Cells(2, 2).Text))
        XLSBS1 = CStr(Int(SS.ActiveSheet.Cells(2, 1).Text))
        XLSFF1 = CStr(Int(SS.ActiveSheet.Cells(3, 1).Text))
        XLSCF1 = CStr(Int(SS.ActiveSheet.Cells(4, 1).Text))
        XLSFF2 = CStr(Int(SS.ActiveSheet.Cells(3, 2).Text))
        XLSCF2 = CStr(Int(SS.ActiveSheet.Cells(4, 2).Text))
        If Main.Rptsect = "PL" Then
            SS.ActiveSheet.Rows.Count = CInt(XLSBS1 - 2)
        ElseIf Main.Rptsect = "BS" Then
            SS.ActiveSheet.Rows.Count = CInt(XLSFF1 - 2)
            For i = 2 To CInt(XLSBS1 - 2)
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Main.Rptsect = "FF" Then
            SS.ActiveSheet.Rows.Count = CInt(XLSLAST)
            For i = 2 To CInt(XLSFF1 - 2)
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
            For i = CInt(XLSFF2) To CInt(XLSLAST - 1)
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Main.Rptsect = "CF" Then
            SS.ActiveSheet.Rows.Count = CInt(XLSLAST)
            For i = 1 To CInt(XLSCF1 - 2)
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2 + 7), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2 + 8), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2 - 1), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2 + 2), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF2 + 3), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF1 + 4), False)
            SS.ActiveSheet.SetRowVisible(CInt(XLSCF1 + 5), False)
            WCBals()
        End If
    End Sub
    ''' <summary>
    ''' Shapes the columns and writes month headings for the current Main.Action1 and Main.TS.
    ''' Action1 "MgtAccts" or "5YrPlan", copied from the series list's text, removes blocks of
    ''' columns and returns at once without headings. Otherwise each section gets a column count and
    ''' a heading row z for SetPeriodNames: CF labels rows XLSCF1 + 1, XLSBS1 + 1 and 4; FF labels
    ''' XLSFF1 + 1; BS labels XLSBS1 + 1 with "BF" in column 8; any other section labels row 4.
    ''' </summary>
    Public Sub CheckRptFormat()
        If Main.Action1 = "MgtAccts" Then
            If Main.Rptsect = "BS" Then
                SS.ActiveSheet.Columns.Remove(53, 3)
            End If
            ' In MgtAccts mode, FF and CF hide columns 8–46 and stop at 56 columns. CustPL, PLVar
            ' and PLDet drop 14 columns from column 8, keep 23, and border columns 7, 12 and 17.
            ' Other sections drop 39 columns from column 8 and keep 17.
            If Main.Rptsect = "FF" Or Main.Rptsect = "CF" Then
                For i = 8 To 46
                    SS.ActiveSheet.SetColumnVisible(i, False)
                Next
                SS.ActiveSheet.Columns.Count = 56
            ElseIf Strings.Left(Main.Rptsect, 6) = "CustPL" Or Main.Rptsect = "PLVar" Or Main.Rptsect = "PLDet" Then ' Added to Accomodate the Varience spreadsheet
                SS.ActiveSheet.Columns.Remove(8, 14)
                SS.ActiveSheet.Columns.Count = 23
                SS.ActiveSheet.Columns(7).Border = bord
                SS.ActiveSheet.Columns(12).Border = bord
                SS.ActiveSheet.Columns(17).Border = bord
            Else
                SS.ActiveSheet.Columns.Remove(8, 39)
                SS.ActiveSheet.Columns.Count = 17
            End If
            Exit Sub
        ElseIf Main.Action1 = "5YrPlan" Then
            ' 5YrPlan removes a section-specific block starting at column 8 and fixes the count;
            ' the custom P&L sheets also widen columns 8–15 to 120.
            If Strings.Left(Main.Rptsect, 6) = "CustPL" Or Strings.Left(Main.Rptsect, 5) = "PLVar" Or Main.Rptsect = "PLDet" Then ' Added to Accomodate the Varience spreadsheet
                SS.ActiveSheet.Columns.Remove(8, 29)
                SS.ActiveSheet.Columns.Count = 16
                For i = 8 To 15
                    SS.ActiveSheet.Columns(i).Width = 120
                Next
            ElseIf Main.Rptsect = "BS" Then
                SS.ActiveSheet.Columns.Remove(8, 58)
                SS.ActiveSheet.Columns.Count = 16
            ElseIf Main.Rptsect = "FF" Then
                SS.ActiveSheet.Columns.Remove(8, 51)
                SS.ActiveSheet.Columns.Count = 24
            Else
                SS.ActiveSheet.Columns.Remove(8, 51)
                SS.ActiveSheet.Columns.Count = 16
            End If
            Exit Sub
        ElseIf Main.Rptsect = "CF" Then
            SS.ActiveSheet.SetColumnVisible(8, False)
            SS.ActiveSheet.Columns.Count = 22
            z = CInt(XLSCF1 + 1)
            SS.ActiveSheet.Cells(z, 21).Text = "Total"
            SetPeriodNames()
            z = CInt(XLSBS1 + 1)
            SetPeriodNames()
            z = 4
            SetPeriodNames()
        ElseIf Main.Rptsect = "FF" Then
            SS.ActiveSheet.SetColumnVisible(8, False)
            SS.ActiveSheet.Columns.Count = 22
            z = CInt(XLSFF1 + 1)
            SS.ActiveSheet.Cells(z, 21).Text = "Total"
            SetPeriodNames()
        ElseIf Main.Rptsect = "BS" Then
            SS.ActiveSheet.Columns.Count = 21
            z = CInt(XLSBS1 + 1)
            SS.ActiveSheet.Cells(z, 8).Text = "BF"
            SetPeriodNames()
        Else
            SS.ActiveSheet.SetColumnVisible(8, False)
            SS.ActiveSheet.Columns.Count = 22
            z = 4
            SS.ActiveSheet.Cells(z, 21).Text = "Total"
            SetPeriodNames()
        End If

        ' Month columns 8–20 take width Main.Colw and total column 21 takes five more. BS is
        ' skipped because its 21 columns end at column 20.
        If Main.Rptsect <> "BS" Then
            SS.ActiveSheet.Columns(21).Width = CSng(Main.Colw + 5)
            SS.ActiveSheet.Cells(z, 21).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        End If
        For i = 1 To 13
            SS.ActiveSheet.Columns(i + 7).Width = CSng(Main.Colw)
        Next

        ' Row 0 names the series field behind each value column: column 8 holds month 12 of the
        ' previous series, and columns 9–20 hold months 1–12 of Main.TS. For example, NYFCT gives
        ' CYFCT_12, then NYFCT_1 to NYFCT_12. This is the same series_month pattern the NL queries
        ' below select by. PYACT puts "Vatable" in column 8 instead.
        If Main.TS = "NYFCT" Then
            SS.ActiveSheet.Cells(0, 8).Text = "CYFCT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "NYFCT_" & i.ToString
            Next
        ElseIf Main.TS = "FYFCT" Then
            SS.ActiveSheet.Cells(0, 8).Text = "NYFCT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FYFCT_" & i.ToString
            Next
        ElseIf Main.TS = "FCT4" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FYFCT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT4_" & i.ToString
            Next
        ElseIf Main.TS = "FCT5" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT4_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT5_" & i.ToString
            Next
        ElseIf Main.TS = "FCT6" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT5_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT6_" & i.ToString
            Next
        ElseIf Main.TS = "FCT7" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT6_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT7_" & i.ToString
            Next
        ElseIf Main.TS = "FCT8" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT7_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT8_" & i.ToString
            Next
        ElseIf Main.TS = "FCT9" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT8_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT9_" & i.ToString
            Next
        ElseIf Main.TS = "FCT10" Then
            SS.ActiveSheet.Cells(0, 8).Text = "FCT9_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "FCT10_" & i.ToString
            Next
        ElseIf Main.TS = "CYFCT" Then
            SS.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "CYFCT_" & i.ToString
            Next
        ElseIf Main.TS = "CYBUD" Then
            SS.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "CYBUD_" & i.ToString
            Next
        ElseIf Main.TS = "CYBUD2" Then
            SS.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "CYBUD2_" & i.ToString
            Next
        ElseIf Main.TS = "LYACT" Then
            SS.ActiveSheet.Cells(0, 8).Text = "PYACT_12"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "LYACT_" & i.ToString
            Next
        ElseIf Main.TS = "PYACT" Then
            SS.ActiveSheet.Cells(0, 8).Text = "Vatable"
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, 8 + i).Text = "PYACT_" & i.ToString
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes twelve bold text headings into row z, columns 9–20, so callers must set z first.
    ''' Forecast series take labels from Main.Periods at an offset of 12 per year (CYFCT 0, NYFCT
    ''' 12, up to FCT10 108), so FYFCT month 1 reads Periods(25). Any other series shows its own
    ''' key, for example LYACT_3.
    ''' </summary>
    Public Sub SetPeriodNames()
        For i = 1 To 12
            SS.ActiveSheet.Cells(z, 8 + i).CellType = txtcell
            If Main.TS = "CYFCT" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i)
            ElseIf Main.TS = "NYFCT" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 12)
            ElseIf Main.TS = "FYFCT" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 24)
            ElseIf Main.TS = "FCT4" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 36)
            ElseIf Main.TS = "FCT5" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 48)
            ElseIf Main.TS = "FCT6" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 60)
            ElseIf Main.TS = "FCT7" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 72)
            ElseIf Main.TS = "FCT8" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 84)
            ElseIf Main.TS = "FCT9" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 96)
            ElseIf Main.TS = "FCT10" Then
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.Periods(i + 108)
            Else
                SS.ActiveSheet.Cells(z, 8 + i).Text = Main.TS & "_" & i.ToString
            End If
            SS.ActiveSheet.Cells(z, 8 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
    End Sub
    ''' <summary>
    ''' Maps the chosen text back to the key in its brackets and stores the whole text in
    ''' Main.Action1, which is how CheckRptFormat sees "MgtAccts" or "5YrPlan"; those two leave
    ''' Main.TS unchanged. The report is then rebuilt through the same dispatch as Load, but only
    ''' once Loading is False.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Loading = False Then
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
            Main.Action1 = ToolStripComboBox2.Text
            If Main.Rptsect = "PL" Or Main.Rptsect = "BS" Or Main.Rptsect = "CF" Or Main.Rptsect = "FF" Then
                StatRpt()
            Else
                Openxls()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the entry's value in Main.CC and up to 20 characters after the first "-" of its text
    ''' in Main.CCentName, so "101-North" gives "North". With no "-", InStr returns 0 and the text
    ''' is taken from its start. Text ending in "~A", which Load makes from "~-1", sets Main.ADJCC.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading = False Then
            Main.CC = CStr(ToolStripComboBox1.ComboBox.SelectedValue)
            Main.CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
            If Strings.Right(ToolStripComboBox1.ComboBox.Text, 2) = "~A" Then
                Main.ADJCC = True
            Else
                Main.ADJCC = False
            End If

            If Main.Rptsect = "PL" Or Main.Rptsect = "BS" Or Main.Rptsect = "CF" Or Main.Rptsect = "FF" Then
                StatRpt()
            Else
                Openxls()
            End If
        End If

        ' These heading writes and the RefreshRpt2 call sit outside the Loading check, so they
        ' also run during Load. EXPAND sheets are skipped here because Openxls refreshes them
        ' through RefreshRpt3.
        If SS.ActiveSheet.Cells(2, 3).Value <> "N" Then
            SS.ActiveSheet.Cells(2, 4).Text = Main.CC
            SS.ActiveSheet.Cells(2, 3).Text = Main.DeptName
            SS.ActiveSheet.Cells(2, 7).Text = Main.Company
            SS.ActiveSheet.Cells(3, 7).Text = Main.CCentName
        End If
        If SS.ActiveSheet.Cells(2, 1).Text <> "EXPAND" Then RefreshRpt2(SS)
    End Sub
    ''' <summary>
    ''' Uses the button's own text as its state, switching between showing the hidden control rows
    ''' and columns with lettered headers and hiding them again. For CF it also re-reads XLSCF1 from
    ''' (4,1) and toggles rows 1 to XLSCF1 - 2, the rows CheckRptsection hides.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If ToolStripButton1.Text = "Show Instructions" Then
            SS.ActiveSheet.RowHeaderVisible = True
            SS.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Letters
            ToolStripButton1.Text = "Hide Instructions"
            For i = 0 To 5 : SS.ActiveSheet.SetColumnVisible(i, True) : Next
            For i = 0 To 1 : SS.ActiveSheet.SetRowVisible(i, True) : Next
            If Main.Rptsect = "CF" Then
                XLSCF1 = CStr(Int(SS.ActiveSheet.Cells(4, 1).Text))
                For i = 1 To CInt(XLSCF1 - 2) : SS.ActiveSheet.SetRowVisible(i, True) : Next
            End If
        Else
            SS.ActiveSheet.RowHeaderVisible = False
            SS.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
            ToolStripButton1.Text = "Show Instructions"
            For i = 0 To 5 : SS.ActiveSheet.SetColumnVisible(i, False) : Next
            For i = 0 To 1 : SS.ActiveSheet.SetRowVisible(i, False) : Next
            If Main.Rptsect = "CF" Then
                XLSCF1 = CStr(Int(SS.ActiveSheet.Cells(4, 1).Text))
                For i = 1 To CInt(XLSCF1 - 2) : SS.ActiveSheet.SetRowVisible(i, False) : Next
            End If
        End If
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Savexlsx(SaveFileDialog1, SS)
    End Sub
    ''' <summary>
    ''' Generates a sales and cost-of-sales layout on the active sheet: heading cells, CYFCT_1 to
    ''' CYFCT_12 keys in row 0 columns 8–19, one row per INC account from row 5 with a total, then
    ''' one row per COS account with a total. Each account row has markers in columns 0 and 5, the
    ''' account in column 1, the CC in column 4 and the name in column 7. No values are written
    ''' here.
    ''' </summary>
    Public Sub TempSalesForecast()
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            SS.ActiveSheet.Cells(2, 7).Text = Main.Company
            SS.ActiveSheet.Cells(3, 7).Text = "Consolidated"
            SS.ActiveSheet.Cells(4, 7).Text = "Sales and COS Forecast"
            SS.ActiveSheet.Cells(2, 7, 4, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, i + 7).Text = "CYFCT_" & i.ToString
            Next

            SQL = "Select ACCT,ACCTName,CC from NL where CC like ? and Left(TYPE,3) = 'INC' Order by ACCT;"
            Dim cmd As New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr As OleDbDataReader = cmd.ExecuteReader
            ' With no INC rows, i is not reset and keeps 13 from the heading loop, so the total
            ' lands on row 14.
            If (sdr.HasRows) Then
                i = 4
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "INEG"
                    SS.ActiveSheet.Cells(i, 1).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 2).Text = ""
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Text = CStr(sdr(2))
                    SS.ActiveSheet.Cells(i, 5).Text = "ENEG"
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(1))
                End While
            End If
            sdr.Close()

            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Total Sales"
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' The total sums back to row 5 in R1C1 terms. For example, accounts in rows 5–7 put
            ' the total on row 8, and R[-3] reaches row 5.
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + 5) & "]C)"
            Next
            i += 1
            ' z is the spacer row after the sales total, so the COS total sums from the row above
            ' it back to z + 1. For example, z 9 and accounts on rows 10–11 put the total on row
            ' 12 with R[-2].
            z = i
            SQL = "Select ACCT,ACCTName,CC from NL where CC like ? and Left(TYPE,3) = 'COS' Order by ACCT;"
            Dim cmd1 As New OleDbCommand(SQL, conn)
            cmd1.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            sdr = cmd1.ExecuteReader
            If (sdr.HasRows) Then
                While sdr.Read
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "I"
                    SS.ActiveSheet.Cells(i, 1).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 2).Text = ""
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Text = CStr(sdr(2))
                    SS.ActiveSheet.Cells(i, 5).Text = "E"
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(1))
                End While
            End If
            sdr.Close()
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Total Cost of Sales"
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + z + 1) & "]C)"
            Next
            ' Size cells record 20 columns and i + 1 rows, which Openxls reads on the next open.
            ' Number formatting covers rows 5 to the last total in columns 8–19.
            SS.ActiveSheet.Cells(3, 1).Value = 20
            SS.ActiveSheet.Cells(4, 1).Value = i + 1
            SS.ActiveSheet.Cells(5, 8, i, 19).CellType = dbct
            conn.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Same layout as TempSalesForecast for OVH accounts only, with "I" and "E" markers and a
    ''' single Total Overheads row. The connection is closed before the total is written, because
    ''' the remaining steps only touch the sheet.
    ''' </summary>
    Public Sub TempOverheadForecast()
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            SS.ActiveSheet.Cells(2, 7).Text = Main.Company
            SS.ActiveSheet.Cells(3, 7).Text = "Consolidated"
            SS.ActiveSheet.Cells(4, 7).Text = "Overhead Forecast"
            SS.ActiveSheet.Cells(2, 7, 4, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For i = 1 To 12
                SS.ActiveSheet.Cells(0, i + 7).Text = "CYFCT_" & i.ToString
            Next

            SQL = "Select ACCT,ACCTName,CC from NL where CC like ? and Left(TYPE,3) = 'OVH' Order by ACCT;"
            Dim cmd As New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr As OleDbDataReader = cmd.ExecuteReader
            If (sdr.HasRows) Then
                i = 4
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "I"
                    SS.ActiveSheet.Cells(i, 1).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 2).Text = ""
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Text = CStr(sdr(2))
                    SS.ActiveSheet.Cells(i, 5).Text = "E"
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(1))
                End While
            End If
            sdr.Close()
            conn.Close()
        End Using
        i += 1
        SS.ActiveSheet.Cells(i, 7).Text = "Total Overheads"
        SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For j = 1 To 12
            SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + 4) & "]C)"
        Next
        SS.ActiveSheet.Cells(3, 1).Value = 20
        SS.ActiveSheet.Cells(4, 1).Value = i + 1
        SS.ActiveSheet.Cells(5, 8, i, 19).CellType = dbct
    End Sub
    ''' <summary>
    ''' Generates a management P&amp;L on up to 200 rows. Income, cost of sales, overheads, and then
    ''' interest, XCT, tax and dividends each get one row per distinct group, followed by formula
    ''' rows for totals and profit lines. Group rows carry the group in columns 2 and 7, and in
    ''' column 4 the formula R3C5, which is the cell at index (2,4) that Openxls fills with Main.CC.
    ''' Finally the sheet is cut to the last row and the size cells are set.
    ''' </summary>
    Public Sub TempMgtAcctPL()
        SS.ActiveSheet.Rows.Count = 200
        SS.ActiveSheet.Cells(2, 7).Text = Main.Company
        SS.ActiveSheet.Cells(3, 7).Text = "Consolidated"
        SS.ActiveSheet.Cells(4, 7).Text = "Management Accounts P&L Account"
        SS.ActiveSheet.Cells(2, 7, 4, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To 12
            SS.ActiveSheet.Cells(0, i + 7).Text = "CYFCT_" & i.ToString
        Next
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            ' The grouping column is spliced into every query through a, so all four queries group
            ' and label by the same field.
            Dim a = "ACCTGP0"
            SQL = "Select DistinctRow " & a & ",Left(TYPE,1),ACCTGP from NL where CC like ? and left(type,3)='INC' group by " & a & ",Left(TYPE,1),ACCTGP Order by left(type,1),ACCTGP;"
            Dim cmd = New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr = cmd.ExecuteReader
            If sdr.HasRows Then
                i = 4
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "INEG"
                    SS.ActiveSheet.Cells(i, 1).Text = ""
                    SS.ActiveSheet.Cells(i, 2).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Formula = "R3C5"
                End While
            End If
            sdr.Close()
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Total Sales"
            Dim INCRow = i
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + 4) & "]C)"
            Next
            '   Cost of Sales
            z = i + 1
            SQL = "Select DistinctRow " & a & ",Left(TYPE,1),ACCTGP from NL where CC like ? and left(type,1)='C' group by " & a & ",Left(TYPE,1),ACCTGP Order by left(type,1),ACCTGP;"
            Dim cmd1 = New OleDbCommand(SQL, conn)
            cmd1.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            sdr = cmd1.ExecuteReader
            If sdr.HasRows Then
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "I"
                    SS.ActiveSheet.Cells(i, 1).Text = ""
                    SS.ActiveSheet.Cells(i, 2).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Formula = "R3C5"
                End While
            End If
            sdr.Close()
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Total COS"
            Dim COSRow = i
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' Total COS sums from the row after Total Sales, and Gross Profit subtracts it from
            ' Total Sales. For example, INCRow 8, COS rows 9–10 and COSRow 11 put Gross Profit on
            ' row 12 as R[-4]C-R[-1]C.
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + INCRow + 1) & "]C)"
            Next
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Gross Profit"
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "R[" & CStr(-i + INCRow) & "]C-R[-1]C"
            Next
            '   Overheads
            z = i + 1
            SQL = "Select DistinctRow " & a & ",Left(TYPE,1),ACCTGP from NL where CC like ? and (left(type,1)='O' or left(type,3)='DEP') group by " & a & ",Left(TYPE,1),ACCTGP Order by left(type,1),ACCTGP;"
            Dim cmd2 = New OleDbCommand(SQL, conn)
            cmd2.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            sdr = cmd2.ExecuteReader
            If sdr.HasRows Then
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "I"
                    SS.ActiveSheet.Cells(i, 1).Text = ""
                    SS.ActiveSheet.Cells(i, 2).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Formula = "R3C5"
                End While
            End If
            sdr.Close()
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Total Overheads"
            Dim OHDRow = i
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' Overhead rows start two rows after COSRow, past Gross Profit, so their total sums
            ' back to COSRow + 2. Operating Profit is Gross Profit (COSRow + 1) less Total
            ' Overheads.
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "sum(R[-1]C:R[" & CStr(-i + COSRow + 2) & "]C)"
            Next
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Operating Profit"
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "R[" & CStr(-i + COSRow + 1) & "]C-R[-1]C"
            Next
            '   Finally Interest expense interest received and Taxation  (XCT, DIV)
            SQL = "Select DistinctRow " & a & ",Left(TYPE,1),ACCTGP from NL where CC like ? and (left(type,3)='INT' or left(type,3)='XCT' or left(type,3)='TAX' or left(type,3)='DIV') group by " & a & ",Left(TYPE,1),ACCTGP Order by left(type,1),ACCTGP;"
            Dim cmd4 = New OleDbCommand(SQL, conn)
            cmd4.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            sdr = cmd4.ExecuteReader
            If sdr.HasRows Then
                While sdr.Read()
                    i += 1
                    SS.ActiveSheet.Cells(i, 0).Text = "I"
                    SS.ActiveSheet.Cells(i, 1).Text = ""
                    SS.ActiveSheet.Cells(i, 2).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 7).Text = CStr(sdr(0))
                    SS.ActiveSheet.Cells(i, 3).Text = ""
                    SS.ActiveSheet.Cells(i, 4).Formula = "R3C5"
                End While
            End If
            sdr.Close()
            i += 1
            SS.ActiveSheet.Cells(i, 7).Text = "Net Profit"
            SS.ActiveSheet.Cells(i, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' Net Profit is Operating Profit (OHDRow + 1) less the rows from OHDRow + 2 onward.
            ' For example, OHDRow 16 and rows 18–19 put Net Profit on row 20 as
            ' R[-3]C-sum(R[-1]C:R[-2]C).
            For j = 1 To 12
                SS.ActiveSheet.Cells(i, j + 7).Formula = "R[" & CStr(-i + OHDRow + 1) & "]C-sum(R[-1]C:R[" & CStr(-i + OHDRow + 2) & "]C)"
            Next
            SS.ActiveSheet.Cells(3, 1).Value = 20
            SS.ActiveSheet.Rows.Count = i + 1
            SS.ActiveSheet.Cells(4, 1).Value = i + 1
            SS.ActiveSheet.Cells(5, 8, i, 19).CellType = dbct
            conn.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a fixed P&amp;L in rows 5–18, giving each distinct three-letter TYPE prefix found in
    ''' NL its own row: INC 5, COS 6, OVE 8, OVH 9, DEP 11, INT 13, TAX 15, DIV 17. Each row carries
    ''' the prefix in column 3 and Main.CC in column 4. Other prefixes set i to 0 and write nothing,
    ''' and rows for prefixes absent from NL stay blank. Both size cells are set to 20.
    ''' </summary>
    Public Sub TempStatPL()
        SS.ActiveSheet.Cells(2, 7).Text = Main.Company
        SS.ActiveSheet.Cells(3, 7).Text = "Consolidated"
        SS.ActiveSheet.Cells(4, 7).Text = "Statutory Accounts Format P&L Account"
        SS.ActiveSheet.Cells(2, 7, 4, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To 12
            SS.ActiveSheet.Cells(0, i + 7).Text = "CYFCT_" & i.ToString
        Next
        SQL = "Select DistinctRow Left(TYPE,3) from NL where CC like ? group by Left(TYPE,3);"
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            Dim cmd = New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr2 = cmd.ExecuteReader
            If sdr2.HasRows Then
                While sdr2.Read()
                    If sdr2(0) = "INC" Then
                        i = 5
                        SS.ActiveSheet.Cells(i, 7).Text = "Turnover"
                    ElseIf sdr2(0) = "COS" Then
                        i = 6
                        SS.ActiveSheet.Cells(i, 7).Text = "Cost of Sales"
                    ElseIf sdr2(0) = "OVE" Then
                        i = 8
                        SS.ActiveSheet.Cells(i, 7).Text = "Staff Costs"
                    ElseIf sdr2(0) = "OVH" Then
                        i = 9
                        SS.ActiveSheet.Cells(i, 7).Text = "Other Overheads"
                    ElseIf sdr2(0) = "DEP" Then
                        i = 11
                        SS.ActiveSheet.Cells(i, 7).Text = "Depreciation"
                    ElseIf sdr2(0) = "INT" Then
                        i = 13
                        SS.ActiveSheet.Cells(i, 7).Text = "Interest"
                    ElseIf sdr2(0) = "TAX" Then
                        i = 15
                        SS.ActiveSheet.Cells(i, 7).Text = "Taxation"
                    ElseIf sdr2(0) = "DIV" Then
                        i = 17
                        SS.ActiveSheet.Cells(i, 7).Text = "Dividends"
                    Else
                        i = 0
                    End If

                    If i = 5 Or i = 6 Or i = 8 Or i = 9 Or i = 11 Or i = 13 Or i = 15 Or i = 17 Then
                        If i = 5 Then SS.ActiveSheet.Cells(i, 0).Text = "INEG" Else SS.ActiveSheet.Cells(i, 0).Text = "I"
                        SS.ActiveSheet.Cells(i, 1).Text = ""
                        SS.ActiveSheet.Cells(i, 2).Text = ""
                        SS.ActiveSheet.Cells(i, 3).Text = CStr(sdr2(0))
                        SS.ActiveSheet.Cells(i, 4).Text = Main.CC
                    End If
                End While
            End If
            conn.Close()
        End Using
        '   Finally sub Totals
        SS.ActiveSheet.Cells(7, 7).Text = "Gross Profit"
        SS.ActiveSheet.Cells(10, 7).Text = "EBITDA"
        SS.ActiveSheet.Cells(12, 7).Text = "EBIT(Operating Profit)"
        SS.ActiveSheet.Cells(14, 7).Text = "Profit before Tax"
        SS.ActiveSheet.Cells(16, 7).Text = "Profit after Tax"
        SS.ActiveSheet.Cells(18, 7).Text = "Retained Profit"

        ' Each subtotal subtracts the rows above it: Gross Profit (7) is 5 − 6, EBITDA (10) is 7 −
        ' 8 − 9, EBIT (12) is 10 − 11, and rows 14, 16 and 18 each take the two rows above. A
        ' missing type therefore leaves a blank cell in the chain.
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(7, n + 7).Formula = "R[-2]C-R[-1]C"
        Next
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(10, n + 7).Formula = "R[-3]C-R[-2]C-R[-1]C"
        Next
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(12, n + 7).Formula = "R[-2]C-R[-1]C"
        Next
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(14, n + 7).Formula = "R[-2]C-R[-1]C"
        Next
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(16, n + 7).Formula = "R[-2]C-R[-1]C"
        Next
        For n As Integer = 1 To 12
            SS.ActiveSheet.Cells(18, n + 7).Formula = "R[-2]C-R[-1]C"
        Next
        SS.ActiveSheet.Cells(5, 8, 18, 19).CellType = dbct
        SS.ActiveSheet.Cells(3, 1).Value = 20
        SS.ActiveSheet.Cells(4, 1).Value = 20
    End Sub
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Stores the sheet through Savetodb; CFDetail hides this button once breakdown rows have
        ' been added.
        Savetodb(SS)
    End Sub
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        If Main.Rptsect = "CF" Then
            Dim fp As String
            ' The help file is looked for in \torriRen on the drive the executable runs from, for
            ' example D:\torriRen\torriRen.chm.
            fp = Path.Combine(Strings.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
            Help.ShowHelp(Me.ParentForm, fp, HelpNavigator.Topic, "cashflow.htm")
        End If
    End Sub

    ''' <summary>
    ''' Shows the sum of the selection, using the last cell of column 0 as a hidden scratch cell
    ''' with white text and an R1C1 sum whose offsets reach the selected range. For example, with
    ''' 500 rows, a selection starting at row 10, column 9 gives R[-489]C[9]. The result goes to
    ''' ToolStripLabel3, and the top-left cell's formula, read back in A1 style, goes to
    ''' ToolStripLabel4. On Error Resume Next skips any step that fails.
    ''' </summary>
    Private Sub ss_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles SS.SelectionChanged
        On Error Resume Next
        SS.ActiveSheet.Cells(SS.ActiveSheet.Rows.Count - 1, 0).CellType = dbct
        SS.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.R1C1
        SS.ActiveSheet.Cells(SS.ActiveSheet.Rows.Count - 1, 0).Formula = "sum(R[" & CStr(0 - SS.ActiveSheet.Rows.Count + 1 + e.Range.Row) & "]C[" & CStr(e.Range.Column) & "]:R[" & CStr(0 - SS.ActiveSheet.Rows.Count + 1 + e.Range.Row + e.Range.RowCount - 1) & "]C[" & CStr(e.Range.Column + e.Range.ColumnCount - 1) & "])"
        SS.ActiveSheet.Cells(SS.ActiveSheet.Rows.Count - 1, 0).ForeColor = Color.White
        ToolStripLabel3.Text = SS.ActiveSheet.Cells(SS.ActiveSheet.Rows.Count - 1, 0).Text
        SS.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.A1
        ToolStripLabel4.Text = "Formula: " & SS.ActiveSheet.Cells(e.Range.Row, e.Range.Column).Formula
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        RefreshRpt2(SS)
    End Sub
    ''' <summary>
    ''' Appends a payments breakdown starting at zRow, which TradeDebtors sets, so this must run
    ''' after TradeDebtors. Each COS, OVH or XCT account, apart from 1DISP and two Meth1 values,
    ''' gets a row of markers and a value per month worked out from its monthly amounts and the day
    ''' counts in vd. A bold total row follows, and the sheet is cut just below it.
    ''' </summary>
    Public Sub TradeCreditors()
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            Dim start(17) As Double
            Dim vd(13) As Double
            Dim vv() As String
            Dim Onloading(14), offloading(14) As Object
            Dim fp, npy As Integer : Dim testTS As String
            testTS = "NYFCT"
            ' Here z is the starting character of this year's block in the 216-character day
            ' string, 36 characters (twelve three-digit entries) per year: CYFCT 1, NYFCT 37,
            ' FYFCT 73, FCT4 109. npy and fp pick the previous and current INV columns, bfTS the
            ' series read for the earlier months 9–12, and testTS the following series' month 1.
            If Main.TS = "CYFCT" Then
                z = 1
                fp = 1
                npy = fp
                Main.bfTS = "LYACT"
                testTS = "NYFCT"
            ElseIf Main.TS = "NYFCT" Then
                z = 37
                fp = 2
                npy = fp - 1
                Main.bfTS = "CYFCT"
                testTS = "FYFCT"
            ElseIf Main.TS = "FYFCT" Then
                z = 73
                fp = 3
                npy = fp - 1
                Main.bfTS = "NYFCT"
                testTS = "FCT4"
            ElseIf Main.TS = "FCT4" Then
                z = 109
                fp = 4
                npy = fp - 1
                Main.bfTS = "FYFCT"
                testTS = "FCT5"
            Else
                ' fp is the year number after FCT. Example: FCT5 gives fp 5, z 145, bfTS FCT4
                ' and testTS FCT6.
                fp = CInt(Mid(Main.TS, 4))
                z = 36 * (fp - 1) + 1
                npy = fp - 1
                Main.bfTS = "FCT" & fp - 1
                testTS = "FCT" & fp + 1
            End If
            ' Reader columns: 0 ACCT, 1 CC;ACCT:ACCTName, 2 CDAYS, 3 ASS1, 4 ASS2, 5 TYPE, 6
            ' METH1, 7 WHOLD, 8 INV npy, 9 INV fp, 10–13 bfTS months 9–12, 14–25 Main.TS months
            ' 1–12, 26 testTS month 1, 27 MAPACCT, 28 CCName. Series names and Main.VER are
            ' spliced into the text; only the CC filter is a parameter.
            SQL = "Select ACCT, CC & ';' & ACCT & ':' & ACCTName as Name, CDAYS, ASS1, ASS2, TYPE, METH1, WHOLD, INV" & npy & ", INV" & fp & ", " & Main.bfTS & "_9, " & Main.bfTS & "_10, " & Main.bfTS & "_11, " & Main.bfTS & "_12, " & Main.TS & "_1, " & Main.TS & "_2, " & Main.TS & "_3, " & Main.TS & "_4, " & Main.TS & "_5, " & Main.TS & "_6, " & Main.TS & "_7, " & Main.TS & "_8, " & Main.TS & "_9, " & Main.TS & "_10, " & Main.TS & "_11, " & Main.TS & "_12, " & testTS & "_1, MAPACCT, CCName from NL" & Main.VER & " WHERE (left(TYPE,3)='OVH' or left(TYPE,3)='COS' or left(TYPE,3)='XCT') and ACCT<>'1DISP' and Meth1 <> 'PROVISION' and METH1<>'EMPLOY' and CC like ? order by ACCT;"
            Dim cmd1 As New OleDbCommand(SQL, conn)
            cmd1.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr As OleDbDataReader = cmd1.ExecuteReader
            For i = 0 To 16 : start(i) = 0.0# : Next
            For i = 0 To 13 : Onloading(i) = 0 : offloading(i) = 0 : Next
            SS.ActiveSheet.Cells(zRow - 1, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Cells(zRow - 1, 7).Text = "Creditor Payments by NL Account:"
            Rowcnt = zRow
            While sdr.Read()
                ' CCName becomes the row's note unless it is "0"; SS_ButtonClicked reads it back
                ' as Main.Accbs.
                If sdr(28) <> "0" Then
                    SS.ActiveSheet.Cells(Rowcnt, 0).Note = CStr(sdr(28))
                End If
                ' Columns 1–3 take ACCT, TYPE and METH1, which SS_ButtonClicked reads as Main.Acc,
                ' Main.Type1 and Main.Meth. Column 6 shows ASS1 × Main.VATPC / 100, and column 5
                ' shows ASS2.
                SS.ActiveSheet.Cells(Rowcnt, 1).Text = CStr(sdr(0))
                SS.ActiveSheet.Cells(Rowcnt, 2).Text = CStr(sdr(5))
                SS.ActiveSheet.Cells(Rowcnt, 3).Text = CStr(sdr(6))
                SS.ActiveSheet.Cells(Rowcnt, 7).Text = CStr(sdr(1))
                SS.ActiveSheet.Cells(Rowcnt, 6).Text = CStr(sdr(3) * Main.VATPC / 100)
                SS.ActiveSheet.Cells(Rowcnt, 5).Text = CStr(sdr(4))
                SS.ActiveSheet.Cells(Rowcnt, 4).Text = "Default Days"
                ' A 216-character CDAYS holds three-digit day counts: month j is read from
                ' position 3(j − 1) + z, and vd(0), the month before, from position 34 for CYFCT
                ' or z − 3 otherwise. For example, NYFCT reads vd(0) from 34–36, vd(1) from 37–39
                ' and vd(12) from 70–72. Any other CDAYS uses ASS2 for all thirteen entries, or 0
                ' when ASS2 is null or zero.
                If Len(Trim(CStr(sdr(2) & ""))) = 216 Then
                    SS.ActiveSheet.Cells(Rowcnt, 4).Text = "Days by mnth"
                    If Main.TS = "CYFCT" Then
                        vd(0) = CDbl(Mid(CStr(sdr(2)), 34, 3))
                    Else
                        vd(0) = CDbl(Mid(CStr(sdr(2)), z - 3, 3))
                    End If
                    For j = 1 To 12
                        If Not IsDBNull(sdr(2)) And sdr(2) <> "0" And sdr(2) <> 0 Then
                            vd(j) = CDbl(Mid(CStr(sdr(2)), 3 * (j - 1) + z, 3))
                        Else
                            vd(j) = 0
                        End If
                    Next
                Else
                    For j = 0 To 12
                        If Not IsDBNull(sdr(4)) And sdr(4) <> 0 Then
                            vd(j) = CDbl(sdr(4))
                        Else
                            vd(j) = 0
                        End If
                    Next
                End If
                ' start holds 17 monthly amounts: 0–3 the earlier months 9–12, 4–15 this year's
                ' months 1–12, and 16 the next series' month 1. ACCRUE and STOCK accounts whose
                ' INV fp text has exactly 11 commas (12 values) take 4–15 from it and 0–3 from
                ' values 9–12 of INV npy, which are zeroed for CYFCT. All other accounts read
                ' reader columns 10–26 directly.
                If ((sdr(6) = "ACCRUE" Or Strings.Left(CStr(sdr(6)), 5) = "STOCK") AndAlso Not IsDBNull(sdr(9)) AndAlso Len(sdr(9)) - Len(sdr(9).Replace(",", "")) = 11) Then
                    vartext = sdr(9)
                    vv = vartext.Split(",")
                    For i = 4 To 15
                        start(i) = CDbl(vv(i - 4))
                    Next
                    vartext = sdr(8)
                    vv = vartext.Split(",")
                    For i = 0 To 3
                        start(i) = CDbl(vv(i + 8))
                    Next
                    If Main.TS = "CYFCT" Then
                        start(0) = 0
                        start(1) = 0
                        start(2) = 0
                        start(3) = 0
                    End If
                Else
                    For i = 0 To 16 : start(i) = CDbl(sdr(i + 10)) : Next
                End If
                ' Onloading(i) is the negative amount still held at the end of month i, where 0 is
                ' the month before, found by walking back in 30-day steps. Under 31 days takes a
                ' share of the month; 31–60 takes the month plus a share of the one before; 61–90
                ' takes two months plus a share; beyond that, three months scaled by days / 90.
                ' For example, 900 this month, 600 before and 45 days give −(900 + 600 × 15 / 30)
                ' = −1200. Main.Mnth1days forces the simple share for month 1.
                For i = 0 To 12
                    If i = 1 And Main.Mnth1days = True Then
                        Onloading(i) = -start(i + 3) * vd(i) / 30
                    ElseIf vd(i) < 31 Then
                        Onloading(i) = -start(i + 3) * vd(i) / 30
                    ElseIf vd(i) < 61 Then
                        Onloading(i) = -(start(i + 3) + start(i + 2) * (vd(i) - 30.0#) / 30)
                    ElseIf vd(i) < 91 Then
                        Onloading(i) = -(start(i + 3) + start(i + 2) + start(i + 1) * (vd(i) - 60.0#) / 30)
                    Else
                        Onloading(i) = -(start(i + 3) + start(i + 2) + start(i + 1)) * vd(i) / 90
                    End If
                    ' offloading(i) is the month's amount × Main.VATPC / 100 × ASS1 × (1 − WHOLD).
                    offloading(i) = CDbl(start(i + 3) * Decimal.Divide(Main.VATPC, 100)) * sdr(3) * (1 - sdr(7))
                Next
                Dim l As Integer
                ' For CYFCT only months after Main.Period are written, so Period 3 fills months
                ' 4–12 in columns 12–20; other series fill all twelve months.
                If Main.TS = "CYFCT" Then
                    l = CInt(Main.Period + 1)
                Else
                    l = 1
                End If
                For i = l To 12      'Onloading(14) should be balance at end of year
                    ' Each month's figure is its amount, plus last month's held balance, minus
                    ' this month's held balance (both balances scaled by 1 + VATPC / 100 × ASS1),
                    ' plus offloading. For example, with ASS1 0, amount 900 and Onloading −1000
                    ' then −1200, the figure is 900 + 1000 − 1200 = 700.
                    SS.ActiveSheet.Cells(Rowcnt, i + 8).Text = CStr(-Onloading(i - 1) * (1 + Decimal.Divide(Main.VATPC, 100) * sdr(3)) + start(i + 3) + offloading(i) + Onloading(i) * (1 + Decimal.Divide(Main.VATPC, 100) * sdr(3)))
                Next
                Rowcnt += 1
            End While
            ' A blank row separates the accounts from the total, whose sum runs from R[-2] back to
            ' zRow. For example, zRow 300 and accounts on rows 300–302 put the total on row 304
            ' with R[-4].
            Rowcnt += 1
            conn.Close()
            SS.ActiveSheet.Rows(Rowcnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Cells(Rowcnt, 7).Text = "Total Creditor Payments"
            SS.ActiveSheet.Cells(zRow, 9, Rowcnt, 20).CellType = dbct
            SS.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.R1C1
            For i = 1 To 12
                SS.ActiveSheet.Cells(Rowcnt, i + 8).Formula = "sum(R[-2]C:R[-" & CStr(Rowcnt - zRow) & "]C)"
            Next
            SS.ActiveSheet.Rows.Count = Rowcnt + 1
        End Using
    End Sub
    ''' <summary>
    ''' Builds the receipts breakdown for INC accounts from row XLSLAST + 2, the rows WCBals fills,
    ''' after cutting the sheet to XLSLAST rows and then extending it to 2000. It follows
    ''' TradeCreditors, with the same choice of z, fp, bfTS and testTS and the same reader columns,
    ''' but with DDAYS in place of CDAYS. It orders by MAPACCT then ACCT, splits totals where
    ''' MAPACCT changes, and finally sets zRow for TradeCreditors.
    ''' </summary>
    Public Sub TradeDebtors()
        SS.ActiveSheet.Rows.Count = CInt(XLSLAST)
        SS.ActiveSheet.Rows.Count = 2000
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            Dim Onloading(14), offloading(14) As Object
            Dim start(17), vd(13) As Double
            Dim focacc(14) As Object : Dim vv() As String
            Dim fp, npy, fr, k As Integer : Dim testTS As String
            fr = 0
            k = 4
            testTS = "NYFCT"
            If Main.TS = "CYFCT" Then
                z = 1
                fp = 1
                npy = fp
                Main.bfTS = "LYACT"
                testTS = "NYFCT"
            ElseIf Main.TS = "NYFCT" Then
                z = 37
                fp = 2
                npy = fp - 1
                Main.bfTS = "CYFCT"
                testTS = "FYFCT"
            ElseIf Main.TS = "FYFCT" Then
                z = 73
                fp = 3
                npy = fp - 1
                Main.bfTS = "NYFCT"
                testTS = "FCT4"
            ElseIf Main.TS = "FCT4" Then
                z = 109
                fp = 4
                npy = fp - 1
                Main.bfTS = "FYFCT"
                testTS = "FCT5"
            Else
                fp = CInt(Mid(Main.TS, 4))
                z = 36 * (fp - 1) + 1
                npy = fp - 1
                Main.bfTS = "FCT" & fp - 1
                testTS = "FCT" & fp + 1
            End If
            SQL = "Select ACCT, CC & ';' & ACCT & ':' & ACCTName as Name, DDAYS, ASS1, ASS2, TYPE, METH1, WHOLD, INV" & npy & ", INV" & fp & ", " & Main.bfTS & "_9, " & Main.bfTS & "_10, " & Main.bfTS & "_11, " & Main.bfTS & "_12, " & Main.TS & "_1, " & Main.TS & "_2, " & Main.TS & "_3, " & Main.TS & "_4, " & Main.TS & "_5, " & Main.TS & "_6, " & Main.TS & "_7, " & Main.TS & "_8, " & Main.TS & "_9, " & Main.TS & "_10, " & Main.TS & "_11, " & Main.TS & "_12, " & testTS & "_1, MAPACCT, CCName from NL" & Main.VER & " WHERE left(TYPE,3)='INC' and Meth1 <> 'PROVISION' and CC like ? order by MAPACCT,ACCT;"
            Dim cmd1 As New OleDbCommand(SQL, conn)
            cmd1.Parameters.AddWithValue("@CC", If(Main.CC, ""))

            Dim sdr As OleDbDataReader = cmd1.ExecuteReader
            For i = 0 To 16 : start(i) = 0.0# : Next
            For i = 0 To 13 : Onloading(i) = 0 : offloading(i) = 0 : focacc(i) = 0 : Next
            SS.ActiveSheet.Cells(CInt(XLSLAST + 1), 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Cells(CInt(XLSLAST + 1), 7).Text = "Customer Receipts by NL Account:"
            Rowcnt = CInt(XLSLAST + 2)
            While sdr.Read()
                ' fr holds the previous row's MAPACCT and starts at 0. When a row's MAPACCT
                ' differs, a "Non-Factored" row is inserted first and its index kept in k; if the
                ' value changes more than once, k keeps the last such row.
                If sdr(27) <> fr Then
                    SS.ActiveSheet.Cells(Rowcnt, 7).Text = "Non-Factored"
                    k = Rowcnt
                    Rowcnt += 1
                End If
                If sdr(28) <> "0" Then
                    SS.ActiveSheet.Cells(Rowcnt, 0).Note = CStr(sdr(28))
                End If
                SS.ActiveSheet.Cells(Rowcnt, 1).Text = CStr(sdr(0))
                SS.ActiveSheet.Cells(Rowcnt, 2).Text = CStr(sdr(5))
                SS.ActiveSheet.Cells(Rowcnt, 3).Text = CStr(sdr(6))
                SS.ActiveSheet.Cells(Rowcnt, 7).Text = CStr(sdr(1))
                SS.ActiveSheet.Cells(Rowcnt, 6).Text = CStr(sdr(3) * Main.VATPC / 100)
                SS.ActiveSheet.Cells(Rowcnt, 5).Text = CStr(sdr(4))
                SS.ActiveSheet.Cells(Rowcnt, 4).Text = "Default Days"
                If Len(Trim(CStr(sdr(2) & ""))) = 216 Then
                    SS.ActiveSheet.Cells(Rowcnt, 4).Text = "Days by mnth"
                    If Main.TS = "CYFCT" Then
                        vd(0) = CDbl(Mid(CStr(sdr(2)), 34, 3))
                    Else
                        vd(0) = CDbl(Mid(CStr(sdr(2)), z - 3, 3))
                    End If

                    For j = 1 To 12
                        If Not IsDBNull(sdr(2)) And sdr(2) <> "0" And sdr(2) <> 0 Then
                            vd(j) = CDbl(Mid(CStr(sdr(2)), 3 * (j - 1) + z, 3))
                        Else
                            vd(j) = 0
                        End If
                    Next
                Else
                    SS.ActiveSheet.Cells(Rowcnt, 4).Text = "Default Days"
                    For j = 0 To 12
                        If Not IsDBNull(sdr(4)) Then
                            vd(j) = CDbl(sdr(4))
                        Else
                            vd(j) = 0
                        End If
                    Next
                End If
                ' ACCRUE accounts always take the INV path; PREPAY accounts take it only when INV
                ' fp holds exactly 11 commas.
                If (sdr(6) = "ACCRUE" Or (sdr(6) = "PREPAY" AndAlso Not IsDBNull(sdr(9)) AndAlso Len(sdr(9)) - Len(sdr(9).Replace(",", "")) = 11)) Then
                    vartext = sdr(9)
                    vv = vartext.Split(",")
                    For i = 4 To 15
                        start(i) = CDbl(vv(i - 4))
                    Next
                    vartext = sdr(8)
                    vv = vartext.Split(",")
                    For i = 0 To 3
                        start(i) = CDbl(vv(i + 8))
                    Next
                    If Main.TS = "CYFCT" Then
                        start(0) = 0
                        start(1) = 0
                        start(2) = 0
                        start(3) = 0
                    End If
                Else
                    For j = 0 To 16 : start(j) = CDbl(sdr(j + 10)) : Next
                End If
                ' Held balances use the same 30-day steps as TradeCreditors. Here offloading
                ' carries a minus sign, and the monthly figure below is the creditors formula with
                ' every term negated, so receipts and payments come out with opposite signs.
                For i = 0 To 12
                    If i = 1 And Main.Mnth1days = True Then
                        Onloading(i) = -start(i + 3) * vd(i) / 30
                    ElseIf vd(i) < 31 Then
                        Onloading(i) = -(start(i + 3) * vd(i) / 30)
                    ElseIf vd(i) < 61 Then
                        Onloading(i) = -(start(i + 3) + start(i + 2) * (vd(i) - 30.0#) / 30)
                    ElseIf vd(i) < 91 Then
                        Onloading(i) = -(start(i + 3) + start(i + 2) + start(i + 1) * (vd(i) - 60.0#) / 30)
                    Else
                        Onloading(i) = -(start(i + 3) + start(i + 2) + start(i + 1)) * vd(i) / 90
                    End If
                    offloading(i) = CDbl(-start(i + 3)) * Decimal.Divide(Main.VATPC, 100) * sdr(3) * (1 - sdr(7))
                Next
                Dim l As Integer
                If Main.TS = "CYFCT" Then
                    l = CInt(Main.Period + 1)
                Else
                    l = 1
                End If
                For i = l To 12      'Onloading(14) should be balance at end of year
                    SS.ActiveSheet.Cells(Rowcnt, i + 8).Text = CStr(Onloading(i - 1) * (1 + Decimal.Divide(Main.VATPC, 100) * sdr(3)) - start(i + 3) + offloading(i) - Onloading(i) * (1 + Decimal.Divide(Main.VATPC, 100) * sdr(3)))
                Next
                Rowcnt += 1
                fr = CInt(sdr(27))
            End While
            Rowcnt += 1
            conn.Close()
            SS.ActiveSheet.Rows(Rowcnt - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Rows(Rowcnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Rows(k).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            SS.ActiveSheet.Cells(Rowcnt - 1, 7).Text = "Factored Totals"
            SS.ActiveSheet.Cells(Rowcnt, 7).Text = "Total Customer Receipts"
            SS.ActiveSheet.Cells(CInt(XLSLAST + 2), 9, Rowcnt, 20).CellType = dbct
            SS.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.R1C1

            ' If fr is 0 at the end, one total sums from R[-2] back to XLSLAST + 2. Otherwise row
            ' k sums the rows above it back to XLSLAST + 2, row Rowcnt − 1 sums rows k + 1 to
            ' Rowcnt − 2, and the last row adds those two. For example, XLSLAST 200, k 205 and
            ' data to row 210 make row k sum 202–204, row 211 sum 206–210, and row 212 equal
            ' R[-1]C+R[-7]C.
            If fr = 0 Then
                For i = 1 To 12
                    SS.ActiveSheet.Cells(Rowcnt, i + 8).Formula = "sum(R[-2]C:R[-" & CStr(Rowcnt - (XLSLAST + 2)) & "]C)"
                Next
            Else
                For i = 1 To 12
                    SS.ActiveSheet.Cells(k, i + 8).Formula = "sum(R[-1]C:R[-" & CStr(k - (XLSLAST + 2)) & "]C)"
                    SS.ActiveSheet.Cells(Rowcnt - 1, i + 8).Formula = "sum(R[-1]C:R[-" & CStr(Rowcnt - k - 2) & "]C)"
                    SS.ActiveSheet.Cells(Rowcnt, i + 8).Formula = "R[-1]C+R[-" & CStr(Rowcnt - k) & "]C"
                Next
            End If
            ' TradeCreditors puts its heading two rows below this total and its first account row
            ' three below.
            zRow = Rowcnt + 3
        End Using
    End Sub

    ''' <summary>
    ''' Writes the workbook back over Main.File1 with ExcelSaveFlags.NoFormulas, unlike the
    ''' NoFlagsSet save Openxls makes after generating a layout.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        SS.SaveExcel(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1, ExcelSaveFlags.NoFormulas)
        MsgBox(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1 & " Saved")
    End Sub

    ''' <summary>
    ''' These four buttons insert or remove one row or column at the active cell; Openxls shows them
    ''' only for custom workbooks.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        SS.ActiveSheet.AddRows(SS.ActiveSheet.ActiveRowIndex, 1)
    End Sub

    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        SS.ActiveSheet.AddColumns(SS.ActiveSheet.ActiveColumnIndex, 1)
    End Sub

    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        SS.ActiveSheet.RemoveRows(SS.ActiveSheet.ActiveRowIndex, 1)
    End Sub

    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        SS.ActiveSheet.RemoveColumns(SS.ActiveSheet.ActiveColumnIndex, 1)
    End Sub

    Private Sub ToolStripButton11_Click(sender As Object, e As EventArgs) Handles ToolStripButton11.Click
        CFDetail()
    End Sub

    ''' <summary>
    ''' Appends one row from XLSLAST + 2 for each account whose TYPE starts with "BW" or equals
    ''' "BPT", leaving out several Meth1 values, 1ACCR and 1PREP accounts, and rows with SalesWIP
    ''' set. Column 8 holds month 12 of Main.bfTS and columns 9–20 months 1–12 of Main.TS. A total
    ''' row and a movement row follow, and the sheet is cut two rows past the total.
    ''' </summary>
    Public Sub WCBals()
        SS.ActiveSheet.Rows.Count = 2000
        ' Forecast years step back one series, so FCT7 gives FCT6. LYACT gives PYACT, and any
        ' other series gives LYACT.
        If Main.TS = "CYFCT" Then
            Main.bfTS = "LYACT"
        ElseIf Main.TS = "NYFCT" Then
            Main.bfTS = "CYFCT"
        ElseIf Main.TS = "FYFCT" Then
            Main.bfTS = "NYFCT"
        ElseIf Main.TS = "FCT4" Then
            Main.bfTS = "FYFCT"
        ElseIf Strings.Left(Main.TS, 3) = "FCT" Then
            Main.bfTS = "FCT" & CInt(Mid(Main.TS, 4)) - 1
        Else
            Main.bfTS = If(Main.TS = "LYACT", "PYACT", "LYACT")
        End If
        SS.ActiveSheet.Cells(CInt(XLSLAST + 1), 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS.ActiveSheet.Cells(CInt(XLSLAST + 1), 7).Text = "Breakdown of Other Debtor/Creditor Movements:"
        Rowcnt = CInt(XLSLAST + 2)
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            SQL = "Select ACCT,ACCTName, CC, " & Main.bfTS & "_12, " & Main.TS & "_1, " & Main.TS & "_2, " & Main.TS & "_3, " & Main.TS & "_4, " & Main.TS & "_5, " & Main.TS & "_6, " & Main.TS & "_7, " & Main.TS & "_8, " & Main.TS & "_9, " & Main.TS & "_10, " & Main.TS & "_11, " & Main.TS & "_12 from NL" & Main.VER & " WHERE (left(TYPE,2)='BW' or TYPE = 'BPT') and Meth1 <> '%EMP' and Meth1 <> 'EMPTAX' and Meth1 <> 'PROVISION' and Meth1 <> 'PYT/CHG' and Meth1 <> 'INTERCO' and Meth1 <> 'FACTOR' and left(ACCT,5) <> '1ACCR' and left(ACCT,5) <> '1PREP' and SalesWIP = 0  and CC like ? order by ACCT;"
            Dim cmd As New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", If(Main.CC, ""))
            Dim sdr As OleDbDataReader = cmd.ExecuteReader
            While sdr.Read
                SS.ActiveSheet.Cells(Rowcnt, 7).Text = CStr(sdr(1) & "-" & sdr(0))
                For i = 0 To 12
                    SS.ActiveSheet.Cells(Rowcnt, i + 8).Text = CStr(sdr(i + 3))
                Next
                Rowcnt += 1
            End While
        End Using
        SS.ActiveSheet.Cells(Rowcnt, 7, Rowcnt, 20).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS.ActiveSheet.Cells(Rowcnt, 7).Text = "Total Other Debtor/Creditor Balances"
        SS.ActiveSheet.Cells(CInt(XLSLAST + 1), 8, Rowcnt + 1, 20).CellType = dbct
        SS.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.R1C1
        ' The total sums from the row above it back to XLSLAST + 1, the heading row; for example,
        ' XLSLAST 200 and rows 202–204 put it on row 205 with R[-4]. The movement row takes each
        ' month column less the column to its left, so column 9 is month 1 less the
        ' brought-forward column 8.
        For i = 0 To 12
            SS.ActiveSheet.Cells(Rowcnt, i + 8).Formula = "sum(R[-1]C:R[-" & CStr(Rowcnt - XLSLAST - 1) & "]C)"
        Next
        SS.ActiveSheet.Cells(Rowcnt + 1, 7).Text = "Movement in Other Debtor/Creditor Balances"
        For i = 1 To 12
            SS.ActiveSheet.Cells(Rowcnt + 1, i + 8).Formula = "sum(R[-1]C-R[-1]C[-1])"
        Next
        SS.ActiveSheet.Rows.Count = Rowcnt + 2
    End Sub
    ''' <summary>
    ''' Adds the receipts and then the payments breakdown; TradeDebtors must come first because it
    ''' sets zRow. Control columns 0–5 are then shown with column 0 narrowed. From row 234 to three
    ''' rows before the end, each column 0 cell becomes an unlocked Drill button, so it can still be
    ''' clicked on the sheet StatRpt protects.
    ''' </summary>
    Public Sub CFDetail()
        ' No breakdown is built for CYBUD, CYBUD2, LYACT or PYACT.
        If Not (Strings.Left(Main.TS, 3) = "CYB" Or Main.TS = "LYACT" Or Main.TS = "PYACT") Then
            TradeDebtors()
            TradeCreditors()
            For i = 0 To 5 : SS.ActiveSheet.SetColumnVisible(i, True) : Next
            SS.ActiveSheet.Columns(0).Width = 26
            ToolStripButton4.Visible = False
            For i = 234 To SS.ActiveSheet.Rows.Count - 3
                SS.ActiveSheet.Cells(i, 0).CellType = btn
                SS.ActiveSheet.Cells(i, 0).Text = "Drill"
                SS.ActiveSheet.Cells(i, 0).Locked = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies the clicked row into Main. Column 3 goes to Meth; the note, without "Related:", goes
    ''' to Accbs and is cut at the first ";" for PROVISION. The first six characters of column 7 go
    ''' to CCTemp, and up to 25 characters from its first ";" go to AcctDesc, so "ABC123;4000:Rent"
    ''' gives "ABC123" and ";4000:Rent". Column 1 goes to Acc and column 2 to Type1.
    ''' </summary>
    Private Sub SS_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles SS.ButtonClicked
        Main.Meth = CStr(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 3).Text)
        Main.Accbs = Replace(CStr(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Note), "Related:", "")
        If Main.Meth = "PROVISION" And InStr(Main.Accbs, ";") <> 0 Then
            Main.Accbs = Strings.Left(Main.Accbs, InStr(Main.Accbs, ";") - 1)
        End If
        Main.CCTemp = Strings.Left(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 7).Text, 6)
        Main.Acc = SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 1).Text
        If InStr(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 7).Text, ";") Then Main.AcctDesc = Mid(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 7).Text, InStr(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 7).Text, ";"), 25)
        Main.Type1 = CStr(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 2).Text)


        ' Action1 is set to CFDrill before any target opens, and the first three letters of Type1
        ' choose the action.
        Main.Action1 = "CFDrill"
        ' BFA and any unmatched type close the current managed form and open FrmFAAcct or
        ' FrmNLAcct. BSL and BPL rebuild the CFDetail rows and label row 232. BVP, BPT, BFT and
        ' BLO label row 86 and reveal a fixed block of rows. Every in-sheet case hides rows
        ' 195–231, and BFT and BLO also hide the button column.
        If Strings.Left(Main.Type1, 3) = "BFA" Then
            Main.FrmCloseMgt()
            Main.FrmOpenMgt(FrmFAAcct)
        ElseIf Strings.Left(Main.Type1, 3) = "BSL" Then
            CFDetail()
            z = 232
            SetPeriodNames()
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Strings.Left(Main.Type1, 3) = "BPL" Then
            CFDetail()
            z = 232
            SetPeriodNames()
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Strings.Left(Main.Type1, 3) = "BVP" Then
            z = 86
            SetPeriodNames()
            SS.ActiveSheet.SetRowVisible(86, True)
            For i = 98 To 104
                SS.ActiveSheet.SetRowVisible(i, True)
            Next
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Strings.Left(Main.Type1, 3) = "BPT" Then
            z = 86
            SetPeriodNames()
            SS.ActiveSheet.SetRowVisible(86, True)
            For i = 169 To 173
                SS.ActiveSheet.SetRowVisible(i, True)
            Next
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Strings.Left(Main.Type1, 3) = "BFT" Then
            SS.ActiveSheet.SetColumnVisible(0, False)
            z = 86
            SetPeriodNames()
            SS.ActiveSheet.SetRowVisible(86, True)
            For i = 113 To 121
                SS.ActiveSheet.SetRowVisible(i, True)
            Next
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Strings.Left(Main.Type1, 3) = "BLO" Then
            SS.ActiveSheet.SetColumnVisible(0, False)
            z = 86
            SetPeriodNames()
            SS.ActiveSheet.SetRowVisible(86, True)
            For i = 163 To 167
                SS.ActiveSheet.SetRowVisible(i, True)
            Next
            For i = 195 To 231
                SS.ActiveSheet.SetRowVisible(i, False)
            Next
        Else
            Main.FrmCloseMgt()
            Main.FrmOpenMgt(FrmNLAcct)
        End If
    End Sub
    ''' <summary>
    ''' Inserts a row at the active row, then copies 166 columns from column 1 of the row above into
    ''' the active row, with dataOnly False. Unlike ToolStripButton7, the new row therefore starts
    ''' as a copy.
    ''' </summary>
    Private Sub ToolStripButton12_Click(sender As Object, e As EventArgs) Handles ToolStripButton12.Click
        SS.ActiveSheet.AddRows(SS.ActiveSheet.ActiveRowIndex, 1)
        SS.ActiveSheet.CopyRange(SS.ActiveSheet.ActiveRowIndex - 1, 1, SS.ActiveSheet.ActiveRowIndex, 1, 1, 166, False)
    End Sub
End Class
