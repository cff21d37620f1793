' Keeps the Custom table rows for one report number and builds a multi-sheet pack from them. List
' loads the rows for the number picked in ToolStripComboBox1 into SS, after FillDropdown and the
' file-based lists set the drop-down choices. The toolbar buttons insert or delete a row and then
' reload, and each cell edit writes its whole row back by Ref. The build button rebuilds SS1 as an
' index sheet plus one sheet per loaded row. It sets shared variables such as CC, CCentName and
' DeptFilter, then CustPack lays out that row's sheet from its column 6 and column 7 choices.
' Rowcnt links these steps: List sets it, and the insert and the pack builder rely on it matching
' the rows currently shown.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.OleDb
Public Class FrmCustomPack
    ''' <summary>
    ''' Query text shared by List and the pack builder; each use assigns it again just before
    ''' opening its command, so no value carries over between them.
    ''' </summary>
    Dim SQL As String
    ''' <summary>
    ''' Number of Custom rows List last loaded into SS. The insert handler uses it to number a new
    ''' sheet name, and the pack builder uses it to size SS1 and to loop over SS rows, so it must
    ''' match what SS currently shows.
    ''' </summary>
    Dim Rowcnt As Integer
    ''' <summary>
    ''' Only FillDropdown uses dt and da; dt is cleared once its rows have been copied into the
    ''' combo list.
    ''' </summary>
    Dim dt As DataTable
    Dim da As OleDbDataAdapter
    ''' <summary>
    ''' Black, 1-pixel line border with only the third side flag set. CustPack applies it to columns
    ''' 4 and 7, the last column of the first two three-column groups in the non-variance MgtAccs
    ''' layouts.
    ''' </summary>
    Private ReadOnly bord As New FarPoint.Win.LineBorder(Color.Black, 1, False, False, True, False)
    ''' <summary>
    ''' Picking the first report number loads the grid for it; the explicit List call below then
    ''' runs again.
    ''' </summary>
    Private Sub FrmCustomPack_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Changing SelectedIndex from its initial value raises SelectedIndexChanged, whose handler
        ' already calls List, so on load List can run twice.
        ToolStripComboBox1.SelectedIndex = 0
        List()

    End Sub
    ''' <summary>
    ''' Rebuilds SS from scratch for the report number in ToolStripComboBox1. It sets the layout and
    ''' the two drop-down cell types, then copies every field of every matching Custom row into the
    ''' grid and sets Rowcnt. Column positions follow the table's field order from Select *, and the
    ''' rest of the form assumes column 0 is Ref and columns 2-7 are Sheet, SheetName, Company,
    ''' Dept, Rpt and RptFormat.
    ''' </summary>
    Sub List()


        SS.ActiveSheet.Columns.Count = 8
        ' Pre-sizes to 500 rows so the reader can write by index; the count is trimmed to the real
        ' row count once reading ends.
        SS.ActiveSheet.Rows.Count = 500
        ' Typing into a cell replaces its text rather than appending to it.
        SS.EditModeReplace = True

        ' Column 0 stays hidden but still holds Ref, which delete and update read from the active
        ' or changed row. Column 1 is hidden too.
        SS.ActiveSheet.SetColumnVisible(0, False)
        SS.ActiveSheet.SetColumnVisible(1, False)

        SS.ActiveSheet.Columns(3).Width = 150
        SS.ActiveSheet.Columns(4).Width = 150
        SS.ActiveSheet.Columns(5).Width = 150
        SS.ActiveSheet.Columns(6).Width = 150
        SS.ActiveSheet.Columns(7).Width = 150
        ' Runs before the other cell types are set; it assigns the Company drop-down to column 4
        ' from the CC table.
        FillDropdown()

        ' Rpt choices for column 6. CustPack tests these strings by prefix or exact match
        ' ("MgtAccs", "Stat", "Cashflow" and so on), so renaming one here needs the matching
        ' branch changed as well.
        Dim cmb As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        cmb.Items = New String() {"-", "MgtAccsPL", "MgtAccsBS", "StatPL", "StatBS", "Cashflow", "Fundsflow", "CustomRpt", "KeyAssumptions", "FixedAssets", "PCentAcct", "Accruals", "Prepayments", "Loans"}
        ' RptFormat choices for column 7, in this order: fixed forecast and accounts formats, then
        ' favourite workbooks, then workbooks in the database's custom folder.
        Dim collectionA As New ArrayList()
        collectionA.Add("-")
        collectionA.Add("CYFCT")
        collectionA.Add("NYFCT")
        collectionA.Add("FYFCT")
        collectionA.Add("FCT4")
        collectionA.Add("FCT5")
        collectionA.Add("FCT6")
        ' Forecast years 7 to 10 are offered only when Yrsfwd exceeds 6. With Yrsfwd of 6 or less
        ' the list runs straight from FCT6 to Budget.
        If Yrsfwd > 6 Then
            collectionA.Add("FCT7")
            collectionA.Add("FCT8")
            collectionA.Add("FCT9")
            collectionA.Add("FCT10")
        End If
        collectionA.Add("Budget")
        collectionA.Add("MgtAccs")
        collectionA.Add("MgtAccs(with Var)")
        collectionA.Add("MgtAccs(Act,Bud2,LY)")
        collectionA.Add("MgtAccs(Act,Ver1,Ver2)")
        collectionA.Add("PlanYronYr")

        ' Per-database custom folder; for example, Dbsource "Plan.mdb" gives ProPath &
        ' "\Custom\Plan".
        Dim strFolder As String = ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "")
        Dim dir As DirectoryInfo
        Dim file As FileInfo
        Dim fil() As FileInfo

        ' The Favourites subfolder is optional. Its workbooks are listed with a "Favourites\"
        ' prefix so that CustomRpt, which appends the chosen text to the same custom folder path,
        ' opens the file inside the subfolder.
        If (Directory.Exists(strFolder & "\Favourites")) Then
            dir = New DirectoryInfo(strFolder & "\Favourites")

            ' The "*.xls*" pattern matches .xls as well as .xlsx and .xlsm names.
            fil = dir.GetFiles("*.xls*")
            For Each file In fil

                collectionA.Add("Favourites\" & file.Name)
            Next
        End If

        ' Unlike Favourites, the main folder is not checked first; GetFiles throws
        ' DirectoryNotFoundException when it does not exist, and List stops before reading any
        ' rows.
        dir = New DirectoryInfo(strFolder)
        fil = dir.GetFiles("*.xls*")
        For Each file In fil

            collectionA.Add(file.Name)
        Next

        ' The one-element array is replaced at once by the converted ArrayList contents.
        Dim myArray(0) As String
        myArray = CType(collectionA.ToArray(GetType(String)), String())

        Dim cmb2 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        cmb2.Items = myArray

        SS.ActiveSheet.Columns(6).CellType = cmb
        ' Column 7's choices therefore mix fixed format names with workbook file names. CustPack
        ' treats the value as a file name only when column 6 is CustomRpt.
        SS.ActiveSheet.Columns(7).CellType = cmb2

        'Open connection
        Using cn As New OleDbConnection(strConnection)
            Dim r As OleDbDataReader
            ' A new connection is opened for each reload and closed by the Using block.
            cn.Open()
            SQL = "Select * from Custom where Rptno=?;"
            'Create command
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, cn)
            ' The combo text is converted with CDbl, so text that is not numeric throws
            ' InvalidCastException before any row is read.
            cmd.Parameters.AddWithValue("@Rptno", CDbl(ToolStripComboBox1.Text))

            'Execute reader
            r = cmd.ExecuteReader()
            ' Rowcnt is zero here, so the field names go into header row 0. The same counter then
            ' becomes the data row index.
            Rowcnt = 0
            For i As Integer = 0 To r.FieldCount - 1
                ' Headers come from the reader's field names, so a change to the Custom table's
                ' columns changes these captions and shifts the positions other handlers read.
                SS.ActiveSheet.ColumnHeader.Cells(Rowcnt, i).Text = r.GetName(i)
            Next
            ' With no matching rows, Rowcnt stays 0 and the grid ends with no rows, which makes
            ' the pack builder produce only the index sheet.
            If r.HasRows Then

                'Read the reader
                While r.Read()
                    For i As Integer = 0 To r.FieldCount - 1

                        ' Each field is written by ordinal into the same SS column, so SS columns
                        ' mirror the table's field order.
                        SS.ActiveSheet.Cells(Rowcnt, i).Text = r.Item(i)
                    Next
                    Rowcnt += 1
                End While
            End If

        End Using
        ' Trims the 500 pre-allocated rows to the rows actually loaded, so the visible rows and
        ' Rowcnt agree. For example, 3 matching records leave rows 0-2.
        SS.ActiveSheet.Rows.Count = Rowcnt
    End Sub
    ''' <summary>
    ''' Builds the Company drop-down for SS column 4. It uses the distinct CC values from the CC
    ''' table, excluding 'MAIN', each trimmed of surrounding spaces, in the order the query returns
    ''' them.
    ''' </summary>
    Sub FillDropdown()
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim sql1 As String = "Select distinct CC FROM CC where CC<>'MAIN'"
            Dim ds = New DataSet()
            da = New OleDbDataAdapter(sql1, con)
            da.Fill(ds, "MyData")
            dt = ds.Tables("MyData")

            ' The ArrayList capacity is preset to the row count; only the items added below
            ' matter.
            Dim collectionA As New ArrayList(ds.Tables("MyData").Rows.Count)
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Trim removes padding so the drop-down values match the text stored back into
                ' Company by the update handler.
                collectionA.Add(Trim(dt.Rows(i).Item(0)))
            Next
            Dim myArray(0) As String
            myArray = CType(collectionA.ToArray(GetType(String)), String())

            Dim cmb2 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
            cmb2.Items = myArray
            ' Replaces any earlier cell type on column 4 each time List runs.
            SS.ActiveSheet.Columns(4).CellType = cmb2

            ' The rows are no longer needed once copied into the combo items; the field dt stays
            ' allocated but empty.
            dt.Clear()
        End Using

    End Sub

    ''' <summary>
    ''' Adds a placeholder Custom row for the current report number, then reloads. Sheet is 'Rename
    ''' Me'; Dept, Rpt and RptFormat are '-'. Company takes CC &amp; "", which turns a Nothing CC
    ''' into an empty string.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click

        Using con As New OleDbConnection(strConnection)
            con.Open()
            Try
                Dim cmd As New OleDbCommand
                cmd.Connection = con

                ' Parameters are positional in OLE DB, so the three AddWithValue calls must stay
                ' in the order of the ? marks: Rptno, SheetName, Company.
                cmd.CommandText = "INSERT INTO Custom (Rptno,Sheet,SheetName,Company,Dept,Rpt,RptFormat) VALUES(?,'Rename Me',?,?,'-','-','-');"
                cmd.Parameters.AddWithValue("@Rptno", CDbl(ToolStripComboBox1.Text))
                ' "+" binds tighter than "&", so this is "Sheet" & (Rowcnt + 1); with 3 rows
                ' loaded the new name is "Sheet4".
                cmd.Parameters.AddWithValue("@SheetName", "Sheet" & Rowcnt + 1)
                cmd.Parameters.AddWithValue("@Company", CC & "")

                cmd.ExecuteNonQuery()
            Catch
                ' On any failure of the insert, the Sheet column is altered to Text(10), which can
                ' hold the 9-character 'Rename Me'. The insert itself is not repeated here; List
                ' still runs afterwards.
                Dim cmd1 As New OleDbCommand

                cmd1.Connection = con
                cmd1.CommandText = "ALTER TABLE Custom ALTER Sheet Text(10);"

                cmd1.ExecuteNonQuery()
            End Try

            con.Close()
        End Using
        ' Reload so the new row, with its Ref, appears and Rowcnt grows by one.
        List()
    End Sub

    ''' <summary>
    ''' Deletes the Custom record whose Ref is in column 0 of SS's active row, then reloads the
    ''' grid.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click


        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = "DELETE * FROM Custom where Ref = ?;"
            ' Ref is read from hidden column 0 and converted with CDbl; an active row whose Ref
            ' text is not numeric throws before the delete runs.
            cmd.Parameters.AddWithValue("@Ref", CDbl(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRowIndex, 0).Text))

            cmd.ExecuteNonQuery()
            con.Close()

        End Using
        List()
    End Sub

    ''' <summary>
    ''' Switching report number reloads the grid for the newly selected number.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged

        List()

    End Sub

    ''' <summary>
    ''' Writes the changed row back to Custom. All six editable columns are sent, not just the
    ''' edited cell, and the row is matched by the Ref held in column 0.
    ''' </summary>
    Private Sub SS_Change(sender As Object, e As ChangeEventArgs) Handles SS.Change
        ' Slots 2-7 mirror the SS column numbers; slots 0, 1 and 8 are never filled.
        Dim table(8) As String
        For i As Integer = 2 To 7
            table(i) = SS.ActiveSheet.Cells(e.Row, i).Text
        Next
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand
            cmd.Connection = con

            ' The parameter order below must match the ? order: Sheet, SheetName, Company, Dept,
            ' Rpt, RptFormat, then Ref.
            cmd.CommandText = "UPDATE Custom Set Sheet=?,SheetName=?,Company=?,Dept=?,Rpt=?,RptFormat=? where Ref = ?;"
            cmd.Parameters.AddWithValue("@Sheet", table(2))
            cmd.Parameters.AddWithValue("@SheetName", table(3))
            cmd.Parameters.AddWithValue("@Company", table(4))
            cmd.Parameters.AddWithValue("@Dept", table(5))
            cmd.Parameters.AddWithValue("@Rpt", table(6))
            cmd.Parameters.AddWithValue("@RptFormat", table(7))
            cmd.Parameters.AddWithValue("@Ref", CDbl(SS.ActiveSheet.Cells(e.Row, 0).Text))

            cmd.ExecuteNonQuery()
            con.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Builds the pack in SS1: sheet 0 is an index, and sheet i+1 is built by CustPack from SS row
    ''' i. Rowcnt must reflect the rows in SS, so a List reload after edits keeps the sheet count
    ''' right.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Reset clears earlier sheets, formats and data so each build starts from an empty
        ' workbook.
        SS1.Reset()

        ' One index sheet plus one per row; for example, Rowcnt 2 gives 3 sheets.
        SS1.Sheets.Count = Rowcnt + 1
        Cursor.Current = Cursors.WaitCursor

        SS1.ActiveSheetIndex = 0

        SS1.ActiveSheet.Columns.Count = 3
        ' Rows 1 and 3 hold the title and column labels, and entries start at row 4. With Rowcnt 2
        ' the sheet has 6 rows, and the entries sit in rows 4 and 5.
        SS1.ActiveSheet.Rows.Count = Rowcnt + 4
        SS1.ActiveSheet.Columns(2).Width = 200
        SS1.ActiveSheet.Columns(1).Width = 200
        SS1.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        SS1.ActiveSheet.RowHeader.Visible = False
        SS1.Sheets(SS1.ActiveSheetIndex).SheetName = "INDEX"
        SS1.ActiveSheet.Cells(1, 1).Text = "PACK INDEX"
        SS1.ActiveSheet.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
        SS1.ActiveSheet.Cells(3, 1).Text = "Ref"
        SS1.ActiveSheet.Cells(3, 2).Text = "Description"

        'Sections
        For i As Integer = 0 To Rowcnt - 1

            ' Index Ref is "Sch" plus the Sheet value (column 2); Description is the SheetName
            ' (column 3).
            SS1.ActiveSheet.Cells(i + 4, 1).Text = "Sch" & SS.ActiveSheet.Cells(i, 2).Text
            SS1.ActiveSheet.Cells(i + 4, 2).Text = SS.ActiveSheet.Cells(i, 3).Text

        Next

        ' Per-row pass. It sets shared variables in a fixed order before CustPack: CC from column
        ' 4, then CCentName looked up from it, then DeptFilter from column 5.
        For i As Integer = 0 To Rowcnt - 1

            ' CustPack writes to SS1.ActiveSheet, so switching the active sheet first decides
            ' which sheet this row fills.
            SS1.ActiveSheetIndex = i + 1
            ' CC is shared state. It is overwritten for every row, so after the build it holds the
            ' last row's Company value.
            CC = SS.ActiveSheet.Cells(i, 4).Text
            'Get CCentName
            Using con As New OleDbConnection(strConnection)
                con.Open()

                SQL = "Select CC, Name from CC where CC = ?"
                'Create command
                Dim cmd As OleDbCommand = New OleDbCommand(SQL, con)
                ' CC & "" sends an empty string instead of Nothing when the cell is blank.
                cmd.Parameters.AddWithValue("@CC", CC & "")
                Dim r As OleDbDataReader
                'Execute reader
                r = cmd.ExecuteReader()
                ' When several rows match, the last one read wins. When none match, CCentName
                ' keeps the value from the previous row or from earlier code.
                Do While r.Read()
                    CCentName = r.Item(1)
                Loop
                r.Close()

            End Using

            ' "-" is the placeholder Dept written by the insert handler and means no department
            ' filter.
            If SS.ActiveSheet.Cells(i, 5).Text = "-" Then
                DeptFilter = ""
            Else



                ' Builds an SQL fragment with Dept's value as the field and the column 5 text as a
                ' Like pattern. Single quotes are doubled, so A'B becomes 'A''B'. The text goes
                ' into SQL as typed, so wildcards in it act as Like wildcards.
                DeptFilter = "and " & Dept & " Like '" & Replace(SS.ActiveSheet.Cells(i, 5).Text, "'", "''") & "'"
            End If

            ' CustPack reads the row's own cells and the shared variables set just above.
            CustPack(i)

        Next
        ' Returns the view to the index sheet once every row sheet is built.
        SS1.ActiveSheetIndex = 0
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Lays out one pack sheet on SS1's active sheet from SS row nRow. Column 6 (Typ) picks the
    ''' statement family (MgtAccs, Stat, Cashflow and so on) and column 7 (TType) the period layout
    ''' or workbook. For the accounts families it builds headers, assembles the SQL select list in
    ''' fld, and hands it to PL/BS or PLStatFormat/BSStatFormat. It also sets shared variables
    ''' Action1, TS, bfTS, fld and Type1, which keep their values between rows unless overwritten.
    ''' </summary>
    Sub CustPack(ByVal nRow)
        ' With On Error Resume Next, a failing statement is skipped and the sheet continues with
        ' the next one, so a bad row gives a partly built sheet rather than stopping the whole
        ' pack.
        On Error Resume Next
        Dim i As Integer
        Dim nShtRow As Integer
        Dim Typ As String = SS.ActiveSheet.Cells(nRow, 6).Text
        Dim TType As String = SS.ActiveSheet.Cells(nRow, 7).Text
        ' Type1 is a shared copy of the column 7 value; nothing else in this form reads it.
        Type1 = SS.ActiveSheet.Cells(nRow, 7).Text
        ' Same group list passed to every PL and BS call below.
        Dim Grp As String = "ACCTGP,ACCTGP0"

        ' The sheet tab is "Sheet-SheetName", for example "3-Sales" from column 2 "3" and column 3
        ' "Sales".
        SS1.Sheets(SS1.ActiveSheetIndex).SheetName = SS.ActiveSheet.Cells(nRow, 2).Text & "-" & SS.ActiveSheet.Cells(nRow, 3).Text
        ' Three header rows: row 0 company, row 1 cost-centre name or group labels, row 2
        ' statement title and column captions.
        SS1.ActiveSheet.ColumnHeader.RowCount = 3

        SS1.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        SS1.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        ' Colw is the default column width; columns 0 and 1 are then fixed as a narrow margin and
        ' a wide description column.
        SS1.ActiveSheet.Columns.Default.Width = Colw
        SS1.ActiveSheet.Columns(0).Width = 10
        SS1.ActiveSheet.Columns(1).Width = 400
        SS1.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "Sch" & SS.ActiveSheet.Cells(nRow, 2).Text
        SS1.ActiveSheet.ColumnHeader.Cells(0, 2).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))


        ' MgtAccsPL and MgtAccsBS reach this branch; the last two letters choose the P&L or
        ' balance-sheet query.
        If Strings.Left(Typ, 7) = "MgtAccs" Then

            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            ' Action1 is set only for a PL or BS suffix, so any other ending leaves the previous
            ' row's Action1 in place.
            If Strings.Right(Typ, 2) = "PL" Then

                Action1 = "PL"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "MANAGEMENT ACCOUNTS P&L ACCOUNT"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            ElseIf Strings.Right(Typ, 2) = "BS" Then
                Action1 = "BS"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "MANAGEMENT ACCOUNTS BALANCE SHEET"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            End If

            ' Year-on-year layout: one column per year from prior year (column 2) through forecast
            ' year 6 (column 9), or year 10 (column 13) when Yrsfwd exceeds 6.
            If TType = "PlanYronYr" Then
                SS1.ActiveSheet.Columns.Count = 10
                SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Prior Yr"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Last Year"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "CY-Yr1"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "FCT-Yr2"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "FCT-Yr3"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "FCT-Yr4"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "FCT-Yr5"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "FCT-Yr6"
                If Yrsfwd > 6 Then
                    SS1.ActiveSheet.Columns.Count = 14
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "FCT-Yr7"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 11).Text = "FCT-Yr8"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 12).Text = "FCT-Yr9"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 13).Text = "FCT-Yr10"
                End If
                If Action1 = "PL" Then
                    If Yrsfwd > 6 Then
                        ' P&L years are flows, so each year's total is the sum of its twelve
                        ' period columns. The aliases PYACT, LYACT, CYFCT and FCT2 onward name the
                        ' result columns in year order.
                        fld = "Sum(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_1+FCT4_2+FCT4_3+FCT4_4+FCT4_5+FCT4_6+FCT4_7+FCT4_8+FCT4_9+FCT4_10+FCT4_11+FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_1+FCT5_2+FCT5_3+FCT5_4+FCT5_5+FCT5_6+FCT5_7+FCT5_8+FCT5_9+FCT5_10+FCT5_11+FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_1+FCT6_2+FCT6_3+FCT6_4+FCT6_5+FCT6_6+FCT6_7+FCT6_8+FCT6_9+FCT6_10+FCT6_11+FCT6_12) AS [FCT6], " &
                          "Sum(FCT7_1+FCT7_2+FCT7_3+FCT7_4+FCT7_5+FCT7_6+FCT7_7+FCT7_8+FCT7_9+FCT7_10+FCT7_11+FCT7_12) AS [FCT7], " &
                          "Sum(FCT8_1+FCT8_2+FCT8_3+FCT8_4+FCT8_5+FCT8_6+FCT8_7+FCT8_8+FCT8_9+FCT8_10+FCT8_11+FCT8_12) AS [FCT8], " &
                          "Sum(FCT9_1+FCT9_2+FCT9_3+FCT9_4+FCT9_5+FCT9_6+FCT9_7+FCT9_8+FCT9_9+FCT9_10+FCT9_11+FCT9_12) AS [FCT9], " &
                          "Sum(FCT10_1+FCT10_2+FCT10_3+FCT10_4+FCT10_5+FCT10_6+FCT10_7+FCT10_8+FCT10_9+FCT10_10+FCT10_11+FCT10_12) AS [FCT10]"
                    Else
                        fld = "Sum(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_1+FCT4_2+FCT4_3+FCT4_4+FCT4_5+FCT4_6+FCT4_7+FCT4_8+FCT4_9+FCT4_10+FCT4_11+FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_1+FCT5_2+FCT5_3+FCT5_4+FCT5_5+FCT5_6+FCT5_7+FCT5_8+FCT5_9+FCT5_10+FCT5_11+FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_1+FCT6_2+FCT6_3+FCT6_4+FCT6_5+FCT6_6+FCT6_7+FCT6_8+FCT6_9+FCT6_10+FCT6_11+FCT6_12) AS [FCT6]"
                    End If

                    ' The trailing False, 0, 0 are passed unchanged from every MgtAccs P&L call in
                    ' this method.
                    PL(SS1, fld, Typ, Grp, False, 0, 0)
                Else
                    If Yrsfwd > 6 Then
                        ' Balance-sheet years are positions, so only period 12 of each year is
                        ' taken as that year's closing value. There is no twelve-month sum as on
                        ' the P&L side.
                        fld = "Sum(PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_12) AS [FCT6], " &
                          "Sum(FCT7_12) AS [FCT7], " &
                          "Sum(FCT8_12) AS [FCT8], " &
                          "Sum(FCT9_12) AS [FCT9], " &
                          "Sum(FCT10_12) AS [FCT10]"
                    Else
                        fld = "Sum(PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_12) AS [FCT6]"
                    End If

                    BS(SS1, fld, Typ, Grp, False)
                End If

            ElseIf Strings.Left(TType, 7) = "MgtAccs" Then 'Custom Packs Mgt Accs 
                ' These period layouts need a current period; with Period 0 the sheet keeps only
                ' its name and title headers.
                If Period = 0 Then
                    Exit Sub
                End If
                ' YTD runs before fld is built from CYFCTYTD, CYBUDYTD, LYACTYTD and the *TOT
                ' strings used below.
                Call YTD()
                If TType = "MgtAccs(with Var)" Then

                    ' 17 columns give three groups of five (Act, Bud, LY, Var-Bud, Var-LY) at
                    ' columns 2-6, 7-11 and 12-16. The row-1 labels sit over the middle column of
                    ' each group.
                    SS1.ActiveSheet.Columns.Count = 17
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "--PERIOD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 4).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 8).Text = "--YTD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 8).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 13).Text = "--FULLYR"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 13).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 14).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Var-LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 11).Text = "Var-LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 12).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 13).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 15).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 16).Text = "Var-LY"

                    ' The variance pairs (5-6, 10-11, 15-16) are shaded over the rows the sheet
                    ' has at this point, before the report routine fills it.
                    SS1.ActiveSheet.Cells(0, 5, SS1.ActiveSheet.Rows.Count - 1, 6).BackColor = Color.BlanchedAlmond
                    SS1.ActiveSheet.Cells(0, 10, SS1.ActiveSheet.Rows.Count - 1, 11).BackColor = Color.BlanchedAlmond
                    SS1.ActiveSheet.Cells(0, 15, SS1.ActiveSheet.Rows.Count - 1, 16).BackColor = Color.BlanchedAlmond

                Else
                    ' 11 columns give three groups of three (columns 2-4, 5-7, 8-10) for period,
                    ' year to date and full year. Labels go on the middle columns 3, 6 and 9.
                    SS1.ActiveSheet.Columns.Count = 11

                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "--PERIOD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 4).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 6).Text = "--YTD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 6).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 7).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Text = "--FULLYR"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 10).Text = "--"

                    ' Right-hand lines on columns 4 and 7 separate the three groups visually.
                    SS1.ActiveSheet.Columns(4).Border = bord
                    SS1.ActiveSheet.Columns(7).Border = bord

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Act"

                    ' The middle caption of each group follows the format: Bud2 for the Bud2
                    ' layout, Ver1 for the version layout, Bud otherwise. The third caption is
                    ' Ver2 only for the version layout and LY otherwise.
                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "LY"
                    End If

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "Act"

                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "LY"
                    End If

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "Act"

                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "LY"
                    End If

                End If
                ' Action1 was set above from the Typ suffix, so it picks the P&L or balance-sheet
                ' select list here.
                If Action1 = "PL" Then
                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        ' Period is concatenated into column names, so Period 3 gives Sum(CYFCT_3)
                        ' AS [PER-ACT] and Sum(CYBUD2_3) AS [PER-BUD]. The aliases stay PER-BUD
                        ' and YTD-BUD although the data comes from the Bud2 columns.
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                          "Sum(CYBUD2_" & Period & ") AS [PER-BUD], " &
                          "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                          "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                          "Sum(" & CYBUD2YTD & ") AS [YTD-BUD], " &
                          "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                          "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                          "Sum(" & CYBUD2TOT & ") AS [YR-BUD], " &
                          "Sum(" & LYACTTOT & ") AS [YR-LY]"
                        PL(SS1, fld, "-", Grp, False, 0, 0)
                    ElseIf TType = "MgtAccs(with Var)" Then
                        ' Variances are computed per record before summing, e.g.
                        ' Sum(CYFCT_3-CYBUD_3). For the year-to-date and total expressions, the
                        ' second one is wrapped in parentheses, so an expression of the form
                        ' X_1+X_2 is subtracted whole: A-(X_1+X_2), not A-X_1+X_2.
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                          "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                          "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                          "Sum(CYFCT_" & Period & "-CYBUD_" & Period & ") AS [VARBUDPER], " &
                          "Sum(CYFCT_" & Period & "-LYACT_" & Period & ") AS [VARLYPER], " &
                          "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                          "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                          "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                          "Sum(" & CYFCTYTD & "-(" & CYBUDYTD & ")) AS [VARBUDYTD], " &
                          "Sum(" & CYFCTYTD & "-(" & LYACTYTD & ")) AS [VARLYYTD], " &
                          "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                          "Sum(" & CYBUDTOT & ") AS [YR-BUD], " &
                          "Sum(" & LYACTTOT & ") AS [YR-LY], " &
                          "Sum(" & CYFCTTOT & "-(" & CYBUDTOT & ")) AS [VARBUDTOT], " &
                          "Sum(" & CYFCTTOT & "-(" & LYACTTOT & ")) AS [VARLYTOT]"
                        PL(SS1, fld, "-", Grp, False, 0, 0)
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        ' YTDV2(1) runs before the V1 and V2 strings below are read.
                        Call YTDV2(1)
                        ' With more than one version, the third column comes from NL2; otherwise
                        ' it falls back to the budget columns of NL. The column names are
                        ' table-qualified, so the query receiving fld must expose tables aliased
                        ' NL, NL1 and, for the first form, NL2.
                        If NoVersions > 1 Then
                            fld = "Sum(NL.CYFCT_" & Period & ") AS [PER-ACT], " &
                      "Sum(NL1.CYFCT_" & Period & ") AS [PER-NL1], " &
                      "Sum(NL2.CYFCT_" & Period & ") AS [PER-BUD], " &
                      "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                      "Sum(" & V1CYFCTYTD & ") AS [YTD-NL1], " &
                      "Sum(" & V2CYFCTYTD & ") AS [YTD-BUD], " &
                      "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                      "Sum(" & V1CYFCTTOT & ") AS [YR-NL1], " &
                      "Sum(" & V2CYFCTTOT & ") AS [YR-BUD]"
                        Else
                            fld = "Sum(NL.CYFCT_" & Period & ") AS [PER-ACT], " &
                      "Sum(NL1.CYFCT_" & Period & ") AS [PER-NL1], " &
                      "Sum(NL.CYBUD_" & Period & ") AS [PER-BUD], " &
                      "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                      "Sum(" & V1CYFCTYTD & ") AS [YTD-NL1], " &
                      "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                      "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                      "Sum(" & V1CYFCTTOT & ") AS [YR-NL1], " &
                      "Sum(" & CYBUDTOT & ") AS [YR-BUD]"
                        End If
                        PL(SS1, fld, "-", Grp, False, 0, 0)
                    Else
                        ' Default layout, reached for "MgtAccs" itself: actual, budget and last
                        ' year for period, year to date and full year.
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                                "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                                "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                                "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                                "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                                "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                                "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                                "Sum(" & CYBUDTOT & ") AS [YR-BUD], " &
                                "Sum(" & LYACTTOT & ") AS [YR-LY]"
                        PL(SS1, fld, "-", Grp, False, 0, 0)
                    End If
                Else
                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        ' Balance-sheet values are positions, so year to date repeats the period
                        ' column and full year uses period 12. For Period 5, both PER-ACT and
                        ' YTD-ACT are Sum(CYFCT_5).
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                              "Sum(CYBUD2_" & Period & ") AS [PER-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                              "Sum(CYFCT_" & Period & ") AS [YTD-ACT], " &
                              "Sum(CYBUD2_" & Period & ") AS [YTD-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [YTD-LY], " &
                              "Sum(CYFCT_12" & ") AS [YR-ACT], " &
                              "Sum(CYBUD2_12" & ") AS [YR-BUD], " &
                              "Sum(LYACT_12" & ") AS [YR-LY]"
                        BS(SS1, fld, "-", Grp, False)
                    Else
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                              "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                              "Sum(CYFCT_" & Period & ") AS [YTD-ACT], " &
                              "Sum(CYBUD_" & Period & ") AS [YTD-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [YTD-LY], " &
                              "Sum(CYFCT_12" & ") AS [YR-ACT], " &
                              "Sum(CYBUD_12" & ") AS [YR-BUD], " &
                              "Sum(LYACT_12" & ") AS [YR-LY]"
                        BS(SS1, fld, "-", Grp, False)
                    End If
                    ' Only the balance-sheet branch resets columns 0 and 1 to their widths after
                    ' the report routine has run.
                    SS1.ActiveSheet.Columns(0).Width = 10
                    SS1.ActiveSheet.Columns(1).Width = 400
                End If

            Else
                ' 15 columns: for P&L, twelve months in columns 2-13 and Total in 14. For balance
                ' sheet, B/F in column 2 and months in columns 3-14.
                SS1.ActiveSheet.Columns.Count = 15

                For i = 1 To 12

                    ' Offset of the first month column: 1 for P&L, 2 for balance sheet. For i = 1
                    ' this gives column 2 or 3.
                    nShtRow = 2
                    If Action1 = "PL" Then nShtRow = 1
                    SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    ' The year formats and Budget set TS; the MgtAccs formats leave it as it is.
                    If TType = "Budget" Then TS = "CYBUD" Else If TType = "CYFCT" Or TType = "NYFCT" Or TType = "FYFCT" Or Strings.Left(TType, 3) = "FCT" Then TS = TType
                    ' Each forecast year maps to a 12-period block of Periods, and bfTS names the
                    ' previous year's closing column. For FYFCT and i = 1 the header is
                    ' Periods(25) and the opening column is NYFCT_12.
                    If TS = "CYFCT" Or TS = "CYBUD" Or TS = "CYBUD2" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i)
                        bfTS = "LYACT_12"

                    ElseIf TS = "NYFCT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 12)
                        bfTS = "CYFCT_12"
                    ElseIf TS = "FYFCT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 24)
                        bfTS = "NYFCT_12"
                    ElseIf TS = "FCT4" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 36)
                        bfTS = "FYFCT_12"
                    ElseIf TS = "FCT5" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 48)
                        bfTS = "FCT4_12"
                    ElseIf TS = "FCT6" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 60)
                        bfTS = "FCT5_12"
                    ElseIf TS = "FCT7" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 72)
                        bfTS = "FCT6_12"
                    ElseIf TS = "FCT8" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 84)
                        bfTS = "FCT7_12"
                    ElseIf TS = "FCT9" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 96)
                        bfTS = "FCT8_12"
                    ElseIf TS = "FCT10" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 108)
                        bfTS = "FCT9_12"
                    ElseIf TS = "LYACT" Then

                        ' Last year and prior year take their captions from PeriodsLY and
                        ' PeriodsPY instead of offsets into Periods.
                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = PeriodsLY(i)
                        bfTS = "PYACT_12"
                    ElseIf TS = "PYACT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = PeriodsPY(i)
                        ' Prior year has no earlier year column here, so its opening value comes
                        ' from a column named Curr.
                        bfTS = "Curr"
                    Else
                        ' Unlisted TS values get plain captions such as "X_1". bfTS is not
                        ' assigned in this case, so the B/F column later uses whatever bfTS held
                        ' before.
                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = TS & "_" & i
                    End If

                Next

                If Action1 = "PL" Then
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Text = "Total"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    ' Twelve monthly sums Per1-Per12, then Tot as the sum of those twelve sums.
                    ' For TS CYBUD the first item is SUM(CYBUD_1) AS [Per1].
                    fld = "SUM(" & TS & "_1) AS [Per1], SUM(" & TS & "_2) AS [Per2], SUM(" & TS & "_3) AS [Per3], " &
                "SUM(" & TS & "_4) AS [Per4], " &
                "SUM(" & TS & "_5) AS [Per5], " &
                "SUM(" & TS & "_6) AS [Per6], " &
                "SUM(" & TS & "_7) AS [Per7], SUM(" & TS & "_8) AS [Per8], SUM(" & TS & "_9) AS [Per9], " &
                "SUM(" & TS & "_10) AS [Per10], " &
                "SUM(" & TS & "_11) AS [Per11], " &
                "SUM(" & TS & "_12) AS [Per12]," &
                 "(SUM(" & TS & "_1) + SUM(" & TS & "_2) + SUM(" & TS & "_3) + SUM(" & TS & "_4) + SUM(" & TS & "_5) + SUM(" & TS & "_6) + SUM(" & TS & "_7) + SUM(" & TS & "_8) + SUM(" & TS & "_9) + SUM(" & TS & "_10) + SUM(" & TS & "_11) + SUM(" & TS & "_12)) AS [Tot]"
                    PL(SS1, fld, "-", Grp, False, 0, 0)
                Else
                    ' The balance sheet puts the brought-forward column ahead of the months, which
                    ' is why nShtRow is 2 for BS.
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "B/F"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    If TS = "PYACT" Then
                        fld = "Sum(Curr) AS [LY]," &
                "Sum(" & TS & "_1) AS [Per1], Sum(" & TS & "_2) AS [Per2], Sum(" & TS & "_3) AS [Per3], " &
                   "Sum(" & TS & "_4) AS [Per4], " &
                "Sum(" & TS & "_5) AS [Per5], " &
                "Sum(" & TS & "_6) AS [Per6], " &
                "Sum(" & TS & "_7) AS [Per7], " &
                "Sum(" & TS & "_8) AS [Per8], " &
                "Sum(" & TS & "_9) AS [Per9], " &
                "Sum(" & TS & "_10) AS [Per10], " &
                "Sum(" & TS & "_11) AS [Per11], " &
                "Sum(" & TS & "_12) AS [Per12]"
                    Else
                        ' The opening balance column is aliased LY whatever year it comes from;
                        ' for NYFCT it is Sum(CYFCT_12).
                        fld = "Sum(" & bfTS & ") AS [LY]," &
                "Sum(" & TS & "_1) AS [Per1], Sum(" & TS & "_2) AS [Per2], Sum(" & TS & "_3) AS [Per3], " &
                   "Sum(" & TS & "_4) AS [Per4], " &
                "Sum(" & TS & "_5) AS [Per5], " &
                "Sum(" & TS & "_6) AS [Per6], " &
                "Sum(" & TS & "_7) AS [Per7], " &
                "Sum(" & TS & "_8) AS [Per8], " &
                "Sum(" & TS & "_9) AS [Per9], " &
                "Sum(" & TS & "_10) AS [Per10], " &
                "Sum(" & TS & "_11) AS [Per11], " &
                "Sum(" & TS & "_12) AS [Per12]"
                    End If
                    BS(SS1, fld, "-", Grp, False)
                End If

                ' Only the current-year forecast shades the periods up to Period. For P&L, columns
                ' 2 to Period+1 (Period 3 shades 2-4). For balance sheet, Period+2 also covers the
                ' B/F column (Period 3 shades 2-5).
                If Period <> 0 And TS = "CYFCT" Then
                    If Action1 = "PL" Then
                        SS1.ActiveSheet.Cells(0, 2, SS1.ActiveSheet.Rows.Count - 1, Period + 1).BackColor = Color.BlanchedAlmond
                    Else
                        SS1.ActiveSheet.Cells(0, 2, SS1.ActiveSheet.Rows.Count - 1, Period + 2).BackColor = Color.BlanchedAlmond
                    End If
                End If
                ' Everything from column 1 to the last column is locked across all rows after the
                ' data is written.
                SS1.ActiveSheet.Cells(0, 1, SS1.ActiveSheet.Rows.Count - 1, SS1.ActiveSheet.Columns.Count - 1).Locked = True

            End If

        ElseIf Strings.Left(Typ, 4) = "Stat" Then

            ' Mirrors the MgtAccs branch but sends each select list to PLStatFormat or
            ' BSStatFormat with 0. The titles say STAT ACCOUNTS.
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            If Strings.Right(Typ, 2) = "PL" Then

                Action1 = "PL"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "STAT ACCOUNTS P&L ACCOUNT"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            ElseIf Strings.Right(Typ, 2) = "BS" Then
                Action1 = "BS"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Text = "STAT ACCOUNTS BALANCE SHEET"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            End If
            ' The Stat year-on-year layout has a fixed 10 columns ending at forecast year 6, with
            ' no Yrsfwd extension.
            If TType = "PlanYronYr" Then

                SS1.ActiveSheet.Columns.Count = 10
                SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Prior Yr"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Last Year"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "CY-Yr1"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "FCT-Yr2"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "FCT-Yr3"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "FCT-Yr4"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "FCT-Yr5"
                SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "FCT-Yr6"

                If Action1 = "PL" Then
                    fld = "Sum(PYACT_1+PYACT_2+PYACT_3+PYACT_4+PYACT_5+PYACT_6+PYACT_7+PYACT_8+PYACT_9+PYACT_10+PYACT_11+PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_1+LYACT_2+LYACT_3+LYACT_4+LYACT_5+LYACT_6+LYACT_7+LYACT_8+LYACT_9+LYACT_10+LYACT_11+LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_1+CYFCT_2+CYFCT_3+CYFCT_4+CYFCT_5+CYFCT_6+CYFCT_7+CYFCT_8+CYFCT_9+CYFCT_10+CYFCT_11+CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_1+NYFCT_2+NYFCT_3+NYFCT_4+NYFCT_5+NYFCT_6+NYFCT_7+NYFCT_8+NYFCT_9+NYFCT_10+NYFCT_11+NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_1+FYFCT_2+FYFCT_3+FYFCT_4+FYFCT_5+FYFCT_6+FYFCT_7+FYFCT_8+FYFCT_9+FYFCT_10+FYFCT_11+FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_1+FCT4_2+FCT4_3+FCT4_4+FCT4_5+FCT4_6+FCT4_7+FCT4_8+FCT4_9+FCT4_10+FCT4_11+FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_1+FCT5_2+FCT5_3+FCT5_4+FCT5_5+FCT5_6+FCT5_7+FCT5_8+FCT5_9+FCT5_10+FCT5_11+FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_1+FCT6_2+FCT6_3+FCT6_4+FCT6_5+FCT6_6+FCT6_7+FCT6_8+FCT6_9+FCT6_10+FCT6_11+FCT6_12) AS [FCT6]"

                    PLStatFormat(SS1, fld, 0)
                Else
                    fld = "Sum(PYACT_12) AS [PYACT], " &
                          "Sum(LYACT_12) AS [LYACT]," &
                          "Sum(CYFCT_12) AS [CYFCT], " &
                          "Sum(NYFCT_12) AS [FCT2], " &
                          "Sum(FYFCT_12) AS [FCT3], " &
                          "Sum(FCT4_12) AS [FCT4], " &
                          "Sum(FCT5_12) AS [FCT5], " &
                          "Sum(FCT6_12) AS [FCT6]"
                    BSStatFormat(SS1, fld, 0)
                End If
            ElseIf Strings.Left(TType, 7) = "MgtAccs" Then 'Custom Packs Mgt Accs 
                ' As in the MgtAccs branch, these period layouts need a current period; with
                ' Period 0 the sheet keeps only its headers.
                If Period = 0 Then
                    Exit Sub
                End If
                ' YTD runs before the year-to-date and total strings are concatenated below.
                Call YTD()
                If TType = "MgtAccs(with Var)" Then

                    SS1.ActiveSheet.Columns.Count = 17
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "--PERIOD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 4).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 8).Text = "--YTD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 8).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 13).Text = "--FULLYR"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 13).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 14).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Var-LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 11).Text = "Var-LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 12).Text = "Act"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 13).Text = "Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Text = "LY"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 15).Text = "Var-Bud"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 16).Text = "Var-LY"

                    SS1.ActiveSheet.Cells(0, 5, SS1.ActiveSheet.Rows.Count - 1, 6).BackColor = Color.BlanchedAlmond
                    SS1.ActiveSheet.Cells(0, 10, SS1.ActiveSheet.Rows.Count - 1, 11).BackColor = Color.BlanchedAlmond
                    SS1.ActiveSheet.Cells(0, 15, SS1.ActiveSheet.Rows.Count - 1, 16).BackColor = Color.BlanchedAlmond

                Else
                    SS1.ActiveSheet.Columns.Count = 11

                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Text = "--PERIOD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 3).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 4).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 6).Text = "--YTD"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 6).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 7).Text = "--"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Text = "--FULLYR"
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 9).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    SS1.ActiveSheet.ColumnHeader.Cells(1, 10).Text = "--"

                    SS1.ActiveSheet.Columns(4).Border = bord
                    SS1.ActiveSheet.Columns(7).Border = bord

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "Act"

                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 3).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 4).Text = "LY"
                    End If

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 5).Text = "Act"

                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 6).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = "LY"
                    End If

                    SS1.ActiveSheet.ColumnHeader.Cells(2, 8).Text = "Act"

                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Bud2"
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Ver1"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 9).Text = "Bud"
                    End If

                    If TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "Ver2"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, 10).Text = "LY"
                    End If

                End If
                If Action1 = "PL" Then
                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                          "Sum(CYBUD2_" & Period & ") AS [PER-BUD], " &
                          "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                          "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                          "Sum(" & CYBUD2YTD & ") AS [YTD-BUD], " &
                          "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                          "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                          "Sum(" & CYBUD2TOT & ") AS [YR-BUD], " &
                          "Sum(" & LYACTTOT & ") AS [YR-LY]"
                        PLStatFormat(SS1, fld, 0)
                    ElseIf TType = "MgtAccs(with Var)" Then
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                          "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                          "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                          "Sum(CYFCT_" & Period & "-CYBUD_" & Period & ") AS [VARBUDPER], " &
                          "Sum(CYFCT_" & Period & "-LYACT_" & Period & ") AS [VARLYPER], " &
                          "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                          "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                          "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                          "Sum(" & CYFCTYTD & "-(" & CYBUDYTD & ")) AS [VARBUDYTD], " &
                          "Sum(" & CYFCTYTD & "-(" & LYACTYTD & ")) AS [VARLYYTD], " &
                          "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                          "Sum(" & CYBUDTOT & ") AS [YR-BUD], " &
                          "Sum(" & LYACTTOT & ") AS [YR-LY], " &
                          "Sum(" & CYFCTTOT & "-(" & CYBUDTOT & ")) AS [VARBUDTOT], " &
                          "Sum(" & CYFCTTOT & "-(" & LYACTTOT & ")) AS [VARLYTOT]"
                        PLStatFormat(SS1, fld, 0)
                    ElseIf TType = "MgtAccs(Act,Ver1,Ver2)" Then
                        ' YTDV2(1) precedes the V1 and V2 strings, and the NoVersions test picks
                        ' NL2 or NL budget columns as in the MgtAccs branch.
                        Call YTDV2(1)
                        If NoVersions > 1 Then
                            fld = "Sum(NL.CYFCT_" & Period & ") AS [PER-ACT], " &
                      "Sum(NL1.CYFCT_" & Period & ") AS [PER-NL1], " &
                      "Sum(NL2.CYFCT_" & Period & ") AS [PER-BUD], " &
                      "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                      "Sum(" & V1CYFCTYTD & ") AS [YTD-NL1], " &
                      "Sum(" & V2CYFCTYTD & ") AS [YTD-BUD], " &
                      "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                      "Sum(" & V1CYFCTTOT & ") AS [YR-NL1], " &
                      "Sum(" & V2CYFCTTOT & ") AS [YR-BUD]"
                        Else
                            fld = "Sum(NL.CYFCT_" & Period & ") AS [PER-ACT], " &
                      "Sum(NL1.CYFCT_" & Period & ") AS [PER-NL1], " &
                      "Sum(NL.CYBUD_" & Period & ") AS [PER-BUD], " &
                      "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                      "Sum(" & V1CYFCTYTD & ") AS [YTD-NL1], " &
                      "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                      "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                      "Sum(" & V1CYFCTTOT & ") AS [YR-NL1], " &
                      "Sum(" & CYBUDTOT & ") AS [YR-BUD]"
                        End If
                        PLStatFormat(SS1, fld, 0)
                    Else
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                                "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                                "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                                "Sum(" & CYFCTYTD & ") AS [YTD-ACT], " &
                                "Sum(" & CYBUDYTD & ") AS [YTD-BUD], " &
                                "Sum(" & LYACTYTD & ") AS [YTD-LY], " &
                                "Sum(" & CYFCTTOT & ") AS [YR-ACT], " &
                                "Sum(" & CYBUDTOT & ") AS [YR-BUD], " &
                                "Sum(" & LYACTTOT & ") AS [YR-LY]"
                        PLStatFormat(SS1, fld, 0)
                    End If
                Else
                    ' Balance-sheet year to date again repeats the period column, and full year
                    ' uses period 12.
                    If TType = "MgtAccs(Act,Bud2,LY)" Then
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                              "Sum(CYBUD2_" & Period & ") AS [PER-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                              "Sum(CYFCT_" & Period & ") AS [YTD-ACT], " &
                              "Sum(CYBUD2_" & Period & ") AS [YTD-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [YTD-LY], " &
                              "Sum(CYFCT_12" & ") AS [YR-ACT], " &
                              "Sum(CYBUD2_12" & ") AS [YR-BUD], " &
                              "Sum(LYACT_12" & ") AS [YR-LY]"
                        BSStatFormat(SS1, fld, 0)
                    Else
                        fld = "Sum(CYFCT_" & Period & ") AS [PER-ACT], " &
                              "Sum(CYBUD_" & Period & ") AS [PER-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [PER-LY], " &
                              "Sum(CYFCT_" & Period & ") AS [YTD-ACT], " &
                              "Sum(CYBUD_" & Period & ") AS [YTD-BUD], " &
                              "Sum(LYACT_" & Period & ") AS [YTD-LY], " &
                              "Sum(CYFCT_12" & ") AS [YR-ACT], " &
                              "Sum(CYBUD_12" & ") AS [YR-BUD], " &
                              "Sum(LYACT_12" & ") AS [YR-LY]"
                        BSStatFormat(SS1, fld, 0)
                    End If
                    ' Column widths are reset after the balance-sheet routine, as in the MgtAccs
                    ' branch.
                    SS1.ActiveSheet.Columns(0).Width = 10
                    SS1.ActiveSheet.Columns(1).Width = 400
                End If

            Else
                SS1.ActiveSheet.Columns.Count = 15

                ' The same month layout as the MgtAccs year branch, except that the chain has no
                ' FCT7-FCT10 cases. Those values get plain captions such as "FCT7_1" and keep the
                ' previous bfTS.
                For i = 1 To 12

                    nShtRow = 2
                    If Action1 = "PL" Then nShtRow = 1
                    SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    ' TS keeps its previous value for any TType not matched here.
                    If TType = "Budget" Then TS = "CYBUD" Else If TType = "CYFCT" Or TType = "NYFCT" Or TType = "FYFCT" Or Strings.Left(TType, 3) = "FCT" Then TS = TType
                    If TS = "CYFCT" Or TS = "CYBUD" Or TS = "CYBUD2" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i)
                        bfTS = "LYACT_12"

                    ElseIf TS = "NYFCT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 12)
                        bfTS = "CYFCT_12"
                    ElseIf TS = "FYFCT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 24)
                        bfTS = "NYFCT_12"
                    ElseIf TS = "FCT4" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 36)
                        bfTS = "FYFCT_12"
                    ElseIf TS = "FCT5" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 48)
                        bfTS = "FCT4_12"
                    ElseIf TS = "FCT6" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = Periods(i + 60)
                        bfTS = "FCT5_12"
                    ElseIf TS = "LYACT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = PeriodsLY(i)
                        bfTS = "PYACT_12"
                    ElseIf TS = "PYACT" Then

                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = PeriodsPY(i)
                        bfTS = "Curr"
                    Else
                        SS1.ActiveSheet.ColumnHeader.Cells(2, i + nShtRow).Text = TS & "_" & i
                    End If

                Next

                If Action1 = "PL" Then
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Text = "Total"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 14).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    fld = "SUM(" & TS & "_1) AS [Per1], SUM(" & TS & "_2) AS [Per2], SUM(" & TS & "_3) AS [Per3], " &
                "SUM(" & TS & "_4) AS [Per4], " &
                "SUM(" & TS & "_5) AS [Per5], " &
                "SUM(" & TS & "_6) AS [Per6], " &
                "SUM(" & TS & "_7) AS [Per7], SUM(" & TS & "_8) AS [Per8], SUM(" & TS & "_9) AS [Per9], " &
                "SUM(" & TS & "_10) AS [Per10], " &
                "SUM(" & TS & "_11) AS [Per11], " &
                "SUM(" & TS & "_12) AS [Per12]," &
                 "(SUM(" & TS & "_1) + SUM(" & TS & "_2) + SUM(" & TS & "_3) + SUM(" & TS & "_4) + SUM(" & TS & "_5) + SUM(" & TS & "_6) + SUM(" & TS & "_7) + SUM(" & TS & "_8) + SUM(" & TS & "_9) + SUM(" & TS & "_10) + SUM(" & TS & "_11) + SUM(" & TS & "_12)) AS [Tot]"
                    ' Per1-Per12 and Tot, as in the MgtAccs P&L month layout, but sent to
                    ' PLStatFormat.
                    PLStatFormat(SS1, fld, 0)
                Else
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Text = "B/F"
                    SS1.ActiveSheet.ColumnHeader.Cells(2, 2).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                    If TS = "PYACT" Then
                        fld = "Sum(Curr) AS [LY]," &
                "Sum(" & TS & "_1) AS [Per1], Sum(" & TS & "_2) AS [Per2], Sum(" & TS & "_3) AS [Per3], " &
                   "Sum(" & TS & "_4) AS [Per4], " &
                "Sum(" & TS & "_5) AS [Per5], " &
                "Sum(" & TS & "_6) AS [Per6], " &
                "Sum(" & TS & "_7) AS [Per7], " &
                "Sum(" & TS & "_8) AS [Per8], " &
                "Sum(" & TS & "_9) AS [Per9], " &
                "Sum(" & TS & "_10) AS [Per10], " &
                "Sum(" & TS & "_11) AS [Per11], " &
                "Sum(" & TS & "_12) AS [Per12]"
                    Else
                        fld = "Sum(" & bfTS & ") AS [LY]," &
                "Sum(" & TS & "_1) AS [Per1], Sum(" & TS & "_2) AS [Per2], Sum(" & TS & "_3) AS [Per3], " &
                   "Sum(" & TS & "_4) AS [Per4], " &
                "Sum(" & TS & "_5) AS [Per5], " &
                "Sum(" & TS & "_6) AS [Per6], " &
                "Sum(" & TS & "_7) AS [Per7], " &
                "Sum(" & TS & "_8) AS [Per8], " &
                "Sum(" & TS & "_9) AS [Per9], " &
                "Sum(" & TS & "_10) AS [Per10], " &
                "Sum(" & TS & "_11) AS [Per11], " &
                "Sum(" & TS & "_12) AS [Per12]"
                    End If
                    ' B/F plus twelve months, sent to BSStatFormat.
                    BSStatFormat(SS1, fld, 0)
                End If

                ' Shading covers the same columns as in the MgtAccs branch: 2 to Period+1 for P&L,
                ' 2 to Period+2 for balance sheet.
                If Period <> 0 And TS = "CYFCT" Then
                    If Action1 = "PL" Then
                        SS1.ActiveSheet.Cells(0, 2, SS1.ActiveSheet.Rows.Count - 1, Period + 1).BackColor = Color.BlanchedAlmond
                    Else
                        SS1.ActiveSheet.Cells(0, 2, SS1.ActiveSheet.Rows.Count - 1, Period + 2).BackColor = Color.BlanchedAlmond
                    End If
                End If
                SS1.ActiveSheet.Cells(0, 1, SS1.ActiveSheet.Rows.Count - 1, SS1.ActiveSheet.Columns.Count - 1).Locked = True

            End If

        ElseIf Typ = "Cashflow" Then
            ' Loads the first sheet of the template workbook under ProPath into the active sheet.
            ' The layout numbers read below come from that sheet's cells.
            SS1.ActiveSheet.OpenExcel(ProPath & "\quabeRixPLStat-8.3.xls", 0)

            SS1.ActiveSheet.Columns.Count = 59
            SS1.ActiveSheet.Rows.Count = 500
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            ' Only CYFCT, NYFCT and FYFCT are honoured; any other column 7 value runs the cash
            ' flow on CYFCT.
            If TType = "CYFCT" Or TType = "NYFCT" Or TType = "FYFCT" Then
                TS = TType
            Else
                TS = "CYFCT"
            End If
            SS1.ActiveSheet.ColumnHeader.Cells(2, 0).Text = "CASHFLOW"
            SS1.ActiveSheet.ColumnHeader.Cells(2, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            ' Period, CC, Company and CCentName are written into fixed template cells before the
            ' refresh.
            SS1.ActiveSheet.Cells(1, 0).Text = Period
            SS1.ActiveSheet.Cells(2, 8).Text = Period
            SS1.ActiveSheet.Cells(2, 4).Text = CC
            SS1.ActiveSheet.Cells(2, 7).Text = Company
            SS1.ActiveSheet.Cells(3, 7).Text = CCentName
            SS1.ActiveSheet.RowHeaderVisible = False
            SS1.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
            SS1.Sheets(SS1.ActiveSheetIndex).SheetName = SS.ActiveSheet.Cells(nRow, 2).Text & "-" & SS.ActiveSheet.Cells(nRow, 3).Text
            ' Row limits are stored in the template at (2,2), (4,1) and (4,2). They are kept as
            ' strings but used in arithmetic: with StSheetRow "12", StSheetRow + 1 converts the
            ' text and gives 13.
            Dim MaxRow As String = Int(SS1.ActiveSheet.Cells(2, 2).Text)
            Dim StSheetRow As String = Int(SS1.ActiveSheet.Cells(4, 1).Text)
            Dim LnSheetRow As String = Int(SS1.ActiveSheet.Cells(4, 2).Text)
            ' Column 8 holds the opening-balance column name in row 0 and is hidden. The sheet is
            ' then cut to 22 columns, 0-21.
            SS1.ActiveSheet.SetColumnVisible(8, False)
            SS1.ActiveSheet.Columns.Count = 22

            Dim nRTotal As Integer = StSheetRow + 1
            SS1.ActiveSheet.Cells(nRTotal, 21).Text = "Total"
            ' The row 0 names select data columns. Column 8 gets the previous year's period 12,
            ' and columns 9-20 get TS_1 to TS_12. For NYFCT: CYFCT_12, then NYFCT_1 to NYFCT_12.
            If TS = "NYFCT" Then
                SS1.ActiveSheet.Cells(0, 8).Text = "CYFCT_12"
            ElseIf TS = "FYFCT" Then
                SS1.ActiveSheet.Cells(0, 8).Text = "NYFCT_12"
            Else
                SS1.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
            End If

            For i = 1 To 12
                SS1.ActiveSheet.Cells(0, 8 + i).Text = TS & "_" & i
            Next
            ' Trims the sheet to the row count stored in the template.
            SS1.ActiveSheet.Rows.Count = MaxRow
            ' Rows 1 to StSheetRow-2 are hidden, together with fixed offsets around LnSheetRow and
            ' StSheetRow.
            For nHide As Double = 1 To StSheetRow - 2

                SS1.ActiveSheet.SetRowVisible(nHide, False)
            Next
            SS1.ActiveSheet.SetRowVisible(LnSheetRow + 7, False)
            SS1.ActiveSheet.SetRowVisible(LnSheetRow + 8, False)

            SS1.ActiveSheet.SetRowVisible(LnSheetRow - 1, False)
            SS1.ActiveSheet.SetRowVisible(LnSheetRow, False)
            SS1.ActiveSheet.SetRowVisible(LnSheetRow + 2, False)
            SS1.ActiveSheet.SetRowVisible(LnSheetRow + 3, False)
            SS1.ActiveSheet.SetRowVisible(StSheetRow + 4, False)
            SS1.ActiveSheet.SetRowVisible(StSheetRow + 5, False)
            ' RefreshRpt2 runs once the column names, row count and hidden rows are in place.
            RefreshRpt2(SS1)

            ' After the refresh, rows 0-1 and columns 0-6, which hold the layout and name cells,
            ' are hidden.
            For i = 0 To 1
                SS1.ActiveSheet.SetRowVisible(i, False)
            Next
            For j As Integer = 0 To 6
                SS1.ActiveSheet.SetColumnVisible(j, False)
            Next

        ElseIf Typ = "Fundsflow" Then

            ' Same template as Cashflow, but the layout rows come from (3,1) and (3,2) instead of
            ' row 4.
            SS1.ActiveSheet.OpenExcel(ProPath & "\quabeRixPLStat-8.3.xls", 0)
            SS1.ActiveSheet.Columns.Count = 59
            SS1.ActiveSheet.Rows.Count = 500
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            If TType = "CYFCT" Or TType = "NYFCT" Or TType = "FYFCT" Then
                TS = TType
            Else
                TS = "CYFCT"
            End If
            SS1.ActiveSheet.ColumnHeader.Cells(2, 0).Text = "CASHFLOW"
            SS1.ActiveSheet.ColumnHeader.Cells(2, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            SS1.ActiveSheet.Cells(1, 0).Text = Period
            SS1.ActiveSheet.Cells(2, 8).Text = Period
            SS1.ActiveSheet.Cells(2, 4).Text = CC
            SS1.ActiveSheet.Cells(2, 7).Text = Company
            SS1.ActiveSheet.Cells(3, 7).Text = CCentName
            SS1.ActiveSheet.RowHeaderVisible = False
            SS1.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
            SS1.Sheets(SS1.ActiveSheetIndex).SheetName = SS.ActiveSheet.Cells(nRow, 2).Text & "-" & SS.ActiveSheet.Cells(nRow, 3).Text
            Dim MaxRow As String = Int(SS1.ActiveSheet.Cells(2, 2).Text)
            Dim StSheetRow As String = Int(SS1.ActiveSheet.Cells(3, 1).Text)
            Dim LnSheetRow As String = Int(SS1.ActiveSheet.Cells(3, 2).Text)
            SS1.ActiveSheet.SetColumnVisible(8, False)
            SS1.ActiveSheet.Columns.Count = 22

            Dim nRTotal As Integer = StSheetRow + 1
            SS1.ActiveSheet.Cells(nRTotal, 21).Text = "Total"
            ' Month captions go on the total row in columns 9-20, right aligned. Because TS is
            ' limited to CYFCT, NYFCT or FYFCT above, the offsets used are 0, 12 or 24.
            For j As Integer = 1 To 12
                If TS = "CYFCT" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j)
                ElseIf TS = "NYFCT" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j + 12)
                ElseIf TS = "FYFCT" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j + 24)
                ElseIf TS = "FCT4" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j + 36)
                ElseIf TS = "FCT5" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j + 48)
                ElseIf TS = "FCT6" Then
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = Periods(j + 60)
                Else
                    SS1.ActiveSheet.Cells(nRTotal, 8 + j).Text = TS & "_" & j
                End If
                SS1.ActiveSheet.Cells(nRTotal, 8 + j).HorizontalAlignment = CellHorizontalAlignment.Right
            Next
            If TS = "NYFCT" Then
                SS1.ActiveSheet.Cells(0, 8).Text = "CYFCT_12"
            ElseIf TS = "FYFCT" Then
                SS1.ActiveSheet.Cells(0, 8).Text = "NYFCT_12"
            Else
                SS1.ActiveSheet.Cells(0, 8).Text = "LYACT_12"
            End If

            For i = 1 To 12
                SS1.ActiveSheet.Cells(0, 8 + i).Text = TS & "_" & i
            Next

            ' The sheet is fixed at 161 rows. Rows 2 to StSheetRow-2 are hidden, and so is
            ' everything from LnSheetRow onward.
            SS1.ActiveSheet.Rows.Count = 161
            For nHide As Double = 2 To StSheetRow - 2

                SS1.ActiveSheet.SetRowVisible(nHide, False)
            Next

            For nRowObj As Object = Int(LnSheetRow) To 161
                SS1.ActiveSheet.SetRowVisible(nRowObj, False)
            Next
            ' The refresh runs before the layout rows and columns 0-6 are hidden.
            RefreshRpt2(SS1)
            For i = 0 To 1
                SS1.ActiveSheet.SetRowVisible(i, False)
            Next
            For j As Integer = 0 To 6
                SS1.ActiveSheet.SetColumnVisible(j, False)
            Next
            ' Right-aligns data from row 5 and column 8 to the sheet's last row and column.
            SS1.ActiveSheet.Cells(5, 8, SS1.ActiveSheet.Rows.Count - 1, SS1.ActiveSheet.Columns.Count - 1).HorizontalAlignment = CellHorizontalAlignment.Right
        ElseIf Typ = "CustomRpt" Then

            ' TType here is a workbook file name from the RptFormat list, including any
            ' "Favourites\" prefix, opened from the database's custom folder.
            SS1.ActiveSheet.OpenExcel(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\" & TType, 0)

            ' A minimum of 10 columns and 10 rows guarantees that cells (3,1) and (4,1), read
            ' next, exist.
            If SS1.ActiveSheet.Columns.Count < 10 Then SS1.ActiveSheet.Columns.Count = 10
            If SS1.ActiveSheet.Rows.Count < 10 Then SS1.ActiveSheet.Rows.Count = 10
            ' Column and row counts come from cells (3,1) and (4,1) of the workbook. With no value
            ' they default to 100 columns and 200 rows. Values of 5 or less give 10. For example,
            ' 40 in (3,1) gives 40 columns and 3 gives 10.
            If SS1.ActiveSheet.Cells(3, 1).Value = Nothing Then
                SS1.ActiveSheet.Columns.Count = 100
            ElseIf Int(SS1.ActiveSheet.Cells(3, 1).Value) > 5 Then
                SS1.ActiveSheet.Columns.Count = Int(SS1.ActiveSheet.Cells(3, 1).Value)
            Else
                SS1.ActiveSheet.Columns.Count = 10
            End If
            If SS1.ActiveSheet.Cells(4, 1).Value = Nothing Then
                SS1.ActiveSheet.Rows.Count = 200
            ElseIf Int(SS1.ActiveSheet.Cells(4, 1).Value) > 5 Then
                SS1.ActiveSheet.Rows.Count = Int(SS1.ActiveSheet.Cells(4, 1).Value)
            Else
                SS1.ActiveSheet.Rows.Count = 10
            End If
            SS1.ActiveSheet.RowHeaderVisible = False
            SS1.ActiveSheet.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
            SS1.Sheets(SS1.ActiveSheetIndex).SheetName = SS.ActiveSheet.Cells(nRow, 2).Text & "-" & SS.ActiveSheet.Cells(nRow, 3).Text
            SS1.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
            SS1.ActiveSheet.Columns.Default.Width = Colw
            ' Any value other than "N" in cell (2,3) turns on three header rows and the CC and
            ' DeptName cells. Writing DeptName then overwrites that flag cell.
            If SS1.ActiveSheet.Cells(2, 3).Value <> "N" Then
                SS1.ActiveSheet.ColumnHeader.RowCount = 3

                SS1.ActiveSheet.Cells(2, 4).Text = CC
                SS1.ActiveSheet.Cells(2, 3).Text = DeptName

                SS1.ActiveSheet.ColumnHeader.Cells(0, 7).Text = Company
                SS1.ActiveSheet.ColumnHeader.Cells(0, 7).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                SS1.ActiveSheet.ColumnHeader.Cells(0, 8).Text = DeptName
                SS1.ActiveSheet.ColumnHeader.Cells(0, 9).Text = "Sch" & SS.ActiveSheet.Cells(nRow, 2).Text

                SS1.ActiveSheet.ColumnHeader.Cells(0, 9).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                SS1.ActiveSheet.ColumnHeader.Cells(1, 7).Text = CCentName
                SS1.ActiveSheet.ColumnHeader.Cells(1, 7).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
                SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Text = SS.ActiveSheet.Cells(nRow, 3).Text
                SS1.ActiveSheet.ColumnHeader.Cells(2, 7).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            End If
            ' The workbook is refreshed with the header values in place, and then rows 0-1 and
            ' columns 0-6 are hidden.
            RefreshRpt2(SS1)
            For i = 0 To 1
                SS1.ActiveSheet.SetRowVisible(i, False)
            Next
            For j As Integer = 0 To 6
                SS1.ActiveSheet.SetColumnVisible(j, False)
            Next

        ElseIf Typ = "KeyAssumptions" Then

            ' Key assumptions, fixed assets and loans put the company and cost-centre names in
            ' header column 0, then hand the sheet to their own routine.
            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            KeyAssumptions(SS1)

        ElseIf Typ = "FixedAssets" Then

            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            FA(SS1)
        ElseIf Typ = "Loans" Then

            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 0).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            Loans(SS1)
        ElseIf Typ = "PCentAcct" Then

            ' The remaining types use header column 1 for the names.
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))

            ' The CYFCT timescale is passed whatever column 7 holds.
            PCentAcct(SS1, "CYFCT")
        ElseIf Typ = "Accruals" Then

            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            ' Accruals and Prepayments call the same routine; Action1 is set first and is the only
            ' difference between the two calls.
            Action1 = "Accruals"
            Accruals(SS1)
        ElseIf Typ = "Prepayments" Then

            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
            SS1.ActiveSheet.ColumnHeader.Cells(0, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
            SS1.ActiveSheet.ColumnHeader.Cells(1, 1).Font = New Font("MS Sans Serif", 10, (FontStyle.Bold))
            Action1 = "Prepayments"
            Accruals(SS1)
        End If

    End Sub

    ''' <summary>
    ''' Passes SaveFileDialog1 and SS1 to Savexlsx; it saves whatever the last pack build left in
    ''' SS1.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Savexlsx(SaveFileDialog1, SS1)
    End Sub
End Class
