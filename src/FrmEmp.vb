Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.OleDb
Imports FarPoint.Win.Spread.Model
Imports System.IO
Imports FarPoint.Excel

''' <summary>
''' Keeps a staff cost forecast. It lists employee rows from the Emp table for the chosen company
''' and department in the ss grid, and totals 72 monthly figures for gross pay, employer NIC and
''' employer pension in SS1. Emp drives every refresh: it first calls EmpTot, which calls CalcTotals
''' to fill the shared EmpI, ernicI and PenI arrays, and then reloads ss in the view picked in
''' ToolStripComboBox3. Toolbar handlers change CC and DeptFilter, save edits through Save, import
''' or export a spreadsheet and add or delete rows, then call Emp again. CalcSaveTotals pushes
''' per-department totals into NL.
''' </summary>
Public Class FrmEmp
    ''' <summary>
    ''' Query text built by Emp, Save and the combo handlers; inside CalcTotals a parameter of the
    ''' same name shadows this field.
    ''' </summary>
    Private SQL As String
    Private SQLex As String
    Private strConn As String
    ''' <summary>
    ''' Names of the 72 period columns for the current view, set by Emp and Save from
    ''' ToolStripComboBox3; SaveTest reuses whatever value was set last.
    ''' </summary>
    Private SelString As String
    Private Vartext As String
    ''' <summary>
    ''' True only while FrmEmp_Load runs, so ToolStripComboBox1_SelectedIndexChanged ignores the
    ''' selection change caused by binding the company list.
    ''' </summary>
    Private Loading As Boolean
    ''' <summary>
    ''' Form-level loop counter used by every method; no method calls another from inside its own
    ''' For loop over i, so the shared value is never overwritten mid-loop.
    ''' </summary>
    Private i As Integer
    Private ds As DataSet = New DataSet
    Private dt As DataTable
    Private da As OleDbDataAdapter
    Private row As DataRow
    ''' <summary>
    ''' Grid row index advanced in step with the reader or table rows, so the nth record maps to ss
    ''' row n.
    ''' </summary>
    Private RowCnt As Integer
    Private ReadOnly txtcell As New TextCellType()
    Private ReadOnly dbct As New NumberCellType()
    Private ReadOnly pctcell As New PercentCellType
    ''' <summary>
    ''' Per-period totals indexed 1 to 72 for gross pay, employer pension and employer NIC; elements
    ''' 0 and 73 are never read. CalcTotals zeroes and fills them, EmpTot and CalcSaveTotals read
    ''' them, and CalcSaveTotals may add NIC and pension into EmpI.
    ''' </summary>
    Private ReadOnly EmpI(73), PenI(73), ernicI(73) As Double
    ''' <summary>
    ''' 72 period percentage columns, six years of twelve months; in a full Emp query they are
    ''' reader fields 13 to 84, directly after the 13 fixed fields.
    ''' </summary>
    Private ReadOnly PCString As String = "CY_EMP1,CY_EMP2,CY_EMP3,CY_EMP4,CY_EMP5,CY_EMP6,CY_EMP7,CY_EMP8,CY_EMP9,CY_EMP10,CY_EMP11,CY_EMP12,NY_EMP1,NY_EMP2,NY_EMP3,NY_EMP4,NY_EMP5,NY_EMP6,NY_EMP7,NY_EMP8,NY_EMP9,NY_EMP10,NY_EMP11,NY_EMP12,FY_EMP1,FY_EMP2,FY_EMP3,FY_EMP4,FY_EMP5,FY_EMP6,FY_EMP7,FY_EMP8,FY_EMP9,FY_EMP10,FY_EMP11,FY_EMP12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12"
    ''' <summary>
    ''' 72 bonus columns, read as fields 85 to 156 when all three lists are selected; each value is
    ''' added to that period's gross.
    ''' </summary>
    Private ReadOnly BonusString As String = "BFCT1_1,BFCT1_2,BFCT1_3,BFCT1_4,BFCT1_5,BFCT1_6,BFCT1_7,BFCT1_8,BFCT1_9,BFCT1_10,BFCT1_11,BFCT1_12,BFCT2_1,BFCT2_2,BFCT2_3,BFCT2_4,BFCT2_5,BFCT2_6,BFCT2_7,BFCT2_8,BFCT2_9,BFCT2_10,BFCT2_11,BFCT2_12,BFCT3_1,BFCT3_2,BFCT3_3,BFCT3_4,BFCT3_5,BFCT3_6,BFCT3_7,BFCT3_8,BFCT3_9,BFCT3_10,BFCT3_11,BFCT3_12,BFCT4_1,BFCT4_2,BFCT4_3,BFCT4_4,BFCT4_5,BFCT4_6,BFCT4_7,BFCT4_8,BFCT4_9,BFCT4_10,BFCT4_11,BFCT4_12,BFCT5_1,BFCT5_2,BFCT5_3,BFCT5_4,BFCT5_5,BFCT5_6,BFCT5_7,BFCT5_8,BFCT5_9,BFCT5_10,BFCT5_11,BFCT5_12,BFCT6_1,BFCT6_2,BFCT6_3,BFCT6_4,BFCT6_5,BFCT6_6,BFCT6_7,BFCT6_8,BFCT6_9,BFCT6_10,BFCT6_11,BFCT6_12"
    ''' <summary>
    ''' 72 columns read as fields 157 to 228 in a full query; for an employee with zero salary each
    ''' is multiplied by the fields labelled HrlyRate and No of Staff to give that period's base
    ''' pay. Shown in the HOURS view.
    ''' </summary>
    Private ReadOnly OtherString As String = "OFCT1_1,OFCT1_2,OFCT1_3,OFCT1_4,OFCT1_5,OFCT1_6,OFCT1_7,OFCT1_8,OFCT1_9,OFCT1_10,OFCT1_11,OFCT1_12,OFCT2_1,OFCT2_2,OFCT2_3,OFCT2_4,OFCT2_5,OFCT2_6,OFCT2_7,OFCT2_8,OFCT2_9,OFCT2_10,OFCT2_11,OFCT2_12,OFCT3_1,OFCT3_2,OFCT3_3,OFCT3_4,OFCT3_5,OFCT3_6,OFCT3_7,OFCT3_8,OFCT3_9,OFCT3_10,OFCT3_11,OFCT3_12,OFCT4_1,OFCT4_2,OFCT4_3,OFCT4_4,OFCT4_5,OFCT4_6,OFCT4_7,OFCT4_8,OFCT4_9,OFCT4_10,OFCT4_11,OFCT4_12,OFCT5_1,OFCT5_2,OFCT5_3,OFCT5_4,OFCT5_5,OFCT5_6,OFCT5_7,OFCT5_8,OFCT5_9,OFCT5_10,OFCT5_11,OFCT5_12,OFCT6_1,OFCT6_2,OFCT6_3,OFCT6_4,OFCT6_5,OFCT6_6,OFCT6_7,OFCT6_8,OFCT6_9,OFCT6_10,OFCT6_11,OFCT6_12"

    ''' <summary>
    ''' Sets defaults, fills the company and department lists, lays out the fixed SS1 summary sheet
    ''' and finally loads the grid with Emp.
    ''' </summary>
    Private Sub FrmEmp_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Loading = True
        dbct.ShowSeparator = True
        ' Shared numeric cell type: whole numbers with thousands separators, limited to plus or
        ' minus 9999999999999.
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ss.Sheets(0).TitleInfo.Visible = False
        ' Six underscores act as a LIKE pattern matching any six-character CC; Emp treats any
        ' underscore in CC as "all companies".
        If CC = Nothing Then
            CC = "______"
        End If
        If TS = Nothing Then TS = "CYFCT"

        ' DeptFilter is appended after a WHERE clause, so it is either empty or starts with "and".
        If UserDept = Nothing Then
            DeptFilter = ""
        Else
            DeptFilter = "and INDIR Like '" & UserDept & "'"
        End If

        Using FrmConnection = New OleDbConnection(strConnection)
            FrmConnection.Open()
            SQL = CCSQLStr

            Dim Companies As New Dictionary(Of String, String)
            Dim command As New OleDbCommand(SQL, FrmConnection)
            Dim FrmReader As OleDbDataReader = command.ExecuteReader()
            Do While FrmReader.Read
                ' A "~-1" marker in the display text becomes "~A", which
                ' ToolStripComboBox1_SelectedIndexChanged reads to set ADJCC; "~0" is dropped.
                Vartext = Replace(FrmReader(1), "~-1", "~A")
                Vartext = Replace(Vartext, "~0", "")
                ' The display text is the dictionary key, so two companies with the same display
                ' text make Add throw.
                Companies.Add(Vartext, FrmReader(0))
            Loop
            FrmReader.Close()
            ' Binding the dictionary exposes Key/Value pairs; setting SelectedValue then picks the
            ' entry whose code equals CC.
            ToolStripComboBox1.ComboBox.DataSource = New BindingSource(Companies, Nothing)
            ToolStripComboBox1.ComboBox.DisplayMember = "Key"
            ToolStripComboBox1.ComboBox.ValueMember = "Value"
            ToolStripComboBox1.ComboBox.SelectedValue = CC
            ' Takes up to 20 characters after the first "-": "AB12-North" gives "North". With no
            ' "-", InStr returns 0 and the text is taken from its start.
            CCentName = Mid$(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
            If UserDept = Nothing Then
                SQL = "SELECT DISTINCT [" & Dept & "] FROM [NL] WHERE ([CC] LIKE '" & CC & "')"
                If DeptFilter = Nothing Then DeptFilter = ""
            Else
                ' A restricted user sees only departments matching UserDept, and DeptFilter is
                ' rebuilt on the Dept column instead of INDIR.
                SQL = "SELECT DISTINCT [" & Dept & "] FROM [NL] WHERE ([" & Dept & "] LIKE '" & UserDept & "')"
                DeptFilter = "and " & Dept & " Like '" & UserDept & "'"
            End If

            Dim command1 As New OleDbCommand(SQL, FrmConnection)
            Dim FrmReader1 As OleDbDataReader = command1.ExecuteReader()
            Do While FrmReader1.Read
                ToolStripComboBox2.Items.Add(FrmReader1(0))
            Loop
            ' "0" is the "all departments" choice; ToolStripComboBox2_SelectedIndexChanged clears
            ' DeptFilter when it is picked.
            ToolStripComboBox2.Items.Add("0")

            ' Selection changes here raise ToolStripComboBox2_SelectedIndexChanged, which does not
            ' check Loading and rebuilds DeptFilter and the grid.
            If DeptFilter = Nothing Then
                ToolStripComboBox2.SelectedIndex = 0
            Else
                ToolStripComboBox2.Text = DeptName
            End If

            FrmReader1.Close()
        End Using

        ToolStripComboBox3.Items.Add("GROSS")
        ToolStripComboBox3.Items.Add("BONUS")
        ToolStripComboBox3.Items.Add("HOURS")
        ToolStripComboBox3.Items.Add("%INC")
        ToolStripComboBox3.Text = "GROSS"
        ' Whichever branch ran above, the first department item ends up selected.
        ToolStripComboBox2.SelectedIndex = 0

        Dim ConMenu As New ContextMenu
        ConMenu.MenuItems.Add("&Copy", New System.EventHandler(AddressOf Me.ContextMenu_Copy))
        ConMenu.MenuItems.Add("&Paste", New System.EventHandler(AddressOf Me.ContextMenu_Paste))
        ss.ContextMenu = ConMenu

        ' SS1 layout: column 0 holds row labels, column 1 NL account codes, columns 2 to 75 the 72
        ' periods plus year totals in columns 14 and 27.
        With SS1
            .ActiveSheet.ColumnHeader.Cells(0, 0).Text = " "
            .ActiveSheet.ColumnHeader.Cells(0, 1).Text = "NLAcct"
            .ActiveSheet.Columns.Default.Width = 70
            .ActiveSheet.Cells(0, 2, 4, 75).CellType = dbct
            .ActiveSheet.Cells(0, 0).Text = "Gross Pay"
            .ActiveSheet.Cells(1, 0).Text = "er NIC"
            .ActiveSheet.Cells(2, 0).Text = "er Pension"
            .ActiveSheet.Cells(3, 0).Text = "Totals"
            .ActiveSheet.Rows.Count = 4
            .ActiveSheet.Columns.Count = 76
            ' R1C1 style must be set before the formulas below so their relative references parse.
            .ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
            ' Row 3 of each data column sums rows 0 to 2 of the same column, so Totals = gross +
            ' NIC + pension.
            .ActiveSheet.Cells(3, 2, 3, 75).Formula = "Sum(R[-3]C:R[-1]C)"
            ' Column 14 sums columns 2 to 13 (periods 1-12) and column 27 sums 15 to 26 (periods
            ' 13-24); later periods have no year total.
            .ActiveSheet.Cells(0, 14).Formula = "Sum(RC[-12]:RC[-1])"
            .ActiveSheet.Cells(1, 14).Formula = "Sum(RC[-12]:RC[-1])"
            .ActiveSheet.Cells(2, 14).Formula = "Sum(RC[-12]:RC[-1])"
            .ActiveSheet.Cells(0, 27).Formula = "Sum(RC[-12]:RC[-1])"
            .ActiveSheet.Cells(1, 27).Formula = "Sum(RC[-12]:RC[-1])"
            .ActiveSheet.Cells(2, 27).Formula = "Sum(RC[-12]:RC[-1])"
        End With
        Call Emp()
        Loading = False
    End Sub
    ''' <summary>
    ''' Recomputes the shared totals for the current CC and DeptFilter and writes them into SS1
    ''' around the two year-total columns.
    ''' </summary>
    Sub EmpTot()

        ' Uses the full field list because CalcTotals reads percentages, bonuses and the 157-228
        ' block by position.
        CalcTotals("Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & PCString & "," & BonusString & "," & OtherString & " from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & "")

        ' Period i goes to column i+1, so periods 1-12 fill columns 2 to 13.
        For i = 1 To 12
            SS1.ActiveSheet.ColumnHeader.Cells(0, i + 1).Text = Periods(i)
            SS1.ActiveSheet.Cells(0, i + 1).Text = EmpI(i)
            SS1.ActiveSheet.Cells(1, i + 1).Text = ernicI(i)
            SS1.ActiveSheet.Cells(2, i + 1).Text = PenI(i)
        Next
        SS1.ActiveSheet.ColumnHeader.Cells(0, 14).Text = "Total Yr1"
        SS1.ActiveSheet.ColumnHeader.Cells(0, 14).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS1.ActiveSheet.Columns(14).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        ' Shifted by 2 to step over column 14: period 13 lands in column 15.
        For i = 13 To 24
            SS1.ActiveSheet.ColumnHeader.Cells(0, i + 2).Text = Periods(i)
            SS1.ActiveSheet.Cells(0, i + 2).Text = EmpI(i)
            SS1.ActiveSheet.Cells(1, i + 2).Text = ernicI(i)
            SS1.ActiveSheet.Cells(2, i + 2).Text = PenI(i)
        Next
        SS1.ActiveSheet.ColumnHeader.Cells(0, 27).Text = "Total Yr2"
        SS1.ActiveSheet.ColumnHeader.Cells(0, 27).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS1.ActiveSheet.Columns(27).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ' Shifted by 3 to step over columns 14 and 27: period 25 lands in column 28, period 72 in
        ' column 75.
        For i = 25 To 72
            SS1.ActiveSheet.ColumnHeader.Cells(0, i + 3).Text = Periods(i)
            SS1.ActiveSheet.Cells(0, i + 3).Text = EmpI(i)
            SS1.ActiveSheet.Cells(1, i + 3).Text = ernicI(i)
            SS1.ActiveSheet.Cells(2, i + 3).Text = PenI(i)
        Next
        ' Account codes are shown only when a single department is selected; they come from the
        ' Process table row for that department.
        If DeptFilter <> "" Then
            Using cn = New OleDbConnection(strConnection)
                cn.Open()
                Dim FrmConnection As New OleDbCommand
                FrmConnection.Connection = cn
                SQL = "Select CC,Dept,Gross,erNIC,erPen from Process where (Gross is not null or erNIC is not null or erPen is not null)  and Dept = ?"
                Dim command As New OleDbCommand(SQL, cn)
                ' The value is bound to the ? placeholder, taken from the department combo's text.
                command.Parameters.AddWithValue("@Dept", ToolStripComboBox2.Text)
                Dim FrmReader As OleDbDataReader = command.ExecuteReader()

                ' When several Process rows match, each overwrites column 1, so the last row read
                ' wins.
                If FrmReader.HasRows Then
                    Do While FrmReader.Read()
                        SS1.ActiveSheet.Cells(0, 1).Text = FrmReader(2).ToString()
                        SS1.ActiveSheet.Cells(1, 1).Text = FrmReader(3).ToString()
                        SS1.ActiveSheet.Cells(2, 1).Text = FrmReader(4).ToString()
                    Loop
                End If
                cn.Close()
            End Using

        End If

    End Sub
    Private Sub ContextMenu_Copy(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clearing the selection after copying removes the highlight so a later paste is not
        ' confused with the copied range.
        ss.ActiveSheet.ClipboardCopy()
        ss.ActiveSheet.ClearSelection()
    End Sub
    Private Sub ContextMenu_Paste(ByVal sender As Object, ByVal e As System.EventArgs)

        ss.ActiveSheet.ClipboardPaste()
    End Sub
    ''' <summary>
    ''' Rebuilds ss for the current company, department and view. GROSS shows pay computed per
    ''' period and locks it; BONUS, HOURS and %INC show the stored period values for editing.
    ''' </summary>
    Sub Emp()
        EmpTot()
        ' Per-employee working arrays, recomputed for each row in the GROSS branch.
        Dim EmpAdjust(73), PenAdjust(73) As Double
        For i = 1 To 72
            EmpAdjust(i) = 0
            PenAdjust(i) = 0
        Next
        With ss.ActiveSheet
            ' Reset drops earlier content and cell types; 85 columns = 13 fixed fields + 72
            ' periods.
            .Reset()
            .Rows.Count = 500
            .Columns.Count = 85
            .ColumnHeader.RowCount = 1
            .ColumnHeader.AutoText = HeaderAutoText.Blank
            .Columns.Default.Width = 70
            .Columns(2).Width = 120
            .Columns(3).Width = 120
            .Columns(4).Width = 120
            .Columns(5).Width = 100
            .RowHeaderVisible = False
            ' Column 0 holds Ref: hidden, but read by the delete button and skipped by Save.
            .SetColumnVisible(0, False)
            .LockBackColor = Color.BlanchedAlmond
        End With
        ' Period columns 13 to 84 show percentages in %INC and whole numbers otherwise.
        If ToolStripComboBox3.Text = "%INC" Then
            ss.ActiveSheet.Cells(0, 13, 499, 84).CellType = pctcell
        Else
            ss.ActiveSheet.Cells(0, 13, 499, 84).CellType = dbct
        End If

        If CC = ("") Then CC = "______"
        ' Adding an employee needs one specific company and department, so the add controls are
        ' hidden for a wildcard CC or the "Select.." placeholder.
        If InStr(CC, "_") <> 0 Then
            ToolStripButton1.Visible = False
            ToolStripTextBox1.Visible = False
        ElseIf ToolStripComboBox2.Text = "Select.." Then
            ToolStripButton1.Visible = False
            ToolStripTextBox1.Visible = False
        Else
            ToolStripButton1.Visible = True
            ToolStripTextBox1.Visible = True
        End If
        Using FrmConnection = New OleDbConnection(strConnection)
            FrmConnection.Open()
            ' %INC uses PCString, BONUS uses BonusString, and GROSS and HOURS both use
            ' OtherString.
            If ToolStripComboBox3.Text = "%INC" Then
                SelString = PCString
            ElseIf ToolStripComboBox3.Text = "BONUS" Then
                SelString = BonusString
            Else
                SelString = OtherString
            End If
            ' GROSS selects all three lists (fields 13-228) because gross combines them; other
            ' views select 85 fields that map one-to-one onto grid columns.
            If ToolStripComboBox3.Text = "GROSS" Then
                SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & PCString & "," & BonusString & "," & OtherString & " from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & " order by INDIR,Surname"
            Else
                SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & SelString & " from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & " order by INDIR,Surname"
            End If
            Dim command As New OleDbCommand(SQL, FrmConnection)
            Dim FrmReader As OleDbDataReader = command.ExecuteReader()
            ' Headers of the 13 fixed columns come from the field names; some are then relabelled.
            For i = 0 To 12
                ss.ActiveSheet.ColumnHeader.Cells(0, i).Text = FrmReader.GetName(i)
            Next
            ss.ActiveSheet.ColumnHeader.Cells(0, 8).Text = "Allowance"
            ss.ActiveSheet.ColumnHeader.Cells(0, 10).Text = "No of Staff"
            ss.ActiveSheet.ColumnHeader.Cells(0, 11).Text = "HrlyRate"
            ' Column 8 (Erpc) is hidden under the label "Allowance".
            ss.ActiveSheet.SetColumnVisible(8, False)
            ss.ActiveSheet.ColumnHeader.Cells(0, 5).Text = "Dept"
            ss.ActiveSheet.Columns(3).CellType = txtcell
            ss.ActiveSheet.Columns(4).CellType = txtcell

            For i = 1 To 72
                ss.ActiveSheet.ColumnHeader.Cells(0, i + 12).Text = Periods(i)
            Next
            If Not FrmReader.HasRows Then
                ss.ActiveSheet.Rows.Count = 0
            Else
                RowCnt = 0
                Do While FrmReader.Read()
                    If ToolStripComboBox3.Text = "GROSS" Then
                        ' Field and column are both i-1. Column 7 gets a percent cell, column 5
                        ' (Dept) is trimmed with null shown as 0, columns 6, 8, 9 and 12 are
                        ' numeric.
                        For i = 1 To 13
                            If i = 8 Then
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).CellType = pctcell
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = "0"
                                End If
                            ElseIf i = 6 Then
                                If IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = 0
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = Trim(FrmReader(i - 1))
                                End If
                            ElseIf i = 7 Or i = 9 Or i = 10 Or i = 13 Then
                                ss.ActiveSheet.Cells(RowCnt, i - 1).CellType = dbct
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = ""
                                End If
                            Else
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = ""
                                End If
                            End If

                        Next
                        ' Compounds the monthly percentage rises. With 2 in field 13 and 3 in
                        ' field 14, period 1 gets 1.02 and period 2 gets 1.02 × 1.03 = 1.0506;
                        ' later zero rises keep the last factor.
                        EmpAdjust(1) = 1 + (FrmReader(13) / 100)
                        For i = 2 To 72
                            EmpAdjust(i) = (1 + (FrmReader(i + 12) / 100)) * EmpAdjust(i - 1)
                        Next
                        ' Active flag: 1 when Startmnth ≤ i ≤ Endmnth. Startmnth 3 and Endmnth 5
                        ' give 1 only for periods 3, 4 and 5; an Endmnth of 0 leaves every period
                        ' at 0.
                        For i = 1 To 72
                            If FrmReader(9) < i + 1 Then
                                If FrmReader(12) > i - 1 Then
                                    PenAdjust(i) = 1
                                Else
                                    PenAdjust(i) = 0
                                End If
                            Else
                                PenAdjust(i) = 0
                            End If
                        Next
                        ' Zero salary: field 11 × period field i+156 × EmpAdjust × field 10, plus
                        ' bonus i+84. Otherwise annual salary × EmpAdjust × field 10 / 12 plus
                        ' bonus. Salary 24000, field 10 = 1, no rise or bonus gives 2000. The sum
                        ' is scaled by the active flag and rounded.
                        For i = 1 To 72
                            If FrmReader(6) = 0 Then
                                ss.ActiveSheet.Cells(RowCnt, i + 12).Text = Math.Round((FrmReader(11) * FrmReader(i + 156) * EmpAdjust(i) * FrmReader(10) + FrmReader(i + 84)) * PenAdjust(i), 0)
                            Else
                                ss.ActiveSheet.Cells(RowCnt, i + 12).Text = Math.Round((FrmReader(6) * EmpAdjust(i) * FrmReader(10) / 12 + FrmReader(i + 84)) * PenAdjust(i), 0)
                            End If
                        Next
                    Else
                        ' Non-GROSS views select exactly 85 fields, so every field maps to its own
                        ' grid column.
                        For i = 1 To FrmReader.FieldCount
                            If i = 8 Then
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).CellType = pctcell
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = "0"
                                End If
                            ElseIf i = 6 Then
                                If IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = 0
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = Trim(FrmReader(i - 1))
                                End If
                            ElseIf i = 7 Or i = 9 Or i = 10 Or i = 13 Then
                                ss.ActiveSheet.Cells(RowCnt, i - 1).CellType = dbct
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = ""
                                End If
                            ElseIf i > 13 Then
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    If ToolStripComboBox3.Text = "%INC" Then
                                        ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1) / 100
                                    Else
                                        ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                    End If
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = 0
                                End If
                            Else
                                If Not IsDBNull(FrmReader(i - 1)) Then
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = FrmReader(i - 1)
                                Else
                                    ss.ActiveSheet.Cells(RowCnt, i - 1).Text = ""
                                End If
                            End If
                        Next
                    End If
                    RowCnt += 1
                Loop
                ' Shrinks the grid from 500 rows to the number of records read.
                ss.ActiveSheet.Rows.Count = RowCnt
            End If
            FrmConnection.Close()
        End Using
        If ss.ActiveSheet.Rows.Count > 0 Then
            ' With all companies and the first department shown, columns 3-5 and 7 onward are
            ' locked; otherwise everything from column 3 is unlocked.
            If CC = "______" And ToolStripComboBox2.SelectedIndex = 0 Then
                ss.ActiveSheet.Cells(0, 7, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = True
                ss.ActiveSheet.Cells(0, 3, ss.ActiveSheet.Rows.Count - 1, 5).Locked = True
            Else
                ss.ActiveSheet.Cells(0, 3, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = False
            End If
        End If
        If ToolStripComboBox3.Text = "GROSS" Then
            ' Gross values are computed, not stored, so their period columns are read-only.
            ss.ActiveSheet.Cells(0, 13, ss.ActiveSheet.Rows.Count - 1, ss.ActiveSheet.Columns.Count - 1).Locked = True
        End If

        ' Periods up to the global Period are always locked: Period 4 locks columns 13 to 16
        ' (periods 1-4).
        ss.ActiveSheet.Cells(0, 13, ss.ActiveSheet.Rows.Count - 1, Period + 12).Locked = True
    End Sub
    ''' <summary>
    ''' For each Process row naming at least one account, recomputes totals for that department and
    ''' company pattern and writes them into the matching NL account rows.
    ''' </summary>
    Sub CalcSaveTotals()
        Using FrmConnection = New OleDbConnection(strConnection)
            FrmConnection.Open()
            Dim Command1 As New OleDbCommand
            Command1.Connection = FrmConnection
            SQL = "Select CC,Dept,Gross,erNIC,erPen from Process where Gross is not null or erNIC is not null or erPen is not null"
            Dim command As New OleDbCommand(SQL, FrmConnection)
            Dim FrmReader As OleDbDataReader = command.ExecuteReader()
            If FrmReader.HasRows Then
                Do While FrmReader.Read()
                    ' CalcTotals resets and refills the shared arrays for just this department
                    ' (INDIR) and CC pattern.
                    CalcTotals("Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & PCString & "," & BonusString & "," & OtherString & " from Emp" & VER & " WHERE INDIR='" & FrmReader(1) & "' and CC like '" & FrmReader(0) & "'")
                    ' With no NIC account, NIC is folded into gross: gross 2000 plus NIC 148
                    ' writes 2148 to the gross account.
                    If Trim(FrmReader(3).ToString()) = "" Then
                        For i = 1 To 72
                            EmpI(i) = EmpI(i) + ernicI(i)
                        Next
                    End If
                    ' Likewise, pension is folded into gross when no pension account is named.
                    If Trim(FrmReader(4).ToString()) = "" Then
                        For i = 1 To 72
                            EmpI(i) = EmpI(i) + PenI(i)
                        Next
                    End If

                    ' Only current-year periods after Period are written to CYFCT_i; with Period 9
                    ' that is CYFCT_10 to CYFCT_12, and earlier months are left unchanged.
                    For i = Period + 1 To 12
                        Command1.CommandText = "UPDATE NL Set CYFCT_" & i & " = '" & EmpI(i) & "' where ACCT='" & FrmReader(2) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                        Command1.CommandText = "UPDATE NL Set CYFCT_" & i & " = '" & ernicI(i) & "' where ACCT='" & FrmReader(3) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                        Command1.CommandText = "UPDATE NL Set CYFCT_" & i & " = '" & PenI(i) & "' where ACCT='" & FrmReader(4) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                    Next
                    ' Month i of years 2 to 6 is period i+12, i+24, i+36, i+48 and i+60; for i = 3
                    ' this writes periods 15, 27, 39, 51 and 63.
                    For i = 1 To 12
                        Command1.CommandText = "UPDATE NL Set NYFCT_" & i & " = '" & EmpI(i + 12) & "',FYFCT_" & i & " = '" & EmpI(i + 24) & "',FCT4_" & i & " = '" & EmpI(i + 36) & "',FCT5_" & i & " = '" & EmpI(i + 48) & "',FCT6_" & i & " = '" & EmpI(i + 60) & "' where ACCT='" & FrmReader(2) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                        Command1.CommandText = "UPDATE NL Set NYFCT_" & i & " = '" & ernicI(i + 12) & "',FYFCT_" & i & " = '" & ernicI(i + 24) & "',FCT4_" & i & " = '" & ernicI(i + 36) & "',FCT5_" & i & " = '" & ernicI(i + 48) & "',FCT6_" & i & " = '" & ernicI(i + 60) & "' where ACCT='" & FrmReader(3) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                        Command1.CommandText = "UPDATE NL Set NYFCT_" & i & " = '" & PenI(i + 12) & "',FYFCT_" & i & " = '" & PenI(i + 24) & "',FCT4_" & i & " = '" & PenI(i + 36) & "',FCT5_" & i & " = '" & PenI(i + 48) & "',FCT6_" & i & " = '" & PenI(i + 60) & "' where ACCT='" & FrmReader(4) & "' and CC = '" & FrmReader(0) & "'"
                        Command1.ExecuteNonQuery()
                    Next
                    ' Marks each of the three accounts as updated from this form, with the current
                    ' time.
                    Command1.CommandText = "UPDATE NL Set LinkFile = 'Staff Forecast', LinkUpdated = '" & Date.Now & "' where ACCT='" & FrmReader(2) & "' and CC = '" & FrmReader(0) & "'"
                    Command1.ExecuteNonQuery()
                    Command1.CommandText = "UPDATE NL Set LinkFile = 'Staff Forecast', LinkUpdated = '" & Date.Now & "' where ACCT='" & FrmReader(3) & "' and CC = '" & FrmReader(0) & "'"
                    Command1.ExecuteNonQuery()
                    Command1.CommandText = "UPDATE NL Set LinkFile = 'Staff Forecast', LinkUpdated = '" & Date.Now & "' where ACCT='" & FrmReader(4) & "' and CC = '" & FrmReader(0) & "'"
                    Command1.ExecuteNonQuery()
                Loop
            End If
            FrmConnection.Close()
        End Using
        MsgBox("Payroll Totals by Dept saved to NL for CC " & CC)
    End Sub
    ''' <summary>
    ''' Zeroes the shared arrays, then adds each returned employee's gross, pension and employer NIC
    ''' for all 72 periods. The query must return the 13 fixed fields followed by PCString,
    ''' BonusString and OtherString in that order, because every field index below assumes it.
    ''' </summary>
    Sub CalcTotals(SQL)
        Dim EmpAdjust(73), PenAdjust(73), ernicpc, ERNIC As Double

        For i = 1 To 72
            EmpAdjust(i) = 0
            PenAdjust(i) = 0
            EmpI(i) = 0
            PenI(i) = 0
            ernicI(i) = 0
        Next
        Using FrmActvConnection = New OleDbConnection(strConnection)
            FrmActvConnection.Open()
            Dim command As New OleDbCommand(SQL, FrmActvConnection)
            Dim FrmReader As OleDbDataReader = command.ExecuteReader()
            If FrmReader.HasRows Then
                Do While FrmReader.Read()
                    ' Same compounding as in Emp.
                    EmpAdjust(1) = 1 + FrmReader(13) / 100
                    For i = 2 To 72
                        EmpAdjust(i) = (1 + (FrmReader(i + 12) / 100)) * EmpAdjust(i - 1)
                    Next
                    For i = 1 To 72
                        ' Same active flag as in Emp: 1 only from Startmnth to Endmnth inclusive.
                        If FrmReader(9) < i + 1 Then
                            If FrmReader(12) > i - 1 Then
                                PenAdjust(i) = 1
                            Else
                                PenAdjust(i) = 0
                            End If
                        Else
                            PenAdjust(i) = 0
                        End If
                        ' The running total is rounded to whole units after each employee is
                        ' added.
                        If FrmReader(6) = 0 Then
                            EmpI(i) = Math.Round(EmpI(i) + (FrmReader(11) * FrmReader(i + 156) * EmpAdjust(i) * FrmReader(10) + FrmReader(i + 84)) * PenAdjust(i), 0)
                        Else
                            EmpI(i) = Math.Round(EmpI(i) + (FrmReader(6) * EmpAdjust(i) * FrmReader(10) / 12 + FrmReader(i + 84)) * PenAdjust(i), 0)
                        End If

                    Next
                    ' Pension uses the same base without the bonus, times field 7 (Pensionpc,
                    ' stored as a fraction): 2000 × 0.05 = 100.
                    For i = 1 To 72
                        If FrmReader(6) = 0 Then
                            PenI(i) = Math.Round(PenI(i) + (FrmReader(11) * FrmReader(i + 156) * EmpAdjust(i) * FrmReader(10) * PenAdjust(i) * FrmReader(7)), 0)
                        Else
                            PenI(i) = Math.Round(PenI(i) + (FrmReader(6) * EmpAdjust(i) * FrmReader(10) * PenAdjust(i) / 12 * FrmReader(7)), 0)
                        End If
                    Next
                    For i = 1 To 72
                        ' Periods before nicper use the first rate and threshold; from nicper on,
                        ' the second pair applies.
                        If i < nicper Then
                            ernicpc = ernicpc1
                            ERNIC = nicST1
                        Else
                            ernicpc = ernicpc2
                            ERNIC = nicST2
                        End If
                        If FrmReader(6) = 0 Then
                            ' The weekly threshold × 52 / 12 gives a monthly one: 120 gives 520.
                            ' Gross 2000 at rate 10 adds (2000 − 520) × 10 / 100 = 148. The bonus
                            ' counts toward the NIC base; gross at or below the threshold adds
                            ' nothing.
                            If FrmReader(11) * FrmReader(i + 156) * EmpAdjust(i) * FrmReader(10) + FrmReader(i + 84) > ERNIC * 52 / 12 Then
                                ernicI(i) = Math.Round(ernicI(i) + ((FrmReader(11) * FrmReader(i + 156) * EmpAdjust(i) * FrmReader(10) + FrmReader(i + 84) - (ERNIC * 52 / 12)) * ernicpc / 100 * PenAdjust(i)), 0)
                            Else
                                ernicI(i) = ernicI(i) + 0
                            End If
                        Else
                            If FrmReader(6) * EmpAdjust(i) * FrmReader(10) / 12 + FrmReader(i + 84) > ERNIC * 52 / 12 Then
                                ernicI(i) = Math.Round(ernicI(i) + ((FrmReader(6) * EmpAdjust(i) * FrmReader(10) / 12 + FrmReader(i + 84) - (ERNIC * 52 / 12)) * ernicpc / 100 * PenAdjust(i)), 0)
                            Else
                                ernicI(i) = ernicI(i) + 0
                            End If

                        End If
                    Next

                Loop
            End If
            FrmActvConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Switches company: updates CC and its name, refills the department list and reloads the grid.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading = True Then
            Exit Sub
        End If
        CC = ToolStripComboBox1.ComboBox.SelectedValue
        CCentName = Mid$(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
        ' The "~A" marker set in FrmEmp_Load flags the company for ADJCC.
        If Microsoft.VisualBasic.Right(ToolStripComboBox1.ComboBox.Text, 2) = "~A" Then
            ADJCC = True
        Else
            ADJCC = False
        End If

        Using FrmConnection = New OleDbConnection(strConnection)
            FrmConnection.Open()
            ' Setting SelectedIndex below raises the department handler, which rebuilds DeptFilter
            ' and calls Emp before the call at the end of this method.
            ToolStripComboBox2.Items.Clear()
            If UserDept = Nothing Then
                SQL = "Select DISTINCT [" & Dept & "] FROM [NL] WHERE ([CC] Like '" & CC & "')"
            Else
                SQL = "SELECT DISTINCT [" & Dept & "] FROM [NL] WHERE ([" & Dept & "] LIKE '" & UserDept & "')"
                ' DeptFilter is set here only for a restricted user; otherwise the department
                ' handler sets it.
                DeptFilter = "and " & Dept & " Like '" & UserDept & "'"
            End If

            Dim command As New OleDbCommand(SQL, FrmConnection)
            Dim FrmReader As OleDbDataReader = command.ExecuteReader()
            Do While FrmReader.Read
                ToolStripComboBox2.Items.Add(FrmReader(0))
            Loop
            ToolStripComboBox2.Items.Add("0")
            ToolStripComboBox2.SelectedIndex = 0
            FrmReader.Close()
            FrmConnection.Close()
        End Using
        Call Emp()


    End Sub


    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        ' "0" clears the filter. Any other choice filters on INDIR with quotes doubled, so O'Neil
        ' becomes 'O''Neil'.
        If ToolStripComboBox2.Text = "0" Then
            DeptFilter = ""
            DeptName = ""
            ' Clears SS1's account codes because no single department applies.
            SS1.ActiveSheet.Cells(0, 1).Text = ""
            SS1.ActiveSheet.Cells(1, 1).Text = ""
            SS1.ActiveSheet.Cells(2, 1).Text = ""
        Else
            DeptFilter = "and INDIR = '" & Replace(ToolStripComboBox2.Text, "'", "''") & "'"
            DeptName = ToolStripComboBox2.Text
        End If
        Call Emp()
    End Sub

    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        ' The view changes which columns are queried and which cells are locked, so the grid is
        ' rebuilt.
        Call Emp()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Acc uses the same shape of department filter as DeptFilter.
        Action1 = ""
        If ToolStripComboBox2.Text = "0" Then
            Acc = ""
        Else
            Acc = "and INDIR = '" & Replace(ToolStripComboBox2.Text, "'", "''") & "'"
        End If

        FrmCloseMgt()
        FrmOpenMgt(FrmEmpRpt)
    End Sub
    ''' <summary>
    ''' Writes grid values back by position like Save, but converts numeric columns with Int, so 2.7
    ''' is stored as 2.
    ''' </summary>
    Private Sub SaveTest()
        If Register <> "UnReg" Then
            Using FrmConnection = New OleDbConnection(strConnection)
                FrmConnection.Open()


                SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & SelString & " from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & " order by INDIR,Surname"
                da = New OleDbDataAdapter(SQL, FrmConnection)
                Dim Sqlud = New OleDbCommandBuilder(da)
                da.Fill(ds, "MyData")

                dt = ds.Tables("MyData")
                RowCnt = 0
                For Each row In dt.Rows
                    For i = 1 To 84
                        If IsDBNull(ss.ActiveSheet.Cells(RowCnt, i).Text) Or ss.ActiveSheet.Cells(RowCnt, i).Text = "" Then
                            row(i) = 0
                        ElseIf i = 7 Then
                            row(i) = Replace(ss.ActiveSheet.Cells(RowCnt, i).Text, "%", "") / 100
                        ElseIf i > 5 Then
                            row(i) = Int(Replace(ss.ActiveSheet.Cells(RowCnt, i).Text, "%", ""))
                        Else
                            row(i) = ss.ActiveSheet.Cells(RowCnt, i).Text
                        End If
                    Next
                    RowCnt += 1
                Next
                da.Update(ds, "MyData")
                dt.Clear()
            End Using
            MsgBox("The changes have been saved")
        Else
            MsgBox("Your trial period has expired - changes not saved")
        End If
    End Sub
    ''' <summary>
    ''' Saving totals to NL requires ChangeData.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        If ChangeData = False Then
            MsgBox("User rights do not allow you to update records")
        Else
            CalcSaveTotals()
        End If
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        FrmCloseMgt()
        ' Action1 is set between closing this form and opening FrmProcess.
        Action1 = "DeptCodes"
        FrmOpenMgt(FrmProcess)
    End Sub

    ''' <summary>
    ''' Reloads after saving so GROSS figures are recomputed from the new values.
    ''' </summary>
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        Call Save()
        Call Emp()
    End Sub
    Sub Save()
        ' Holds the trimmed text of each grid cell in the current row, indexed by column.
        Dim FigCol(85) As String
        If Register <> "UnReg" Then
            Using FrmConnection = New OleDbConnection(strConnection)
                FrmConnection.Open()
                If ToolStripComboBox3.Text = "%INC" Then
                    SelString = PCString
                ElseIf ToolStripComboBox3.Text = "BONUS" Then
                    SelString = BonusString
                Else
                    SelString = OtherString
                End If
                If ToolStripComboBox3.Text = "GROSS" Then
                    ' In GROSS mode only the fixed fields are saved, because the period values
                    ' shown are computed.
                    SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & " order by INDIR,Surname"
                Else
                    SQL = "Select Ref,CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Erpc,Startmnth,Incmnth,Incperc,Endmnth," & SelString & " from Emp" & VER & " WHERE CC like '" & CC & "' " & DeptFilter & " order by INDIR,Surname"
                End If
                da = New OleDbDataAdapter(SQL, FrmConnection)
                Dim Sqlud = New OleDbCommandBuilder(da)
                ' Drops the previous table so Fill returns only the current rows.
                If ds.Tables.Contains("MyData") Then ds.Tables.Remove("MyData")
                da.Fill(ds, "MyData")

                dt = ds.Tables("MyData")
                RowCnt = 0
                ' Table rows are matched to grid rows by position, which relies on the same WHERE
                ' and order by as the query in Emp. Column 0 (Ref) is never written.
                For Each row In dt.Rows
                    For i = 1 To dt.Columns.Count - 1
                        FigCol(i) = Trim(ss.ActiveSheet.Cells(RowCnt, i).Text)
                        ' Blank becomes 0. Column 7 "5%" becomes 0.05. Columns 6 and above become
                        ' CDbl with "%" removed, so a %INC cell showing 5% is stored as 5,
                        ' matching the /100 applied on load.
                        If IsDBNull(FigCol(i)) Or FigCol(i) = "" Then
                            row(i) = 0
                        ElseIf i = 7 Then
                            row(i) = Replace(FigCol(i), "%", "") / 100
                        ElseIf i > 5 Then
                            row(i) = CDbl(Replace(FigCol(i), "%", ""))
                        Else
                            row(i) = FigCol(i)
                        End If

                    Next
                    RowCnt += 1
                Next

                ' The command builder derives the UPDATE statement from the select, which it can
                ' do only because the select includes the key column Ref.
                da.Update(ds, "MyData")
                dt.Clear()
            End Using
            MsgBox("The changes have been saved")
        Else
            MsgBox("Your trial period has expired - changes not saved")
        End If
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        Dim Filename As String = ProPath & "\Import\emp.xlsx"
        ' A1 style and an unprotected sheet are used while saving; R1C1 is restored on both the
        ' error and success paths.
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.A1
        ss.ActiveSheet.Protect = False

        Try
            ss.SaveExcel(Filename, CType(20, ExcelSaveFlags))
        Catch ex As Exception
            MsgBox(ex.Message)
            ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
            Exit Sub
        End Try
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
        Openxlsx(Filename)
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        ' Reads the same file the export writes; with HDR=YES the first row holds headers.
        If MsgBox("Do you wish to import employees from " & ProPath & "\Import\emp.xlsx?", MsgBoxStyle.YesNo) = vbYes Then
            Try
                strConn = "PROVIDER=Microsoft.ACE.OLEDB.12.0;DATA SOURCE=" & ProPath & "\Import\emp.xlsx;Extended Properties='Excel 12.0 Xml;HDR=YES';"

                Using FrmConnection = New OleDbConnection(strConnection)
                    Using excel = New OleDbConnection(strConn)
                        excel.Open()
                        FrmConnection.Open()
                        Dim Command1 As New OleDbCommand
                        Command1.Connection = FrmConnection
                        SQLex = "SELECT * from [Sheet1$];"
                        Dim excelcmd As New OleDbCommand(SQLex, excel)
                        Dim excelReader As OleDbDataReader = excelcmd.ExecuteReader()

                        If excelReader.HasRows Then
                            Do While excelReader.Read()
                                ' Column 0 is Ref: an existing Ref updates that row, and an
                                ' unknown or blank Ref inserts a new one.
                                If Not IsDBNull(excelReader(0)) Then
                                    SQL = "SELECT CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Startmnth,Endmnth FROM Emp" & VER & " where Ref = ?"
                                    Dim command As New OleDbCommand(SQL, FrmConnection)
                                    command.Parameters.AddWithValue("@Ref", excelReader(0))
                                    Dim dbreader As OleDbDataReader = command.ExecuteReader()
                                    ' The lookup reader is closed before Command1 runs on the same
                                    ' connection.
                                    Dim refFound As Boolean = dbreader.HasRows
                                    dbreader.Close()
                                    If Not refFound Then
                                        Command1.CommandText = "INSERT INTO Emp" & VER & " (CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Startmnth,Endmnth) VALUES(?,?,?,?,?,?,?,?,?);"
                                        AddImportParameters(Command1, excelReader)
                                        Command1.ExecuteNonQuery()
                                    Else
                                        Command1.CommandText = "Update Emp" & VER & " Set CC = ?,Surname = ?,Forenames = ?,Jobtitle = ?,INDIR = ?,Salary = ?,Pensionpc = ?,Startmnth = ?,Endmnth = ? Where Ref = ?;"
                                        AddImportParameters(Command1, excelReader)
                                        Command1.Parameters.AddWithValue("@Ref", excelReader(0))
                                        Command1.ExecuteNonQuery()
                                    End If
                                Else
                                    Command1.CommandText = "INSERT INTO Emp" & VER & " (CC,Surname,Forenames,Jobtitle,INDIR,Salary,Pensionpc,Startmnth,Endmnth) VALUES(?,?,?,?,?,?,?,?,?);"
                                    AddImportParameters(Command1, excelReader)

                                    Command1.ExecuteNonQuery()
                                End If
                            Loop

                        End If
                    End Using
                End Using
                Emp()
            Catch ex As Exception
                MsgBox("Check if file exists and is in correct format")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Sheet positions match the grid layout, so an exported file re-imports as it is. OLE DB binds
    ''' ? by order, not by name, so the order here must match each column list; apostrophes are
    ''' stripped from text.
    ''' </summary>
    Private Sub AddImportParameters(cmd As OleDbCommand, reader As OleDbDataReader)
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@CC", reader(1).ToString())
        cmd.Parameters.AddWithValue("@Surname", Replace(reader(2), "'", ""))
        cmd.Parameters.AddWithValue("@Forenames", Replace(reader(3), "'", ""))
        cmd.Parameters.AddWithValue("@Jobtitle", Replace(reader(4), "'", ""))
        cmd.Parameters.AddWithValue("@INDIR", Replace(reader(5), "'", ""))
        cmd.Parameters.AddWithValue("@Salary", reader(6))
        cmd.Parameters.AddWithValue("@Pensionpc", reader(7))
        cmd.Parameters.AddWithValue("@Startmnth", reader(9))
        cmd.Parameters.AddWithValue("@Endmnth", reader(12))
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Deleting requires ChangeData; the confirmation names the active row's columns 2 and 3.
        If ChangeData = False Then
            MsgBox("User rights do not allow you to delete records")
        Else
            If MsgBox("Are you sure you want to delete " & ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 2).Text & "," & ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 3).Text & "?", MsgBoxStyle.YesNo) = vbYes Then
                Using FrmConnection = New OleDbConnection(strConnection)
                    FrmConnection.Open()
                    Dim command1 As New OleDbCommand
                    command1.Connection = FrmConnection
                    ' Ref comes from hidden column 0 of the active row.
                    command1.CommandText = "DELETE * FROM EMP" & VER & " where Ref = " & ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 0).Text & ";"
                    command1.ExecuteNonQuery()
                    FrmConnection.Close()
                End Using
                Emp()
            End If
        End If
    End Sub

    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        ' The help file is expected in a fixed folder on the same drive as the executable, opened
        ' at this form's topic.
        Dim commandKey As String = Path.Combine(Microsoft.VisualBasic.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, commandKey, HelpNavigator.Topic, "Emp.htm")
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If ChangeData = False Then
            MsgBox("User rights do not allow you to delete records")
            Exit Sub
        End If
        Using FrmConnection = New OleDbConnection(strConnection)
            FrmConnection.Open()
            Dim command1 As New OleDbCommand
            command1.Connection = FrmConnection
            ' A new row gets the current CC and department with Startmnth 1 and Incmnth (shown as
            ' No of Staff) 1, so it is active from period 1.
            command1.CommandText = "INSERT INTO Emp" & VER & " (Surname,CC,INDIR,Startmnth,Incmnth) VALUES(?,?,?,1,1);"
            command1.Parameters.AddWithValue("@Surname", Microsoft.VisualBasic.Left(ToolStripTextBox1.Text, 30))
            command1.Parameters.AddWithValue("@CC", CC)
            command1.Parameters.AddWithValue("@INDIR", ToolStripComboBox2.Text)
            command1.ExecuteNonQuery()
            FrmConnection.Close()
        End Using
        Emp()
    End Sub

    Private Sub FrmEmp_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Leaves DeptFilter as a single space, which adds no condition when appended to a WHERE
        ' clause.
        DeptFilter = " "
    End Sub

    Private Sub ss_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles ss.Change
        ' Salary (column 6) and HrlyRate (column 11) are exclusive: the calculation uses Salary
        ' when it is nonzero, so entering one zeroes the other.
        If e.Column = 11 Then
            ss.ActiveSheet.Cells(e.Row, 6).Text = 0
        ElseIf e.Column = 6 Then
            ss.ActiveSheet.Cells(e.Row, 11).Text = 0

        End If
    End Sub


End Class
