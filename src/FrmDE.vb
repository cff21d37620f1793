' Shows rows of the NL ledger table in a spreadsheet grid and writes edits back, in one of two
' modes chosen by Action1. In the default mode it shows twelve period columns for one series, such
' as CYFCT or LYACT, and saves them through a data adapter. In "Jnls" mode it shows a trial
' balance for one period, split into debit and credit columns. It then saves either entered
' balances or journal adjustments with direct UPDATE statements. Load fills the choices and calls
' List, and every combo change calls List again. List leaves SQL, RowCnt and Tbl behind for the
' save buttons, so a save must follow the List call whose grid it writes back.
Imports System.Data.OleDb
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Public Class FrmDE
    ''' <summary>
    ''' Holds the last query List built. ToolStripButton2 refills its adapter from this text, so it
    ''' must still be the select that produced the grid on screen.
    ''' </summary>
    Dim SQL As String
    ''' <summary>
    ''' RowCnt is the number of data rows loaded by List and also the row index of the Total row
    ''' below them. The save handlers use it both as the loop bound and to find the totals.
    ''' </summary>
    Dim RowCnt As Integer, i As Integer, Ref As Integer, Ser As String, Tbl As String
    ''' <summary>
    ''' Numeric cell type for every amount column, with two decimals and thousands separators. Its
    ''' range limits are set in Load.
    ''' </summary>
    ReadOnly dbct As New NumberCellType
    ReadOnly txt As New TextCellType
    Dim Vartext As String
    Dim row As DataRow
    ''' <summary>
    ''' Shared by both save paths. Each fills its own named table and clears it after Update, so the
    ''' next Fill starts from no rows.
    ''' </summary>
    Dim ds As New DataSet
    Dim dt As DataTable
    Dim da As OleDbDataAdapter
    ''' <summary>
    ''' Loading makes the combo handlers return early while Load sets their initial selections.
    ''' EnterTB picks trial-balance entry over journal entry in Jnls mode, and because it starts
    ''' True the first Jnls listing opens in TB entry.
    ''' </summary>
    Dim Loading As Boolean, EnterTB As Boolean = True
    Dim Adjdr As Double, Adjcr As Double, Impdr As Double, Impcr As Double
    ''' <summary>
    ''' Slot n holds the SQL sum CYFCT_1 + ... + CYFCT_n, filled for n = 1 to 11 in Jnls mode only.
    ''' The TB save uses slot Pd-1 to subtract the earlier periods.
    ''' </summary>
    Dim nTS(12) As String

    Private Sub FrmDE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set first so that assigning SelectedValue and Text below raises the change handlers
        ' without reloading the grid each time.
        Loading = True
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 2
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ' CC is bound into "CC like ?" in every query. With the OLE DB provider each underscore
        ' matches one character, so this default matches any six-character cost centre.
        If CC = Nothing Then CC = "______"
        If TS = Nothing Then TS = "CYFCT"
        Using Conn As OleDbConnection = New OleDbConnection(strConnection)
            Conn.Open()
            Dim Dict As New Dictionary(Of String, String)
            SQL = CCSQLStr
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, Conn)
            Dim Reader As OleDbDataReader = cmd.ExecuteReader
            While Reader.Read()
                ' The second column is the display text. A "~-1" suffix becomes "~A" and "~0" is
                ' dropped, so "100-Sales~-1" shows as "100-Sales~A". Two rows that give the same
                ' text make Dictionary.Add throw.
                Vartext = Replace(Reader(1), "~-1", "~A") 'Translates from file format of -1 for parent ccs
                Vartext = Replace(Vartext, "~0", "")
                Dict.Add(Vartext, CStr(Reader(0)))
            End While
            Reader.Close()
            ' A BindingSource over a dictionary exposes KeyValuePair items, which is why the
            ' display member is "Key" (the text) and the value member is "Value" (the code).
            Me.ToolStripComboBox1.ComboBox.DataSource = New BindingSource(Dict, Nothing)
            ToolStripComboBox1.ComboBox.DisplayMember = "Key"
            ToolStripComboBox1.ComboBox.ValueMember = "Value"
            ToolStripComboBox1.ComboBox.SelectedValue = CC
        End Using
        ' Periods 0 up to the current Period are offered, and 0 selects the opening TB built from
        ' last year's figures.
        For i = 0 To Period
            ToolStripComboBox4.Items.Add(i)
        Next i
        ToolStripComboBox4.Text = Period
        ' Journal mode hides the series and filter choices and the delete button, and shows the
        ' period picker.
        If Action1 = "Jnls" Then
            ToolStripComboBox2.Visible = False
            ToolStripComboBox3.Visible = False
            ToolStripButton2.Visible = False
            ToolStripComboBox4.Visible = True
            ToolStripButton7.Visible = False
            ' Only slots 1 to 11 are needed, because the save subtracts periods before Pd and Pd
            ' is at most 12.
            nTS(1) = "CYFCT_1"
            nTS(2) = "CYFCT_1 + CYFCT_2"
            nTS(3) = "CYFCT_1 + CYFCT_2 + CYFCT_3"
            nTS(4) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4"
            nTS(5) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5"
            nTS(6) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6"
            nTS(7) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7"
            nTS(8) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8"
            nTS(9) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9"
            nTS(10) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10"
            nTS(11) = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10 + CYFCT_11"

        Else
            ' The default mode shows delete, hides the period picker and the TB/journal buttons,
            ' and builds the series list. The order of adds fixes the indexes used below.
            ToolStripButton7.Visible = True
            ToolStripComboBox4.Visible = False
            ToolStripButton3.Visible = False
            ToolStripButton4.Visible = False
            ToolStripComboBox2.Items.Add("CurrentYr(CYFCT)")
            ToolStripComboBox2.Items.Add("ForecastYr2(NYFCT)")
            ToolStripComboBox2.Items.Add("ForecastYr3(FYFCT)")
            ' Forecast years 4 to 10 appear only as far as Yrsfwd allows, so the actual-year and
            ' budget items shift down when fewer forecast years are added.
            If Yrsfwd > 3 Then
                ToolStripComboBox2.Items.Add("ForecastYr4(FCT4)") : End If
            If Yrsfwd > 4 Then
                ToolStripComboBox2.Items.Add("ForecastYr5(FCT5)") : End If
            If Yrsfwd > 5 Then
                ToolStripComboBox2.Items.Add("ForecastYr6(FCT6)") : End If
            If Yrsfwd > 6 Then
                ToolStripComboBox2.Items.Add("ForecastYr7(FCT7)")
                ToolStripComboBox2.Items.Add("ForecastYr8(FCT8)")
                ToolStripComboBox2.Items.Add("ForecastYr9(FCT9)")
                ToolStripComboBox2.Items.Add("ForecastYr10(FCT10)") : End If
            ToolStripComboBox2.Items.Add("LastYr(LYACT)")
            ToolStripComboBox2.Items.Add("PriorYr(PYACT)")
            ToolStripComboBox2.Items.Add("Budget(CYBUD)")
            ToolStripComboBox2.Items.Add("Budget2(CYBUD2)")
            ' Forecast entries map to fixed indexes 1 to 9, but LYACT to CYBUD2 are placed at Invx
            ' to Invx+3. Invx therefore has to equal the number of forecast entries added above,
            ' for example 3 when Yrsfwd is 3.
            If TS = "NYFCT" Then
                ToolStripComboBox2.SelectedIndex = 1
            ElseIf TS = "FYFCT" Then
                ToolStripComboBox2.SelectedIndex = 2
            ElseIf TS = "FCT4" Then
                ToolStripComboBox2.SelectedIndex = 3
            ElseIf TS = "FCT5" Then
                ToolStripComboBox2.SelectedIndex = 4
            ElseIf TS = "FCT6" Then
                ToolStripComboBox2.SelectedIndex = 5
            ElseIf TS = "FCT7" Then
                ToolStripComboBox2.SelectedIndex = 6
            ElseIf TS = "FCT8" Then
                ToolStripComboBox2.SelectedIndex = 7
            ElseIf TS = "FCT9" Then
                ToolStripComboBox2.SelectedIndex = 8
            ElseIf TS = "FCT10" Then
                ToolStripComboBox2.SelectedIndex = 9
            ElseIf TS = "LYACT" Then
                ToolStripComboBox2.SelectedIndex = Invx
            ElseIf TS = "PYACT" Then
                ToolStripComboBox2.SelectedIndex = Invx + 1
            ElseIf TS = "CYBUD" Then
                ToolStripComboBox2.SelectedIndex = Invx + 2
            ElseIf TS = "CYBUD2" Then
                ToolStripComboBox2.SelectedIndex = Invx + 3
            Else
                ToolStripComboBox2.SelectedIndex = 0
            End If
            ' The filter choices come from the designer. List compares their text, and index 0 is
            ' the starting filter.
            ToolStripComboBox3.SelectedIndex = 0
        End If
        ss.ActiveSheet.Columns(3).Width = 50
        ss.ActiveSheet.Columns(2).Width = 200
        ss.ActiveSheet.Columns(5).Width = 200

        ' Columns 0 to 5 always carry Ref, ACCT, ACCTName, CC, TYPE and ACCTGP0 in the order of
        ' every SELECT in List. The fill loops copy by position.
        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "Ref"
        ' Ref stays hidden but is still read by every save and by delete as the row key.
        ss.Sheets(0).SetColumnVisible(0, False)
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "ACCT"
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "ACCTName"
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "CC"
        ss.ActiveSheet.Columns(3).CellType = txt
        ss.ActiveSheet.ColumnHeader.Cells(0, 4).Text = "TYPE"
        ss.ActiveSheet.ColumnHeader.Cells(0, 5).Text = "ACCTGP0"

        ' Cleared before List so later combo changes trigger reloads.
        Loading = False
        Dim cm As New ContextMenu()
        cm.MenuItems.Add("&Copy", New EventHandler(AddressOf ContextMenu_Copy))
        cm.MenuItems.Add("&Paste", New EventHandler(AddressOf ContextMenu_Paste))
        ss.ContextMenu = cm
        List()
    End Sub

    ''' <summary>
    ''' Copies the selected cells, then drops the selection so the highlight does not linger after
    ''' the copy.
    ''' </summary>
    Private Sub ContextMenu_Copy(ByVal sender As Object, ByVal e As EventArgs)
        ss.ActiveSheet.ClipboardCopy()
        ss.ActiveSheet.ClearSelection()
    End Sub

    Private Sub ContextMenu_Paste(ByVal sender As Object, ByVal e As EventArgs)
        ss.ActiveSheet.ClipboardPaste()
    End Sub

    Sub List()
        ' Emptying the sheet discards the previous rows' text and formulas. The sheet then regrows
        ' to 10000 rows, the ceiling the fill loops can write into, and is trimmed to RowCnt+1
        ' after loading.
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.Rows.Count -= 1
        ss.ActiveSheet.LockBackColor = Color.BlanchedAlmond
        ss.ActiveSheet.Rows.Count = 10000
        ' Tbl is used by the default-mode queries and the journal fold-in. The Jnls listing
        ' queries name NL directly.
        Tbl = "NL" & VER
        If Action1 = "Jnls" Then
            Ser = "CYFCT"
            ' The period picker's text converts implicitly to an integer, 0 to Period.
            Dim Pd As Integer = ToolStripComboBox4.Text
            ss.ActiveSheet.Columns.Count = 13
            ss.ActiveSheet.Columns(6, 12).Width = 100
            ss.ActiveSheet.ColumnHeader.Cells(0, 6).Text = "Opbal-Dr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 7).Text = "Opbal-Cr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 8).Text = "Adjt-Dr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 9).Text = "Adjt-Cr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 10).Text = "Final-Dr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 11).Text = "Final-Cr"
            ss.ActiveSheet.ColumnHeader.Cells(0, 12).Text = "BALANCE"
            ToolStripLabel2.Text = "TB as at " & Periods(Pd)
            ' Period 0 is the opening TB. Profit-and-loss rows show the full LYACT year, and the
            ' balance-sheet query below uses LYACT_12.
            If Pd = 0 Then
                ToolStripLabel2.Text = "Opening TB as at " & PeriodsLY(12)
                Ser = "LYACT"
                ' This first query takes rows whose TYPE does not start with B, E or P and is not
                ' STA or SYS, excluding ACCT 99000. Bal is the running total of periods 1 to Pd,
                ' so Pd = 3 gives CYFCT_1+CYFCT_2+CYFCT_3. CYADJ_1 is the pending adjustment.
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8+" & Ser & "_9+" & Ser & "_10+" & Ser & "_11+" & Ser & "_12 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 1 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS' and CC like ? order by ACCT;"
            ElseIf Pd = 2 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 3 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 4 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 5 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 6 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 7 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 8 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 9 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8+" & Ser & "_9 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 10 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8+" & Ser & "_9+" & Ser & "_10 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 11 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8+" & Ser & "_9+" & Ser & "_10+" & Ser & "_11 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            ElseIf Pd = 12 Then
                SQL = "SELECT Ref,ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_1+" & Ser & "_2+" & Ser & "_3+" & Ser & "_4+" & Ser & "_5+" & Ser & "_6+" & Ser & "_7+" & Ser & "_8+" & Ser & "_9+" & Ser & "_10+" & Ser & "_11+" & Ser & "_12 as Bal, CYADJ_1 FROM NL where ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'  and CC like ? order by ACCT;"
            End If
            ' Both queries write into the same grid. RowCnt is reset only here, so the
            ' balance-sheet rows follow straight after the first set.
            Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                Conn.Open()
                Dim cmd As OleDbCommand = New OleDbCommand(SQL, Conn)
                cmd.Parameters.AddWithValue("?", CC)
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                RowCnt = 0
                Do While reader.Read()
                    For i = 0 To 5
                        ' Null key fields show as empty text rather than failing the assignment.
                        ss.ActiveSheet.Cells(RowCnt, i).Text = If(IsDBNull(reader(i)), "", reader(i))
                    Next i
                    ' A signed amount is split into a debit and a credit column, each holding zero
                    ' when not used. Bal -250 gives Dr 0 and Cr 250, and CYADJ_1 is split the same
                    ' way into columns 8 and 9.
                    If reader(6) > 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 6).Text = reader(6)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 6).Text = 0
                    End If
                    If reader(6) < 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 7).Text = -reader(6)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 7).Text = 0
                    End If
                    If reader(7) > 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 8).Text = reader(7)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 8).Text = 0
                    End If
                    If reader(7) < 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 9).Text = -reader(7)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 9).Text = 0
                    End If
                    RowCnt += 1
                Loop
                reader.Close()
            End Using
            If Pd = 0 Then
                ' The second query takes balance-sheet rows, TYPE starting with B or E and
                ' excluding ACCT 1PLCY. It reads only the single period's value, not a running
                ' sum: LYACT_12 at period 0, otherwise Ser_Pd.
                SQL = "SELECT Ref, ACCT, ACCTName, CC, TYPE, ACCTGP0, LYACT_12 as Bal, CYADJ_1 FROM NL where ACCT<>'1PLCY' and (Left(TYPE,1)='B' or Left(TYPE,1)='E') and CC like ? order by ACCT;"
            Else
                SQL = "SELECT Ref, ACCT, ACCTName, CC, TYPE, ACCTGP0, " & Ser & "_" & CStr(Pd) & " as Bal, CYADJ_1 FROM NL where ACCT<>'1PLCY' and (Left(TYPE,1)='B' or Left(TYPE,1)='E') and CC like ? order by ACCT;"
            End If
            Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                Conn.Open()
                Dim cmd As OleDbCommand = New OleDbCommand(SQL, Conn)
                cmd.Parameters.AddWithValue("?", CC)
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                ' Appends after the first query's rows because RowCnt carries on from where that
                ' loop stopped.
                Do While reader.Read()
                    For i = 0 To 5
                        ss.ActiveSheet.Cells(RowCnt, i).Text = If(IsDBNull(reader(i)), "", reader(i))
                    Next i
                    If reader(6) > 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 6).Text = reader(6)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 6).Text = 0
                    End If
                    If reader(6) < 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 7).Text = -reader(6)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 7).Text = 0
                    End If
                    If reader(7) > 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 8).Text = reader(7)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 8).Text = 0
                    End If
                    If reader(7) < 0 Then
                        ss.ActiveSheet.Cells(RowCnt, 9).Text = -reader(7)
                    Else
                        ss.ActiveSheet.Cells(RowCnt, 9).Text = 0
                    End If
                    RowCnt += 1
                Loop
                reader.Close()
            End Using
            ' Keeps exactly RowCnt data rows plus the Total row at index RowCnt.
            ss.ActiveSheet.Rows.Count = RowCnt + 1
            ss.ActiveSheet.Columns(1).CellType = txt
            ' Account fields and opening balances are read-only, leaving only the adjustment
            ' columns 8 and 9 editable in journal entry.
            ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, 7).Locked = True
            ss.ActiveSheet.Cells(0, 6, RowCnt, 12).CellType = dbct
            ss.ActiveSheet.Cells(RowCnt, 2).Text = "Total"
            ' The save loops stop before the Total row: the selection total (ss_SelectionChanged)
            ' is written into its Ref cell.
            ss.ActiveSheet.Cells(RowCnt, 0).Text = 99999
            ss.ActiveSheet.Rows(RowCnt).Locked = True
            ss.ActiveSheet.Rows(RowCnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ' R1C1 style lets one relative formula be set across a whole range, with each cell
            ' resolving its own offsets.
            ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
            If RowCnt > 0 Then
                ' From the Total row, R[-RowCnt] reaches row 0 and R[-1] the last data row. With
                ' 40 rows it sums R[-40]C:R[-1]C, which is rows 0 to 39 of each column.
                ss.ActiveSheet.Cells(RowCnt, 6, RowCnt, 12).Formula = "Sum(R[-" & CStr(RowCnt) & "]C:R[-1]C)"
            Else
                ' With no data rows a relative range would point above row 0, so plain zeros are
                ' written instead.
                ss.ActiveSheet.Cells(RowCnt, 6, RowCnt, 12).Value = 0
            End If
            ' The net is Opbal-Dr + Adjt-Dr - Opbal-Cr - Adjt-Cr. Final-Dr shows it when positive,
            ' Final-Cr shows its negation when negative, and BALANCE shows the signed net. Dr 100
            ' with Adjt-Cr 30 gives Final-Dr 70, Final-Cr 0 and BALANCE 70.
            ss.ActiveSheet.Cells(0, 10, RowCnt - 1, 10).Formula = "If((RC[-4]+RC[-2]-RC[-3]-RC[-1])>0,RC[-4]+RC[-2]-RC[-3]-RC[-1],0)"
            ss.ActiveSheet.Cells(0, 11, RowCnt - 1, 11).Formula = "If((RC[-5]+RC[-3]-RC[-4]-RC[-2])<0,-RC[-5]-RC[-3]+RC[-4]+RC[-2],0)"
            ss.ActiveSheet.Cells(0, 12, RowCnt - 1, 12).Formula = "RC[-6]+RC[-4]-RC[-5]-RC[-3]"
            ' TB entry cuts the grid to eight columns and unlocks the opening Dr and Cr so
            ' balances can be typed in. Period 0 always forces this mode.
            If Period = 0 Or EnterTB = True Then
                EnterTB = True
                ToolStripButton4.Text = "Save TB"
                ss.ActiveSheet.Columns.Count = 8
                ss.ActiveSheet.Cells(0, 6, ss.ActiveSheet.Rows.Count - 1, 7).Locked = False
            Else
                ToolStripButton4.Text = "Save Journals"
            End If
        Else
            ' Six key columns plus twelve period columns, 6 to 17, which map to Ser_1 to Ser_12.
            ss.ActiveSheet.Columns.Count = 18
            ss.ActiveSheet.Columns(6, 17).Width = 100
            Ser = TS
            ' Forecast headers step 12 entries into Periods for each year ahead, so NYFCT month 3
            ' reads Periods(15). Series with no period list get "TS_i".
            For i = 1 To 12
                If TS = "CYFCT" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i)
                ElseIf TS = "NYFCT" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i + 12)
                ElseIf TS = "FYFCT" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i + 24)
                ElseIf TS = "FCT4" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i + 36)
                ElseIf TS = "FCT5" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i + 48)
                ElseIf TS = "FCT6" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = Periods(i + 60)
                ElseIf TS = "LYACT" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = PeriodsLY(i)
                ElseIf TS = "PYACT" Then
                    ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = PeriodsPY(i)
                Else : ss.ActiveSheet.ColumnHeader.Cells(0, i + 5).Text = TS & "_" & CStr(i)
                End If
            Next i
            Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                Conn.Open()
                ' Filters rows by the first letters of TYPE according to the filter text, while
                ' every branch returns the same columns in ACCT, CC order.
                If ToolStripComboBox3.Text = "ALL" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "PL" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and TYPE<>'STA' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "BS" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and (Left(TYPE,1)='B' or Left(TYPE,1)='E') Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "STA" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and (TYPE='STA' or Left(TYPE,3)='SYS') Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "INCOME" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='INC' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "COS" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='COS' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "EMPLOYMENT" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVE' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "OVERHEADS" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='OVH' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "OTHER DEBTORS(BWD)" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='BWD' Order by ACCT,CC;"
                ElseIf ToolStripComboBox3.Text = "OTHER CREDITORS(BWC)" Then
                    SQL = "SELECT Ref,ACCT,AcctName,CC,TYPE,ACCTGP0, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 FROM " & Tbl & " WHERE CC like ? and left(TYPE,3)='BWC' Order by ACCT,CC;"
                End If
                Dim cmd As OleDbCommand = New OleDbCommand(SQL, Conn)
                cmd.Parameters.AddWithValue("?", CC)
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                RowCnt = 0
                Do While reader.Read()
                    ' All eighteen fields are copied by position, so columns 6 to 17 hold Ser_1 to
                    ' Ser_12.
                    For i = 0 To reader.FieldCount - 1
                        ss.ActiveSheet.Cells(RowCnt, i).Text = If(IsDBNull(reader(i)), "", reader(i))
                    Next i
                    RowCnt += 1
                Loop
                reader.Close()
                Conn.Close()
            End Using
            ss.ActiveSheet.Rows.Count = RowCnt + 1
            ss.ActiveSheet.Cells(0, 6, RowCnt, 17).CellType = dbct
            ss.ActiveSheet.Columns(1).CellType = txt
            ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, 5).Locked = True
            ' For the current-year forecast, periods up to Period are closed. With Period 4 the
            ' columns 6 to 9 are locked.
            If TS = "CYFCT" And Not Period = 0 Then
                ss.ActiveSheet.Cells(0, 6, ss.ActiveSheet.Rows.Count - 1, CInt(Period + 5)).Locked = True
            End If
            ' The label goes in column 1 here, because column 2 is the account name in this
            ' layout.
            ss.ActiveSheet.Cells(RowCnt, 1).Text = "Total"
            ss.ActiveSheet.Rows(RowCnt).Locked = True
            ss.ActiveSheet.Rows(RowCnt).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
            If RowCnt > 0 Then
                ' The same relative sum as in journal mode, spanning all twelve period columns.
                ss.ActiveSheet.Cells(RowCnt, 6, RowCnt, 17).Formula = "Sum(R[-" & CStr(RowCnt) & "]C:R[-1]C)"
            Else
                ss.ActiveSheet.Cells(RowCnt, 6, RowCnt, 17).Value = 0
            End If

        End If

        ' In this register, journal mode keeps TB entry only, hiding the toggle and cutting the
        ' grid to the eight-column layout.
        If Register = "RegL" And Action1 = "Jnls" Then
            ToolStripButton3.Visible = False
            ToolStripButton4.Text = "Save TB"
            ss.ActiveSheet.Columns.Count = 8
            ss.ActiveSheet.Cells(0, 6, ss.ActiveSheet.Rows.Count - 1, 7).Locked = False
        End If


    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading Then Exit Sub
        ' CC takes the code bound as ValueMember, so the next List filters on that exact cost
        ' centre.
        CC = ToolStripComboBox1.ComboBox.SelectedValue
        ' The name is the text after the first "-", up to 20 characters, so "100-Sales~A" gives
        ' "Sales~A".
        CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
        ' ADJCC is set only for entries whose source text carried the "~-1" marker, which Load
        ' turned into "~A".
        If Strings.Right(ToolStripComboBox1.ComboBox.Text, 2) = "~A" Then 'Translates from file format of -1 for parent ccs
            ADJCC = True
        Else : ADJCC = False
        End If
        List()

    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Loading Then Exit Sub
        ' Maps the display text back to the series prefix used in column names. Text that matches
        ' none of these leaves TS unchanged.
        If ToolStripComboBox2.Text = "CurrentYr(CYFCT)" Then
            TS = "CYFCT"
        ElseIf ToolStripComboBox2.Text = "ForecastYr2(NYFCT)" Then
            TS = "NYFCT"
        ElseIf ToolStripComboBox2.Text = "ForecastYr3(FYFCT)" Then
            TS = "FYFCT"
        ElseIf ToolStripComboBox2.Text = "ForecastYr4(FCT4)" Then
            TS = "FCT4"
        ElseIf ToolStripComboBox2.Text = "ForecastYr5(FCT5)" Then
            TS = "FCT5"
        ElseIf ToolStripComboBox2.Text = "ForecastYr6(FCT6)" Then
            TS = "FCT6"
        ElseIf ToolStripComboBox2.Text = "ForecastYr7(FCT7)" Then
            TS = "FCT7"
        ElseIf ToolStripComboBox2.Text = "ForecastYr8(FCT8)" Then
            TS = "FCT8"
        ElseIf ToolStripComboBox2.Text = "ForecastYr9(FCT9)" Then
            TS = "FCT9"
        ElseIf ToolStripComboBox2.Text = "ForecastYr10(FCT10)" Then
            TS = "FCT10"
        ElseIf ToolStripComboBox2.Text = "LastYr(LYACT)" Then
            TS = "LYACT"
        ElseIf ToolStripComboBox2.Text = "PriorYr(PYACT)" Then
            TS = "PYACT"
        ElseIf ToolStripComboBox2.Text = "Budget(CYBUD)" Then
            TS = "CYBUD"
        ElseIf ToolStripComboBox2.Text = "Budget2(CYBUD2)" Then
            TS = "CYBUD2"
        End If
        List()
    End Sub

    Private Sub ToolStripComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Loading Then Exit Sub
        List()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Re-runs the grid's own query with the same CC. Grid rows and table rows line up by
        ' position only because the query and its ORDER BY are identical.
        Using Conn As OleDbConnection = New OleDbConnection(strConnection)
            Conn.Open()
            da = New OleDbDataAdapter(SQL, Conn)
            da.SelectCommand.Parameters.AddWithValue("?", CC)
            ' OleDbCommandBuilder derives the UPDATE from the select, which needs the table's key
            ' among the selected columns; Ref is included for that.
            Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
            da.Fill(ds, "MyData2")
            dt = ds.Tables("MyData2")
            RowCnt = 0
            For Each row In dt.Rows
                ' Only period columns 6 to 17 are written back, and empty cells are stored as 0.
                For i = 6 To 17
                    If ss.ActiveSheet.Cells(RowCnt, i).Text = "" Then
                        row(i) = 0
                    Else
                        row(i) = ss.ActiveSheet.Cells(RowCnt, i).Text
                    End If
                Next i
                RowCnt += 1
            Next
            da.Update(ds, "MyData2")
            dt.Clear()
        End Using
        MsgBox("Data saved")
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Reopens the closed period columns and the ACCT column that List locked.
        ss.ActiveSheet.Cells(0, 6, ss.ActiveSheet.Rows.Count - 1, CInt(Period + 5)).Locked = False
        ss.ActiveSheet.Cells(0, 1, ss.ActiveSheet.Rows.Count - 1, 1).Locked = False
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' Toggles between journal and TB entry. Going to journals reloads the full 13-column grid.
        ' Going to TB trims the current grid to eight columns in place without reloading.
        If EnterTB = True Then
            EnterTB = False
            ToolStripButton3.Text = "EnterTB"
            ToolStripButton4.Text = "Save Jnls"
            List()
        Else
            EnterTB = True
            ToolStripButton3.Text = "EnterJnls"
            ToolStripButton4.Text = "Save TB"
            ss.ActiveSheet.Columns.Count = 8
            ss.ActiveSheet.Cells(0, 6, ss.ActiveSheet.Rows.Count - 1, 7).Locked = False
        End If

    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' The period is read again here, so a save uses whatever period is shown in the picker.
        Dim Pd As Integer = ToolStripComboBox4.Text
        If EnterTB Then
            ' Saves only when the Total row's debit and credit texts match, meaning the entered TB
            ' balances.
            If ss.ActiveSheet.Cells(RowCnt, 6).Text = ss.ActiveSheet.Cells(RowCnt, 7).Text Then
                Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                    Conn.Open()
                    Dim cmd As OleDbCommand = New OleDbCommand
                    cmd.Connection = Conn
                    ' Stops before index RowCnt so the Total row is never written.
                    For i = 0 To RowCnt - 1
                        Impdr = If(ss.ActiveSheet.Cells(i, 6).Text = "", 0, CDbl(ss.ActiveSheet.Cells(i, 6).Text))
                        Impcr = If(ss.ActiveSheet.Cells(i, 7).Text = "", 0, CDbl(ss.ActiveSheet.Cells(i, 7).Text))
                        ' The row key comes from the hidden Ref column.
                        Ref = Int(ss.ActiveSheet.Cells(i, 0).Text)
                        ' In period 1 the running total is the period value itself, so the net Dr
                        ' minus Cr goes straight into CYFCT_1 for both kinds of row.
                        If Pd = 1 Then
                            cmd.CommandText = "Update NL Set " & "CYFCT_" & CStr(Pd) & " = " & CStr(Impdr - Impcr) & " where Ref = " & Ref & " and ACCT<>'1PLCY' and ACCT<>'99000' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'"
                            cmd.ExecuteNonQuery()
                        ElseIf Pd = 0 Then
                            cmd.CommandText = "Update NL Set " & "LYACT_12 = " & CStr(Impdr - Impcr) & " where Ref = " & Ref & " and ACCT<>'1PLCY' and (Left(TYPE,1)='B' or Left(TYPE,1)='E')"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "Update NL Set " & "LYACT_12 = (" & CStr(Impdr - Impcr) & " - LYACT_11 - LYACT_10 - LYACT_9 - LYACT_8 - LYACT_7 - LYACT_6 - LYACT_5 - LYACT_4 - LYACT_3 - LYACT_2 - LYACT_1)  where Ref = " & Ref & " And ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'"
                            cmd.ExecuteNonQuery()
                        Else
                            ' Balance-sheet rows store the net directly. Profit-and-loss rows
                            ' store the net minus periods 1 to Pd-1 through nTS, so Pd = 3 with
                            ' 900 entered and 500 already booked stores 400.
                            cmd.CommandText = "Update NL Set " & "CYFCT_" & CStr(Pd) & " = " & CStr(Impdr - Impcr) & " where Ref = " & Ref & " and ACCT<>'1PLCY' and (Left(TYPE,1)='B' or Left(TYPE,1)='E')"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "Update NL Set " & "CYFCT_" & CStr(Pd) & " = " & CStr(Impdr - Impcr) & " - (" & nTS(Pd - 1) & ")  where Ref = " & Ref & " and ACCT<>'99000' and Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,3)<>'STA' and Left(TYPE,3)<>'SYS'"
                            cmd.ExecuteNonQuery()
                        End If
                    Next i
                End Using
                ' Runs only after every row is written and the connection is closed.
                Recalc.BSrecalc()
                MsgBox("TB saved")
            Else
                MsgBox("TB not saved as out of balance")
            End If
        Else
            ' Journal save requires the adjustment Dr and Cr totals to agree.
            If ss.ActiveSheet.Cells(RowCnt, 8).Text = ss.ActiveSheet.Cells(RowCnt, 9).Text Then
                Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                    Conn.Open()
                    Dim cmd As OleDbCommand = New OleDbCommand()
                    cmd.Connection = Conn
                    For i = 0 To RowCnt - 1
                        Adjdr = If(ss.ActiveSheet.Cells(i, 8).Text = "", 0, CDbl(ss.ActiveSheet.Cells(i, 8).Text))
                        Adjcr = If(ss.ActiveSheet.Cells(i, 9).Text = "", 0, CDbl(ss.ActiveSheet.Cells(i, 9).Text))
                        Ref = Int(ss.ActiveSheet.Cells(i, 0).Text)
                        ' Every listed row gets its net adjustment in CYADJ_1, with no type
                        ' filter.
                        cmd.CommandText = "Update NL Set " & "CYADJ_1 = " & CStr(Adjdr - Adjcr) & " where Ref = " & CStr(Ref) & ""
                        cmd.ExecuteNonQuery()
                    Next i
                    ' The adjustments are then folded into the period column, LYACT_12 for period
                    ' 0 and otherwise CYFCT_Pd, for every row of the cost centre.
                    If Pd = 0 Then
                        SQL = "Select Ref, ACCT, CC, CYADJ_1, LYACT_12 FROM " & Tbl & " WHERE CC Like ? Order by ACCT,CC;"
                    Else
                        SQL = "Select Ref, ACCT, CC, CYADJ_1, CYFCT_" & CStr(Pd) & " FROM " & Tbl & " WHERE CC Like ? Order by ACCT,CC;"
                    End If
                    da = New OleDbDataAdapter(SQL, Conn)
                    da.SelectCommand.Parameters.AddWithValue("?", CC)
                    Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    da.Fill(ds, "MyData1")
                    dt = ds.Tables("MyData1")
                    For Each row In dt.Rows
                        ' Column 3 is CYADJ_1 and column 4 the period value. CYFCT_5 of 1000 with
                        ' CYADJ_1 of -150 becomes 850, and the adjustment is reset to 0 so it is
                        ' not applied twice.
                        row(4) += row(3)
                        row(3) = 0
                    Next
                    da.Update(ds, "MyData1")
                    dt.Clear()
                End Using
                Recalc.BSrecalc()
                ' The reload shows the folded balances, with the adjustment columns back at zero.
                List()
                MsgBox("Journals saved")
            Else
                MsgBox("Journals not saved as out of balance")
            End If
        End If

    End Sub

    Private Sub ss_SelectionChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs) Handles ss.SelectionChanged
        ' The Ref cell of the last row, which is the Total row, holds a live sum of whatever range
        ' is selected, and its text is copied to the status label.
        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).CellType = dbct
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
        ' Offsets are relative to that cell at column 0. With 41 rows and a selection of rows 2 to
        ' 4 in column 6, the rows run R[-38] to R[-36] and the columns C[6] to C[6].
        ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).Formula = "sum(R[" & 0 - ss.ActiveSheet.Rows.Count + 1 + e.Range.Row & "]C[" & e.Range.Column & "]:R[" & 0 - ss.ActiveSheet.Rows.Count + 1 + e.Range.Row + e.Range.RowCount - 1 & "]C[" & e.Range.Column + e.Range.ColumnCount - 1 & "])"
        ToolStripLabel1.Text = ss.ActiveSheet.Cells(ss.ActiveSheet.Rows.Count - 1, 0).Text
    End Sub
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' The Ref column is shown only for the export, so the saved file includes the row keys,
        ' then hidden again.
        ss.Sheets(0).SetColumnVisible(0, True)
        Savexlsx(SaveFileDialog1, ss)
        ss.Sheets(0).SetColumnVisible(0, False)
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' The help file is looked for in a fixed folder on the drive the executable runs from, and
        ' the topic depends on the mode.
        Dim chmFile As String = System.IO.Path.Combine(Microsoft.VisualBasic.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        If Action1 = "Jnls" Then
            Help.ShowHelp(Me.ParentForm, chmFile, HelpNavigator.Topic, "Journals.htm")
        Else
            Help.ShowHelp(Me.ParentForm, chmFile, HelpNavigator.Topic, "DE.htm")
        End If
    End Sub

    Private Sub ToolStripComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox4.SelectedIndexChanged
        If Loading Then Exit Sub
        List()

    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        ' Deletion acts on the active row, so at least one selected range is required to make that
        ' choice deliberate.
        If ss.ActiveSheet.SelectionCount = 0 Then
            MsgBox("Please select an Account or Row to Delete")
            Exit Sub
        End If
        Vartext = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 1).Text
        Dim ans As Integer = MsgBox("Are you sure you want to delete Account " & Vartext & "?", MsgBoxStyle.YesNo)
        If ans = vbYes Then
            Dim Ref As String = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRowIndex, 0).Text
            Using Conn As OleDbConnection = New OleDbConnection(strConnection)
                Conn.Open()
                Dim myCommand As OleDbCommand = New OleDbCommand()
                myCommand.Connection = Conn
                ' Ref is bound as a number; Val turns non-numeric text into 0.
                myCommand.Parameters.AddWithValue("?", Val(Ref))
                ' The listed codes and prefixes are treated as system accounts and need a second
                ' confirmation before the row is removed.
                If Vartext = "1CASH" Or Vartext = "1PLCY" Or Strings.Left(Vartext, 5) = "1PREP" Or Strings.Left(Vartext, 5) = "1ACCR" Or Vartext = "1VATI" Or Vartext = "1VATO" Or Vartext = "1VATC" Or Vartext = "1PLCAP" Or Vartext = "1INT" Or Vartext = "1INVF" Or Vartext = "VATCONTRA" Or Strings.Left(Vartext, 4) = "1DIS" Then
                    ans = MsgBox("Are you sure you want to delete this system account required by Program?", MsgBoxStyle.YesNo)
                    If ans = vbYes Then
                        myCommand.CommandText = "DELETE FROM NL" & VER & " where Ref = ?;"
                        myCommand.ExecuteNonQuery()
                    End If
                Else
                    myCommand.CommandText = "DELETE FROM NL" & VER & " where Ref = ?;"
                    myCommand.ExecuteNonQuery()
                End If
            End Using
            ' Reloads so the deleted row disappears and RowCnt matches the table again.
            List()
        End If
    End Sub
End Class
