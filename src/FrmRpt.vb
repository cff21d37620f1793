Imports System.Data.OleDb
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
''' <summary>
''' Builds one of several report layouts on ss, chosen by Action1: a multi-year plan pack, a
''' seven-sheet management pack, accruals, debtor and creditor schedules, product margins and a few
''' single-sheet reports. Data comes from OLE DB queries against the NL table named by VER, filtered
''' with a LIKE on CC. Each toolbar selection change updates the shared TS, CC, VATRpt or Pyts
''' values and calls List again, which rebuilds the whole sheet set rather than patching it.
''' </summary>
Public Class FrmRpt
    ''' <summary>
    ''' Holds query text and the section row numbers taken from the loaded workbook. CheckRptsection
    ''' and StatRptPack fill the XLS fields from the integers stored in rows 2 to 4, columns 1 and
    ''' 2. Later steps hide rows and place headings relative to them.
    ''' </summary>
    Dim SQL, StrSQL, XLSLAST, XLSBS1, XLSFF1 As String
    Dim XLSFF2, XLSCF1, XLSCF2 As String
    ''' <summary>
    ''' Year number of the view being built. CheckRptFormat sets it from Action1: 1 for CurrentYr up
    ''' to 10 for ForecastYr10, and 0 for budgets and actuals. The PlanPack loop sets it to the year
    ''' index before that.
    ''' </summary>
    Dim FCTPER As Integer
    ''' <summary>
    ''' nTS is the view a debtor or creditor schedule is built for, and bfTS and cfTS name the views
    ''' for the year before and the year after it. List picks all three together. Example: NYFCT
    ''' gives bfTS CYFCT and cfTS FYFCT, so the query reads CYFCT_9 to CYFCT_12 as the four months
    ''' before NYFCT_1.
    ''' </summary>
    Dim Vartext, nTS, bfTS, cfTS As String
    ''' <summary>
    ''' These counters are class fields, not locals, so every method and handler here shares them. z
    ''' carries the character offset that List sets for the schedules into TradeDebtors and
    ''' TradeCreditors. The PlanPack loop keeps its year in x across the StatRptPack and PL calls.
    ''' Any new loop on x or z inside those calls would change their results.
    ''' </summary>
    Dim zPer, i, j, z, x, Rowcnt As Integer

    ''' <summary>
    ''' Number format for money cells: thousands separators and no decimals, limited to plus or
    ''' minus 9999999999999 by the Load handler. It is also given to the selection-sum cell.
    ''' </summary>
    Private ReadOnly dbct As New NumberCellType
    ''' <summary>
    ''' Percent format for the VAT and WHOLD columns of the schedules and for the Gross Profit %
    ''' rows.
    ''' </summary>
    Private ReadOnly pctcell As New PercentCellType
    Private ReadOnly txtcell As New TextCellType
    ''' <summary>
    ''' One-pixel black line border. HeadingsMgtAccs puts it on columns 4 and 7 to split the Period,
    ''' YTD and full-year groups.
    ''' </summary>
    Private ReadOnly bord As New FarPoint.Win.LineBorder(Color.Black, 1, False, False, True, False)
    ''' <summary>
    ''' True while the Load handler fills the combo boxes. The SelectedIndexChanged handlers check
    ''' it, so setting Items, DataSource and SelectedValue there does not trigger List before CC and
    ''' TS are settled.
    ''' </summary>
    Dim Loading As Boolean
    ''' <summary>
    ''' Prepares the toolbar and calls List once at the end. Loading is raised first because setting
    ''' ToolStripComboBox2.SelectedIndex, ToolStripComboBox1.Text and the CC combo's SelectedValue
    ''' each fires a change handler that would otherwise rebuild the report early.
    ''' </summary>
    Private Sub FrmRpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loading = True
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ' R1C1 style is needed because the formulas written later, such as Sum(RC[1]:RC[12]),
        ' R[-2]C[0]-R[-1]C[0] and sum(R[-1]C:...), use relative R1C1 references.
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1

        ' Both schedule modes start off, so a freshly opened form shows the balances and days
        ' version of the debtor and creditor reports.
        VATRpt = False
        Pyts = False
        ToolStripComboBox2.Visible = False
        ToolStripComboBox2.SelectedIndex = 0

        ' Builds the view list: the three named forecast years, then FCT4 up to FCTInvx, then
        ' ListItem. If Invx is below 4, the loop adds nothing.
        ToolStripComboBox1.Items.Add("CYFCT")
        ToolStripComboBox1.Items.Add("NYFCT")
        ToolStripComboBox1.Items.Add("FYFCT")
        For i = 4 To Invx
            ToolStripComboBox1.Items.Add("FCT" & i)
        Next
        ToolStripComboBox1.Items.Add("ListItem")
        ' Trade Debtors/Creditors need a forecast year: a view another screen left in TS (LYACT,
        ' CYBUD...) gives way to CYFCT.
        If (Action1 = "TradeDebtors" Or Action1 = "TradeCreditors") And Not ToolStripComboBox1.Items.Contains(TS) Then TS = "CYFCT"
        ToolStripComboBox1.Text = TS

        ' Fills the CC combo from CCSQLStr: reader column 1 becomes the displayed key and column 0
        ' the bound value.
        Using connection = New OleDbConnection(strConnection)
            connection.Open()
            Dim myResults As New Dictionary(Of String, String)
            SQL = CCSQLStr
            Dim command As OleDbCommand
            command = New OleDbCommand(SQL, connection)
            Dim dr As OleDbDataReader = command.ExecuteReader()
            While dr.Read()
                ' The display text is rewritten before use: "~-1" becomes "~A" and "~0" is
                ' dropped. The "~A" ending is what ToolStripComboBox3_SelectedIndexChanged tests
                ' to set ADJCC. Dictionary.Add throws if two rows give the same display text after
                ' this rewrite.
                Vartext = Replace(CStr(dr(1)), "~-1", "~A")
                Vartext = Replace(Vartext, "~0", "")
                myResults.Add(Vartext, CStr(dr(0)))
            End While
            dr.Close()

            ' Binding a BindingSource to the dictionary exposes each entry's Key and Value
            ' properties, which is why DisplayMember and ValueMember use those names.
            ToolStripComboBox3.ComboBox.DataSource = New BindingSource(myResults, Nothing)
            ToolStripComboBox3.ComboBox.DisplayMember = "Key"
            ToolStripComboBox3.ComboBox.ValueMember = "Value"

            ' Selecting the current CC runs while Loading is still True, so it only positions the
            ' combo and does not rebuild.
            ToolStripComboBox3.ComboBox.SelectedValue = CC
        End Using
        ' DeptFilter is cleared on every open, before the first List call.
        DeptFilter = ""
        Loading = False
        ' List runs only after Loading is cleared and CC, TS and DeptFilter are all set.
        List()
    End Sub
    ''' <summary>
    ''' Rebuilds the report for the current Action1 on ss. Each branch sets its own sheet, row and
    ''' column counts. PlanPack and MgtPack rewrite Action1, TS and Rptsect while they run and put
    ''' Action1 back at the end. This way a later call from a toolbar handler takes the same branch
    ''' again.
    ''' </summary>
    Sub List()
        If Action1 = "PlanPack" Then
            ' One sheet per plan year, sized before the loop so that ActiveSheetIndex x - 1 is
            ' valid for each year.
            ss.Sheets.Count = Yrs
            For x = 1 To Yrs
                ss.Sheets.Count = Yrs
                ss.ActiveSheetIndex = x - 1
                ' Each year sheet is reloaded from the workbook file under ProPath. That file also
                ' supplies the section marker cells StatRptPack reads.
                ss.ActiveSheet.OpenExcel(ProPath & "\quabeRixPLStat-8.3.xls", 0)
                FCTPER = x
                Rptsect = "PLAN"
                For i = 9 To 21
                    ss.ActiveSheet.Columns(i).Width = 70
                Next

                ' The year index picks the Action1 name that CheckRptFormat, called from
                ' StatRptPack, maps to TS and FCTPER. From here on, TS is this year's view; for
                ' example, x = 3 gives ForecastYr3 and TS FYFCT. Values of x above 10 keep the
                ' previous year's Action1.
                If x = 1 Then
                    Action1 = "CurrentYr"
                ElseIf x = 2 Then
                    Action1 = "ForecastYr2"
                ElseIf x = 3 Then
                    Action1 = "ForecastYr3"
                ElseIf x = 4 Then
                    Action1 = "ForecastYr4"
                ElseIf x = 5 Then
                    Action1 = "ForecastYr5"
                ElseIf x = 6 Then
                    Action1 = "ForecastYr6"
                ElseIf x = 7 Then
                    Action1 = "ForecastYr7"
                ElseIf x = 8 Then
                    Action1 = "ForecastYr8"
                ElseIf x = 9 Then
                    Action1 = "ForecastYr9"
                ElseIf x = 10 Then
                    Action1 = "ForecastYr10"
                End If

                StatRptPack()


                ' j is the row count StatRptPack kept, which is XLSLAST rows. The management P&L
                ' goes directly below it, and the sheet is grown to 800 rows to make room.
                j = ss.ActiveSheet.Rows.Count

                ss.ActiveSheet.Rows.Count = 800
                ' The heading row gets the title with Curr appended in column 7, Total in column
                ' 20, and period labels in columns 8 to 19.
                ss.ActiveSheet.Cells(j + 1, 7).Text = "Management Format Profit & Loss Account" & Curr
                ss.ActiveSheet.Cells(j + 1, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

                z = j + 1
                ss.ActiveSheet.Cells(z, 20).Text = "Total"
                ss.ActiveSheet.Cells(z, 20).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                ' Period labels step 12 per forecast year: CYFCT uses Periods(1..12), NYFCT
                ' Periods(13..24), and so on up to FCT10 at Periods(109..120).
                For i = 1 To 12
                    If TS = "CYFCT" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i)
                    ElseIf TS = "NYFCT" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 12)
                    ElseIf TS = "FYFCT" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 24)
                    ElseIf TS = "FCT4" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 36)
                    ElseIf TS = "FCT5" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 48)
                    ElseIf TS = "FCT6" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 60)
                    ElseIf TS = "FCT7" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 72)
                    ElseIf TS = "FCT8" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 84)
                    ElseIf TS = "FCT9" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 96)
                    ElseIf TS = "FCT10" Then
                        ss.ActiveSheet.Cells(z, 7 + i).Text = Periods(i + 108)


                    Else
                        ' Any other TS labels the columns with raw field names such as CYBUD_1.
                        ss.ActiveSheet.Cells(z, 7 + i).Text = TS & "_" & i
                    End If
                    ss.ActiveSheet.Cells(z, 7 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                Next
                ' Builds thirteen output columns: Per1 to Per12 are the monthly sums of TS_1 to
                ' TS_12, and Tot adds all twelve. Example: TS FYFCT gives SUM(FYFCT_1) AS [Per1]
                ' through SUM(FYFCT_12) AS [Per12], plus their total.
                fld = "SUM(" & TS & "_1) AS [Per1], SUM(" & TS & "_2) AS [Per2], SUM(" & TS & "_3) AS [Per3], SUM(" & TS & "_4) AS [Per4], SUM(" & TS & "_5) AS [Per5], SUM(" & TS & "_6) AS [Per6], SUM(" & TS & "_7) AS [Per7], SUM(" & TS & "_8) AS [Per8], SUM(" & TS & "_9) AS [Per9], SUM(" & TS & "_10) AS [Per10], SUM(" & TS & "_11) AS [Per11], SUM(" & TS & "_12) AS [Per12],(SUM(" & TS & "_1) + SUM(" & TS & "_2) + SUM(" & TS & "_3) + SUM(" & TS & "_4) + SUM(" & TS & "_5) + SUM(" & TS & "_6) + SUM(" & TS & "_7) + SUM(" & TS & "_8) + SUM(" & TS & "_9) + SUM(" & TS & "_10) + SUM(" & TS & "_11) + SUM(" & TS & "_12)) AS [Tot]"

                ' PL gets this year's fld and places its output starting at row j + 1, the heading
                ' row written above.
                PL(ss, fld, "-", "ACCTGP,ACCTGP0", False, j + 1, 6)
                ' Rowcnt records where PL's output ends, before the sheet is enlarged again for
                ' the detail listing.
                Rowcnt = ss.ActiveSheet.Rows.Count
                ss.ActiveSheet.Rows.Count = 1000
                fld = TS & "_1 AS [Per1], " & TS & "_2 AS [Per2], " & TS & "_3 AS [Per3], " & TS & "_4 AS [Per4], " & TS & "_5 AS [Per5], " & TS & "_6 AS [Per6], " & TS & "_7 AS [Per7], " & TS & "_8 AS [Per8], " & TS & "_9 AS [Per9], " & TS & "_10 AS [Per10], " & TS & "_11 AS [Per11], " & TS & "_12 AS [Per12]"
                ' Detail listing of every row whose TYPE starts with B or E for the CC pattern,
                ' ordered by TYPE. Single quotes in CC are doubled so the value stays inside the
                ' SQL literal.
                SQL = "Select ACCT,Curr as [-],TYPE,CC as [CC1],Meth1,Curr,ACCT & '-' & ACCTName & '-' & TYPE as [AcctDesc],CC, " & fld & " from NL" & VER & " WHERE (Left(TYPE,1)='B' or Left(TYPE,1)='E') and CC like '" & Replace(CC, "'", "''") & "' ORDER BY TYPE;"
                Using connection = New OleDbConnection(strConnection)
                    connection.Open()
                    Dim Pkcommand As OleDbCommand
                    Pkcommand = New OleDbCommand(SQL, connection)
                    Dim PkDr As OleDbDataReader

                    ' Leaves three rows of space after PL's block, then writes one row of field
                    ' names from the reader, then one row per record.
                    Rowcnt += 3
                    PkDr = Pkcommand.ExecuteReader()
                    ' The header row takes the column aliases (ACCT, -, TYPE, CC1, Meth1 and so
                    ' on), so renaming a select item changes the heading.
                    For i = 0 To PkDr.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = PkDr.GetName(i)
                    Next
                    Rowcnt += 1
                    ' With no rows, a message is shown and the read loop is skipped. The sheet is
                    ' still trimmed and named below.
                    If PkDr.HasRows = False Then
                        MsgBox("No Rows")
                        GoTo SkipLoop
                    End If
                    While PkDr.Read()
                        For i = 0 To PkDr.FieldCount - 1
                            ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = PkDr(i)
                            ' Field indexes 8 and up are the twelve Per columns. Only they get the
                            ' number format; the first eight stay as text.
                            If i > 7 Then
                                ss.ActiveSheet.Cells(Rowcnt, i + 1).CellType = dbct
                            End If
                        Next
                        Rowcnt += 1
                    End While
SkipLoop:
                End Using
                ' Trims the sheet to the last written row plus one blank row, then names it Yr1,
                ' Yr2 and so on.
                ss.ActiveSheet.Rows.Count = Rowcnt + 1
                ss.Sheets(x - 1).SheetName = "Yr" & x
            Next
            ' Each year set Action1 to its own view; the pack's name comes back so a new cost
            ' centre or view rebuilds the whole pack.
            Action1 = "PlanPack"
            ss.ActiveSheetIndex = 0
        ElseIf Action1 = "MgtPack" Then
            ' The view selector is hidden because every sheet in this pack is built from fixed
            ' views: CYFCT, CYBUD and LYACT.
            ToolStripComboBox1.Visible = False
            ' The sheet layout is fixed: 0 Menu, 1 SchA, 2 SchB, 3 SchC, 4 SchD, 5 SchE, 6 SchF.
            ' The menu rows list each schedule's title beside its sheet name, so adding a schedule
            ' means extending both the sheet count and this list.
            ss.Sheets.Count = 7
            ss.ActiveSheetIndex = 0
            ss.ActiveSheet.Rows.Count = 8
            ss.ActiveSheet.Columns(1).Width = 250
            ss.ActiveSheet.RowHeaderVisible = False
            ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank

            ss.ActiveSheet.Cells(0, 1).Text = "MANAGEMENT ACCOUNTS PACK"
            ss.ActiveSheet.Cells(0, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

            ss.ActiveSheet.Cells(1, 1).Text = Company
            ss.ActiveSheet.Cells(2, 1).Text = "Statutory P&L Account"
            ss.ActiveSheet.Cells(2, 2).Text = "SchA"
            ss.ActiveSheet.Cells(3, 1).Text = "Statutory Balance Sheet"
            ss.ActiveSheet.Cells(3, 2).Text = "SchB"
            ss.ActiveSheet.Cells(4, 1).Text = "Fundsflow"
            ss.ActiveSheet.Cells(4, 2).Text = "SchC"
            ss.ActiveSheet.Cells(5, 1).Text = "Statutory P&L Account by Period"
            ss.ActiveSheet.Cells(5, 2).Text = "SchD"
            ss.ActiveSheet.Cells(6, 1).Text = "Management Format P&L Account"
            ss.ActiveSheet.Cells(6, 2).Text = "SchE"
            ss.ActiveSheet.Cells(7, 1).Text = "Management Format P&L Account by Period"
            ss.ActiveSheet.Cells(7, 2).Text = "SchF"
            ss.Sheets(0).SheetName = "Menu"

            ss.ActiveSheetIndex = 1
            HeadingsMgtAccs()
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "MANAGEMENT ACCOUNTS P&L ACCOUNT"
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

            ' Nine columns: the Period month for CYFCT, CYBUD and LYACT, then year-to-date and
            ' full-year sums built from the CYFCTYTD, CYBUDYTD, LYACTYTD and TOT expressions.
            ' These expressions are read after HeadingsMgtAccs has called YTD.
            fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], Sum(CYBUD_" & Period & ") AS [PER-BUD], Sum(LYACT_" & Period & ") AS [PER-LY], Sum(" & CYFCTYTD & ") AS [YTD-ACT], Sum(" & CYBUDYTD & ") AS [YTD-BUD], Sum(" & LYACTYTD & ") AS [YTD-LY], Sum(" & CYFCTTOT & ") AS [YR-ACT], Sum(" & CYBUDTOT & ") AS [YR-BUD], Sum(" & LYACTTOT & ") AS [YR-LY]"
            PLStatFormat(ss, fld, 0)
            ss.ActiveSheet.SheetName = "SchA"
            ss.ActiveSheetIndex = 2
            HeadingsMgtAccs()
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "MANAGEMENT ACCOUNTS BALANCE SHEET"
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' The balance sheet takes the Period column for both the period and YTD groups, and
            ' month 12 for the full-year group. The P&L sheet uses the YTD and TOT expressions
            ' there instead.
            fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], Sum(CYBUD_" & Period & ") AS [PER-BUD], Sum(LYACT_" & Period & ") AS [PER-LY], Sum(CYFCT_" & Period & ") AS [YTD-ACT], Sum(CYBUD_" & Period & ") AS [YTD-BUD], Sum(LYACT_" & Period & ") AS [YTD-LY], Sum(CYFCT_12) AS [YR-ACT], Sum(CYBUD_12) AS [YR-BUD], Sum(LYACT_12) AS [YR-LY]"
            BSStatFormat(ss, fld, 0)
            ss.Sheets(2).SheetName = "SchB"
            ss.ActiveSheetIndex = 3
            ' SchC is built by the statutory path. Action1 MgtAccts and Rptsect FF make
            ' CheckRptFormat hide columns 8 to 46, and make CheckRptsection show only the
            ' funds-flow rows.
            Action1 = "MgtAccts"
            Rptsect = "FF"
            ' The workbook is loaded before StatRpt because StatRpt reads its marker cells.
            ss.ActiveSheet.OpenExcel(ProPath & "\quabeRixPLStat-8.3.xls", 0)
            StatRpt()
            ss.Sheets(3).SheetName = "SchC"
            ss.ActiveSheetIndex = 4
            HeadingsbyMnth()
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Profit & Loss Account" & Curr
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' TS is forced to CYFCT for the by-month sheets and stays CYFCT after the pack is
            ' built.
            TS = "CYFCT"
            fld = "SUM(" & TS & "_1) AS [Per1], SUM(" & TS & "_2) AS [Per2], SUM(" & TS & "_3) AS [Per3], SUM(" & TS & "_4) AS [Per4], SUM(" & TS & "_5) AS [Per5], SUM(" & TS & "_6) AS [Per6], SUM(" & TS & "_7) AS [Per7], SUM(" & TS & "_8) AS [Per8], SUM(" & TS & "_9) AS [Per9], SUM(" & TS & "_10) AS [Per10], SUM(" & TS & "_11) AS [Per11], SUM(" & TS & "_12) AS [Per12],(SUM(" & TS & "_1) + SUM(" & TS & "_2) + SUM(" & TS & "_3) + SUM(" & TS & "_4) + SUM(" & TS & "_5) + SUM(" & TS & "_6) + SUM(" & TS & "_7) + SUM(" & TS & "_8) + SUM(" & TS & "_9) + SUM(" & TS & "_10) + SUM(" & TS & "_11) + SUM(" & TS & "_12)) AS [Tot]"
            PLStatFormat(ss, fld, 0)
            ss.Sheets(4).SheetName = "SchD"
            ss.ActiveSheetIndex = 5
            HeadingsMgtAccs()
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Profit & Loss Account" & Curr
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], Sum(CYBUD_" & Period & ") AS [PER-BUD], Sum(LYACT_" & Period & ") AS [PER-LY], Sum(" & CYFCTYTD & ") AS [YTD-ACT], Sum(" & CYBUDYTD & ") AS [YTD-BUD], Sum(" & LYACTYTD & ") AS [YTD-LY], Sum(" & CYFCTTOT & ") AS [YR-ACT], Sum(" & CYBUDTOT & ") AS [YR-BUD], Sum(" & LYACTTOT & ") AS [YR-LY]"
            PL(ss, fld, "-", "ACCTGP,ACCTGP0", False, 0, 0)
            ss.Sheets(5).SheetName = "SchE"
            ss.ActiveSheetIndex = 6
            HeadingsbyMnth()
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "Profit & Loss Account" & Curr
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            TS = "CYFCT"
            fld = "SUM(" & TS & "_1) AS [Per1], SUM(" & TS & "_2) AS [Per2], SUM(" & TS & "_3) AS [Per3], SUM(" & TS & "_4) AS [Per4], SUM(" & TS & "_5) AS [Per5], SUM(" & TS & "_6) AS [Per6], SUM(" & TS & "_7) AS [Per7], SUM(" & TS & "_8) AS [Per8], SUM(" & TS & "_9) AS [Per9], SUM(" & TS & "_10) AS [Per10], SUM(" & TS & "_11) AS [Per11], SUM(" & TS & "_12) AS [Per12],(SUM(" & TS & "_1) + SUM(" & TS & "_2) + SUM(" & TS & "_3) + SUM(" & TS & "_4) + SUM(" & TS & "_5) + SUM(" & TS & "_6) + SUM(" & TS & "_7) + SUM(" & TS & "_8) + SUM(" & TS & "_9) + SUM(" & TS & "_10) + SUM(" & TS & "_11) + SUM(" & TS & "_12)) AS [Tot]"
            PL(ss, fld, "-", "ACCTGP,ACCTGP0", False, 0, 0)
            ss.Sheets(6).SheetName = "SchF"
            ' Action1 is restored last, so the toolbar handlers calling List rebuild the whole
            ' pack rather than the SchC view.
            Action1 = "MgtPack"
            ss.ActiveSheetIndex = 0
            ss.Height = 780
        ElseIf Strings.Left(Action1, 8) = "Accruals" Then
            ToolStripComboBox1.Visible = False
            ' The Excel save button is shown only when CC contains no underscore.
            If InStr(CC, "_") = 0 Then
                ToolStripButton2.Visible = True
            End If

            ' The active sheet is reset before Accruals fills it.
            ss.ActiveSheet.Reset()
            Accruals(ss)

        ElseIf Action1 = "TradeDebtors" Or Action1 = "TradeCreditors" Then
            ' The schedule type selector (balances and days, VAT, or payments) is shown only for
            ' these two reports.
            ToolStripComboBox2.Visible = True

            ' nTS keeps the chosen view for the schedule query; the later branches and both
            ' schedule builders read it.
            nTS = TS

            ' 29 columns: 0 ACCT, 1 name, 2 VAT rate, 3 WHOLD, then 4 to 16 for thirteen balance
            ' or value slots, where column 4 is the month before the year. Columns 17 to 28 hold
            ' the twelve VAT, payment or days values.
            ss.ActiveSheet.Columns.Count = 29
            ss.ActiveSheet.Rows.Count = 20000
            ss.ActiveSheet.RowHeaderVisible = False
            ss.ActiveSheet.Columns(0).CellType = txtcell

            ss.ActiveSheet.ColumnHeader.RowCount = 3
            ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
            ss.ActiveSheet.Columns.Default.Width = 70
            ss.ActiveSheet.Columns(1).Width = 150
            ss.ActiveSheet.Columns(2).Width = 40
            ss.ActiveSheet.Columns(3).Width = 40
            ss.ActiveSheet.Columns(4).Width = 100
            ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = If(Company, "")
            ss.ActiveSheet.ColumnHeader.Cells(0, 0).ColumnSpan = 2
            ss.ActiveSheet.ColumnHeader.Cells(1, 0).Text = If(CC, "")
            ss.ActiveSheet.ColumnHeader.Cells(2, 0).Text = "ACCT"
            ss.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "ACCTName"
            ss.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "VAT"
            ss.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "WHOLD"

            If Action1 = "TradeDebtors" Then
                If VATRpt = False Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Trade Debtors Report"
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).ColumnSpan = 2
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).Text = "Trade Debtor Balances"
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).ColumnSpan = 2

                Else
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Output VAT Report"
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).ColumnSpan = 2
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).Text = "Sales"

                End If
            Else
                If VATRpt = False Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Trade Creditors Report"
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).ColumnSpan = 2
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).Text = "Trade Creditor Balances"
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).ColumnSpan = 2
                Else
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Input VAT Report"
                    ss.ActiveSheet.ColumnHeader.Cells(0, 3).ColumnSpan = 2
                    ss.ActiveSheet.ColumnHeader.Cells(1, 5).Text = "Purchases"
                End If
            End If
            ' The heading of the second block of twelve columns follows the mode. VATRpt is tested
            ' before Pyts, though the combo handler never sets both.
            If VATRpt = True Then
                ss.ActiveSheet.ColumnHeader.Cells(1, 17).Text = "VAT"
            ElseIf Pyts = True Then
                ss.ActiveSheet.ColumnHeader.Cells(1, 17).Text = "Payments"
            Else
                ss.ActiveSheet.ColumnHeader.Cells(1, 17).Text = "DAYS"
            End If
            ' Each view fixes the adjacent years, zPer (which INV column holds its invoice list)
            ' and z (where its month values start in a month-by-month days string). z steps by 36,
            ' three characters per month: 1, 37, 73 and so on. Example: NYFCT reads month 1 days
            ' from characters 37 to 39 and month 12 from 70 to 72.
            If TS = "CYFCT" Then
                bfTS = "LYACT"
                cfTS = "NYFCT"
                zPer = 1
                z = 1
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i)
                Next
            ElseIf TS = "NYFCT" Then
                bfTS = "CYFCT"
                cfTS = "FYFCT"
                zPer = 2
                z = 37
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 12)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 12)
                Next
            ElseIf TS = "FYFCT" Then
                bfTS = "NYFCT"
                cfTS = "FCT4"
                zPer = 3
                z = 73
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 24)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 24)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT4" Then
                bfTS = "FYFCT"
                cfTS = "FCT5"
                zPer = 4
                z = 109
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 36)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 36)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT5" Then
                bfTS = "FCT4"
                cfTS = "FCT6"
                zPer = 5
                z = 145
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 48)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 48)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT6" Then
                bfTS = "FCT5"
                ' Without more than six forward years, FCT6 is also used as its own following
                ' year. FCT10 below does the same.
                If Yrsfwd > 6 Then
                    cfTS = "FCT7"
                Else
                    cfTS = "FCT6"
                End If
                zPer = 6
                z = 181
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 60)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 60)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT7" Then
                bfTS = "FCT6"
                cfTS = "FCT8"
                zPer = 7
                z = 217
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 72)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 72)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT8" Then
                bfTS = "FCT7"
                cfTS = "FCT9"
                zPer = 8
                z = 253
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 84)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 84)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT9" Then
                bfTS = "FCT8"
                cfTS = "FCT10"
                zPer = 9
                z = 289
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 96)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 96)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT10" Then
                bfTS = "FCT9"
                cfTS = "FCT10"
                zPer = 10
                z = 325
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 4).Text = Periods(i + 108)
                Next
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(2, i + 16).Text = Periods(i + 108)
                Next

            End If

            ' The chosen schedule reads zPer, z, nTS, bfTS and cfTS as set above, so all of them
            ' must be assigned before this call.
            If Action1 = "TradeDebtors" Then
                TradeDebtors()
            Else
                TradeCreditors()
            End If

        ElseIf Action1 = "ProductMargins" Then
            ' Columns: 0 ACCT, 1 name, 2 CC, 3 total, 4 to 15 the twelve months. Columns 3 to 15
            ' are numeric for all 2000 rows.
            ss.ActiveSheet.Columns.Count = 16
            ss.ActiveSheet.Rows.Count = 2000
            ss.ActiveSheet.Cells(0, 3, ss.ActiveSheet.Rows.Count - 1, 15).CellType = dbct
            ss.ActiveSheet.RowHeaderVisible = False
            ss.ActiveSheet.ColumnHeader.RowCount = 2
            ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
            ss.ActiveSheet.Columns.Default.Width = 70
            ss.ActiveSheet.Columns(1).Width = 150
            ss.ActiveSheet.Columns(2).Width = 70
            ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = If(Company, "")
            ss.ActiveSheet.ColumnHeader.Cells(0, 1).ColumnSpan = 2
            ss.ActiveSheet.ColumnHeader.Cells(1, 1).Text = If(CC, "")
            ss.ActiveSheet.ColumnHeader.Cells(1, 1).ColumnSpan = 2
            ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Product Sales/Margins Report"
            ss.ActiveSheet.ColumnHeader.Cells(1, 0).Text = " "
            ss.ActiveSheet.ColumnHeader.Cells(1, 2).Text = "CC"
            ss.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "TOTAL"
            ' Any view other than those listed, including FCT6 and later, labels the months with
            ' Periods(61..72).
            If ToolStripComboBox1.Text = "CYFCT" Then
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i)
                Next
            ElseIf ToolStripComboBox1.Text = "NYFCT" Then
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i + 12)
                Next
            ElseIf ToolStripComboBox1.Text = "FYFCT" Then
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i + 24)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT4" Then
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i + 36)
                Next
            ElseIf ToolStripComboBox1.Text = "FCT5" Then
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i + 48)
                Next
            Else
                For i = 1 To 12
                    ss.ActiveSheet.ColumnHeader.Cells(1, i + 3).Text = Periods(i + 60)
                Next
            End If

            ' ProductMargins reads the combo text again for its own query, so headings and data
            ' follow the same view.
            ProductMargins()

        ElseIf Action1 = "PCentAcct" Then
            ' The remaining reports clear the whole control and pass it to their own builders.
            ss.Reset()
            PCentAcct(ss, ToolStripComboBox1.Text)

        ElseIf Action1 = "KeyAss" Then
            ss.Reset()
            KeyAssumptions(ss)
        ElseIf Action1 = "FixedAssets" Then
            ss.Reset()
            FA(ss)
        ElseIf Action1 = "Loans" Then
            ss.Reset()
            Loans(ss)
        End If
    End Sub
    ''' <summary>
    ''' Sets up the three-row heading used by the management P&amp;L and balance sheet. Row 0 holds
    ''' the company, row 1 holds CCentName and the group titles, and row 2 holds Act, Bud and LY
    ''' under each group. YTD is called first, before any fld string that uses the YTD expressions
    ''' is built.
    ''' </summary>
    Sub HeadingsMgtAccs()
        YTD()
        ss.ActiveSheet.ColumnHeader.RowCount = 3
        ss.ActiveSheet.Columns.Default.Width = Colw
        ss.ActiveSheet.Columns(0).Width = 10
        ss.ActiveSheet.Columns(1).Width = 400
        ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        ss.ActiveSheet.Columns.Count = 11
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "--PERIOD"
        ss.ActiveSheet.ColumnHeader.Cells(1, 3).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 4).Text = "--"
        ss.ActiveSheet.ColumnHeader.Cells(1, 6).Text = "--YTD"
        ss.ActiveSheet.ColumnHeader.Cells(1, 6).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 7).Text = "--"
        ss.ActiveSheet.ColumnHeader.Cells(1, 9).Text = "--FULLYR"
        ss.ActiveSheet.ColumnHeader.Cells(1, 9).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 10).Text = "--"

        ss.ActiveSheet.Columns(4).Border = bord
        ss.ActiveSheet.Columns(7).Border = bord
        ss.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Act"
        ss.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud"
        ss.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "LY"
        ss.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "Act"
        ss.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Bud"
        ss.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "LY"
        ss.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "Act"
        ss.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Bud"
        ss.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "LY"
    End Sub
    ''' <summary>
    ''' Heading for the twelve-month layout: column 1 holds descriptions, and columns 2 to 13 are
    ''' labelled Periods(1..12) whatever TS is. Column 14 holds the Total.
    ''' </summary>
    Sub HeadingsbyMnth()
        ss.ActiveSheet.Columns.Count = 15
        ss.ActiveSheet.ColumnHeader.RowCount = 3
        ss.ActiveSheet.Columns.Default.Width = Colw
        ss.ActiveSheet.Columns(0).Width = 10
        ss.ActiveSheet.Columns(1).Width = 400
        ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To 12
            ss.ActiveSheet.ColumnHeader.Cells(2, i + 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ss.ActiveSheet.ColumnHeader.Cells(2, i + 1).Text = Periods(i)

        Next
        ss.ActiveSheet.ColumnHeader.Cells(2, 14).Text = "Total"
        ss.ActiveSheet.ColumnHeader.Cells(2, 14).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
    End Sub
    ''' <summary>
    ''' Fills a statutory sheet already loaded from the workbook. The order matters. CheckRptFormat
    ''' first removes or hides columns for the Action1 and Rptsect pair. CheckRptsection then reads
    ''' the section markers and trims or hides rows, and RefreshRpt2 runs on the result.
    ''' </summary>
    Sub StatRpt()
        ss.ActiveSheet.Columns.Count = 59
        ss.ActiveSheet.Rows.Count = 500
        ' Period, CC, company and CCentName go into fixed cells. Rows 0 and 1 and columns 0 to 6
        ' are hidden afterwards, so only the area from column 7 and row 2 onward shows.
        ss.ActiveSheet.Cells(1, 0).Text = Period
        ss.ActiveSheet.Cells(2, 8).Text = Period
        ss.ActiveSheet.Cells(2, 4).Text = CC
        ss.ActiveSheet.Cells(2, 7).Text = Company
        ss.ActiveSheet.Cells(3, 7).Text = CCentName
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        CheckRptFormat()
        CheckRptsection()
        RefreshRpt2(ss)

        For i = 0 To 1
            ss.ActiveSheet.SetRowVisible(i, False)
        Next
        For i = 0 To 6
            ss.ActiveSheet.SetColumnVisible(i, False)
        Next

    End Sub
    ''' <summary>
    ''' Lists each INC account for the CC pattern with its monthly values. Each account is followed
    ''' by rows from a COS query, a Gross Profit row and a Gross Profit % row, then a blank row
    ''' before the next account. All rows use relative R1C1 formulas, so they stay correct wherever
    ''' a block lands.
    ''' </summary>
    Sub ProductMargins()
        ' This local TS hides the shared field, so the report follows the combo text and leaves
        ' the field unchanged.
        Dim TS As String = ToolStripComboBox1.Text
        Dim s As String
        ss.ActiveSheet.Rows.Count = 2000
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1

        ' Income rows whose CCName is 0 or ENTERRATE are left out.
        SQL = "Select CC,CCname,ACCT,Acctname," & TS & "_1 AS [Per1], " & TS & "_2 AS [Per2], " & TS & "_3 AS [Per3], " & TS & "_4 AS [Per4], " & TS & "_5 AS [Per5], " & TS & "_6 AS [Per6], " & TS & "_7 AS [Per7], " & TS & "_8 AS [Per8], " & TS & "_9 AS [Per9], " & TS & "_10 AS [Per10], " & TS & "_11 AS [Per11], " & TS & "_12 AS [Per12] from NL" & VER & " WHERE (left(TYPE,3) = 'INC') and CCName <> '0' and CCname <> 'ENTERRATE' and CC like '" & Replace(CC, "'", "''") & "';"
        Using connection = New OleDbConnection(strConnection)
            connection.Open()
            Dim command As OleDbCommand = New OleDbCommand(SQL, connection)
            Dim DR As OleDbDataReader
            DR = command.ExecuteReader
            If DR.HasRows Then
                Rowcnt = 0
                While DR.Read
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = DR(2)
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = DR(3)
                    ss.ActiveSheet.Cells(Rowcnt, 2).Text = DR(0)
                    ' Column 3 totals the twelve month columns to its right, columns 4 to 15.
                    ss.ActiveSheet.Cells(Rowcnt, 3).Formula = "Sum(RC[1]:RC[12])"
                    For i = 4 To DR.FieldCount - 1
                        If Not IsDBNull(DR(i)) Then
                            ' Income is shown with its sign flipped, while the COS values below
                            ' are written as stored. Null months are left empty.
                            ss.ActiveSheet.Cells(Rowcnt, i).Text = -(DR(i))
                        End If
                    Next
                    Rowcnt += 1

                    Dim Pkcommand As OleDbCommand
                    ' The second command runs on the same connection while DR is still open. It is
                    ' closed before DR reads its next row.
                    s = "Select CC,CCname,ACCT,Acctname," & TS & "_1 AS [Per1], " & TS & "_2 AS [Per2], " & TS & "_3 AS [Per3], " & TS & "_4 AS [Per4], " & TS & "_5 AS [Per5], " & TS & "_6 AS [Per6], " & TS & "_7 AS [Per7], " & TS & "_8 AS [Per8], " & TS & "_9 AS [Per9], " & TS & "_10 AS [Per10], " & TS & "_11 AS [Per11], " & TS & "_12 AS [Per12] from NL" & VER & " WHERE left(TYPE,3) = 'COS' and ACCT = '" & Replace(DR(1).ToString(), "'", "''") & "' and CC like '" & Replace(CC, "'", "''") & "';"
                    Pkcommand = New OleDbCommand(s, connection)
                    Dim PKDR As OleDbDataReader
                    PKDR = Pkcommand.ExecuteReader
                    While PKDR.Read
                        ' Rowcnt moves on only after this inner loop, so each account block is
                        ' four rows: income, cost, profit, percent.
                        ss.ActiveSheet.Cells(Rowcnt, 0).Text = PKDR(2)
                        ss.ActiveSheet.Cells(Rowcnt, 1).Text = PKDR(3)
                        ss.ActiveSheet.Cells(Rowcnt, 2).Text = PKDR(0)
                        ss.ActiveSheet.Cells(Rowcnt, 3).Formula = "Sum(RC[1]:RC[12])"
                        For i = 4 To PKDR.FieldCount - 1
                            If Not IsDBNull(PKDR(i)) Then
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = PKDR(i)
                            End If
                        Next
                    End While
                    PKDR.Close()
                    Rowcnt += 1
                    ' Gross Profit is the row two above minus the row above, that is income minus
                    ' cost, for columns 3 to 15. Example: income 1000 and cost 600 give 400.
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Gross Profit"
                    For i = 3 To DR.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i).Formula = "R[-2]C[0]-R[-1]C[0]"
                    Next
                    Rowcnt += 1
                    ' Gross Profit % divides the profit row by the income row three above; 400
                    ' over 1000 shows 40%. A zero income row makes the cell divide by zero.
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Gross Profit %"
                    ss.ActiveSheet.Cells(Rowcnt, 3, Rowcnt, 15).CellType = pctcell
                    For i = 3 To DR.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i).Formula = "R[-1]C[0]/R[-3]C[0]"
                    Next
                    Rowcnt += 2

                End While
            End If
            connection.Close()
        End Using
        ' Trims the sheet to the rows written.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1

    End Sub
    ''' <summary>
    ''' Builds the debtor schedule for view nTS, or its Output VAT or receipts version when VATRpt
    ''' or Pyts is set. For each INC account it works out 13 month-end balances from monthly values
    ''' and debtor days. It grosses them up by the ASS1 VAT share, removes the WHOLD share, and
    ''' writes them in columns 4 to 16. Columns 17 to 28 get days, VAT or payments. Accounts are
    ''' grouped by MAPACCT so subtotals can split the rows before and after the label row.
    ''' </summary>
    Sub TradeDebtors()

        Dim Val1(14) As Object
        Dim cnt As Integer
        ' Setting the count to 0 first clears all old cells before the fresh 2000 rows are
        ' formatted.
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.Rows.Count = 2000
        ' Columns 5 to 28 get the number format and columns 2 to 3 the percent format for every
        ' row.
        ss.ActiveSheet.Cells(0, 5, ss.ActiveSheet.Rows.Count - 1, 28).CellType = dbct
        ss.ActiveSheet.Cells(0, 2, ss.ActiveSheet.Rows.Count - 1, 3).CellType = pctcell

        Using connection = New OleDbConnection(strConnection)
            connection.Open()
            Dim Actcommand As OleDbCommand
            Dim ActDR As OleDbDataReader
            ' Val4 accumulates the integer balances over all accounts for the Totals row, and DD
            ' accumulates the VAT values.
            Dim Val4(14), Val5(14), Val6(14), DD(14) As Object
            Dim TDChecks(17) As Double
            Dim DDays(13) As Double
            Dim xxx() As String
            Dim NFLOOP, NFDR As Integer
            cnt = 0
            NFDR = 4
            ' For CYFCT, zPer is 1, so both INV columns are INV1, and the four brought-forward
            ' values are zeroed later. For later views, NFLOOP = zPer - 1 points at the previous
            ' year's list, whose last four values are brought forward.
            If TS = "CYFCT" Then
                NFLOOP = zPer
            Else
                NFLOOP = zPer - 1
            End If
            ' Column positions matter because the loops below read by index: 0 ACCT, 1 name, 2
            ' DDAYS, 3 ASS1, 4 ASS2, 5 SDAYS, 6 METH1, 7 WHOLD, 8 and 9 the two INV lists. Then
            ' come 10 to 13 for bfTS months 9 to 12, 14 to 25 for nTS months 1 to 12, 26 for cfTS
            ' month 1, and 27 for MAPACCT.
            SQL = "Select ACCT, ACCTName, DDAYS, ASS1, ASS2, SDAYS, METH1, WHOLD, INV" & NFLOOP & ", INV" & zPer & ", " & bfTS & "_9, " & bfTS & "_10, " & bfTS & "_11, " & bfTS & "_12, " & nTS & "_1, " & nTS & "_2, " & nTS & "_3, " & nTS & "_4, " & nTS & "_5, " & nTS & "_6, " & nTS & "_7, " & nTS & "_8, " & nTS & "_9, " & nTS & "_10, " & nTS & "_11, " & nTS & "_12, " & cfTS & "_1, MAPACCT from NL" & VER & " WHERE left(TYPE,3)='INC' and Meth1 <> 'PROVISION' and CC like '" & Replace(CC, "'", "''") & "' order by MAPACCT,ACCT;"
            Actcommand = New OleDbCommand(SQL, connection)
            ActDR = Actcommand.ExecuteReader()
            For i = 0 To 16
                TDChecks(i) = 0
            Next
            For i = 0 To 13
                Val1(i) = 0
                Val4(i) = 0
                Val5(i) = 0
                DD(i) = 0
                Val6(i) = 0
            Next
            Rowcnt = 0

            While ActDR.Read()
                ' A Non-Factored label row is inserted whenever MAPACCT differs from the previous
                ' account's value, with cnt starting at 0. NFDR keeps the row of the latest label
                ' for the subtotal formulas.
                If ActDR(27) <> cnt Then
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Non-Factored"
                    NFDR = Rowcnt
                    Rowcnt += 1
                End If
                ss.ActiveSheet.Cells(Rowcnt, 0).Text = ActDR(0)
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = ActDR(1)
                ' Column 2 is the account's VAT rate, ASS1 times VATPC percent. For example, ASS1
                ' 1 and VATPC 20 give 0.2, shown as 20%.
                ss.ActiveSheet.Cells(Rowcnt, 2).Text = ActDR(3) * VATPC / 100
                ss.ActiveSheet.Cells(Rowcnt, 3).Text = ActDR(7)

                ' A DDAYS string of exactly 216 characters is read as three-digit day counts per
                ' month. Anything else uses ASS2 as one day count for all 13 slots, or 0 when ASS2
                ' is null.
                If Len(Trim(ActDR(2) & "")) = 216 Then
                    ss.ActiveSheet.Cells(Rowcnt, 4).Text = "Days by mnth"
                    If TS = "CYFCT" Then
                        ' Slot 0 is the month before the view's first month. It is read three
                        ' characters before z, or from characters 34 to 36 under CYFCT.
                        DDays(0) = Mid(ActDR(2), 34, 3)
                    Else
                        DDays(0) = Mid(ActDR(2), z - 3, 3)
                    End If
                    ' Slot j reads characters 3(j-1)+z to 3(j-1)+z+2. With z = 37, month 5 reads
                    ' characters 49 to 51.
                    For j = 1 To 12
                        If Not IsDBNull(ActDR(2)) And ActDR(2) <> 0 Then
                            DDays(j) = Int(Mid(ActDR(2), 3 * (j - 1) + z, 3))
                        Else
                            DDays(j) = 0
                        End If
                    Next
                Else
                    ss.ActiveSheet.Cells(Rowcnt, 4).Text = "Default Days"
                    For j = 0 To 12
                        If Not IsDBNull(ActDR(4)) Then
                            DDays(j) = ActDR(4)
                        Else
                            DDays(j) = 0
                        End If
                    Next
                End If

                ' TDChecks(0..3) are the four months before the year and TDChecks(4..15) are its
                ' twelve months, so TDChecks(i + 3) is month i. For ACCRUE, or PREPAY with a
                ' twelve-value current list, the values come from the comma lists. The current
                ' list gives the year, and items 8 to 11 of the earlier list give the four months
                ' before. Otherwise they are taken from query columns 10 to 26.
                If (ActDR(6) = "ACCRUE") Or (ActDR(6) = "PREPAY" AndAlso Not IsDBNull(ActDR(9)) AndAlso Len(ActDR(9)) - Len(ActDR(9).Replace(",", "")) = 11) Then
                    Vartext = ActDR(9)
                    xxx = Vartext.Split(",")
                    For i = 4 To 15
                        TDChecks(i) = CDbl(xxx(i - 4))
                    Next
                    Vartext = ActDR(8)
                    xxx = Vartext.Split(",")
                    For i = 0 To 3
                        TDChecks(i) = CDbl(xxx(i + 8))
                    Next
                    ' For the current forecast year, the brought-forward months are set to zero.
                    If nTS = "CYFCT" Then
                        TDChecks(0) = 0
                        TDChecks(1) = 0
                        TDChecks(2) = 0
                        TDChecks(3) = 0
                    End If
                Else
                    For j = 0 To 16
                        TDChecks(j) = ActDR(j + 10)
                    Next
                End If

                ' The balance for month i is the unpaid part of recent months after DDays(i) days,
                ' counting back in whole months of 30 days, then negated. Example: 45 days, with
                ' 1000 this month and 800 last month, gives -(1000 + 800 × 15/30) = -1400. Up to
                ' 30 days it is a share of this month alone. Over 90 days, the three months are
                ' spread over 90 days.
                For i = 0 To 12
                    ' With Mnth1days set, month 1 always uses the single-month rule whatever its
                    ' day count.
                    If (i = 1) And Mnth1days = True Then
                        Val1(i) = -((TDChecks(i + 3)) * DDays(i) / 30)
                    ElseIf DDays(i) < 31 Then
                        Val1(i) = -((TDChecks(i + 3)) * DDays(i) / 30)
                    ElseIf DDays(i) < 61 Then
                        Val1(i) = -(TDChecks(i + 3) + (TDChecks(i + 2)) * (DDays(i) - 30) / 30)
                    ElseIf DDays(i) < 91 Then
                        Val1(i) = -(TDChecks(i + 3) + TDChecks(i + 2) + (TDChecks(i + 1)) * (DDays(i) - 60) / 30)
                    Else
                        Val1(i) = -((TDChecks(i + 3) + TDChecks(i + 2) + TDChecks(i + 1)) * DDays(i) / 90)
                    End If
                    ' Outstanding debtor balances - ex VAT

                    Val4(i) = Int(Val4(i) + (Val1(i) + Val1(i) * (VATPC / 100 * ActDR(3))) * (1 - ActDR(7)))
                    ' Val5 is the VAT share on this month's value after removing the WHOLD share.
                    ' DD keeps its running total across accounts.
                    Val5(i) = -TDChecks(i + 3) * Convert.ToDouble(VATPC / 100) * ActDR(3) * (1 - ActDR(7))
                    DD(i) = DD(i) + Val5(i)
                    ' Balance mode shows the grossed-up, WHOLD-reduced balance, truncated by Int.
                    ' VAT mode shows -TDChecks(i + 3) in the same columns.
                    If VATRpt = False Then
                        ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = Int((Val1(i) + Val1(i) * (VATPC / 100 * ActDR(3))) * (1 - ActDR(7)))
                    Else
                        ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = -TDChecks(i + 3)
                    End If
                Next
                ' Second block, months 1 to 12 in columns 17 to 28: the VAT amount, a payments
                ' figure, or the day count of the previous slot.
                For i = 1 To 12
                    If (VATRpt = True) Then
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = -TDChecks(i + 3) * (VATPC / 100 * ActDR(3))
                    ElseIf (Pyts = True) Then
                        ' Payments: last month's grossed-up balance, minus this month's value,
                        ' plus Val5, minus this month's grossed-up balance. Example with no VAT:
                        ' balances -1000 then -1200 and a value of 500 give -1000 - 500 + 1200 =
                        ' -300.
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = ((Val1(i - 1) * (1 + (VATPC / 100 * ActDR(3))) - TDChecks(i + 3) + Val5(i)) - Val1(i) * (1 + (VATPC / 100 * ActDR(3))))
                    Else
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = DDays(i - 1)
                    End If
                Next
                Rowcnt += 1
                ' cnt keeps this account's MAPACCT for the next comparison and for choosing the
                ' total layout after the loop.
                cnt = ActDR(27)
            End While
            ' Adds one blank row, then a Totals row that becomes the last row of the sheet.
            Rowcnt += 1
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Totals"
            ss.ActiveSheet.Rows.Count = Rowcnt + 1
            ' If the last account's MAPACCT is 0, there is a single block. VAT and payment modes
            ' sum every row above into the Totals row. Balance mode writes the Val4 totals for
            ' months 1 to 12 into columns 5 to 16.
            If cnt = 0 Then
                If (VATRpt = True) Or (Pyts = True) Then
                    For i = 1 To 24
                        ' From the last row, R[-1] to R[-(Rows.Count-1)] covers every row down to
                        ' row 0. Example: with 50 rows, row 49 gets sum(R[-1]C:R[-49]C), summing
                        ' rows 0 to 48.
                        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, i + 4).Formula = "sum(R[-1]C:R[-" & ss.ActiveSheet.Rows.Count - 1 & "]C)"
                    Next
                Else
                    For i = 1 To 12
                        ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = Val4(i)
                    Next
                End If
            Else
                ' With groups, each column gets three formulas. The label row NFDR sums rows 0 to
                ' NFDR - 1. The blank row before Totals sums rows NFDR + 1 to the last account.
                ' Totals adds those two. Example: NFDR 10 and 30 rows give row 10 = rows 0..9, row
                ' 28 = rows 11..27, and row 29 = row 28 + row 10.
                For i = 1 To 24
                    ss.ActiveSheet.Cells(NFDR, i + 4).Formula = "sum" & "(R[-1]C:R[-" & NFDR & "]C)"
                    ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 2, i + 4).Formula = "sum(R[-1]C:R[-" & ss.ActiveSheet.Rows.Count - NFDR - 3 & "]C)"
                    ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, i + 4).Formula = "R[-1]C+R[-" & ss.ActiveSheet.Rows.Count - NFDR - 1 & "]C"
                Next
            End If
            connection.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Builds the same schedule for creditors: OVH, COS and XCT accounts, excluding 1DISP,
    ''' PROVISION and EMPLOY, with CDAYS as the days. Balances and VAT values are written with the
    ''' opposite sign to the debtor sheet. There is no MAPACCT grouping, so totals cover rows 0 to
    ''' the last account.
    ''' </summary>
    Sub TradeCreditors()

        ' Creds holds 13 day counts, with slot 0 being the month before the year, as DDays does
        ' for debtors.
        Dim Creds(13) As Double
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.Rows.Count = 2000
        ss.ActiveSheet.Cells(0, 5, ss.ActiveSheet.Rows.Count - 1, 28).CellType = dbct
        ss.ActiveSheet.Cells(0, 2, ss.ActiveSheet.Rows.Count - 1, 3).CellType = pctcell
        Using connection = New OleDbConnection(strConnection)
            connection.Open()
            Dim Actcommand As OleDbCommand
            Dim ActDR As OleDbDataReader
            Dim Val3(14), Val4(14), Val5(14), Val6(14) As Object
            Dim TCChecks(17) As Double
            Dim xxx() As String
            Dim NFLOOP As Integer

            ' This tests nTS where TradeDebtors tests TS. List sets nTS from TS just before the
            ' call, so both give the same NFLOOP.
            If nTS = "CYFCT" Then
                NFLOOP = zPer
            Else
                NFLOOP = zPer - 1
            End If


            ' Same column layout as the debtor query up to index 26, with CDAYS at index 2 and no
            ' MAPACCT.
            SQL = "Select ACCT, ACCTName, CDAYS, ASS1, ASS2, SDAYS, METH1, WHOLD, INV" & NFLOOP & ", INV" & zPer & ", " & bfTS & "_9, " & bfTS & "_10, " & bfTS & "_11, " & bfTS & "_12, " & nTS & "_1, " & nTS & "_2, " & nTS & "_3, " & nTS & "_4, " & nTS & "_5, " & nTS & "_6, " & nTS & "_7, " & nTS & "_8, " & nTS & "_9, " & nTS & "_10, " & nTS & "_11, " & nTS & "_12, " & cfTS & "_1  from NL" & VER & " WHERE (left(TYPE,3)='OVH' or left(TYPE,3)='COS' or left(TYPE,3)='XCT') and ACCT<>'1DISP' and Meth1 <> 'PROVISION' and METH1<>'EMPLOY' and CC like '" & Replace(CC, "'", "''") & "' order by ACCT;"
            Actcommand = New OleDbCommand(SQL, connection)
            ActDR = Actcommand.ExecuteReader()

            For i = 0 To 16
                TCChecks(i) = 0
            Next
            For i = 0 To 13
                Val3(i) = 0
                Val4(i) = 0
                Val5(i) = 0
                Val6(i) = 0

            Next

            Rowcnt = 0

            While ActDR.Read()
                ss.ActiveSheet.Cells(Rowcnt, 0).Text = ActDR(0)
                ss.ActiveSheet.Cells(Rowcnt, 1).Text = ActDR(1)

                ss.ActiveSheet.Cells(Rowcnt, 2).Text = ActDR(3) * VATPC / 100

                ss.ActiveSheet.Cells(Rowcnt, 3).Text = ActDR(7)

                If Len(Trim(ActDR(2) & "")) = 216 Then
                    ss.ActiveSheet.Cells(Rowcnt, 4).Text = "Days by mnth"
                    If TS = "CYFCT" Then
                        Creds(0) = Mid(ActDR(2), 34, 3)
                    Else
                        Creds(0) = Mid(ActDR(2), z - 3, 3)
                    End If
                    For j = 1 To 12
                        ' A stored value of "0" or 0 gives zero days for all twelve months.
                        If Not IsDBNull(ActDR(2)) And ActDR(2) <> "0" And ActDR(2) <> 0 Then
                            Creds(j) = Mid(ActDR(2), 3 * (j - 1) + z, 3)
                        Else
                            Creds(j) = 0
                        End If
                    Next
                Else
                    ss.ActiveSheet.Cells(Rowcnt, 4).Text = "Default Days"
                    For j = 0 To 12
                        ' A null or zero ASS2 gives zero days, so the balance is zero for every
                        ' month.
                        If Not IsDBNull(ActDR(4)) AndAlso ActDR(4) <> 0 Then
                            Creds(j) = ActDR(4)
                        Else
                            Creds(j) = 0
                        End If
                    Next
                End If

                ' The comma lists are used for ACCRUE and any METH1 starting with STOCK, but only
                ' when the current INV list has exactly 12 values. Other accounts take the query's
                ' month columns.
                If ((ActDR(6) = "ACCRUE") Or Strings.Left(ActDR(6), 5) = "STOCK") And (Not IsDBNull(ActDR(9)) AndAlso Len(ActDR(9)) - Len(ActDR(9).Replace(",", "")) = 11) Then
                    Vartext = ActDR(9)
                    xxx = Vartext.Split(",")
                    For i = 4 To 15
                        TCChecks(i) = CDbl(xxx(i - 4))
                    Next
                    Vartext = ActDR(8)
                    xxx = Vartext.Split(",")
                    For i = 0 To 3
                        TCChecks(i) = CDbl(xxx(i + 8))
                    Next
                    If nTS = "CYFCT" Then
                        TCChecks(0) = 0
                        TCChecks(1) = 0
                        TCChecks(2) = 0
                        TCChecks(3) = 0
                    End If
                Else
                    For i = 0 To 16
                        TCChecks(i) = ActDR(i + 10)
                    Next
                End If

                ' Same days-to-balance rule as the debtor schedule; Val3 is negative for positive
                ' costs and positive day counts.
                For i = 0 To 12
                    If (i = 1) And Mnth1days = True Then
                        Val3(i) = -((TCChecks(i + 3)) * Creds(i) / 30)
                    ElseIf Creds(i) < 31 Then
                        Val3(i) = -((TCChecks(i + 3)) * Creds(i) / 30)
                    ElseIf Creds(i) < 61 Then
                        Val3(i) = -(TCChecks(i + 3) + (TCChecks(i + 2)) * (Creds(i) - 30) / 30)
                    ElseIf Creds(i) < 91 Then
                        Val3(i) = -(TCChecks(i + 3) + TCChecks(i + 2) + (TCChecks(i + 1)) * (Creds(i) - 60) / 30)
                    Else
                        Val3(i) = -((TCChecks(i + 3) + TCChecks(i + 2) + TCChecks(i + 1)) * Creds(i) / 90)
                    End If
                    Val4(i) = Int(Val4(i) + (Val3(i) + Val3(i) * (VATPC / 100 * ActDR(3))) * (1 - ActDR(7)))
                    ' VAT on this month's costs after removing the WHOLD share, summed into Val6.
                    Val5(i) = TCChecks(i + 3) * Convert.ToDouble(VATPC / 100) * ActDR(3) * (1 - ActDR(7))

                    Val6(i) = Val6(i) + Val5(i)

                    If VATRpt = False Then
                        ' With the sign reversed, positive costs give positive balances.
                        ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = -(Int((Val3(i) + Val3(i) * (VATPC / 100 * ActDR(3))) * (1 - ActDR(7))))
                    Else
                        ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = (TCChecks(i + 3))
                    End If
                Next

                For i = 1 To 12
                    If (VATRpt = True) Then
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = (TCChecks(i + 3) * (VATPC / 100 * ActDR(3)))
                    ElseIf (Pyts = True) Then
                        ' Payments: the negated last grossed-up balance, plus this month's costs
                        ' and Val5, plus this month's grossed-up balance. Example with no VAT:
                        ' balances -1000 and -1200 and costs of 500 give 1000 + 500 - 1200 = 300.
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = (-Val3(i - 1) * (1 + (VATPC / 100 * ActDR(3))) + TCChecks(i + 3) + Val5(i)) + Val3(i) * (1 + (VATPC / 100 * ActDR(3)))
                    Else
                        ss.ActiveSheet.Cells(Rowcnt, i + 16).Text = Creds(i - 1)
                    End If
                Next
                Rowcnt += 1
            End While
            Rowcnt += 1
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Totals"
            ss.ActiveSheet.Rows.Count = Rowcnt + 1
            ' VAT and payment modes sum all rows from row 0 into the Totals row. Balance mode
            ' writes the Val4 totals with the sign reversed.
            If (VATRpt = True) Or (Pyts = True) Then
                For i = 1 To 24
                    ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, i + 4).Formula = "sum(R[-1]C:R[-" & ss.ActiveSheet.Rows.Count - 1 & "]C)"
                Next
            Else

                For i = 1 To 12
                    ss.ActiveSheet.Cells(Rowcnt, i + 4).Text = -Val4(i)
                Next
            End If

            connection.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Prepares one year sheet of the plan pack after its workbook is loaded. It reads the section
    ''' markers and applies CheckRptFormat, which sets TS and FCTPER from Action1. It then writes
    ''' period headings above the P&amp;L, balance sheet, funds-flow and cash-flow blocks, and runs
    ''' RefreshRpt2. Hidden rows and columns are set last.
    ''' </summary>
    Sub StatRptPack()

        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        ' The markers must be read before Rows.Count is set to XLSLAST, which comes from them.
        ' They are integers held in rows 2 to 4, columns 1 and 2.
        XLSLAST = Int(ss.ActiveSheet.Cells(2, 2).Text)
        XLSBS1 = Int(ss.ActiveSheet.Cells(2, 1).Text)
        XLSFF1 = Int(ss.ActiveSheet.Cells(3, 1).Text)
        XLSCF1 = Int(ss.ActiveSheet.Cells(4, 1).Text)
        XLSCF2 = Int(ss.ActiveSheet.Cells(4, 2).Text)
        XLSFF2 = Int(ss.ActiveSheet.Cells(3, 2).Text)

        ss.ActiveSheet.Columns.Count = 22
        ss.ActiveSheet.Rows.Count = XLSLAST
        CheckRptFormat()
        ss.ActiveSheet.Cells(1, 0).Text = Period
        ss.ActiveSheet.Cells(2, 8).Text = Period
        ss.ActiveSheet.Cells(2, 4).Text = CC
        ss.ActiveSheet.Cells(2, 7).Text = Company
        ' An empty CCentName, or a CC equal to that underscore pattern, is labelled Consolidated.
        ' The name is written to both heading positions.
        If CCentName = "" Or CC = "______" Then CCentName = "Consolidated"
        ss.ActiveSheet.Cells(3, 7).Text = CCentName
        ss.ActiveSheet.Cells(27, 7).Text = Company
        ss.ActiveSheet.Cells(28, 7).Text = CCentName
        ' Funds-flow headings go on the row after XLSFF1: Total in column 21, and periods in
        ' columns 9 to 20 as text cells.
        z = XLSFF1 + 1
        ss.ActiveSheet.Cells(z, 21).Text = "Total"

        For i = 1 To 12
            ss.ActiveSheet.Cells(z, 8 + i).CellType = txtcell

            ' Period offsets go up to FCT6 here; later views get TS_1 style labels.
            If TS = "CYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i)
            ElseIf TS = "NYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 12)
            ElseIf TS = "FYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 24)
            ElseIf TS = "FCT4" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 36)
            ElseIf TS = "FCT5" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 48)
            ElseIf TS = "FCT6" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 60)
            Else
                ss.ActiveSheet.Cells(z, 8 + i).Text = TS & "_" & i
            End If
            ss.ActiveSheet.Cells(z, 8 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
        ' The cash-flow heading goes on the row after XLSCF1. The listed rows at fixed offsets
        ' from it and from XLSCF2 are hidden.
        z = XLSCF1 + 1
        ss.ActiveSheet.Cells(z, 21).Text = "Total"
        ss.ActiveSheet.Cells(z, 21).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.SetRowVisible(z + 3, False)
        ss.ActiveSheet.SetRowVisible(z + 4, False)
        ss.ActiveSheet.SetRowVisible(XLSCF2 - 1, False)
        ss.ActiveSheet.SetRowVisible(XLSCF2, False)
        ss.ActiveSheet.SetRowVisible(XLSCF2 + 2, False)
        ss.ActiveSheet.SetRowVisible(XLSCF2 + 3, False)

        ss.ActiveSheet.SetRowVisible(XLSCF2 + 7, False)
        ss.ActiveSheet.SetRowVisible(XLSCF2 + 8, False)
        For i = 1 To 12
            ss.ActiveSheet.Cells(z, 8 + i).CellType = txtcell

            If TS = "CYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i)
            ElseIf TS = "NYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 12)
            ElseIf TS = "FYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 24)
            ElseIf TS = "FCT4" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 36)
            ElseIf TS = "FCT5" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 48)
            ElseIf TS = "FCT6" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 60)
            Else
                ss.ActiveSheet.Cells(z, 8 + i).Text = TS & "_" & i
            End If
            ss.ActiveSheet.Cells(z, 8 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next

        ' Balance sheet heading row: BF in column 8 for the opening column, then the twelve
        ' periods.
        z = XLSBS1 + 1
        ss.ActiveSheet.Cells(z, 8).Text = "BF"
        ss.ActiveSheet.Cells(z, 8).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To 12
            ss.ActiveSheet.Cells(z, 8 + i).CellType = txtcell

            If TS = "CYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i)
            ElseIf TS = "NYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 12)
            ElseIf TS = "FYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 24)
            ElseIf TS = "FCT4" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 36)
            ElseIf TS = "FCT5" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 48)
            ElseIf TS = "FCT6" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 60)
            Else
                ss.ActiveSheet.Cells(z, 8 + i).Text = TS & "_" & i
            End If
            ss.ActiveSheet.Cells(z, 8 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
        ' The P&L heading sits on row 4, with Total in column 21.
        z = 4
        ss.ActiveSheet.Cells(z, 21).Text = "Total"
        ss.ActiveSheet.Cells(z, 21).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To 12
            If TS = "CYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i)
            ElseIf TS = "NYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 12)
            ElseIf TS = "FYFCT" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 24)
            ElseIf TS = "FCT4" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 36)
            ElseIf TS = "FCT5" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 48)
            ElseIf TS = "FCT6" Then
                ss.ActiveSheet.Cells(z, 8 + i).Text = Periods(i + 60)
            Else
                ss.ActiveSheet.Cells(z, 8 + i).Text = TS & "_" & i
            End If
            ss.ActiveSheet.Cells(z, 8 + i).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
        RefreshRpt2(ss)
        For i = 0 To 1
            ss.ActiveSheet.SetRowVisible(i, False)
        Next
        For i = 0 To 6
            ss.ActiveSheet.SetColumnVisible(i, False)
        Next
        ' Rows from XLSFF2 up to the row before XLSCF1 are hidden.
        For i = XLSFF2 To XLSCF1 - 1
            ss.ActiveSheet.SetRowVisible(i, False)
        Next

        ' Clears column 8 for rows 4 to 20, the opening-value column of the P&L block.
        ss.ActiveSheet.Cells(4, 8, 20, 8).Text = ""

    End Sub
    ''' <summary>
    ''' Reads the section markers and keeps only the section named by Rptsect. PL cuts the sheet
    ''' before the balance sheet. BS hides the P&amp;L rows and cuts before funds flow. FF and CF
    ''' keep all rows but hide those outside their section. Any other Rptsect leaves the rows
    ''' unchanged.
    ''' </summary>
    Sub CheckRptsection()
        XLSLAST = Int(ss.ActiveSheet.Cells(2, 2).Text)
        XLSBS1 = Int(ss.ActiveSheet.Cells(2, 1).Text)
        XLSFF1 = Int(ss.ActiveSheet.Cells(3, 1).Text)
        XLSCF1 = Int(ss.ActiveSheet.Cells(4, 1).Text)
        XLSFF2 = Int(ss.ActiveSheet.Cells(3, 2).Text)
        XLSCF2 = Int(ss.ActiveSheet.Cells(4, 2).Text)
        If Rptsect = "PL" Then
            ' Example: XLSBS1 = 60 keeps rows 0 to 57.
            ss.ActiveSheet.Rows.Count = XLSBS1 - 2
        ElseIf Rptsect = "BS" Then
            ss.ActiveSheet.Rows.Count = XLSFF1 - 2
            For i = 2 To XLSBS1 - 2
                ss.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Rptsect = "FF" Then
            ss.ActiveSheet.Rows.Count = XLSLAST
            For i = 2 To XLSFF1 - 2
                ss.ActiveSheet.SetRowVisible(i, False)
            Next
            For i = XLSFF2 To XLSLAST - 1
                ss.ActiveSheet.SetRowVisible(i, False)
            Next
        ElseIf Rptsect = "CF" Then
            ss.ActiveSheet.Rows.Count = XLSLAST
            For i = 1 To XLSCF1 - 2
                ss.ActiveSheet.SetRowVisible(i, False)
            Next
            ss.ActiveSheet.SetRowVisible(XLSCF2 + 7, False)
            ss.ActiveSheet.SetRowVisible(XLSCF2 + 8, False)
            ss.ActiveSheet.SetRowVisible(XLSCF2 - 1, False)
            ss.ActiveSheet.SetRowVisible(XLSCF2, False)
            ss.ActiveSheet.SetRowVisible(XLSCF2 + 2, False)
            ss.ActiveSheet.SetRowVisible(XLSCF2 + 3, False)

            ss.ActiveSheet.SetRowVisible(XLSCF1 + 4, False)
            ss.ActiveSheet.SetRowVisible(XLSCF1 + 5, False)
        End If

    End Sub
    ''' <summary>
    ''' Fits the workbook's columns to the report. MgtAccts and 5YrPlan remove or hide fixed column
    ''' ranges by section. Other Action1 values keep columns 8 to 21 for the opening value, twelve
    ''' months and Total. They then map Action1 to TS and FCTPER and write field names into row 0.
    ''' </summary>
    Sub CheckRptFormat()
        If Action1 = "MgtAccts" Then
            If Rptsect = "FF" Or Rptsect = "CF" Then
                For i = 8 To 46
                    ss.ActiveSheet.SetColumnVisible(i, False)
                Next
                ss.ActiveSheet.Columns.Count = 56
            Else
                If Strings.Left(Rptsect, 6) = "CustPL" Or Rptsect = "PLVar" Then
                    ' Columns.Remove shifts later columns left, so for BS the second Remove at 14
                    ' acts on the already shortened sheet.
                    ss.ActiveSheet.Columns.Remove(8, 14)
                    ss.ActiveSheet.Columns.Count = 23
                Else
                    ss.ActiveSheet.Columns.Remove(8, 39)
                    ss.ActiveSheet.Columns.Count = 17
                End If
                If Rptsect = "BS" Then
                    ss.ActiveSheet.Columns.Remove(14, 3)
                End If
            End If
        ElseIf Action1 = "5YrPlan" Then
            If Strings.Left(Rptsect, 6) = "CustPL" Or Strings.Left(Rptsect, 6) = "PLVar" Then
                ss.ActiveSheet.Columns.Remove(8, 29)
                ss.ActiveSheet.Columns.Count = 16
                For i = 8 To 15
                    ss.ActiveSheet.Columns(i).Width = 20
                Next
            ElseIf Rptsect = "BS" Then
                ss.ActiveSheet.Columns.Remove(8, 58)
                ss.ActiveSheet.Columns.Count = 16
            ElseIf Rptsect = "FF" Then
                ss.ActiveSheet.Columns.Remove(8, 51)
                ss.ActiveSheet.Columns.Count = 24
            Else
                ss.ActiveSheet.Columns.Remove(8, 51)
                ss.ActiveSheet.Columns.Count = 16
            End If
        Else
            If Rptsect = "CF" Then
                ss.ActiveSheet.SetColumnVisible(8, False)
                ss.ActiveSheet.Columns.Count = 22
                z = XLSCF1 + 1
                ss.ActiveSheet.Cells(z, 21).Text = "Total"
            ElseIf Rptsect = "FF" Then
                ss.ActiveSheet.SetColumnVisible(8, False)
                ss.ActiveSheet.Columns.Count = 22
                z = XLSFF1 + 1
                ss.ActiveSheet.Cells(z, 21).Text = "Total"

            ElseIf Rptsect = "BS" Then
                ss.ActiveSheet.Columns.Count = 21
                z = XLSBS1 + 1
                ss.ActiveSheet.Cells(z, 8).Text = "BF"
            Else
                ' PLAN keeps column 8 visible; other P&L sections hide it.
                If Rptsect <> "PLAN" Then ss.ActiveSheet.SetColumnVisible(8, False)
                ss.ActiveSheet.Columns.Count = 22
                z = 4
                ss.ActiveSheet.Cells(z, 21).Text = "Total"
            End If
            For i = 1 To 12
            Next
            ' Row 0 gets the field names for the sheet: column 8 the closing month of the year
            ' before, and columns 9 to 20 this view's months. Example: ForecastYr3 sets TS FYFCT
            ' and FCTPER 3, and writes NYFCT_12, then FYFCT_1 to FYFCT_12. StatRpt and StatRptPack
            ' hide row 0 afterwards.
            If (Action1 = "ForecastYr2") Then
                TS = "NYFCT"
                FCTPER = 2
                ss.ActiveSheet.Cells(0, 8).Text = "CYFCT_12"

                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "NYFCT_" & i
                Next
            ElseIf (Action1 = "ForecastYr3") Then
                TS = "FYFCT"
                FCTPER = 3
                ss.ActiveSheet.Cells(0, 8).Text = "NYFCT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FYFCT_" & i
                Next
            ElseIf (Action1 = "ForecastYr4") Then
                TS = "FCT4"
                FCTPER = 4
                ss.ActiveSheet.Cells(0, 8).Text = "FYFCT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT4_" & i
                Next
            ElseIf (Action1 = "ForecastYr5") Then
                TS = "FCT5"
                FCTPER = 5
                ss.ActiveSheet.Cells(0, 8).Text = "FCT4_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT5_" & i
                Next
            ElseIf (Action1 = "ForecastYr6") Then
                TS = "FCT6"
                FCTPER = 6
                ss.ActiveSheet.Cells(0, 8).Text = "FCT5_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT6_" & i
                Next
            ElseIf (Action1 = "ForecastYr7") Then
                TS = "FCT7"
                FCTPER = 7
                ss.ActiveSheet.Cells(0, 8).Text = "FCT6_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT7_" & i
                Next
            ElseIf (Action1 = "ForecastYr8") Then
                TS = "FCT8"
                FCTPER = 8
                ss.ActiveSheet.Cells(0, 8).Text = "FCT7_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT8_" & i
                Next
            ElseIf (Action1 = "ForecastYr9") Then
                TS = "FCT9"
                FCTPER = 9
                ss.ActiveSheet.Cells(0, 8).Text = "FCT8_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT9_" & i
                Next
            ElseIf (Action1 = "ForecastYr10") Then
                TS = "FCT10"
                FCTPER = 10
                ss.ActiveSheet.Cells(0, 8).Text = "FCT9_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "FCT10_" & i
                Next
            ElseIf (Action1 = "CurrentYr") Then
                TS = "CYFCT"
                FCTPER = 1
                ss.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "CYFCT_" & i
                Next
            ElseIf (Action1 = "Budget") Then
                TS = "CYBUD"
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "CYBUD_" & i
                Next
            ElseIf (Action1 = "Budget1") Then
                TS = "CYBUD1"
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "CYBUD1_" & i
                Next
            ElseIf (Action1 = "Budget2") Then
                TS = "CYBUD2"
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "CYBUD2_" & i
                Next
            ElseIf (Action1 = "LastYr") Then
                TS = "LYACT"
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "PYACT_12"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "LYACT_" & i
                Next
            ElseIf (Action1 = "PriorYr") Then
                TS = "PYACT"
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "Vatable"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = "PYACT_" & i
                Next

            Else
                TS = Action1
                FCTPER = 0
                ss.ActiveSheet.Cells(0, 8).Text = "Vatable"
                For i = 1 To 12
                    ss.ActiveSheet.Cells(0, 8 + i).Text = TS & "_" & i
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changing CC rebuilds the current report. CCentName is the text after the first hyphen, up to
    ''' 20 characters; for example, "100-Sales" gives "Sales". With no hyphen, InStr returns 0 and
    ''' the name starts at character 1.
    ''' </summary>
    Private Sub ToolStripComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Not Loading Then
            CC = ToolStripComboBox3.ComboBox.SelectedValue
            CCentName = Mid(ToolStripComboBox3.ComboBox.Text, InStr(1, ToolStripComboBox3.ComboBox.Text, "-") + 1, 20)

            ' Entries whose display text ends in ~A, rewritten from ~-1 in the Load handler, set
            ' ADJCC.
            If Strings.Right(ToolStripComboBox3.ComboBox.Text, 2) = "~A" Then
                ADJCC = True
            Else
                ADJCC = False
            End If

            List()
        End If
    End Sub

    ''' <summary>
    ''' Changing the view copies the text to TS and rebuilds. The PlanPack branch then overwrites TS
    ''' for each year, while the debtor and creditor schedules use it directly.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Not Loading Then
            TS = ToolStripComboBox1.Text
            List()
        End If
    End Sub

    ''' <summary>
    ''' The modes are exclusive: VAT Report and Dr/Cr Payments each turn the other flag off, and any
    ''' other entry turns both off.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Not Loading Then
            If ToolStripComboBox2.Text = "VAT Report" Then
                VATRpt = True
                Pyts = False
            ElseIf ToolStripComboBox2.Text = "Dr/Cr Payments" Then
                Pyts = True
                VATRpt = False
            Else
                VATRpt = False
                Pyts = False
            End If
            List()
        End If

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click

        Savexlsx(SaveFileDialog1, ss)
    End Sub

    ''' <summary>
    ''' Writes an edited schedule back to NL. Every row whose column 0 holds text other than Total
    ''' names an account (column 0) and a CC (column 2). Its values from column 4 onward are negated
    ''' and stored in the monthly columns of CYFCT to FCT6, and of FCT7 to FCT10 when Yrsfwd exceeds
    ''' 6. Rows labelled Invoiced/Paid in column 1 write BFPP and the comma lists Inv1 onward. The
    ''' Recalc routines then run.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' The arrays hold Mnthsfwd + 1 values. The updates below read indexes up to 71, or up to
        ' 119 when Yrsfwd > 6.
        Dim DebVal1(Mnthsfwd + 1), DebVal2(Mnthsfwd + 1) As Double
        Dim Period1 As String

        Period1 = ""
        Using connection = New OleDbConnection(strConnection)
            connection.Open()
            Dim DebtorSched As OleDbCommand
            DebtorSched = New OleDbCommand
            DebtorSched.Connection = connection

            For i = 0 To ss.ActiveSheet.Rows.Count - 1
                ' Period1 and CCTemp hold the latest account row, so an Invoiced/Paid row below it
                ' is saved to that account.
                If ss.ActiveSheet.Cells(i, 0).Text <> Nothing And ss.ActiveSheet.Cells(i, 0).Text <> "Total" Then
                    Period1 = Replace(ss.ActiveSheet.Cells(i, 0).Text, "'", "''")
                    CCTemp = Replace(ss.ActiveSheet.Cells(i, 2).Text, "'", "''")

                    For z = 0 To Mnthsfwd - 1
                        ' The sign is flipped back on the way in; a cell showing 1500 is stored as
                        ' -1500. Each year gets 12 consecutive values: CYFCT uses 0..11, NYFCT
                        ' 12..23, and so on up to FCT10 at 108..119.
                        DebVal2(z) = -1 * ss.ActiveSheet.Cells(i, z + 4).Text
                    Next
                    DebtorSched.CommandText = "Update NL" & VER & " Set CYFCT_1='" & DebVal2(0) & "',CYFCT_2='" & DebVal2(1) & "',CYFCT_3='" & DebVal2(2) & "',CYFCT_4='" & DebVal2(3) & "',CYFCT_5='" & DebVal2(4) & "',CYFCT_6='" & DebVal2(5) & "',CYFCT_7='" & DebVal2(6) & "',CYFCT_8='" & DebVal2(7) & "',CYFCT_9='" & DebVal2(8) & "',CYFCT_10='" & DebVal2(9) & "',CYFCT_11='" & DebVal2(10) & "',CYFCT_12='" & DebVal2(11) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set NYFCT_1='" & DebVal2(12) & "',NYFCT_2='" & DebVal2(13) & "',NYFCT_3='" & DebVal2(14) & "',NYFCT_4='" & DebVal2(15) & "',NYFCT_5='" & DebVal2(16) & "',NYFCT_6='" & DebVal2(17) & "',NYFCT_7='" & DebVal2(18) & "',NYFCT_8='" & DebVal2(19) & "',NYFCT_9='" & DebVal2(20) & "',NYFCT_10='" & DebVal2(21) & "',NYFCT_11='" & DebVal2(22) & "',NYFCT_12='" & DebVal2(23) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    DebtorSched.CommandText = "Update NL" & VER & " Set FYFCT_1='" & DebVal2(24) & "',FYFCT_2='" & DebVal2(25) & "',FYFCT_3='" & DebVal2(26) & "',FYFCT_4='" & DebVal2(27) & "',FYFCT_5='" & DebVal2(28) & "',FYFCT_6='" & DebVal2(29) & "',FYFCT_7='" & DebVal2(30) & "',FYFCT_8='" & DebVal2(31) & "',FYFCT_9='" & DebVal2(32) & "',FYFCT_10='" & DebVal2(33) & "',FYFCT_11='" & DebVal2(34) & "',FYFCT_12='" & DebVal2(35) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    DebtorSched.CommandText = "Update NL" & VER & " Set FCT4_1='" & DebVal2(36) & "',FCT4_2='" & DebVal2(37) & "',FCT4_3='" & DebVal2(38) & "',FCT4_4='" & DebVal2(39) & "',FCT4_5='" & DebVal2(40) & "',FCT4_6='" & DebVal2(41) & "',FCT4_7='" & DebVal2(42) & "',FCT4_8='" & DebVal2(43) & "',FCT4_9='" & DebVal2(44) & "',FCT4_10='" & DebVal2(45) & "',FCT4_11='" & DebVal2(46) & "',FCT4_12='" & DebVal2(47) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    DebtorSched.CommandText = "Update NL" & VER & " Set FCT5_1='" & DebVal2(48) & "',FCT5_2='" & DebVal2(49) & "',FCT5_3='" & DebVal2(50) & "',FCT5_4='" & DebVal2(51) & "',FCT5_5='" & DebVal2(52) & "',FCT5_6='" & DebVal2(53) & "',FCT5_7='" & DebVal2(54) & "',FCT5_8='" & DebVal2(55) & "',FCT5_9='" & DebVal2(56) & "',FCT5_10='" & DebVal2(57) & "',FCT5_11='" & DebVal2(58) & "',FCT5_12='" & DebVal2(59) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    DebtorSched.CommandText = "Update NL" & VER & " Set FCT6_1='" & DebVal2(60) & "',FCT6_2='" & DebVal2(61) & "',FCT6_3='" & DebVal2(62) & "',FCT6_4='" & DebVal2(63) & "',FCT6_5='" & DebVal2(64) & "',FCT6_6='" & DebVal2(65) & "',FCT6_7='" & DebVal2(66) & "',FCT6_8='" & DebVal2(67) & "',FCT6_9='" & DebVal2(68) & "',FCT6_10='" & DebVal2(69) & "',FCT6_11='" & DebVal2(70) & "',FCT6_12='" & DebVal2(71) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    If Yrsfwd > 6 Then
                        DebtorSched.CommandText = "UPDATE NL" & VER & " Set FCT7_1 = '" & DebVal2(72) & "', FCT7_2 = '" & DebVal2(73) & "', FCT7_3 = '" & DebVal2(74) & "', FCT7_4 = '" & DebVal2(75) & "', FCT7_5 = '" & DebVal2(76) & "', FCT7_6 = '" & DebVal2(77) & "', FCT7_7 = '" & DebVal2(78) & "', FCT7_8 = '" & DebVal2(79) & "', FCT7_9 = '" & DebVal2(80) & "', FCT7_10 = '" & DebVal2(81) & "', FCT7_11 = '" & DebVal2(82) & "', FCT7_12 = '" & DebVal2(83) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "UPDATE NL" & VER & " Set FCT8_1 = '" & DebVal2(84) & "', FCT8_2 = '" & DebVal2(85) & "', FCT8_3 = '" & DebVal2(86) & "', FCT8_4 = '" & DebVal2(87) & "', FCT8_5 = '" & DebVal2(88) & "', FCT8_6 = '" & DebVal2(89) & "', FCT8_7 = '" & DebVal2(90) & "', FCT8_8 = '" & DebVal2(91) & "', FCT8_9 = '" & DebVal2(92) & "', FCT8_10 = '" & DebVal2(93) & "', FCT8_11 = '" & DebVal2(94) & "', FCT8_12 = '" & DebVal2(95) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "UPDATE NL" & VER & " Set FCT9_1 = '" & DebVal2(96) & "', FCT9_2 = '" & DebVal2(97) & "', FCT9_3 = '" & DebVal2(98) & "', FCT9_4 = '" & DebVal2(99) & "', FCT9_5 = '" & DebVal2(100) & "', FCT9_6 = '" & DebVal2(101) & "', FCT9_7 = '" & DebVal2(102) & "', FCT9_8 = '" & DebVal2(103) & "', FCT9_9 = '" & DebVal2(104) & "', FCT9_10 = '" & DebVal2(105) & "', FCT9_11 = '" & DebVal2(106) & "', FCT9_12 = '" & DebVal2(107) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "UPDATE NL" & VER & " Set FCT10_1 = '" & DebVal2(108) & "', FCT10_2 = '" & DebVal2(109) & "', FCT10_3 = '" & DebVal2(110) & "', FCT10_4 = '" & DebVal2(111) & "', FCT10_5 = '" & DebVal2(112) & "', FCT10_6 = '" & DebVal2(113) & "', FCT10_7 = '" & DebVal2(114) & "', FCT10_8 = '" & DebVal2(115) & "', FCT10_9 = '" & DebVal2(116) & "', FCT10_10 = '" & DebVal2(117) & "', FCT10_11 = '" & DebVal2(118) & "', FCT10_12 = '" & DebVal2(119) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                    End If
                End If
                If ss.ActiveSheet.Cells(i, 1).Text = "Invoiced/Paid" Then

                    For z = 0 To Mnthsfwd - 1
                        ' Invoice values are stored as shown, twelve per list joined with commas,
                        ' the form TradeDebtors and TradeCreditors split on. Inv1's update also
                        ' takes BFPP from column 3.
                        DebVal1(z) = 1 * ss.ActiveSheet.Cells(i, z + 4).Text
                    Next
                    DebtorSched.CommandText = "Update NL" & VER & " Set BFPP='" & Replace(ss.ActiveSheet.Cells(i, 3).Text, "'", "''") & "',Inv1='" & DebVal1(0) & "," & DebVal1(1) & "," & DebVal1(2) & "," & DebVal1(3) & "," & DebVal1(4) & "," & DebVal1(5) & "," & DebVal1(6) & "," & DebVal1(7) & "," & DebVal1(8) & "," & DebVal1(9) & "," & DebVal1(10) & "," & DebVal1(11) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set Inv2='" & DebVal1(12) & "," & DebVal1(13) & "," & DebVal1(14) & "," & DebVal1(15) & "," & DebVal1(16) & "," & DebVal1(17) & "," & DebVal1(18) & "," & DebVal1(19) & "," & DebVal1(20) & "," & DebVal1(21) & "," & DebVal1(22) & "," & DebVal1(23) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set Inv3='" & DebVal1(24) & "," & DebVal1(25) & "," & DebVal1(26) & "," & DebVal1(27) & "," & DebVal1(28) & "," & DebVal1(29) & "," & DebVal1(30) & "," & DebVal1(31) & "," & DebVal1(32) & "," & DebVal1(33) & "," & DebVal1(34) & "," & DebVal1(35) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set Inv4='" & DebVal1(36) & "," & DebVal1(37) & "," & DebVal1(38) & "," & DebVal1(39) & "," & DebVal1(40) & "," & DebVal1(41) & "," & DebVal1(42) & "," & DebVal1(43) & "," & DebVal1(44) & "," & DebVal1(45) & "," & DebVal1(46) & "," & DebVal1(47) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set Inv5='" & DebVal1(48) & "," & DebVal1(49) & "," & DebVal1(50) & "," & DebVal1(51) & "," & DebVal1(52) & "," & DebVal1(53) & "," & DebVal1(54) & "," & DebVal1(55) & "," & DebVal1(56) & "," & DebVal1(57) & "," & DebVal1(58) & "," & DebVal1(59) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()
                    DebtorSched.CommandText = "Update NL" & VER & " Set Inv6='" & DebVal1(60) & "," & DebVal1(61) & "," & DebVal1(62) & "," & DebVal1(63) & "," & DebVal1(64) & "," & DebVal1(65) & "," & DebVal1(66) & "," & DebVal1(67) & "," & DebVal1(68) & "," & DebVal1(69) & "," & DebVal1(70) & "," & DebVal1(71) & " ' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                    DebtorSched.ExecuteNonQuery()

                    If Yrsfwd > 6 Then
                        DebtorSched.CommandText = "Update NL" & VER & " Set Inv7='" & DebVal1(72) & "," & DebVal1(73) & "," & DebVal1(74) & "," & DebVal1(75) & "," & DebVal1(76) & "," & DebVal1(77) & "," & DebVal1(78) & "," & DebVal1(79) & "," & DebVal1(80) & "," & DebVal1(81) & "," & DebVal1(82) & "," & DebVal1(83) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "Update NL" & VER & " Set Inv8='" & DebVal1(84) & "," & DebVal1(85) & "," & DebVal1(86) & "," & DebVal1(87) & "," & DebVal1(88) & "," & DebVal1(89) & "," & DebVal1(90) & "," & DebVal1(91) & "," & DebVal1(92) & "," & DebVal1(93) & "," & DebVal1(94) & "," & DebVal1(95) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "Update NL" & VER & " Set Inv9='" & DebVal1(96) & "," & DebVal1(97) & "," & DebVal1(98) & "," & DebVal1(99) & "," & DebVal1(100) & "," & DebVal1(101) & "," & DebVal1(102) & "," & DebVal1(103) & "," & DebVal1(104) & "," & DebVal1(105) & "," & DebVal1(106) & "," & DebVal1(107) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                        DebtorSched.CommandText = "Update NL" & VER & " Set Inv10='" & DebVal1(108) & "," & DebVal1(109) & "," & DebVal1(110) & "," & DebVal1(111) & "," & DebVal1(112) & "," & DebVal1(113) & "," & DebVal1(114) & "," & DebVal1(115) & "," & DebVal1(116) & "," & DebVal1(117) & "," & DebVal1(118) & "," & DebVal1(119) & "' where ACCT='" & Period1 & "' and CC = '" & CCTemp & "'"
                        DebtorSched.ExecuteNonQuery()
                    End If
                End If
            Next
        End Using
        ' CCTemp is set back to CC before the recalculation routines run.
        CCTemp = CC
        ' Only an Action1 of exactly Accruals takes the OHAccruals and StockUpdate path. Every
        ' other value, including other names starting with Accruals, runs SalesAccruals.
        If Action1 = "Accruals" Then
            Recalc.OHAccruals()
            Recalc.StockUpdate()
        Else
            Recalc.SalesAccruals()
        End If
        ' TSWCCalcLoop and then TSCalcLoop run after either path, before the confirmation message.
        Recalc.TSWCCalcLoop()
        Recalc.TSCalcLoop()


        MsgBox("Changes Saved")
    End Sub
    ''' <summary>
    ''' Shows the sum of the current selection in ToolStripLabel2. It writes an R1C1 formula into
    ''' column 0 of the last row, pointing back to the selected range, in white text, and reads the
    ''' result back. Example: 100 rows and a selection at row 10, column 5, three rows by two
    ''' columns, give sum(R[-89]C[5]:R[-87]C[6]) in row 99. That cell's old content and type are
    ''' replaced.
    ''' </summary>
    Private Sub ss_SelectionChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs) Handles ss.SelectionChanged
        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).CellType = dbct
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1

        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).Formula = "sum(R[" & 0 - ss.ActiveSheet.Rows.Count + 1 + e.Range.Row & "]C[" & e.Range.Column & "]:R[" & 0 - ss.ActiveSheet.Rows.Count + 1 + e.Range.Row + e.Range.RowCount - 1 & "]C[" & e.Range.Column + e.Range.ColumnCount - 1 & "])"
        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).ForeColor = Color.White
        ToolStripLabel2.Text = ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).Text
    End Sub

End Class
