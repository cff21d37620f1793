' Keeps monthly FX rates per currency and uses them to bring converted figures for one CC from
' another database into the NL table. On load, the FX table is created if it is missing. The
' combos are filled with currencies, CCs and the database files in the dbase folder, and ss shows
' the rates for the chosen currency. Edits in ss and ss1 are written straight back to FX. The
' import button turns each ticked ss row into twelve reciprocal rates and passes them to Importfx,
' which zeroes the target series, then copies the source figures multiplied by those rates, adding
' any missing accounts. Other buttons build a per-CC copy of the Dbsource database or pull one
' CC's NL rows from a chosen file.
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Linq
Imports System.Reflection
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports _peldeRen.Main
Imports System.Linq


Public Class FrmImportFX
    ''' <summary>
    ''' Query text shared by several methods; every method that uses SQL or SQL1 assigns it first,
    ''' so no query carries over between calls.
    ''' </summary>
    Private SQL As String
    Private SQL1 As String
    ''' <summary>
    ''' Next row index to write in ss or ss1; LoadFXMatrix, ListCurrencies and each read loop in
    ''' Importfx reset it to 0 before reading.
    ''' </summary>
    Private RowCnt As Integer
    Private YourPath As String
    ''' <summary>
    ''' One number cell type shared by the twelve rate columns 4 to 15: four decimals, thousands
    ''' separators, and a range of plus or minus 9999999999999.
    ''' </summary>
    Private ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    Private Vartext As String
    Private Vartext1 As String
    ''' <summary>
    ''' Reciprocal rates filled by ToolStripButton3_Click; only indices 1 to 12 are used, one per
    ''' period.
    ''' </summary>
    Private rate(13) As Decimal
    ''' <summary>
    ''' Shared across Importfx calls: each pass fills its own named table (MyData, MyData1, MyData2,
    ''' MyData3). Fill appends to an existing table of the same name, so each pass clears its table
    ''' after Update.
    ''' </summary>
    Private ds As New DataSet
    Private dt As New DataTable
    Private da As OleDbDataAdapter
    Private row As DataRow
    ''' <summary>
    ''' Class-level loop counters; LoadFXMatrix, ToolStripButton3_Click, Importfx and
    ''' ToolStripButton4_Click all loop on x, and Importfx uses y as the last descriptive column to
    ''' copy.
    ''' </summary>
    Private x As Integer
    Private y As Integer

    Private Sub FrmImportFX_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' FX must exist before the currency query below and LoadFXMatrix read from it.
        If DoesTableExist("FX") = False Then UpdateFXTbl()
        ss.ActiveSheet.LockBackColor = Color.BlanchedAlmond
        ss.ActiveSheet.Columns.Count = 17
        ss.ActiveSheet.Rows.Count = 8
        ' Columns 1 and 2 of rows 0-7 are locked, along with column 16; columns 1-3 carry the
        ' values ss_Change uses to find the FX row, and column 3 stays editable.
        ss.ActiveSheet.Cells(0, 1, 7, 2).Locked = True
        ss.ActiveSheet.Cells(0, 16, 7, 16).Locked = True
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 4
        dbct.MaximumValue = 9999999999999.0#
        dbct.MinimumValue = -9999999999999.0#
        ' Columns 4 to 15 hold the twelve period rates: i = 1 gives column 4 and i = 12 gives
        ' column 15.
        For i = 1 To 12
            ss.ActiveSheet.Columns(i + 3).CellType = dbct
        Next i
        Dim bcb As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        ' Column 0 is the tick box; ToolStripButton3_Click imports only rows whose cell text reads
        ' True.
        ss.ActiveSheet.Columns(0).CellType = bcb
        Using adOLEdbconnection As New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            Dim ItemData As New Dictionary(Of String, String)
            ' One row per currency; the display text joins code and name with a dash.
            ' Dictionary.Add throws on a repeated key, and the grouping keeps the keys distinct.
            SQL = "SELECT Distinct Curr,Curr & '-' & CurrName as Nam from FX group by Curr,Curr & '-' & CurrName;"
            Dim adOlEdbCommand = New OleDbCommand(SQL, adOLEdbconnection)
            Dim sdr As OleDbDataReader = adOlEdbCommand.ExecuteReader
            While sdr.Read
                ' Key is the display text and value is the Curr code; LoadFXMatrix reads the code
                ' back through SelectedValue and converts it with CDbl.
                ItemData.Add(sdr(1), sdr(0))
            End While
            ToolStripComboBox2.ComboBox.DataSource = New BindingSource(ItemData, Nothing)
            ToolStripComboBox2.ComboBox.DisplayMember = "Key"
            ToolStripComboBox2.ComboBox.ValueMember = "Value"
            ' Setting index 0 needs at least one currency; with an empty FX table, this assignment
            ' throws.
            ToolStripComboBox2.ComboBox.SelectedIndex = 0

            ' CCs other than MAIN, further limited by the CCnodetest condition text; the selected
            ' entry is the CC that the import and copy buttons act on.
            SQL = "Select * from CC where CC<>'MAIN' and " & CCnodetest & " Order by CC"
            Dim daOlEdbCommand = New OleDbCommand(SQL, adOLEdbconnection)
            Dim sdr2 As OleDbDataReader = daOlEdbCommand.ExecuteReader
            While sdr2.Read
                ToolStripComboBox1.Items.Add("" & sdr2(0))
            End While
            ToolStripComboBox1.SelectedIndex = 0

            ' ToolStripComboBox3 lists the .mdb* and .accdb files in the dbase folder; Importfx
            ' and ToolStripButton5_Click open the chosen file as their source.
            YourPath = ProPath & "\dbase"
            Dim yd As String = ""
            Dim di As New IO.DirectoryInfo(YourPath)
            Dim Finfo As IO.FileInfo
            For Each Finfo In di.GetFiles("*.mdb*")
                ToolStripComboBox3.Items.Add(Finfo.Name + yd)
            Next
            For Each Finfo In di.GetFiles("*.accdb")
                ToolStripComboBox3.Items.Add(Finfo.Name)
            Next
            adOLEdbconnection.Close()
        End Using
        LoadFXMatrix()
    End Sub
    ''' <summary>
    ''' Shows the FX rows of the selected currency in ss. Fields 0-2 go to columns 1-3, fields 3 to
    ''' FieldCount-2 go to columns 4 onward, and field 15 goes to column 16. With a 16-field FX row,
    ''' fields 3-14 land in columns 4-15, which ss_Change writes back as Per1-Per12.
    ''' </summary>
    Public Sub LoadFXMatrix()
        ' Any runtime error, such as a selected value CDbl cannot convert, jumps to L0 and ends
        ' the load quietly, leaving already written rows in place.
        On Error GoTo L0
        Using adOLEdbconnection = New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            SQL = "SELECT * from FX where Curr = ?;"
            Dim adOLEdbcommand = New OleDbCommand(SQL, adOLEdbconnection)
            adOLEdbcommand.Parameters.AddWithValue("@Curr", CDbl(ToolStripComboBox2.ComboBox.SelectedValue))
            Dim adOLEdbDataReader As OleDbDataReader = adOLEdbcommand.ExecuteReader
            ' Header cell 0 labels the tick column; the FX field names fill headers 1 onward so
            ' they line up with the data columns.
            ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "Select"
            For i = 0 To adOLEdbDataReader.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(0, i + 1).Text = adOLEdbDataReader.GetName(i)
            Next
            RowCnt = 0
            While adOLEdbDataReader.Read()
                ss.ActiveSheet.Cells(RowCnt, 1).Text = adOLEdbDataReader(0)
                ss.ActiveSheet.Cells(RowCnt, 2).Text = adOLEdbDataReader(1)
                ss.ActiveSheet.Cells(RowCnt, 3).Text = adOLEdbDataReader(2)
                ' A null or zero rate is shown as 1. The import then inverts it to 1/1 = 1, so
                ' that period's figures are copied unchanged.
                For x = 3 To adOLEdbDataReader.FieldCount - 2
                    If IsDBNull(adOLEdbDataReader(x)) Then
                        ss.ActiveSheet.Cells(RowCnt, x + 1).Text = 1
                    ElseIf adOLEdbDataReader(x) = 0 Then
                        ss.ActiveSheet.Cells(RowCnt, x + 1).Text = 1
                    Else
                        ss.ActiveSheet.Cells(RowCnt, x + 1).Text = adOLEdbDataReader(x)
                    End If
                Next
                ' Field 15 goes into locked column 16, which ss_Change never reads back.
                ss.ActiveSheet.Cells(RowCnt, 16).Text = adOLEdbDataReader(15)
                RowCnt += 1
            End While

            adOLEdbconnection.Close()
        End Using
L0:

    End Sub
    Protected Sub ToolStripComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        LoadFXMatrix()
    End Sub
    ''' <summary>
    ''' Writes the whole edited row back: all twelve rate cells are re-read and stored, not only the
    ''' changed one, for the FX row matching the Curr, TS and Sect in columns 1-3.
    ''' </summary>
    Private Sub ss_Change(sender As Object, e As ChangeEventArgs) Handles ss.Change
        Dim Sect(12) As Double
        For i = 1 To 12
            ' An empty or non-numeric cell is stored as 0.
            Double.TryParse(ss.ActiveSheet.Cells(e.Row, i + 3).Text, Sect(i))
        Next
        Using adOLEdbconnection = New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            Dim sqlString As String
            Dim adoCommand As OleDbCommand
            adoCommand = New OleDbCommand
            adoCommand.Connection = adOLEdbconnection
            ' Rates are placed in the text as number literals, while the three key values go in as
            ' parameters. A blank cell stored here as 0 reappears as 1 when LoadFXMatrix next
            ' runs.
            sqlString = "UPDATE FX Set Per1=" & Sect(1) & ",Per2=" & Sect(2) & ",Per3=" & Sect(3) & ",Per4=" & Sect(4) & ",Per5=" & Sect(5) & ",Per6=" & Sect(6) & ",Per7=" & Sect(7) & ",Per8=" & Sect(8) & ",Per9=" & Sect(9) & ",Per10=" & Sect(10) & ",Per11=" & Sect(11) & ",Per12=" & Sect(12) & " where Curr = ? and TS = ? and Sect = ?;"
            adoCommand.CommandText = sqlString
            ' OLE DB parameters are positional, so Curr, TS then Sect must match the order of the
            ' placeholders.
            adoCommand.Parameters.AddWithValue("@Curr", CDbl(ss.ActiveSheet.Cells(e.Row, 1).Text))
            adoCommand.Parameters.AddWithValue("@TS", ss.ActiveSheet.Cells(e.Row, 2).Text)
            adoCommand.Parameters.AddWithValue("@Sect", ss.ActiveSheet.Cells(e.Row, 3).Text)
            adoCommand.ExecuteNonQuery()
            adOLEdbconnection.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Lists each Curr and CurrName pair in ss1 (12 rows, 2 columns) so names can be edited;
    ''' ss1_Change saves the edits. It also makes ToolStripButton1 visible.
    ''' </summary>
    Public Sub ListCurrencies()
        ToolStripButton1.Visible = True
        ss1.ActiveSheet.Rows.Count = 12
        ss1.ActiveSheet.Columns.Count = 2
        Using adOLEdbconnection = New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            SQL = "SELECT Distinct Curr,CurrName from FX group by Curr,CurrName;"
            Dim adOLEdbcommand = New OleDbCommand(SQL, adOLEdbconnection)
            Dim adOLEdbDataReader As OleDbDataReader = adOLEdbcommand.ExecuteReader
            For i = 0 To adOLEdbDataReader.FieldCount - 1
                ss1.ActiveSheet.ColumnHeader.Cells(0, i).Text = adOLEdbDataReader.GetName(i)
            Next
            RowCnt = 0
            While adOLEdbDataReader.Read()
                For j = 0 To adOLEdbDataReader.FieldCount - 1
                    ss1.ActiveSheet.Cells(RowCnt, j).Text = adOLEdbDataReader(j)
                Next
                RowCnt += 1
            End While
            adOLEdbconnection.Close()
        End Using
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ListCurrencies()
    End Sub
    Private Sub ss1_Change(sender As Object, e As ChangeEventArgs) Handles ss1.Change
        ' Multiplying by 1 turns the cell text into a number, so text such as 3.0 becomes "3"
        ' before the CDbl below; non-numeric text raises an error here.
        Dim CurrID As String = 1 * ss1.ActiveSheet.Cells(e.Row, 0).Text
        Dim CurrName As String = ss1.ActiveSheet.Cells(e.Row, 1).Text
        Using adOLEdbconnection = New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            Dim sqlString As String
            Dim adoCommand As OleDbCommand
            adoCommand = New OleDbCommand
            adoCommand.Connection = adOLEdbconnection
            ' Renames the currency on every FX row with that code, so all TS and Sect rows for it
            ' carry the same name.
            sqlString = "UPDATE FX Set CurrName = ? where Curr = ?;"
            adoCommand.CommandText = sqlString
            adoCommand.Parameters.AddWithValue("@CurrName", CurrName)
            adoCommand.Parameters.AddWithValue("@Curr", CDbl(CurrID))
            adoCommand.ExecuteNonQuery()
            adOLEdbconnection.Close()
        End Using
    End Sub
    ''' <summary>
    ''' After confirmation, each ticked row among ss rows 0-7 becomes one import. The trimmed column
    ''' 2 names the series and column 3 gives the section passed to Importfx.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If MsgBox("Are you sure you want to import data and overwrite existing data?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            For I2 = 0 To 7
                If ss.ActiveSheet.Cells(I2, 0).Text = "True" Then
                    Vartext = Trim(ss.ActiveSheet.Cells(I2, 2).Text)
                    Vartext1 = ss.ActiveSheet.Cells(I2, 3).Text
                    For x = 1 To 12
                        ' Each stored rate is inverted, e.g. 1.25 becomes 0.8; Importfx multiplies
                        ' source figures by these values.
                        rate(x) = 1 / ss.ActiveSheet.Cells(I2, x + 3).Text
                    Next
                    ' FCT fans out to the five series NYFCT, FYFCT, FCT4, FCT5 and FCT6 with the
                    ' same rates; any other text is used directly as the column prefix.
                    If Vartext = "FCT" Then
                        Importfx("NYFCT", Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                        Importfx("FYFCT", Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                        Importfx("FCT4", Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                        Importfx("FCT5", Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                        Importfx("FCT6", Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                    Else
                        Importfx(Vartext, Vartext1, rate(1), rate(2), rate(3), rate(4), rate(5), rate(6), rate(7), rate(8), rate(9), rate(10), rate(11), rate(12))
                    End If
                End If
            Next I2
            MsgBox("Data Imported")
        End If
    End Sub
    ''' <summary>
    ''' Imports series Ser for the CC in ToolStripComboBox1 from the file in ToolStripComboBox3 into
    ''' NL. Sect "BS" selects TYPE starting with B or E; any other value selects TYPE not starting
    ''' with B, E or S. Only "PL" also runs a third step over TYPE starting with S. Each pass zeroes
    ''' the target Ser_1 to Ser_12 first, then writes each source figure times R1 to R12 for the
    ''' matching account.
    ''' </summary>
    Public Sub Importfx(Ser, Sect, R1, R2, R3, R4, R5, R6, R7, R8, R9, R10, R11, R12)
        ss1.ActiveSheet.Columns.Count = 15
        Using adOLEdbconnection = New OleDbConnection(strConnection)
            adOLEdbconnection.Open()
            Dim adoCommand = New OleDbCommand
            adoCommand.Connection = adOLEdbconnection
            ' Step 1: zero the target series, so accounts absent from the source end up at 0. For
            ' BS, only rows with NonMon equal to 0 are touched.
            If Sect = "BS" Then
                SQL1 = "Select ACCT, CC, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where CC like ? and (Left(TYPE, 1) = 'B' Or Left(TYPE, 1) = 'E') and NonMon=0;"
            Else
                SQL1 = "Select ACCT, CC, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where CC like ? and Left(TYPE, 1) <> 'B' and Left(TYPE, 1) <> 'E' and Left(TYPE, 1) <> 'S';"
            End If
            da = New OleDbDataAdapter(SQL1, adOLEdbconnection)
            da.SelectCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
            ' The command builder supplies the UPDATE that da.Update runs for the rows changed
            ' below.
            Dim builder1 As OleDbCommandBuilder = New OleDbCommandBuilder(da)
            da.Fill(ds, "MyData")
            dt = ds.Tables("MyData")
            For Each row In dt.Rows
                ' Columns 0 and 1 are ACCT and CC, so row(x + 1) is Ser_x. For CYFCT with
                ' CheckBox1 ticked, only periods after Period are zeroed: Period 4 clears Ser_5 to
                ' Ser_12 and keeps Ser_1 to Ser_4.
                If Ser = "CYFCT" And CheckBox1.Checked = True Then
                    For x = Period + 1 To 12
                        row(x + 1) = 0
                    Next
                Else
                    For x = 1 To 12
                        row(x + 1) = 0
                    Next
                End If
            Next
            da.Update(ds, "MyData")
            ' Clearing the rows keeps a later call's Fill of MyData from appending to them.
            dt.Clear()

            ' Step 2 opens the file chosen in ToolStripComboBox3 in the dbase folder as the
            ' source.
            Dim strConnection2 As String = "PROVIDER=" & Provider & ";DATA SOURCE=" & ProPath & "\dbase\" & ToolStripComboBox3.Text & ";;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
            Using oleConnection = New OleDbConnection(strConnection2)
                oleConnection.Open()
                If Sect = "BS" Then
                    ' Source values come back already converted: Ser_n times Rn, aliased Per1 to
                    ' Per12, at reader indexes 10 to 21. This BS query has no NonMon filter, but
                    ' the update query further down matches only target rows with NonMon 0.
                    SQL1 = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1*" & R1 & " as Per1, " & Ser & "_2*" & R2 & " as Per2, " & Ser & "_3*" & R3 & " as Per3, " & Ser & "_4*" & R4 & " as Per4, " & Ser & "_5*" & R5 & " as Per5, " & Ser & "_6*" & R6 & " as Per6, " & Ser & "_7*" & R7 & " as Per7, " & Ser & "_8*" & R8 & " as Per8, " & Ser & "_9*" & R9 & " as Per9, " & Ser & "_10*" & R10 & " as Per10, " & Ser & "_11*" & R11 & " as Per11, " & Ser & "_12*" & R12 & " as Per12 from NL where CC like ? and (Left(TYPE, 1) = 'B' Or Left(TYPE, 1) = 'E');"
                Else
                    SQL1 = "Select ACCT, CC, AcctName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1*" & R1 & " as Per1, " & Ser & "_2*" & R2 & " as Per2, " & Ser & "_3*" & R3 & " as Per3, " & Ser & "_4*" & R4 & " as Per4, " & Ser & "_5*" & R5 & " as Per5, " & Ser & "_6*" & R6 & " as Per6, " & Ser & "_7*" & R7 & " as Per7, " & Ser & "_8*" & R8 & " as Per8, " & Ser & "_9*" & R9 & " as Per9, " & Ser & "_10*" & R10 & " as Per10, " & Ser & "_11*" & R11 & " as Per11, " & Ser & "_12*" & R12 & " as Per12 from NL where CC like ? and Left(TYPE, 1) <> 'B' and Left(TYPE, 1) <> 'E' and Left(TYPE, 1) <> 'S';"
                End If
                Dim adoOLEdbcommand = New OleDbCommand(SQL1, oleConnection)
                adoOLEdbcommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                Dim OleDbDataReader As OleDbDataReader = adoOLEdbcommand.ExecuteReader
                RowCnt = 0
                While OleDbDataReader.Read()
                    If Sect = "BS" Then
                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 from NL where ACCT=? and CC=? and (Left(TYPE, 1) = 'B' Or Left(TYPE, 1) = 'E')"
                    Else
                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 from NL where ACCT=? and CC=? and Left(TYPE, 1) <> 'B' and Left(TYPE, 1) <> 'E' and Left(TYPE, 1) <> 'S'"
                    End If
                    ' Checks whether the target NL already has this ACCT and CC in the same
                    ' section; only HasRows and FieldCount (22) are read from this reader.
                    Dim adoOLEdbcommand1 = New OleDbCommand(SQL, adOLEdbconnection)
                    adoOLEdbcommand1.Parameters.AddWithValue("@ACCT", OleDbDataReader(0))
                    adoOLEdbcommand1.Parameters.AddWithValue("@CC", OleDbDataReader(1))
                    Dim OleDbDataReader1 As OleDbDataReader = adoOLEdbcommand1.ExecuteReader
                    If OleDbDataReader1.HasRows = False Then
                        ' Missing accounts are logged to ss1 at row RowCnt: source fields 0 to 20
                        ' and a note in column 22. RowCnt advances for every source row, so the
                        ' ss1 row matches the source row position.
                        For x = 0 To OleDbDataReader1.FieldCount - 2
                            ss1.ActiveSheet.Cells(RowCnt, x).Text = OleDbDataReader(x) & ""
                        Next
                        ss1.ActiveSheet.Cells(RowCnt, OleDbDataReader1.FieldCount).Text = "Missing Account Added"
                        adoCommand.CommandText = "INSERT INTO NL (ACCT,CC,ACCTName,TYPE,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4,Sect) VALUES(?,?,?,?,?,?,?,?,?,?);"
                        adoCommand.Parameters.Clear()
                        ' Only the ten descriptive fields are inserted. AcctName (index 2) loses
                        ' its single quotes, and the empty-string prefix turns a null into empty
                        ' text, e.g. a null ACCTGP3 is stored as "".
                        For i = 0 To 9
                            adoCommand.Parameters.AddWithValue("@P" & i, If(i = 2, Replace(OleDbDataReader(2), "'", ""), "" & OleDbDataReader(i)))
                        Next
                        adoCommand.ExecuteNonQuery()
                    End If

                    If Sect = "BS" Then
                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where ACCT=? and CC=? and (Left(TYPE, 1) = 'B' Or Left(TYPE, 1) = 'E') and NonMon=0"
                    Else
                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where ACCT=? and CC=? and Left(TYPE, 1) <> 'B' and Left(TYPE, 1) <> 'E' and Left(TYPE, 1) <> 'S'"
                    End If
                    ' Re-reads the target row, now guaranteed to exist unless NonMon excludes it,
                    ' together with Ref, and fills it from the source reader at the same indexes.
                    da = New OleDbDataAdapter(SQL, adOLEdbconnection)
                    da.SelectCommand.Parameters.AddWithValue("@ACCT", OleDbDataReader(0))
                    da.SelectCommand.Parameters.AddWithValue("@CC", OleDbDataReader(1))
                    Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    da.Fill(ds, "MyData1")
                    dt = ds.Tables("MyData1")
                    For Each row In dt.Rows
                        ' With CheckBox1 ticked, only ACCTName and TYPE (columns 2-3) are copied;
                        ' otherwise columns 2-9 also bring ACCTGP0 to ACCTGP4 and Sect across.
                        If CheckBox1.Checked = True Then
                            y = 3
                        Else
                            y = 9
                        End If
                        For x = 2 To y
                            row(x) = OleDbDataReader(x)
                        Next
                        ' Columns 10 to Count-2 are Ser_1 to Ser_12; Count is 23 with Ref last, so
                        ' Ref is never overwritten. For CYFCT with CheckBox1 ticked, copying
                        ' starts at Period + 10: Period 4 starts at column 14, Ser_5, matching the
                        ' periods zeroed in step 1.
                        If Ser = "CYFCT" And CheckBox1.Checked = True Then
                            For x = Period + 10 To dt.Columns.Count - 2
                                row(x) = OleDbDataReader(x)
                            Next
                        Else
                            For x = 10 To dt.Columns.Count - 2
                                row(x) = OleDbDataReader(x)
                            Next
                        End If
                    Next
                    da.Update(ds, "MyData1")
                    ' MyData1 is refilled for every source row; without clearing, earlier rows
                    ' would be rewritten with the next account's figures.
                    dt.Clear()
                    RowCnt += 1
                End While

                ' Step 3, for PL only: the S-type accounts left out above get the same
                ' zero-then-copy treatment, and its ss1 log starts again at row 0.
                If Sect = "PL" Then
                    SQL1 = "Select ACCT, CC, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where CC like ? and Left(TYPE, 1) = 'S';"
                    da = New OleDbDataAdapter(SQL1, adOLEdbconnection)
                    da.SelectCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                    Dim builder2 As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    da.Fill(ds, "MyData2")
                    dt = ds.Tables("MyData2")
                    For Each row In dt.Rows
                        ' Same period rule as step 1: CYFCT with CheckBox1 ticked keeps periods up
                        ' to Period.
                        If Ser = "CYFCT" And CheckBox1.Checked = True Then
                            For x = Period + 1 To 12
                                row(x + 1) = 0
                            Next
                        Else
                            For x = 1 To 12
                                row(x + 1) = 0
                            Next
                        End If
                    Next
                    da.Update(ds, "MyData2")
                    dt.Clear()

                    ' Converted S-type figures from the source, aliased Per1 to Per12 at indexes
                    ' 10 to 21 as in step 2.
                    SQL1 = "Select ACCT, CC, AcctName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1*" & R1 & " as Per1, " & Ser & "_2*" & R2 & " as Per2, " & Ser & "_3*" & R3 & " as Per3, " & Ser & "_4*" & R4 & " as Per4, " & Ser & "_5*" & R5 & " as Per5, " & Ser & "_6*" & R6 & " as Per6, " & Ser & "_7*" & R7 & " as Per7, " & Ser & "_8*" & R8 & " as Per8, " & Ser & "_9*" & R9 & " as Per9, " & Ser & "_10*" & R10 & " as Per10, " & Ser & "_11*" & R11 & " as Per11, " & Ser & "_12*" & R12 & " as Per12 from NL where CC like ? and Left(TYPE, 1) = 'S';"
                    Dim adOLEdbcommand2 = New OleDbCommand(SQL1, oleConnection)
                    adOLEdbcommand2.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                    Dim OleDbDataReader2 As OleDbDataReader = adOLEdbcommand2.ExecuteReader
                    RowCnt = 0
                    While OleDbDataReader2.Read()
                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12 from NL where ACCT=? and CC=? and Left(TYPE, 1) = 'S'"
                        Dim adoOLEdbcommand3 = New OleDbCommand(SQL, adOLEdbconnection)
                        adoOLEdbcommand3.Parameters.AddWithValue("@ACCT", OleDbDataReader2(0))
                        adoOLEdbcommand3.Parameters.AddWithValue("@CC", OleDbDataReader2(1))
                        Dim OleDbDataReader3 As OleDbDataReader = adoOLEdbcommand3.ExecuteReader
                        ' A missing S-type account is logged and inserted with its ten descriptive
                        ' fields, as in step 2.
                        If OleDbDataReader3.HasRows = False Then
                            For x = 0 To OleDbDataReader3.FieldCount - 2
                                ss1.ActiveSheet.Cells(RowCnt, x).Text = OleDbDataReader2(x) & ""
                            Next
                            ss1.ActiveSheet.Cells(RowCnt, OleDbDataReader3.FieldCount).Text = "Missing Account Added"
                            adoCommand.CommandText = "INSERT INTO NL (ACCT,CC,ACCTName,TYPE,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4,Sect) VALUES(?,?,?,?,?,?,?,?,?,?);"
                            adoCommand.Parameters.Clear()
                            For i = 0 To 9
                                adoCommand.Parameters.AddWithValue("@P" & i, If(i = 2, Replace(OleDbDataReader2(2), "'", ""), "" & OleDbDataReader2(i)))
                            Next
                            adoCommand.ExecuteNonQuery()
                        End If

                        SQL = "Select ACCT, CC, ACCTName, TYPE, ACCTGP0, ACCTGP1, ACCTGP2, ACCTGP3, ACCTGP4, Sect, " & Ser & "_1, " & Ser & "_2, " & Ser & "_3, " & Ser & "_4, " & Ser & "_5, " & Ser & "_6, " & Ser & "_7, " & Ser & "_8, " & Ser & "_9, " & Ser & "_10, " & Ser & "_11, " & Ser & "_12,Ref from NL where ACCT=? and CC=? and Left(TYPE, 1) = 'S'"
                        da = New OleDbDataAdapter(SQL, adOLEdbconnection)
                        da.SelectCommand.Parameters.AddWithValue("@ACCT", OleDbDataReader2(0))
                        da.SelectCommand.Parameters.AddWithValue("@CC", OleDbDataReader2(1))
                        Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                        da.Fill(ds, "MyData3")
                        dt = ds.Tables("MyData3")
                        For Each row In dt.Rows
                            If CheckBox1.Checked = True Then
                                y = 3
                            Else
                                y = 9
                            End If
                            For x = 2 To y
                                row(x) = OleDbDataReader2(x)
                            Next
                            If Ser = "CYFCT" And CheckBox1.Checked = True Then
                                For x = Period + 10 To dt.Columns.Count - 2
                                    row(x) = OleDbDataReader2(x)
                                Next
                            Else
                                For x = 10 To dt.Columns.Count - 2
                                    row(x) = OleDbDataReader2(x)
                                Next
                            End If
                        Next
                        ' Saves this account's figures and empties MyData3 for the next source
                        ' row.
                        da.Update(ds, "MyData3")
                        dt.Clear()
                        RowCnt += 1
                    End While
                End If
                oleConnection.Close()
            End Using
            adOLEdbconnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a database for the selected CC. It copies the Dbsource file to "&lt;CC&gt;fx.mdb" in
    ''' the dbase folder, overwriting any earlier copy, then deletes other CCs' data from it.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Each failing statement is skipped and the rest still run, so a DROP for a table the copy
        ' lacks does not stop the clean-up.
        On Error Resume Next
        'Copy generic fx database
        Dim sourceFile As String = ProPath & "\dbase\" & Dbsource
        Dim destinationFile = ProPath & "\dbase\" & ToolStripComboBox1.Text & "fx.mdb"
        If File.Exists(sourceFile) = True Then
            File.Copy(sourceFile, destinationFile, True)
        End If

        'Delete other tables and CCs
        Dim strConnection = "PROVIDER=" & Provider & ";DATA SOURCE=" & ProPath & "\dbase\" & ToolStripComboBox1.Text & "fx.mdb;;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Using oleConnection = New OleDbConnection(strConnection)
            oleConnection.Open()
            Dim adoCommand = New OleDbCommand
            adoCommand.Connection = oleConnection
            ' The CC parameter is added once and reused by the five DELETEs, each with one
            ' placeholder; it is cleared before the DROPs, which have none.
            adoCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
            ' CC keeps MAIN, '______' and the selected CC; NL keeps MAIN and the selected CC; FA,
            ' EMP and VOL keep only the selected CC.
            adoCommand.CommandText = "Delete * from CC where CC<>? and CC<>'MAIN' and CC<>'______';"
            adoCommand.ExecuteNonQuery()
            adoCommand.CommandText = "Delete * from NL where CC<>? and CC<>'MAIN';"
            adoCommand.ExecuteNonQuery()
            adoCommand.CommandText = "Delete * from FA where CC<>?;"
            adoCommand.ExecuteNonQuery()
            adoCommand.CommandText = "Delete * from EMP where CC<>?;"
            adoCommand.ExecuteNonQuery()
            adoCommand.CommandText = "Delete * from VOL where CC<>?;"
            adoCommand.ExecuteNonQuery()
            adoCommand.Parameters.Clear()
            ' Drops the numbered tables NL1-NL5, VOL1-VOL5, FA1-FA5 and EMP1-EMP5 from the copy.
            For x = 1 To 5
                adoCommand.CommandText = "DROP TABLE NL" & x & ";"
                adoCommand.ExecuteNonQuery()
                adoCommand.CommandText = "DROP TABLE VOL" & x & ";"
                adoCommand.ExecuteNonQuery()
                adoCommand.CommandText = "DROP TABLE FA" & x & ";"
                adoCommand.ExecuteNonQuery()
                adoCommand.CommandText = "DROP TABLE EMP" & x & ";"
                adoCommand.ExecuteNonQuery()
            Next
            oleConnection.Close()
        End Using
        MsgBox("Fx database created for CC: " & ToolStripComboBox1.Text)
    End Sub
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
    End Sub
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Replaces the selected CC's NL rows in the working database with that CC's rows from the
        ' file in ToolStripComboBox3, going through a temporary NLTEMP2 table.
        If MsgBox("Are you sure you want to copy a single CC (Please check it is only CC in " & ToolStripComboBox3.Text & ") to this database?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'Delete the CC from database
            Using oleConnection = New OleDbConnection(strConnection)
                oleConnection.Open()
                Dim adoCommand As New OleDbCommand With {.Connection = oleConnection}
                ' The CC is removed first so the copied rows do not sit beside the old ones.
                adoCommand.CommandText = "Delete * from NL where CC=? ;"
                adoCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                adoCommand.ExecuteNonQuery()
            End Using
            'Copy in the new CC to the database
            Dim strConnection2 = "PROVIDER=" & Provider & ";DATA SOURCE=" & ProPath & "\dbase\" & ToolStripComboBox3.Text & ";;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
            Using oleConnection = New OleDbConnection(strConnection2)
                oleConnection.Open()
                Dim adoCommand As New OleDbCommand With {.Connection = oleConnection}
                ' SELECT INTO with an IN clause creates NLTEMP2 in the Dbsource file from the
                ' source file's rows for this CC. The INSERT below reads NLTEMP2 through
                ' strConnection, so both must name the same database.
                adoCommand.CommandText = "SELECT NL.* INTO NLTEMP2 IN ''[" & ProPath & "\dbase\" & Dbsource & ";PWD=YOUR_DB_PASSWORD] FROM NL where CC = ?;"
                adoCommand.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                adoCommand.ExecuteNonQuery()
            End Using
            Using oleConnection = New OleDbConnection(strConnection)
                oleConnection.Open()
                Dim adoCommand = New OleDbCommand With {.Connection = oleConnection}
                ' Columns are listed by name, so the two NL tables may differ in column order, but
                ' the source NL must have every listed column because NLTEMP2 copies its columns.
                adoCommand.CommandText = "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP,ASS1,ASS2,Curr,CCname,Vatable,MAPACCT,CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12,NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12,FYFCT_1,FYFCT_2,FYFCT_3,FYFCT_4,FYFCT_5,FYFCT_6,FYFCT_7,FYFCT_8,FYFCT_9,FYFCT_10,FYFCT_11,FYFCT_12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,CYBUD_1,CYBUD_2,CYBUD_3,CYBUD_4,CYBUD_5,CYBUD_6,CYBUD_7,CYBUD_8,CYBUD_9,CYBUD_10,CYBUD_11,CYBUD_12,LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12,PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12,CYIMP_1,CYADJ_1,CYBUD2_1,CYBUD2_2,CYBUD2_3,CYBUD2_4,CYBUD2_5,CYBUD2_6,CYBUD2_7,CYBUD2_8,CYBUD2_9,CYBUD2_10,CYBUD2_11,CYBUD2_12,Meth1,Meth2,BFPP,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12,Meth3,INV1,INV2,INV3,INV4,INV5,INV6,Ddays,Cdays,Sdays,NonMon,ACCTGP5,ACCTGP6,ACCTGP7,ACCTGP8,WHOLD,SORT1,SORT2,Sect,CFLINE,Notes,SalesWIP,PCENT,INV7,INV8,INV9,INV10,LinkFile,LinkUpdated) SELECT ACCT,CC,TYPE,ACCTName,ACCTGP,ASS1,ASS2,Curr,CCname,Vatable,MAPACCT,CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12,NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12,FYFCT_1,FYFCT_2,FYFCT_3,FYFCT_4,FYFCT_5,FYFCT_6,FYFCT_7,FYFCT_8,FYFCT_9,FYFCT_10,FYFCT_11,FYFCT_12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,CYBUD_1,CYBUD_2,CYBUD_3,CYBUD_4,CYBUD_5,CYBUD_6,CYBUD_7,CYBUD_8,CYBUD_9,CYBUD_10,CYBUD_11,CYBUD_12,LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12,PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12,CYIMP_1,CYADJ_1,CYBUD2_1,CYBUD2_2,CYBUD2_3,CYBUD2_4,CYBUD2_5,CYBUD2_6,CYBUD2_7,CYBUD2_8,CYBUD2_9,CYBUD2_10,CYBUD2_11,CYBUD2_12,Meth1,Meth2,BFPP,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12,Meth3,INV1,INV2,INV3,INV4,INV5,INV6,Ddays,Cdays,Sdays,NonMon,ACCTGP5,ACCTGP6,ACCTGP7,ACCTGP8,WHOLD,SORT1,SORT2,Sect,CFLINE,Notes,SalesWIP,PCENT,INV7,INV8,INV9,INV10,LinkFile,LinkUpdated FROM NLTEMP2;"
                adoCommand.ExecuteNonQuery()
                ' Dropping NLTEMP2 lets the next run's SELECT INTO create it again.
                adoCommand.CommandText = "DROP TABLE NLTEMP2;"
                adoCommand.ExecuteNonQuery()
            End Using
            MsgBox(ToolStripComboBox1.Text & " CC from " & ToolStripComboBox3.Text & " added to database")
        End If
    End Sub
End Class
