Imports System.Data.OleDb
Imports System.Data.Odbc

''' <summary>
''' Import from Sage 50 for one CC, through the DSN in CC.dbase that FrmSageDrill uses (user
''' Manager). AUDIT_JOURNAL amounts summed by NOMINAL_CODE give CYFCT_1 to CYFCT_Period, or
''' LYACT_1 to LYACT_12 for "Last Yr": the month's movement for P&amp;L types and the balance to date
''' for B and E types, the figures FrmSageDrill totals. Codes missing from NL are added first, named
''' from NOMINAL_LEDGER. Afterwards the checks and recalculation of FrmImportDims run.
''' </summary>
Public Class FrmImportSage
    Dim SQL As String
    Dim i, Rowcnt As Integer

    ''' <summary>
    ''' Fills the CC choice from the CC table, leaving out MAIN and any CC failing CCNodeTest, and
    ''' offers Current Yr or Last Yr. The sheet gets four columns for the code, name, type and
    ''' status of each added account.
    ''' </summary>
    Private Sub FrmImportSage_Load(sender As Object, e As EventArgs) Handles Me.Load
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            SQL = "Select CC from CC where CC<>'MAIN' and " & CCNodeTest & " Order by CC"
            Dim rdr As OleDbDataReader = New OleDbCommand(SQL, conn).ExecuteReader
            While rdr.Read
                ToolStripComboBox1.Items.Add("" & rdr(0))
            End While
        End Using
        If ToolStripComboBox1.Items.Count > 0 Then ToolStripComboBox1.SelectedIndex = 0
        ToolStripComboBox2.Items.AddRange({"Current Yr", "Last Yr"})
        ToolStripComboBox2.SelectedIndex = 0
        ss.ActiveSheet.Columns.Count = 4
        ss.ActiveSheet.Columns(1).Width = 200
        ss.ActiveSheet.Columns(3).Width = 200
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Dim Target As String = ToolStripComboBox1.Text
        Dim LastYr As Boolean = ToolStripComboBox2.Text = "Last Yr"
        ' Ser and NoOfPeriods fix the target columns. Last Yr writes LYACT_1 to LYACT_12;
        ' otherwise CYFCT_1 to CYFCT_n is written, where n is Val(Period), so Period 3 writes
        ' three months and leaves later ones alone.
        Dim Ser As String = If(LastYr, "LYACT", "CYFCT")
        Dim NoOfPeriods As Integer = If(LastYr, 12, Val(Period))
        ' A blank CC, or a Period whose Val is 0, stops here before anything is read or written.
        If Target = "" Or NoOfPeriods = 0 Then
            MsgBox("Please choose a CC, and a Period for the current year")
            Exit Sub
        End If
        Dim Dsn As String = ""
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand("SELECT dbase FROM CC WHERE CC=?;", con)
            cmd.Parameters.AddWithValue("@CC", Target)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            If rdr.Read Then Dsn = rdr(0) & ""
        End Using
        ' When the CC row has no dbase value, or no row matches, a fixed default DSN name is used.
        If Dsn = "" Then Dsn = "SageLine50v23"
        Dim Pwd As String = InputBox("Please enter Sage Manager Password")
        ' Period 1 begins on the first of Startmnth in year cy.
        Dim Start As Date = DateSerial(cy - If(LastYr, 1, 0), InStr("JanFebMarAprMayJunJulAugSepOctNovDec", Startmnth) \ 3 + 1, 1)
        ' Per code: index 0 the total before period 1, 1 to 12 the months' movements.
        Dim Mv As New Dictionary(Of String, Double())
        Dim Names As New Dictionary(Of String, String)
        Cursor.Current = Cursors.WaitCursor
        ' Any failure while connecting to or reading Sage, such as a wrong password or an unknown
        ' DSN, shows one message and exits before NL is touched.
        Try
            Using conn As New OdbcConnection("DSN=" & Dsn & ";Uid=Manager;Pwd=" & Pwd)
                conn.Open()
                Dim cmd As New OdbcCommand("SELECT NOMINAL_CODE, SUM(AMOUNT) FROM AUDIT_JOURNAL WHERE DATE>=? AND DATE<? GROUP BY NOMINAL_CODE", conn)
                ' Pass 0 sums everything dated from 1900 up to Start, the opening total. Pass m
                ' sums from Start plus m-1 months up to Start plus m months. Example: with Start 1
                ' Apr, m = 3 covers 1 Jun up to 1 Jul.
                For m = 0 To NoOfPeriods
                    ' The one command is reused, so its two positional parameters are cleared on
                    ' each pass.
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add("@From", OdbcType.Date).Value = If(m = 0, #1/1/1900#, Start.AddMonths(m - 1))
                    cmd.Parameters.Add("@To", OdbcType.Date).Value = Start.AddMonths(If(m = 0, 0, m))
                    Dim rdr As OdbcDataReader = cmd.ExecuteReader
                    While rdr.Read
                        ' Each code gets a 13-slot array, indexes 0 to 12, the first time it
                        ' appears. A null code becomes the empty key, which is never added to NL
                        ' below.
                        If Not Mv.ContainsKey(rdr(0) & "") Then Mv(rdr(0) & "") = New Double(12) {}
                        If Not IsDBNull(rdr(1)) Then Mv(rdr(0) & "")(m) = rdr(1)
                    End While
                    rdr.Close()
                Next
                cmd = New OdbcCommand("SELECT ACCOUNT_REF, NAME FROM NOMINAL_LEDGER", conn)
                Dim rdr2 As OdbcDataReader = cmd.ExecuteReader
                While rdr2.Read
                    Names(rdr2(0) & "") = rdr2(1) & ""
                End While
            End Using
        Catch ex As Exception
            MsgBox("Error connecting to Sage. Check Password and DSN")
            Exit Sub
        End Try

        ss.ActiveSheet.Rows.Count = 0
        ' Rows are sized for the worst case, where every Sage code is new, and are cut to Rowcnt
        ' at the end.
        ss.ActiveSheet.Rows.Count = Mv.Count
        Rowcnt = 0
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim Have As New List(Of String)
            Dim cmd As New OleDbCommand("SELECT ACCT FROM NL WHERE CC=?;", con)
            cmd.Parameters.AddWithValue("@CC", Target)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            While rdr.Read
                ' Codes are compared upper-cased, so a Sage code that differs from an NL code only
                ' in case is not added again.
                Have.Add(UCase(rdr(0) & ""))
            End While
            rdr.Close()
            ' New codes are typed by the first digit of Sage 50's standard chart: 0 fixed assets,
            ' 1 current assets, 2 creditors, 3 capital, 4 sales, 5-6 cost of sales, 7-9 overheads.
            cmd.CommandText = "INSERT INTO NL (ACCT,ACCTName,CC,ACCTGP,ACCTGP0,TYPE,Sect) VALUES(?,?,?,'999',?,?,?);"
            For Each Code As String In Mv.Keys
                If Code <> "" And Not Have.Contains(UCase(Code)) Then
                    ' Example: code 4010 gives Val("4") = 4, start position 13, so INC. A code
                    ' whose first character is not a digit gives Val 0 and BFA.
                    Dim TypeText As String = Mid("BFABCABWCESHINCCOSCOSOVHOVHOVH", Val(Strings.Left(Code, 1)) * 3 + 1, 3)
                    ' Only P&L types get a named Sect; balance sheet types get "0".
                    Dim Sect As String = If(TypeText = "INC", "Sales", If(TypeText = "COS", "Cost of Sales", If(TypeText = "OVH", "Overheads", "0")))
                    Dim Nam As String = If(Names.ContainsKey(Code), Names(Code), "Unknown")
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@ACCT", Code)
                    ' The Sage name, cut to 50 characters, serves as both ACCTName and ACCTGP0,
                    ' with ACCTGP fixed at '999'.
                    cmd.Parameters.AddWithValue("@ACCTName", Strings.Left(Nam, 50))
                    cmd.Parameters.AddWithValue("@CC", Target)
                    cmd.Parameters.AddWithValue("@ACCTGP0", Strings.Left(Nam, 50))
                    cmd.Parameters.AddWithValue("@TYPE", TypeText)
                    cmd.Parameters.AddWithValue("@Sect", Sect)
                    cmd.ExecuteNonQuery()
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = Code
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = Nam
                    ss.ActiveSheet.Cells(Rowcnt, 2).Text = TypeText
                    ss.ActiveSheet.Cells(Rowcnt, 3).Text = "Account Added From Sage"
                    Rowcnt += 1
                End If
            Next
            ' Accounts of the CC that Sage has no amounts for are set to 0, as FrmImportDims does.
            SQL = "SELECT Ref,ACCT,TYPE"
            ' Only month columns 1 to NoOfPeriods are selected, so later months of the series are
            ' neither read nor changed by the update.
            For i = 1 To NoOfPeriods
                SQL &= "," & Ser & "_" & i
            Next
            SQL &= " FROM NL WHERE CC=? and TYPE<>'STA' and Left(ACCT,4)<>'1VAT' and ACCT<>'VATCONTRA';"
            Dim da As New OleDbDataAdapter(SQL, con)
            da.SelectCommand.Parameters.AddWithValue("@CC", Target)
            ' The command builder makes the UPDATE that da.Update runs, working from this
            ' single-table SELECT.
            Dim cb As New OleDbCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            For Each row As DataRow In dt.Rows
                ' Accounts with no Sage amounts get a zero array, so their selected months are
                ' written as 0.
                Dim v() As Double = If(Mv.ContainsKey(row(1) & ""), Mv(row(1) & ""), New Double(12) {})
                Dim Bal As Double = v(0)
                For i = 1 To NoOfPeriods
                    Bal += v(i)
                    ' Columns 0 to 2 are Ref, ACCT and TYPE, so month i sits in column i + 2. B
                    ' and E types take the running total, which starts from v(0); other types take
                    ' the month alone. Example: v(0) 100, v(1) 20, v(2) -5 gives 120 and 115 for B
                    ' or E, or 20 and -5 otherwise.
                    row(i + 2) = If(Strings.Left(row(2) & "", 1) = "B" Or Strings.Left(row(2) & "", 1) = "E", Bal, v(i))
                Next
            Next
            da.Update(dt)
        End Using
        ss.ActiveSheet.Rows.Count = Rowcnt

        CheckSystemAcc()
        CheckMainTypes()
        RemoveBlanks()
        UpdateSort()
        ' The recalculation runs for the imported CC on the imported series.
        Dim CCOrig As String = CC, TSOrig As String = TS
        CCTemp = Target
        FACalc()
        CC = Target
        TS = Ser
        TSBSRecalc("BS")
        ' CC and TS are globals, so they are put back once the recalculation for Target and Ser is
        ' done.
        CC = CCOrig
        TS = TSOrig
        Cursor.Current = Cursors.Default
        MsgBox("Sage data for CC " & Target & " imported to " & Ser & "_1 to " & Ser & "_" & NoOfPeriods)
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.Close()
    End Sub
End Class
