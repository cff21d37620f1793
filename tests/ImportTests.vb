Imports System.IO
Imports System.Reflection
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread
Imports _peldeRen.My

''' <summary>Imports: TB from Excel, FX, Dimensions (SQL Server stand-in), Sage 50 (ODBC DSN stand-in) and the drills.</summary>
Public Class ImportTests

    ' An NL row for 001FCT: ACCT, TYPE, then CYFCT_1.. values.
    Private Shared Sub NL(dir As String, acct As String, typ As String, ParamArray m() As Double)
        ' Builds the column list and the placeholder list from the count of values, so the nth
        ' value lands in CYFCT_n; for example, NL(dir,"4000","INC",-100,-100) writes CYFCT_1 and
        ' CYFCT_2 with five parameters: acct, typ, the name "Old 4000", then the two values.
        ' ACCTGP0 is always 'Old' and Sect '0', so tests that need a null group reset it
        ' afterwards. With no values, no period columns are named.
        Exec(Company(dir), "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP0,Sect" & String.Concat(m.Select(Function(v, i) ",CYFCT_" & (i + 1))) &
             ") VALUES (?,'001FCT',?,?,'Old','0'" & String.Concat(m.Select(Function(v) ",?")) & ")", New Object() {acct, typ, "Old " & acct}.Concat(m.Cast(Of Object)).ToArray())
    End Sub

    ' The value(s) of an NL row, joined with "|": expr is SQL such as "CYFCT_1||'|'||CYFCT_2".
    Private Shared Function Row(dir As String, acct As String, expr As String) As String
        ' The expression runs in the company database, so "||" is SQL concatenation and real
        ' columns render with a decimal, as in "-150.0". When no row matches ACCT, the tests
        ' expect Nothing back, which Assert.Null relies on. Only the first matching row is read,
        ' so an account held under two cost centres gives one of them.
        Return CStr(Scalar(Company(dir), "SELECT " & expr & " FROM NL WHERE ACCT=?", acct))
    End Function


    ' Sage 50's DSN SageLine50v23: a SQLite file reached through unixODBC's SQLite driver, the DSN defined in <dir>/odbc.ini
    ' (ODBCINI). Rows "NOMINAL_CODE|DATE|AMOUNT|DETAILS" go to AUDIT_JOURNAL; DETAILS also names the code in NOMINAL_LEDGER.
    Private Shared Sub Sage(dir As String, ParamArray rows() As String)
        ' The database file sits beside odbc.ini in the test directory, so each test's data stays
        ' inside its own folder.
        Dim db = Path.Combine(dir, "sage.db")
        ' The DSN name in the section header must match the name the program opens; the Database
        ' path is absolute, so the driver finds the file whatever the working directory.
        File.WriteAllText(Path.Combine(dir, "odbc.ini"), "[SageLine50v23]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & db & vbLf)
        ' The variable is set for the whole process, so every later ODBC connection in this test,
        ' including those made inside Ui.Run, reads this file.
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(dir, "odbc.ini"))
        ' The tables are created without IF NOT EXISTS, so the method can run only once per
        ' directory. Columns other than the four filled below take their defaults, such as TYPE
        ' 'JD' and USER_NAME 'MANAGER'.
        Exec(db, "CREATE TABLE AUDIT_JOURNAL (TRAN_NUMBER INTEGER PRIMARY KEY, TYPE TEXT DEFAULT 'JD', DATE DATE, ACCOUNT_REF TEXT DEFAULT '', NOMINAL_CODE TEXT, " &
             "BANK_CODE TEXT DEFAULT '', INV_REF TEXT DEFAULT '', USER_NAME TEXT DEFAULT 'MANAGER', DETAILS TEXT, AMOUNT DOUBLE); CREATE TABLE NOMINAL_LEDGER (ACCOUNT_REF TEXT, NAME TEXT)")
        ' Each row needs four "|"-separated fields; fewer throws on the index, and a non-numeric
        ' amount throws in CDbl.
        For Each r In rows
            Dim v = r.Split("|"c)
            ' One statement pair per row: the journal line, then a ledger row naming code v(0)
            ' with DETAILS as its name. A code repeated across rows gets one ledger row per
            ' journal line.
            Exec(db, "INSERT INTO AUDIT_JOURNAL (NOMINAL_CODE,DATE,AMOUNT,DETAILS) VALUES (?,?,?,?); INSERT INTO NOMINAL_LEDGER VALUES (?,?)", v(0), v(1), CDbl(v(2)), v(3), v(0), v(3))
        Next
    End Sub

    ' The Dimensions database Dims on SQL Server: the SQLite file <dir>/Dims.db that the OleDb stand-in finds through
    ' PELDEREN_SQLSERVER_DIR, with the tables and columns the program reads.
    Private Shared Function Dims(dir As String) As String
        ' Set before the database is created, so any connection the program opens later in the
        ' test resolves to this directory.
        Environment.SetEnvironmentVariable("PELDEREN_SQLSERVER_DIR", dir)
        Dim db = Path.Combine(dir, "Dims.db")
        ' cols(p, n, t) yields ",p1 t,...,pn t"; for example, cols("NTURNOVER_C", 13, "DOUBLE
        ' DEFAULT 0") adds NTURNOVER_C1 through NTURNOVER_C13, each defaulting to zero.
        Dim cols = Function(p As String, n As Integer, t As String) String.Concat(Enumerable.Range(1, n).Select(Function(i) "," & p & i & " " & t))
        ' All three tables go into one batch, so they exist together or the call fails. Like Sage,
        ' this can run only once per directory.
        Exec(db, "CREATE TABLE NL_ACCOUNTS (NCODE TEXT, NNAME TEXT, NMAJORHEADCODE INTEGER, NTYPE TEXT DEFAULT '', N_DO_NOT_USE INTEGER DEFAULT 0, NOPENBALYEAR DOUBLE DEFAULT 0, NOPENBALANCELY DOUBLE DEFAULT 0" &
             cols("NCATEGORYCODE", 8, "TEXT") & cols("NTURNOVER_C", 13, "DOUBLE DEFAULT 0") & cols("NTURNOVER_L", 12, "DOUBLE DEFAULT 0") & cols("NTURNOVER_N", 12, "DOUBLE DEFAULT 0") &
             cols("NBUDGET_C", 12, "DOUBLE DEFAULT 0") & cols("NBUDGET_N", 12, "DOUBLE DEFAULT 0") & "); CREATE TABLE NL_CATEGORY (NL_CATEGORYNAME TEXT" & cols("NL_CAT_CODE", 8, "TEXT") & ");" &
             "CREATE TABLE SL_PL_NL_DETAIL (DET_DATE DATE, DET_TYPE TEXT, DET_HEADER_REF TEXT, DET_ACCOUNT TEXT, DET_ORIGIN TEXT, DET_STOCK_CODE TEXT DEFAULT '', DET_PRICE_CODE TEXT DEFAULT '', " &
             "DET_DESCRIPTION TEXT, DET_NETT DOUBLE, DET_NOMINALDR TEXT, DET_NOMINALCR TEXT DEFAULT '', DET_LEDGER TEXT, DET_PERIODNUMBR INTEGER, DET_YEAR TEXT, DET_BATCH_FLAG INTEGER DEFAULT 0, DET_HEADER_KEY INTEGER)")
        ' The path is returned so the caller can insert rows straight into the new file.
        Return db
    End Function

    ' Import\<name> made from the shipped TB-NL.xlsx (Sheet1, ranges TB and NL): rows "ACCT|ACCTName|CC|ACCTGP0|TYPE|ACCTGP1..4|BALANCE[|Sect]".
    Private Shared Function Book(dir As String, name As String, ParamArray rows() As String) As String
        ' The new workbook goes into the Import folder, next to the template it copies.
        Dim f = Path.Combine(dir, "Import", name)
        ' The template is opened fresh on each call and written out under the new name, so its own
        ' content is not changed. Its headings in row 1 are kept, and data starts in row 2.
        Using wb As New XLWorkbook(Path.Combine(dir, "Import", "TB-NL.xlsx"))
            For r = 0 To rows.Length - 1
                Dim v = rows(r).Split("|"c)
                ' Column K gets the "Sect" heading only when some row has an eleventh field, so
                ' sheets without sections keep the template's ten columns.
                If v.Length > 10 Then wb.Worksheet(1).Cell(1, 11).Value = "Sect"
                For c = 0 To v.Length - 1
                    ' Numeric text becomes a number and all other text, including the empty fields
                    ' between pipes, is stored as text. For example,
                    ' "4000|Sales|001FCT|Sales|INC|||||-250" puts -250 in column J, the BALANCE
                    ' column.
                    If IsNumeric(v(c)) Then wb.Worksheet(1).Cell(r + 2, c + 1).Value = CDbl(v(c)) Else wb.Worksheet(1).Cell(r + 2, c + 1).Value = v(c)
                Next
            Next
            ' SaveAs writes to the new path inside the Using block, before the workbook is
            ' disposed.
            wb.SaveAs(f)
        End Using
        ' Returns the full path so tests can compare it with the form's file box.
        Return f
    End Function

    ' Opens File > Import TB from Excel File and chooses the workbook with Get File.
    Private Shared Function ImportTB(file As String) As _peldeRen.FrmImportTB
        ' The menu click opens the form, and the default instance is read afterwards, so both
        ' steps go to the same form.
        Window().ImportTBFromExcelFileToolStripMenuItem.PerformClick()
        Dim frm = MyProject.Forms.FrmImportTB
        ' The path is queued before Get File is clicked; the click takes its answer from
        ' Ui.Inputs, so reversing these two steps would leave the prompt with no answer.
        Ui.Inputs.Enqueue(file)
        frm.ToolStripButton1.PerformClick()
        ' The form is returned still open, so callers can press its other buttons.
        Return frm
    End Function

    ''' <summary>
    ''' Period 2 with last month's figures set shows how year-to-date balances become movements:
    ''' income 4000 has -100 in period 1 and -250 on the sheet, giving -150 for period 2, while
    ''' balance-sheet 1200 keeps 500 as it stands.
    ''' </summary>
    <Fact>
    Public Sub TbImport_AddsAccountsTakesMovementsFromYtdAndListsUnmatchedRows()
        Dim dir = NewData()
        Exec(Company(dir), "UPDATE PER SET Period = 2")
        NL(dir, "4000", "INC", -100)
        NL(dir, "1200", "BCA", 300)
        NL(dir, "5000", "COS", 10)
        Dim f = Book(dir, "TB.xlsx", "4000|Sales|001FCT|Sales|INC|||||-250", "1200|Debtors|001FCT|Debtors|BCA|||||500",
                     "4100|Other sales|001FCT|Sales|INC|||||-30", "2100|Accruals|001FCT|||||||-20", "5000|Costs|001fct|Costs|COS|||||40")
        Ui.Run(Sub()
                   Start(dir)
                   Dim frm = ImportTB(f)
                   Assert.Equal(f, frm.ToolStripTextBox1.Text)
                   frm.ToolStripButton2.PerformClick()
                   Dim sh = frm.ss.ActiveSheet
                   ' Three rows are listed: the added 4100, the untyped 2100 and 5000, whose
                   ' lower-case cost centre "001fct" does not match.
                   Assert.Equal(3, sh.Rows.Count)
                   Assert.Equal({"4100", "Account Added From TB file"}, {sh.Cells(0, 0).Text, sh.Cells(0, 5).Text})
                   ' A row with a blank TYPE is given BWC, with ACCTGP0 "Other Creditors".
                   Assert.Equal({"2100", "BWC", "Other Creditors"}, {sh.Cells(1, 0).Text, sh.Cells(1, 3).Text, sh.Cells(1, 4).Text})
                   Assert.Equal({"5000", "001fct"}, {sh.Cells(2, 0).Text, sh.Cells(2, 2).Text})
               End Sub)
        Assert.Contains("The TB for Company 001FCT ; period 2  has been imported", Ui.Said())
        ' The same movement is expected in both CYFCT_2 and CYIMP_1.
        Assert.Equal("-150.0|-150.0", Row(dir, "4000", "CYFCT_2||'|'||CYIMP_1"))
        Assert.Equal("500.0|500.0", Row(dir, "1200", "CYFCT_2||'|'||CYIMP_1"))
        ' The new account shows the sheet's group "Sales" in Sect and 999 in ACCTGP, with -30 as
        ' its period 2 value.
        Assert.Equal("Other sales|INC|Sales|999|-30.0", Row(dir, "4100", "ACCTName||'|'||TYPE||'|'||Sect||'|'||ACCTGP||'|'||CYFCT_2"))
        Assert.Equal("BWC|Other Creditors|0|-20.0", Row(dir, "2100", "TYPE||'|'||ACCTGP0||'|'||Sect||'|'||CYFCT_2"))
    End Sub

    ''' <summary>
    ''' One bad balance, "n/a", should stop the whole import, so the valid 4000 row must not be
    ''' written either.
    ''' </summary>
    <Fact>
    Public Sub TbImport_RefusesASheetWithANonNumericBalance()
        Dim dir = NewData()
        Exec(Company(dir), "UPDATE PER SET Period = 1")
        NL(dir, "4000", "INC", -5)
        Dim f = Book(dir, "TB.xlsx", "4000|Sales|001FCT|Sales|INC|||||-250", "4100|Other|001FCT|Sales|INC|||||n/a")
        Ui.Run(Sub()
                   Start(dir)
                   ImportTB(f).ToolStripButton2.PerformClick()
               End Sub)
        Assert.Contains("BALANCE in your TB speadsheet range has data in it that is blank or is not numeric", Ui.Said())
        ' 4000 keeps its -5, and the count of 1 shows that 4100 was not added.
        Assert.Equal("-5.0|1", Row(dir, "4000", "CYFCT_1||'|'||(SELECT count(*) FROM NL)"))
    End Sub

    ''' <summary>
    ''' Only ACCT and BALANCE are filled. At period 3, income 4000 gets -500 less the -200 already
    ''' in periods 1 and 2, which is -300. Balance-sheet 1200 takes 450 as it stands, and 8000,
    ''' which is not in NL, is listed.
    ''' </summary>
    <Fact>
    Public Sub QuickImport_WritesTheCompanysBalancesAndListsUnmatchedRows()
        Dim dir = NewData()
        Exec(Company(dir), "UPDATE PER SET Period = 3")
        NL(dir, "4000", "INC", -100, -100)
        NL(dir, "1200", "BCA", 300, 300, 300)
        Dim f = Book(dir, "Q.xlsx", "4000|||||||||-500", "1200|||||||||450", "8000|||||||||7")
        Ui.Run(Sub()
                   Start(dir)
                   Dim frm = ImportTB(f)
                   frm.ToolStripButton3.PerformClick()
                   Assert.Equal(1, frm.ss.ActiveSheet.Rows.Count)
                   ' Column 9 of the list shows the unmatched row's balance.
                   Assert.Equal({"8000", "7"}, {frm.ss.ActiveSheet.Cells(0, 0).Text, frm.ss.ActiveSheet.Cells(0, 9).Text})
               End Sub)
        Assert.Equal("-300.0|450.0", Row(dir, "4000", "CYFCT_3||'|'||(SELECT CYFCT_3 FROM NL WHERE ACCT='1200')"))
    End Sub

    ''' <summary>
    ''' Of 7000 and 1CASH, which are both missing from the sheet, only 7000 has a null ACCTGP0, and
    ''' only 7000 is expected to be deleted.
    ''' </summary>
    <Fact>
    Public Sub SyncCoa_FromTbAddsAndUpdatesAccountsAndDeletesOrphans()
        Dim dir = NewData()
        NL(dir, "4000", "INC")
        NL(dir, "7000", "OVH")
        NL(dir, "1CASH", "BCA")
        Exec(Company(dir), "UPDATE NL SET ACCTGP0 = NULL WHERE ACCT = '7000'")
        Dim f = Book(dir, "COA.xlsx", "4000|Sales UK|001FCT|Sales|INC", "5000|Materials|001FCT|Direct costs|COS")
        Ui.Run(Sub()
                   Start(dir)
                   Dim frm = ImportTB(f)
                   ' "TB" selects the named range as the source, rather than the whole sheet or
                   ' the NL range.
                   frm.ComboBox1.Text = "TB"
                   frm.CheckBox5.Checked = True
                   frm.Button2.PerformClick()
                   Dim sh = frm.ss.ActiveSheet
                   Assert.Equal({"7000", "Orphaned ACCT Deleted"}, {sh.Cells(0, 0).Text, sh.Cells(0, 6).Text})
                   ' The added account sits in list row 2; list row 1 is not checked.
                   Assert.Equal({"5000", "Account Added"}, {sh.Cells(2, 0).Text, sh.Cells(2, 6).Text})
               End Sub)
        Assert.Contains("The Accounts in COA have been sync'd with your spreadsheet", Ui.Said())
        Assert.Equal("Sales UK|Sales|INC", Row(dir, "4000", "ACCTName||'|'||ACCTGP0||'|'||TYPE"))
        ' Sect "Cost of Sales" is not on the sheet; it is expected to come from the type COS.
        Assert.Equal("Materials|Direct costs|COS|Cost of Sales", Row(dir, "5000", "ACCTName||'|'||ACCTGP0||'|'||TYPE||'|'||Sect"))
        Assert.Null(Row(dir, "7000", "ACCT"))
        Assert.Equal("1CASH", Row(dir, "1CASH", "ACCT"))
        ' Over the cost centres 001___, the orphan 4000 of 001ABC goes and 4000 of 001FCT, on the sheet, stays with its figures.
        Exec(Company(dir), "INSERT INTO NL (ACCT,CC,TYPE) VALUES ('4000','001ABC','INC'); UPDATE NL SET CYFCT_1=100 WHERE ACCT='4000'")
        ' No Start here: the form and program left open by the first Ui.Run are reused, so this
        ' block must follow that one.
        Ui.Run(Sub()
                   Dim frm = MyProject.Forms.FrmImportTB
                   ' The pattern "001___" widens the sync to every six-character cost centre
                   ' starting "001", which brings the 001ABC row into scope.
                   frm.ToolStripComboBox1.Text = "001___"
                   frm.Button2.PerformClick()
               End Sub)
        ' Only 001FCT:100.0 should remain: the orphan 001ABC row is gone, and the row on the sheet
        ' kept its figures.
        Assert.Equal("001FCT:100.0", CStr(Scalar(Company(dir), "SELECT group_concat(CC||':'||CYFCT_1) FROM NL WHERE ACCT='4000'")))
    End Sub

    ''' <summary>
    ''' Two syncs in one run: first the whole Sheet1, whose column K heading "Sect" comes from Book
    ''' because a row has eleven fields; then the NL range, with groups.
    ''' </summary>
    <Fact>
    Public Sub SyncCoa_FromASheetWithSectionsAndFromNlWithGroups()
        Dim dir = NewData()
        NL(dir, "4000", "INC")
        NL(dir, "4010", "INC")
        NL(dir, "7000", "OVH")
        Exec(Company(dir), "UPDATE NL SET ACCTGP0 = 'Sales' WHERE ACCT = '4010'")
        Dim f = Book(dir, "COA.xlsx", "4000|Sales UK|001FCT|Sales|INC|Region A|||||Turnover", "5000|Materials|001FCT|Direct costs|COS||||||Costs")
        Ui.Run(Sub()
                   Start(dir)
                   Dim frm = ImportTB(f)
                   frm.ComboBox1.Text = "Sheet1"
                   frm.CheckBox5.Checked = True
                   ' The first pass needs both CheckBox5 and CheckBox6; the second pass clears
                   ' CheckBox5 and ticks CheckBox4.
                   frm.CheckBox6.Checked = True
                   frm.Button2.PerformClick()
                   frm.ComboBox1.Text = "NL"
                   frm.CheckBox5.Checked = False
                   frm.CheckBox4.Checked = True
                   frm.Button2.PerformClick()
               End Sub)
        Assert.Equal("Materials|Direct costs|COS|Costs", Row(dir, "5000", "ACCTName||'|'||ACCTGP0||'|'||TYPE||'|'||Sect"))
        Assert.Equal("Turnover|Region A", Row(dir, "4000", "Sect||'|'||ACCTGP1"))
        ' 4010 was given ACCTGP0 "Sales", the same as 4000, and ends with 4000's ACCTGP1 "Region
        ' A". 7000 keeps TYPE OVH.
        Assert.Equal("Region A|OVH", Row(dir, "4010", "ACCTGP1||'|'||(SELECT TYPE FROM NL WHERE ACCT='7000')"))
        ' The new sections are expected as Layout rows: Turnover as INC with nTotal "Gross
        ' Profit", and Costs as COS with "Operating Profit".
        Assert.Equal("COS:Operating Profit,INC:Gross Profit", CStr(Scalar(Company(dir), "SELECT group_concat(TYPE||':'||nTotal) FROM Layout WHERE ACCTGP IN ('Turnover','Costs')")))
    End Sub

    <Fact>
    Public Sub DeleteOrphans_KeepsSystemAccountsOtherCompaniesAndAccountsOnTheSheet()
        Dim dir = NewData()
        NL(dir, "4000", "INC")
        NL(dir, "7000", "OVH")
        NL(dir, "1VATIN", "BWC")
        ' The second cost centre's 7100 and the null ACCTGP0 on 7000 set up one account to keep
        ' and one to delete.
        Exec(Company(dir), "INSERT INTO CC (CC,Name) VALUES ('002FCT','Two'); INSERT INTO NL (ACCT,CC,TYPE) VALUES ('7100','002FCT','OVH'); UPDATE NL SET ACCTGP0 = NULL WHERE ACCT = '7000'")
        Dim f = Book(dir, "COA.xlsx", "4000|Sales|001FCT|Sales|INC")
        Ui.Run(Sub()
                   Start(dir)
                   Dim frm = ImportTB(f)
                   frm.ToolStripButton6.PerformClick()
                   ' The deleted 7000 appears in list row 1, with its note in column 5.
                   Assert.Equal({"7000", "Orphaned Acct Deleted"}, {frm.ss.ActiveSheet.Cells(1, 0).Text, frm.ss.ActiveSheet.Cells(1, 5).Text})
               End Sub)
        ' 1VATIN is kept though it is absent from the sheet; 7100 belongs to 002FCT, and 4000 is
        ' on the sheet.
        Assert.Equal({"1VATIN", "4000", "7100"}, {Row(dir, "1VATIN", "ACCT"), Row(dir, "4000", "ACCT"), Row(dir, "7100", "ACCT")})
        Assert.Null(Row(dir, "7000", "ACCT"))
    End Sub

    <Fact>
    Public Sub ExportsAndImportNlByMonth_RoundTripTheLedger()
        Dim dir = NewData()
        ' Period 3 plus an ACCTGP row gives the exports current figures and a group to write into
        ' ACCTGP0.xlsx.
        Exec(Company(dir), "UPDATE PER SET Period = 3; INSERT INTO ACCTGP (TYPE,ACCTGP) VALUES ('INC','Sales')")
        NL(dir, "4000", "INC", -10, -20, -30)
        NL(dir, "1200", "BCA", 150, 170, 170, 170, 170, 170, 170, 170, 170, 170, 170, 170)
        ' LYACT_12 is the prior-year closing balance, so 1200's first month in the export works
        ' out to 150 - 100 = 50.
        Exec(Company(dir), "UPDATE NL SET LYACT_12 = 100 WHERE ACCT='1200'")
        ' Prepending the stub folder makes any external Office program the code starts resolve to
        ' the stub first. ":" is the Unix PATH separator.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(RepoRoot, "stubs", "Office") & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' The stub writes to this log, and the last assertion reads the log to see which file was
        ' opened.
        Environment.SetEnvironmentVariable("EXCEL_LOG", Path.Combine(dir, "excel.log"))
        Dim exported = Path.Combine(dir, "Import", "NLimport.xlsx")
        Ui.Run(Sub()
                   Start(dir)
                   ' The template path fills the file box; the buttons pressed next export to
                   ' their own files in the Import folder.
                   Dim frm = ImportTB(Path.Combine(dir, "Import", "TB-NL.xlsx"))
                   frm.ToolStripButton4.PerformClick()
                   frm.ToolStripButton5.PerformClick()
                   frm.ToolStripButton7.PerformClick()
                   frm.Button4.PerformClick()
               End Sub)
        Using wb As New XLWorkbook(Path.Combine(dir, "Import", "ACCTGP0.xlsx"))
            Assert.Equal("Sales", wb.Worksheet(1).Cell(2, 2).GetString())
        End Using
        Using wb As New XLWorkbook(Path.Combine(dir, "Import", "TBimport.xlsx"))
            ' Rows 2 and 3 of TBimport show 1200 at its period 3 balance of 170 and 4000 at
            ' -10-20-30 = -60. Thousands separators are stripped before comparing.
            Assert.Equal({"1200", "170", "4000", "-60"}, {2, 3}.SelectMany(Function(r) {wb.Worksheet(1).Cell(r, 1).GetString(), wb.Worksheet(1).Cell(r, 6).GetFormattedString().Replace(",", "")}).ToArray())
        End Using
        Using wb As New XLWorkbook(exported)
            Dim sh = wb.Worksheet(1)
            ' Column J holds the "BF" heading and column K the first month, 50 for 1200, which
            ' matches 150 less the prior-year 100.
            Assert.Equal({"BF", "50"}, {sh.Cell(1, 10).GetString(), sh.Cell(2, 11).GetFormattedString()})
            ' This changes 4000's second month to -25; row 4 adds a new account 4100 with -1 in
            ' the first month.
            sh.Cell(3, 12).Value = -25
            sh.Cell(4, 1).Value = "4100" : sh.Cell(4, 3).Value = "001FCT" : sh.Cell(4, 4).Value = "INC" : sh.Cell(4, 11).Value = -1
            wb.Save()
        End Using
        Ui.Run(Sub()
                   ' Starts no new program: this reuses the form from the first Ui.Run, now
                   ' pointed at the edited export.
                   Dim frm = ImportTB(exported)
                   frm.Button1.PerformClick()
                   Assert.Equal({"4100", "Account Added From NL file"}, {frm.ss.ActiveSheet.Cells(0, 0).Text, frm.ss.ActiveSheet.Cells(0, 5).Text})
               End Sub)
        ' Only the edited month changes for 4000.
        Assert.Equal("-10.0|-25.0|-30.0", Row(dir, "4000", "CYFCT_1||'|'||CYFCT_2||'|'||CYFCT_3"))
        ' 1200's monthly movements come back as running balances: 100 + 50 = 150, and the later
        ' months stay at 170.
        Assert.Equal("100.0|150.0|170.0|170.0", Row(dir, "1200", "LYACT_12||'|'||CYFCT_1||'|'||CYFCT_2||'|'||CYFCT_12"))
        Assert.Equal("-1", Row(dir, "4100", "CYFCT_1"))
        Assert.EndsWith("/Import/TB-NL.xlsx", File.ReadAllLines(Path.Combine(dir, "excel.log"))(0))
    End Sub

    ''' <summary>
    ''' Co2.mdb is copied before 4500 is deleted and the figures are set to 1, so the other company
    ''' file keeps the original -200, -400, -100 and 8 to translate.
    ''' </summary>
    <Fact>
    Public Sub FxImport_SavesRatesAndNamesAndTranslatesAnotherCompanyFile()
        Dim dir = NewData()
        NL(dir, "4000", "INC", -200, -400)
        NL(dir, "4500", "INC", -100)
        NL(dir, "S100", "STA", 8)
        File.Copy(Company(dir), Path.Combine(dir, "dbase", "Co2.mdb"))
        Exec(Company(dir), "DELETE FROM NL WHERE ACCT='4500'; UPDATE NL SET CYFCT_1 = 1, CYFCT_2 = 1")
        Ui.Run(Sub()
                   Start(dir)
                   Window().FXImportToolStripMenuItem.PerformClick()
                   Dim frm = MyProject.Forms.FrmImportFX
                   Assert.Equal({"CYFCT", "PL", "1.0000"}, {frm.ss.ActiveSheet.Cells(0, 2).Text, frm.ss.ActiveSheet.Cells(0, 3).Text, frm.ss.ActiveSheet.Cells(0, 4).Text})
                   ' Sets the first grid row (CYFCT, PL) to a rate of 1.25. ToolStripButton2 then
                   ' saves it, and ss1 names the currency.
                   Edit(frm.ss, 0, 4, "1.25")
                   frm.ToolStripButton2.PerformClick()
                   Edit(frm.ss1, 0, 1, "Euro")
                   frm.ToolStripComboBox3.Text = "Co2.mdb"
                   ' Ticking the row selects which rate set the translation uses.
                   frm.ss.ActiveSheet.Cells(0, 0).Value = True
                   frm.ToolStripButton3.PerformClick()
                   ' 4500 is in Co2.mdb but not in the company, so it is added; its note is in ss1
                   ' column 22.
                   Assert.Equal({"4500", "Missing Account Added"}, {frm.ss1.ActiveSheet.Cells(1, 0).Text, frm.ss1.ActiveSheet.Cells(1, 22).Text})
               End Sub)
        Assert.Equal("1.25|1.0|Euro", CStr(Scalar(Company(dir), "SELECT Per1||'|'||Per2||'|'||CurrName FROM FX WHERE TS='CYFCT' AND Sect='PL'")))
        ' Only the PL row changed; the BS rate stays 1.0.
        Assert.Equal(1.0, CDbl(Scalar(Company(dir), "SELECT Per1 FROM FX WHERE TS='CYFCT' AND Sect='BS'")))
        ' -200 / 1.25 = -160 for period 1. Period 2 stays -400 because Per2 is still 1.0.
        Assert.Equal("-160.0|-400.0", Row(dir, "4000", "CYFCT_1||'|'||CYFCT_2"))
        Assert.Equal("-80.0|INC", Row(dir, "4500", "CYFCT_1||'|'||TYPE"))
        ' The STA account S100 is divided by the PL rate: 8 / 1.25 = 6.4.
        Assert.Equal("6.4", Row(dir, "S100", "CYFCT_1"))
    End Sub

    <Fact>
    Public Sub FxMdbAndCopyCc_SplitOffAndBringBackOneCompany()
        Dim dir = NewData()
        NL(dir, "4000", "INC", -200)
        ' The 002FCT account must stay out of the 001FCT split and survive the copy back.
        Exec(Company(dir), "INSERT INTO CC (CC,Name) VALUES ('002FCT','Two'); INSERT INTO NL (ACCT,CC,TYPE) VALUES ('7100','002FCT','OVH')")
        Ui.Run(Sub()
                   Start(dir)
                   Window().FXImportToolStripMenuItem.PerformClick()
                   MyProject.Forms.FrmImportFX.ToolStripButton4.PerformClick()
               End Sub)
        Dim fx = Path.Combine(dir, "dbase", "001FCTfx.mdb")
        ' The new file holds only 001FCT's accounts, so 7100 is absent.
        Assert.Equal("4000", CStr(Scalar(fx, "SELECT group_concat(ACCT) FROM NL")))
        Exec(fx, "UPDATE NL SET CYFCT_1 = -300; INSERT INTO NL (ACCT,CC,TYPE) VALUES ('4100','001FCT','INC')")
        ' 4200 is added to the company only, so the last check shows whether the 001FCT rows are
        ' replaced from the file.
        Exec(Company(dir), "INSERT INTO NL (ACCT,CC,TYPE) VALUES ('4200','001FCT','INC')")
        Ui.Run(Sub()
                   Window().FXImportToolStripMenuItem.PerformClick()
                   Dim frm = MyProject.Forms.FrmImportFX
                   frm.ToolStripComboBox3.Text = "001FCTfx.mdb"
                   frm.ToolStripButton5.PerformClick()
               End Sub)
        Assert.Contains("Fx database created for CC: 001FCT", Ui.Said())
        Assert.Contains("001FCT CC from 001FCTfx.mdb added to database", Ui.Said())
        ' 001FCT now matches the fx file (4000 at -300, plus the new 4100), 4200 is gone, and
        ' 002FCT's 7100 is untouched.
        Assert.Equal("4000:-300.0,4100:0.0,7100:0.0", CStr(Scalar(Company(dir), "SELECT group_concat(ACCT||':'||CYFCT_1) FROM (SELECT * FROM NL ORDER BY ACCT)")))
    End Sub

    <Fact>
    Public Sub DimsImport_SavesTheCardAndImportsAccountsCentresAndPeriodValues()
        Dim dir = NewData()
        ' The card for '001___' gives server, database, user and a category-code index of 1. That
        ' index points at NCATEGORYCODE1, whose value 'FCT' completes the cost centre as 001FCT.
        Exec(Company(dir), "UPDATE PER SET Period = 2; INSERT INTO CC (CC,Name,myserver,dbase,userid,ncategorycode,Pwd,SingleCC) VALUES ('001___','Co','dims01','Dims','sa',1,'1','-')")
        NL(dir, "4000", "INC", 5, 5)
        NL(dir, "9999", "OVH", 3)
        Exec(Company(dir), "INSERT INTO NL (ACCT,CC,TYPE,ACCTName) VALUES ('4000','002FCT','INC','Sales Two')")
        Exec(Dims(dir), "INSERT INTO NL_ACCOUNTS (NCODE,NNAME,NCATEGORYCODE1,NMAJORHEADCODE,NOPENBALYEAR,NTURNOVER_C1,NTURNOVER_C2,NTYPE) VALUES " &
             "('4000','Sales UK','FCT',1,0,-100,-120,''), ('1100','Debtors','FCT',8,1000,50,25,'D'); INSERT INTO NL_CATEGORY (NL_CAT_CODE1,NL_CATEGORYNAME) VALUES ('FCT','Forecasting')")
        Ui.Run(Sub()
                   Start(dir)
                   Window().ImportFromDimensionsToolStripMenuItem.PerformClick()
                   Dim frm = MyProject.Forms.FrmImportDims
                   Assert.Equal({"001___", "dims01", "Dims", "sa", "1"}, {frm.TextBox2.Text, frm.TextBox4.Text, frm.TextBox5.Text, frm.TextBox6.Text, frm.ComboBox6.Text})
                   frm.TextBox3.Text = "Company 1"
                   ' ToolStripButton3 saves the renamed card before the password is typed and the
                   ' import is run.
                   frm.ToolStripButton3.PerformClick()
                   frm.TextBox1.Text = "secret"
                   frm.CheckBox3.Checked = True
                   frm.CheckBox6.Checked = True
                   frm.Button1.PerformClick()
                   Dim sh = frm.ss.ActiveSheet
                   ' 1100 is new to the company: its cost centre comes from its category and its
                   ' type is BSL.
                   Assert.Equal({"1100", "001FCT", "BSL"}, {sh.Cells(0, 0).Text, sh.Cells(0, 2).Text, sh.Cells(0, 4).Text})
                   Assert.Equal({"9999", "Orphan Account Removed"}, {sh.Cells(1, 0).Text, sh.Cells(1, 5).Text})
               End Sub)
        Assert.Contains("The TB movements by period to period 2 has been imported for the CCs", Ui.Said())
        Assert.Equal("Company 1", CStr(Scalar(Company(dir), "SELECT Name FROM CC WHERE CC='001___'")))
        ' The cost centre created by the import gets the placeholder name "Please Amend".
        Assert.Equal("Please Amend", CStr(Scalar(Company(dir), "SELECT Name FROM CC WHERE CC='001FCT'")))
        Assert.Equal("Sales UK|-100.0|-120.0", Row(dir, "4000", "ACCTName||'|'||CYFCT_1||'|'||CYFCT_2"))
        ' Balance-sheet 1100 accumulates: opening 1000 + 50 = 1050, then + 25 = 1075. Its group is
        ' the category name.
        Assert.Equal("001FCT|Forecasting|1050.0|1075.0", Row(dir, "1100", "CC||'|'||ACCTGP0||'|'||CYFCT_1||'|'||CYFCT_2"))
        Assert.Null(Row(dir, "9999", "ACCT"))
        ' 4000 under 002FCT is outside the 001 pattern and stays exactly once.
        Assert.Equal(1L, Scalar(Company(dir), "SELECT COUNT(*) FROM NL WHERE ACCT='4000' AND CC='002FCT'"))
    End Sub

    <Fact>
    Public Sub DimsViewDataAndFindServers_ShowTheDatabase()
        Dim dir = NewData()
        Exec(Company(dir), "INSERT INTO CC (CC,Name,myserver,dbase,userid) VALUES ('001___','Co','dims01','Dims','sa')")
        ' 4900 is flagged N_DO_NOT_USE, so the view is expected to list only 4000.
        Exec(Dims(dir), "INSERT INTO NL_ACCOUNTS (NCODE,NNAME,N_DO_NOT_USE) VALUES ('4000','Sales',0), ('4900','Old',1)")
        Ui.Run(Sub()
                   Start(dir)
                   Window().ImportFromDimensionsToolStripMenuItem.PerformClick()
                   Dim frm = MyProject.Forms.FrmImportDims
                   frm.TextBox1.Text = "secret"
                   frm.Button6.PerformClick()
                   Assert.Equal({"NCODE", "4000", "1"}, {frm.ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text, frm.ss.ActiveSheet.Cells(0, 0).Text, CStr(frm.ss.ActiveSheet.Rows.Count)})
                   frm.ToolStripButton4.PerformClick()
                   ' The first item is a prompt, so the one server found sits at index 1.
                   Assert.Equal({"Select Server:", Environment.MachineName & "\"}, frm.ToolStripComboBox1.Items.Cast(Of String).ToArray())
                   frm.ToolStripComboBox1.SelectedIndex = 1
                   Assert.Equal(Environment.MachineName & "\", frm.TextBox4.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SageImport_WritesMovementsAndBalancesAndAddsAccounts()
        Dim dir = NewData()
        ' Period 2 limits the import; 4000's preset 9s show that earlier figures are replaced, not
        ' added to.
        Exec(Company(dir), "UPDATE PER SET Period = 2")
        NL(dir, "4000", "INC", 9, 9)
        NL(dir, "1200", "BCA")
        Sage(dir, "4000|2026-01-10|-100|Sales", "4000|2026-02-05|-50|Sales", "4000|2026-03-01|-70|Sales", "1200|2025-12-31|200|Debtors",
             "1200|2026-02-01|30|Debtors", "7500|2026-01-15|20|Travel")
        Ui.Run(Sub()
                   Start(dir)
                   Window().ImportFromSage50ToolStripMenuItem.PerformClick()
                   Dim frm = MyProject.Forms.FrmImportSage
                   Ui.Inputs.Enqueue("manager")
                   ' The queued text answers the prompt this button raises.
                   frm.ToolStripButton1.PerformClick()
                   Assert.Equal({"7500", "Travel", "OVH", "Account Added From Sage"}, Enumerable.Range(0, 4).Select(Function(c) frm.ss.ActiveSheet.Cells(0, c).Text).ToArray())
               End Sub)
        ' The period 3 journal line is beyond the current period, so CYFCT_3 is 0.
        Assert.Equal("-100.0|-50.0|0.0", Row(dir, "4000", "CYFCT_1||'|'||CYFCT_2||'|'||CYFCT_3"))
        ' The line dated in the prior year is 1200's opening 200; 200 + 30 gives 230 for period 2.
        Assert.Equal("200.0|230.0", Row(dir, "1200", "CYFCT_1||'|'||CYFCT_2"))
        ' 7500 has no NL row, so it is added as OVH with its first-period 20.
        Assert.Equal("20.0|0.0", Row(dir, "7500", "CYFCT_1||'|'||CYFCT_2"))
    End Sub

    <Fact>
    Public Sub Drills_ListTheAccountsSageAndDimensionsTransactions()
        Dim dir = NewData()
        Exec(Company(dir), "UPDATE PER SET Period = 2; INSERT INTO CC (CC,Name,myserver,dbase,userid) VALUES ('001___','Co','dims01','Dims','sa')")
        ' CYFCT_2 of 40 equals the two period 2 journal lines, 15 + 25, so the drill totals can be
        ' checked against the ledger.
        NL(dir, "7000", "OVE", 10, 40)
        Sage(dir, "7000|2026-01-31|10|Jan wages", "7000|2026-02-01|15|Feb wages", "7000|2026-02-28|25|Feb bonus", "7000|2025-02-10|99|Last year")
        Exec(Dims(dir), "INSERT INTO SL_PL_NL_DETAIL (DET_DESCRIPTION,DET_NETT,DET_NOMINALDR,DET_LEDGER,DET_TYPE,DET_PERIODNUMBR,DET_YEAR) VALUES " &
             "('Wages',15,'7000','NL','JNL',2,'C'), ('Agency',25,'7000','PL','INV',2,'C'), ('Jan',10,'7000','NL','JNL',1,'C')")
        Ui.Run(Sub()
                   Start(dir)
                   Window().EmploymentAccountsToolStripMenuItem.PerformClick()
                   Ui.Inputs.Enqueue("manager")
                   MyProject.Forms.FrmFcastDrill.ToolStripButton1.PerformClick()
                   Dim sh = MyProject.Forms.FrmSageDrill.ss.ActiveSheet
                   ' Only the period 2 lines of the current year are listed; the prior-year line
                   ' of 99 and the first-period line are left out.
                   Assert.Equal({"Feb wages", "Feb bonus", "Total:", "40"}, {sh.Cells(0, 8).Text, sh.Cells(1, 8).Text, sh.Cells(2, 8).Text, CStr(sh.Cells(2, 9).Value)})
                   MyProject.Forms.FrmSageDrill.ToolStripComboBox1.SelectedIndex = 0
                   Assert.Equal(4, MyProject.Forms.FrmSageDrill.ss.ActiveSheet.Rows.Count)
                   MyProject.Forms.FrmSageDrill.ToolStripButton2.PerformClick()
                   ' Queued before the Dimensions drill, so its prompt takes this answer.
                   Ui.Inputs.Enqueue("secret")
                   MyProject.Forms.FrmFcastDrill.ToolStripButton2.PerformClick()
                   sh = MyProject.Forms.FrmDimDrill.SS.ActiveSheet
                   ' Only rows with DET_PERIODNUMBR 2 are listed, so the period 1 'Jan' row is
                   ' left out, and the total 40 matches CYFCT_2.
                   Assert.Equal({"Wages", "Agency", "Total:", "40"}, {sh.Cells(0, 6).Text, sh.Cells(1, 6).Text, sh.Cells(2, 6).Text, CStr(sh.Cells(2, 7).Value)})
               End Sub)
        ' No message boxes should appear anywhere in the drill run.
        Assert.Equal("", Ui.Said())
    End Sub
End Class
