' Drives the main window's menus and the administration forms the way a user would, through the
' program's default form instances. Each test builds fresh data with NewData and seeds rows with
' the NL helper or raw SQL through Exec. It then runs its clicks and edits inside Ui.Run, after
' Start has opened the company. Results are checked afterwards in the company file through Scalar
' and Count, and in the messages the program showed through Ui.Said and Ui.Messages. Answers to
' prompts and input boxes are queued on Ui.Answers and Ui.Inputs before the click that asks for
' them.
Imports System.IO
Imports System.Reflection
Imports FarPoint.Win.Spread
Imports _peldeRen.My

''' <summary>The main window and administration, through MDIParent1's menus and the admin forms.</summary>
Public Class AdminTests

    ' An NL row: ACCT, CC, TYPE, ACCTGP2 (department); ACCTName is ACCT & " name", ACCTGP0 TYPE & "GP".
    Private Shared Sub NL(dir As String, acct As String, cc As String, typ As String, Optional dept As String = Nothing)
        ' ACCTGP2 is written as NULL when no department is given, and Sect is always '0', so a row
        ' belongs to no department unless the caller names one.
        Exec(Company(dir), "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP0,ACCTGP2,Sect) VALUES (?,?,?,?,?,?,'0')",
             acct, cc, typ, acct & " name", typ & "GP", If(dept, CObj(DBNull.Value)))
    End Sub

    ''' <summary>
    ''' The caller supplies everything after FROM, so a table name may carry its own WHERE clause,
    ''' as in Count(dir, "NL WHERE ..."); the versioning test counts tables through sqlite_master
    ''' the same way.
    ''' </summary>
    Private Shared Function Count(dir As String, sql As String) As Long
        Return CLng(Scalar(Company(dir), "SELECT count(*) FROM " & sql))
    End Function


    ''' <summary>
    ''' NL1 is a copy of NL whose account names all read Budget sales, and the TBL row names version
    ''' 1 Budget. Item 1 of the version drop-down is that version, with item 0 Main as the
    ''' versioning test shows. Picking it must set VER to 1, switch the status line to the NL1, VOL1
    ''' and EMP1 tables, and reload the open chart of accounts from NL1 rather than close it.
    ''' </summary>
    <Fact>
    Public Sub VersionDropDown_ReopensTheActiveScreenOnThatVersion()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC")
        Exec(Company(dir), "CREATE TABLE NL1 AS SELECT * FROM NL; UPDATE NL1 SET ACCTName='Budget sales'; INSERT INTO TBL VALUES (1,'Budget')")
        Ui.Run(Sub()
                   Start(dir)
                   Window().COAToolStripMenuItem.PerformClick()
                   Window().ToolStripDropDownButton2.DropDownItems(1).PerformClick()
                   Assert.Equal("1", _peldeRen.Main.VER)
                   Assert.EndsWith("Co1.mdb NL1; VOL1; EMP1", Window().ToolStripStatusLabel1.Text)
                   Assert.Same(MyProject.Forms.FrmCOA, Window().ActiveMdiChild)
                   Assert.Equal("Budget sales", MyProject.Forms.FrmCOA.ss.ActiveSheet.Cells(0, 2).Text)
               End Sub)
        Assert.Contains("The live version is now 1: Budget", Ui.Said())
    End Sub

    <Fact>
    Public Sub BackupAndRestore_CopyTheCompanyFileBothWays()
        ' The first Restore runs before any backup exists and only reports that. The backup keeps
        ' the typed description cut to its first 20 characters, "Before the year end " with its
        ' trailing space, in a dated copy beside Co1bak.mdb. With ordinal sorting the '-' after
        ' Co1 sorts before 'b', which fixes which name is names(0).
        Dim dir = NewData(), backup = Path.Combine(dir, "dbase", "backup")
        Ui.Run(Sub()
                   Start(dir)
                   Window().RestoreToolStripMenuItem.PerformClick()
                   Ui.Inputs.Enqueue("Before the year end close")
                   Window().BackupToolStripMenuItem.PerformClick()
               End Sub)
        Dim names = Directory.GetFiles(backup).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
        Assert.Equal(2, names.Length)
        Assert.Matches("^Co1-bak-.+-Before the year end \.mdb$", names(0))
        Assert.Equal("Co1bak.mdb", names(1))
        ' Period is changed only in the live file, so finding it back at 0 after the restore shows
        ' Co1bak.mdb was copied over it; the test then reopens the company through the selector's
        ' Button1.
        Exec(Company(dir), "UPDATE PER SET Period = 7")
        Ui.Run(Sub()
                   Window().RestoreToolStripMenuItem.PerformClick()
                   MyProject.Forms.FrmCoSelector.Button1.PerformClick()
                   ' With Period 0 the label reads Forecast Mode, where the change-company test
                   ' sees a month, Apr,2026, for Period 4.
                   Assert.Equal("Forecast Mode", Window().ToolStripLabel1.Text)
               End Sub)
        Assert.Equal(0L, CLng(Scalar(Company(dir), "SELECT Period FROM PER")))
        Assert.Matches("No previous backup file to restore.*Backup complete.*Previous backup file restored", Ui.Said())
    End Sub

    <Fact>
    Public Sub Compact_ReplacesTheCompanyFileWithItsCompactedCopy()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC")
        Ui.Run(Sub()
                   Start(dir)
                   Window().CompactDatabaseToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Contains("Your database has been compacted", Ui.Said())
        ' No DB2.mdb is left in dbase, and the one seeded NL row is still in the company file
        ' after it was replaced by its compacted copy.
        Assert.False(File.Exists(Path.Combine(dir, "dbase", "DB2.mdb")))
        Assert.Equal(1L, Count(dir, "NL"))
    End Sub

    <Fact>
    Public Sub ChangeCompany_OpensTheChosenCompany()
        ' Co2.mdb starts as a copy of Co1 that differs only in its Period of 4, so the month label
        ' Apr,2026 together with Co2.mdb in the status line shows the window reloaded from the
        ' chosen file.
        Dim dir = NewData(), co2 = Path.Combine(dir, "dbase", "Co2.mdb")
        File.Copy(Company(dir), co2)
        Exec(co2, "UPDATE PER SET Period = 4")
        Ui.Run(Sub()
                   Start(dir)
                   Window().ChangeCoToolStripMenuItem.PerformClick()
                   Dim sel = MyProject.Forms.FrmCoSelector
                   Assert.Same(Window(), sel.MdiParent)
                   sel.ListBox1.SelectedItem = "Co2.mdb"
                   sel.Button1.PerformClick()
                   Assert.True(Window().Visible)
                   Assert.Equal("Apr,2026", Window().ToolStripLabel1.Text)
                   Assert.Contains("Co2.mdb", Window().ToolStripStatusLabel1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Register_RefusesABadKeyAndLeavesTheLicence()
        ' The licence row of quabeRix.mdb is read as one string of Test, Pwd, SN and Installdate
        ' joined by ||, so a single comparison after the run shows that none of the four changed.
        Dim dir = NewData(), lic = Path.Combine(dir, "quabeRix.mdb"), row = "SELECT Test||Pwd||SN||Installdate FROM Ass"
        Dim before = Scalar(lic, row)
        Ui.Run(Sub()
                   Start(dir)
                   Window().RegisterToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmRegister
                   ' A dashed key and a short key are both refused: each gives its own Incorrect
                   ' key message, two in all, and Register keeps RegN.
                   For Each key In {"P-0000-0000-0000", "P12"}
                       f.TextBox2.Text = key
                       f.Button2.PerformClick()
                   Next
                   Assert.True(Window().Visible)
                   Assert.Equal("RegN", _peldeRen.Main.Register)
               End Sub)
        Assert.Equal(2, Ui.Messages.Where(Function(m) m.Contains("Incorrect key")).Count())
        Assert.Equal(before, Scalar(lic, row))
    End Sub

    <Fact>
    Public Sub Help_ContentsIndexAndSearchRunToTheHelpViewer()
        Dim dir = NewData()
        Ui.Run(Sub()
                   Start(dir)
                   Window().ContentsToolStripMenuItem.PerformClick()
                   Window().IndexToolStripMenuItem.PerformClick()
                   Ui.Inputs.Enqueue("Departments")
                   Window().SearchToolStripMenuItem.PerformClick()
                   Assert.True(Window().Visible)
               End Sub)
        ' An empty Ui.Said means none of the three help commands, the search for Departments
        ' included, showed a message.
        Assert.Equal("", Ui.Said())
    End Sub

    <Fact>
    Public Sub Exit_FromMenuAndToolbarClosesTheProgram()
        Dim dir = NewData()
        ' Counts only open forms from the program's own assembly, so forms of the test host do not
        ' count.
        Dim open = Function() Application.OpenForms.Cast(Of Form).Count(Function(f) f.GetType().Assembly Is GetType(_peldeRen.Main).Assembly)
        ' Both ways out are tried from a fresh Start; the count is taken in a second Ui.Run, after
        ' the one that clicked has returned.
        For Each item In {"menu", "toolbar"}
            Ui.Run(Sub()
                       Start(dir)
                       If item = "menu" Then Window().ExitToolStripMenuItem.PerformClick() Else Window().ToolStripButton10.PerformClick()
                   End Sub)
            Ui.Run(Sub() Assert.Equal(0, open()))
        Next
    End Sub
    <Fact>
    Public Sub Setup_SavesACompanySetting()
        Dim dir = NewData()
        Ui.Run(Sub()
                   Start(dir)
                   Window().SetupToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmCoDetails, sh = f.ss.ActiveSheet
                   ' First finds the settings row whose column 0 is VATPC and throws if there is
                   ' none, which fails the test; column 1 holds the value, and ToolStripButton1
                   ' saves it to Ass.VATPC.
                   sh.Cells(Enumerable.Range(0, sh.Rows.Count).First(Function(r) sh.Cells(r, 0).Text = "VATPC"), 1).Text = "17.5"
                   f.ToolStripButton1.PerformClick()
               End Sub)
        Assert.Equal(17.5, CDbl(Scalar(Company(dir), "SELECT VATPC FROM Ass")))
    End Sub

    <Fact>
    Public Sub CompaniesLayoutAndUsers_AddARowAndSaveIt()
        Dim dir = NewData()
        Ui.Run(Sub()
                   Start(dir)
                   Window().CompaniesToolStripMenuItem.PerformClick()
                   Dim cc = MyProject.Forms.FrmCC, sh = cc.ss.ActiveSheet
                   ' ToolStripButton2 appends a row, so the last row is the new one; the layout
                   ' and users grids are filled the same way.
                   cc.ToolStripButton2.PerformClick()
                   sh.Cells(sh.Rows.Count - 1, 0).Text = "002NEW"
                   sh.Cells(sh.Rows.Count - 1, 1).Text = "New Co"
                   cc.ToolStripButton1.PerformClick()
                   Window().PLLayoutToolStripMenuItem.PerformClick()
                   Dim lay = MyProject.Forms.FrmLayout
                   lay.ToolStripButton2.PerformClick()
                   For Each c In {0, 1, 2, 3}
                       lay.ss.ActiveSheet.Cells(lay.ss.ActiveSheet.Rows.Count - 1, c).Text = {"5", "INC", "Sales", "Gross Profit"}(c)
                   Next
                   lay.ToolStripButton1.PerformClick()
                   Window().RestrictedUserToolStripMenuItem.PerformClick()
                   Dim u = MyProject.Forms.FrmUser, us = u.ss.ActiveSheet
                   u.ToolStripButton2.PerformClick()
                   ' The Users table starts empty, so the added row is row 0; the False in column
                   ' 2 is stored as Access 0 and the True in column 3 as Payroll -1, which the
                   ' last assertion checks.
                   us.Cells(0, 1).Text = "CLERK"
                   us.Cells(0, 2).Text = "False"
                   us.Cells(0, 3).Text = "True"
                   u.ToolStripButton1.PerformClick()
               End Sub)
        Assert.Equal("New Co", Scalar(Company(dir), "SELECT Name FROM CC WHERE CC='002NEW'"))
        Assert.Equal(1L, Count(dir, "LAYOUT WHERE ACCTGP='Sales' AND nTOTAL='Gross Profit'"))
        Assert.Equal(1L, Count(dir, "Users WHERE Userid='CLERK' AND Access=0 AND Payroll=-1"))
    End Sub

    <Fact>
    Public Sub FAMatrix_SavesDepreciationSettings()
        Dim dir = NewData()
        NL(dir, "0030", "001FCT", "BFA")
        NL(dir, "0031", "001FCT", "BDE")
        NL(dir, "8000", "001FCT", "DEP")
        ' Asset 0030 carries a brought-forward cost of 1200; row 0 of the matrix points it at 0031
        ' (type BDE) and 8000 (type DEP) at 25 percent straight line.
        Exec(Company(dir), "UPDATE NL SET Meth3='0', LYACT_12=1200 WHERE ACCT='0030'")
        Ui.Run(Sub()
                   Start(dir)
                   Window().FAMatrixToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmFAMatrix
                   f.ss.ActiveSheet.Cells(0, 3).Text = "0031"
                   f.ss.ActiveSheet.Cells(0, 4).Text = "8000"
                   f.ss.ActiveSheet.Cells(0, 5).Text = "Straight Line"
                   f.ss.ActiveSheet.Cells(0, 6).Text = "25"
                   f.ToolStripButton2.PerformClick()
               End Sub)
        ' Meth1 and Meth2 of 0030 keep the method and rate. Worked through, 1200 at 25% a year is
        ' 300, or 25 a month, so 8000 shows 25 in months 1 and 2 while 0031 builds up as -25 then
        ' -50.
        Assert.Equal(1L, Count(dir, "NL WHERE ACCT='0030' AND Meth1='Straight Line' AND Meth2='25'"))
        ' Saved on all companies (______): the recalculation runs for the rows' company, 001FCT.
        Assert.Equal("25.0|25.0|-25.0|-50.0", CStr(Scalar(Company(dir), "SELECT (SELECT CYFCT_1||'|'||CYFCT_2 FROM NL WHERE ACCT='8000')||'|'||CYFCT_1||'|'||CYFCT_2 FROM NL WHERE ACCT='0031'")))
    End Sub

    <Fact>
    Public Sub CopyZeroTS_CopiesASeriesForACompany()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC")
        ' Only months 1 and 12 are set, so the copy is checked at both ends of the year.
        Exec(Company(dir), "UPDATE NL SET CYFCT_1=-100, CYFCT_12=-50")
        Ui.Run(Sub()
                   Start(dir)
                   Window().CopyZeroTSToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmCopyTS
                   ' The company combo is set through SelectedValue, the CC code, while the target
                   ' series combo is set by its item text.
                   f.ToolStripComboBox1.ComboBox.SelectedValue = "001FCT"
                   f.ToolStripComboBox3.SelectedItem = "CYBUD"
                   f.ToolStripButton1.PerformClick()
               End Sub)
        Assert.Equal(1L, Count(dir, "NL WHERE CYBUD_1=-100 AND CYBUD_12=-50"))
        Assert.Contains("Copy CYFCT to CYBUD: 1 accounts updated", Ui.Said())
    End Sub

    <Fact>
    Public Sub COAUtilities_RemoveDuplicatesThenFindAndReplaceSaved()
        Dim dir = NewData()
        ' Three rows, two of them the same 4000 account. Removing duplicates leaves two, and
        ' replacing "name" with "Sales" in ACCTName turns "4000 name" and "5000 name" into "4000
        ' Sales" and "5000 Sales", which LIKE '% Sales' matches. NL holds two rows after the save,
        ' so the removed duplicate is gone from the file as well.
        NL(dir, "4000", "001FCT", "INC")
        NL(dir, "4000", "001FCT", "INC")
        NL(dir, "5000", "001FCT", "COS")
        Ui.Run(Sub()
                   Start(dir)
                   Window().COAToolStripMenuItem.PerformClick()
                   Dim coa = MyProject.Forms.FrmCOA
                   coa.ToolStripComboBox1.ComboBox.SelectedValue = "001FCT"
                   ' ToolStripButton2 opens the utilities form, and it is clicked again before the
                   ' second utility.
                   coa.ToolStripButton2.PerformClick()
                   MyProject.Forms.FrmUtilities.Button1.PerformClick()
                   Assert.Equal(2, coa.ss.ActiveSheet.Rows.Count)
                   coa.ToolStripButton2.PerformClick()
                   Dim u = MyProject.Forms.FrmUtilities
                   u.ComboBox1.SelectedItem = "ACCTName"
                   u.TextBox1.Text = "name"
                   u.TextBox2.Text = "Sales"
                   u.Button3.PerformClick()
                   coa.ToolStripButton1.PerformClick()
               End Sub)
        Assert.Contains("Duplicate Account No 4000 removed", Ui.Said())
        Assert.Equal(2L, Count(dir, "NL WHERE ACCTName LIKE '% Sales'"))
        Assert.Equal(2L, Count(dir, "NL"))
    End Sub

    <Fact>
    Public Sub Utilities_OfficeCheckProductAccountsTenYearsAndGroups()
        Dim dir = NewData()
        ' TYPE values INCP1 and COSP1 end as INC and COS, while the ACCTGP table gets INCP1GP and
        ' COSP1GP, the ACCTGP0 values the NL helper built from the original types. BSN must end at
        ' -1, and the three messages must appear in the order the pattern gives.
        NL(dir, "4000", "001FCT", "INCP1")
        NL(dir, "5000", "001FCT", "COSP1")
        Ui.Run(Sub()
                   Start(dir)
                   Window().COAToolStripMenuItem.PerformClick()
                   MyProject.Forms.FrmCOA.ToolStripButton2.PerformClick()
                   Dim u = MyProject.Forms.FrmUtilities
                   u.Button2.PerformClick()
                   u.Button4.PerformClick()
                   u.Button5.PerformClick()
                   u.Button6.PerformClick()
                   Assert.Same(MyProject.Forms.FrmCOA, Window().ActiveMdiChild)
               End Sub)
        Assert.Equal(2L, Count(dir, "NL WHERE TYPE IN ('INC','COS')"))
        Assert.Equal(-1L, CLng(Scalar(Company(dir), "SELECT BSN FROM Ass")))
        Assert.Equal(2L, Count(dir, "ACCTGP WHERE ACCTGP IN ('INCP1GP','COSP1GP')"))
        Assert.Matches("MS Office Excel is installed.*converted to 10 Yr Forecast.*Account Groups Reset", Ui.Said())
    End Sub
    <Fact>
    Public Sub Departments_RefreshAddAndDelete()
        Dim dir = NewData()
        ' Two SALES accounts. Adding EXPORT with suffix X copies both as 4000X and 7000X under
        ' EXPORT, making four NL rows; deleting the SALES row at index 0 brings NL back to two,
        ' the X copies, and leaves one Process row.
        NL(dir, "4000", "001FCT", "INC", "SALES")
        NL(dir, "7000", "001FCT", "OVH", "SALES")
        Ui.Run(Sub()
                   Start(dir)
                   Window().DepartmentsToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmProcess, sh = f.ss.ActiveSheet
                   f.ToolStripButton1.PerformClick()
                   Assert.Equal("SALES", sh.Cells(0, 1).Text)
                   f.ToolStripButton8.PerformClick()
                   f.ToolStripTextBox1.Text = "EXPORT"
                   f.ToolStripTextBox2.Text = "X"
                   f.ToolStripButton9.PerformClick()
                   Assert.Equal("EXPORT", sh.Cells(1, 1).Text)
                   sh.ActiveRowIndex = 0
                   f.ToolStripButton7.PerformClick()
                   Assert.Equal(1, sh.Rows.Count)
               End Sub)
        Assert.Equal(2L, Count(dir, "NL WHERE ACCT IN ('4000X','7000X') AND ACCTGP2='EXPORT' AND CC='001FCT'"))
        Assert.Equal(2L, Count(dir, "NL"))
        Assert.Equal(1L, Count(dir, "Process"))
    End Sub

    <Fact>
    Public Sub DepartmentStages_AdvanceCopiesVersion1ToVersion2ToMainAndReverse()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC", "SALES")
        NL(dir, "4000", "001FCT", "INC", "OTHER")
        ' NL1 and NL2 start as copies of NL, and only NL1 holds 7 in CYFCT_1, so 7 in NL2 and then
        ' in NL for SALES shows the stage copies. OTHER staying 0 in NL shows that only the
        ' advanced department's rows moved. NEW is given a NULL Stage.
        Exec(Company(dir), "CREATE TABLE NL1 AS SELECT * FROM NL; CREATE TABLE NL2 AS SELECT * FROM NL; UPDATE NL1 SET CYFCT_1=7; " &
             "INSERT INTO Process (CC,Dept) VALUES ('001FCT','SALES'); INSERT INTO Process (CC,Dept,Stage) VALUES ('001FCT','NEW',NULL)")
        Ui.Run(Sub()
                   Start(dir)
                   ' No menu item opens the stage mode.
                   _peldeRen.Main.Action1 = "Process"
                   _peldeRen.Main.FrmOpenMgt(MyProject.Forms.FrmProcess)
                   Dim f = MyProject.Forms.FrmProcess
                   ' Two advances and one reverse on row 0 leave its stage at 1.
                   f.ToolStripButton2.PerformClick()
                   f.ToolStripButton2.PerformClick()
                   f.ToolStripButton3.PerformClick()
                   Assert.Equal("1", f.ss.ActiveSheet.Cells(0, 2).Text)
                   ' A department with no stage yet advances from 0.
                   Assert.Equal("", f.ss.ActiveSheet.Cells(1, 2).Text)
                   f.ss.ActiveSheet.ActiveRowIndex = 1
                   ' The queued No is the answer for the advance of NEW, which still moves its
                   ' stage from blank to 1.
                   Ui.Answers.Enqueue(DialogResult.No)
                   f.ToolStripButton2.PerformClick()
                   Assert.Equal("1", f.ss.ActiveSheet.Cells(1, 2).Text)
               End Sub)
        Assert.Equal(7.0, CDbl(Scalar(Company(dir), "SELECT CYFCT_1 FROM NL2 WHERE ACCTGP2='SALES'")))
        Assert.Equal(7.0, CDbl(Scalar(Company(dir), "SELECT CYFCT_1 FROM NL WHERE ACCTGP2='SALES'")))
        Assert.Equal(0.0, CDbl(Scalar(Company(dir), "SELECT CYFCT_1 FROM NL WHERE ACCTGP2='OTHER'")))
        Assert.DoesNotContain("Error", Ui.Said())
    End Sub

    <Fact>
    Public Sub DepartmentCodes_FromStaffLookUpAnAccountAndSave()
        Dim dir = NewData()
        NL(dir, "7000", "001FCT", "OVH", "SALES")
        ' Two Process rows share the department SALES under different CCs, and 002FCT's already
        ' has Gross 9000.
        Exec(Company(dir), "INSERT INTO Process (CC,Dept) VALUES ('001FCT','SALES'); INSERT INTO Process (CC,Dept,Gross) VALUES ('002FCT','SALES','9000')")
        Ui.Run(Sub()
                   Start(dir)
                   Window().StaffToolStripMenuItem.PerformClick()
                   MyProject.Forms.FrmEmp.ToolStripButton4.PerformClick()
                   Dim f = MyProject.Forms.FrmProcess
                   f.ss.ActiveSheet.ActiveColumnIndex = 2
                   f.ToolStripButton6.PerformClick()
                   Dim lookup = MyProject.Forms.FrmAccLookup
                   ' The account chosen on lookup row 1 fills the Gross column of 001FCT's row
                   ' with 7000, which ToolStripButton5 saves.
                   lookup.ss.ActiveSheet.ActiveRowIndex = 1
                   lookup.ToolStripButton1.PerformClick()
                   f.ToolStripButton5.PerformClick()
               End Sub)
        ' Each row keeps its own CC's codes: SALES of 002FCT keeps 9000.
        Assert.Equal("001FCT:7000,002FCT:9000", Scalar(Company(dir), "SELECT group_concat(CC||':'||Gross) FROM Process"))
    End Sub

    <Fact>
    Public Sub Versioning_AddRenameDeleteAndRestoreToMain()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC", "SALES")
        Ui.Run(Sub()
                   Start(dir)
                   Window().VersioningToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmVers, sh = f.ss.ActiveSheet
                   ' Each added version takes the next number, so the drop-down lists Main, then
                   ' 1: Budget and 2: Draft.
                   For Each name In {"Budget", "Draft"}
                       f.ToolStripTextBox1.Text = name
                       f.ToolStripButton1.PerformClick()
                   Next
                   Dim versions = Function() Window().ToolStripDropDownButton2.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
                   Assert.Equal({"Main", "1: Budget", "2: Draft"}, versions())
                   ' Renaming row 0 and deleting row 1 leave one version. TBL then holds only "1
                   ' Budget 2026", the NL1, EMP1 and VOL1 tables remain, and all three tables of
                   ' version 2 are dropped.
                   Edit(f.ss, 0, 1, "Budget 2026")
                   sh.ActiveRowIndex = 1
                   f.ToolStripButton2.PerformClick()
                   Assert.Equal({"Main", "1: Budget 2026"}, versions())
                   ' CYFCT_1 is changed in NL1 only, so 5 in NL after restoring row 0 shows the
                   ' restore copied version 1 into the main table.
                   Exec(Company(dir), "UPDATE NL1 SET CYFCT_1=5")
                   sh.ActiveRowIndex = 0
                   f.ToolStripButton3.PerformClick()
               End Sub)
        Assert.Equal("1 Budget 2026", Scalar(Company(dir), "SELECT group_concat(TBL || ' ' || Tblname) FROM TBL"))
        Assert.Equal(3L, Count(dir, "sqlite_master WHERE name IN ('NL1','EMP1','VOL1')"))
        Assert.Equal(0L, Count(dir, "sqlite_master WHERE name IN ('NL2','EMP2','VOL2')"))
        Assert.Equal(5.0, CDbl(Scalar(Company(dir), "SELECT CYFCT_1 FROM NL")))
    End Sub

    <Fact>
    Public Sub VersionRestore_OfOneCompanyAndDeptLeavesTheOtherRows()
        Dim dir = NewData()
        NL(dir, "4000", "001FCT", "INC", "SALES")
        NL(dir, "5000", "001FCT", "INC", "OTHER")
        NL(dir, "4000", "002ABC", "INC", "SALES")
        Ui.Run(Sub()
                   Start(dir)
                   Window().VersioningToolStripMenuItem.PerformClick()
                   Dim f = MyProject.Forms.FrmVers
                   f.ToolStripTextBox1.Text = "Budget"
                   f.ToolStripButton1.PerformClick()
                   ' Every NL1 row gets 5, but with company 001FCT and department SALES chosen,
                   ' only 001FCT's 4000 takes it in NL. 5000 of OTHER and 4000 of 002ABC keep
                   ' their values, and the count of 3 shows no row was added or removed.
                   Exec(Company(dir), "UPDATE NL1 SET CYFCT_1=5")
                   f.ToolStripComboBox1.SelectedItem = "001FCT"
                   f.ToolStripComboBox2.SelectedItem = "SALES"
                   f.ToolStripButton3.PerformClick()
               End Sub)
        Assert.Equal("001FCT 4000", Scalar(Company(dir), "SELECT group_concat(CC || ' ' || ACCT) FROM NL WHERE CYFCT_1=5"))
        Assert.Equal(3L, Count(dir, "NL"))
    End Sub

    <Fact>
    Public Sub SpreadProfiles_AddEditAndDelete()
        Dim dir = NewData()
        Ui.Run(Sub()
                   Start(dir)
                   Window().SetupToolStripMenuItem.PerformClick()
                   MyProject.Forms.FrmCoDetails.ToolStripButton2.PerformClick()
                   Dim f = MyProject.Forms.FrmProfile, sh = f.SS.ActiveSheet
                   ' ToolStripButton3 adds a profile as row 1, showing 12.00 in column 14. Its
                   ' column 2 is set to 6 and row 0 is then deleted, leaving one row.
                   f.ToolStripButton3.PerformClick()
                   Assert.Equal("12.00", sh.Cells(1, 14).Text)
                   Edit(f.SS, 1, 2, "6")
                   sh.ActiveRowIndex = 0
                   f.ToolStripButton4.PerformClick()
                   Assert.Equal(1, sh.Rows.Count)
               End Sub)
        ' Adding 0.0 makes SQLite return the period values as reals, so the text reads 6.0 and 1.0
        ' even when they are stored as integers.
        Assert.Equal("NEW METHOD - Amend Me 6.0 1.0", Scalar(Company(dir), "SELECT group_concat(Description || ' ' || (Per1 + 0.0) || ' ' || (Per12 + 0.0)) FROM Phase"))
    End Sub

    <Fact>
    Public Sub Setmenus_GatesByLicenceAndModules()
        Ui.Run(Sub()
                   Start(NewData("RegL", ""))
                   Dim w = Window()
                   ' Or on Booleans evaluates every operand, so each False assertion means that
                   ' all the listed items are hidden, and the And assertion below means that all
                   ' of its items are shown.
                   Assert.False(w.VersioningToolStripMenuItem.Available Or w.ToolStripDropDownButton2.Available Or w.CompaniesToolStripMenuItem.Available)
                   Assert.False(w.SalesToolStripMenuItem.Available Or w.StaffToolStripMenuItem.Available Or w.FXImportToolStripMenuItem.Available)
                   Assert.Equal("TB", w.ToolStripButton8.Text)
                   Start(NewData("RegSN", "E"))
                   w = Window()
                   Assert.False(w.RestrictedUserToolStripMenuItem.Available Or w.SalesToolStripMenuItem.Available)
                   Assert.True(w.VersioningToolStripMenuItem.Available And w.StaffToolStripMenuItem.Available And w.ToolStripButton6.Available)
               End Sub)
    End Sub

    <Fact>
    Public Sub Setmenus_GatesByUserRights()
        Dim dir = NewData()
        ' CLERK has neither right and no department. SALESMGR has both rights, with Access and
        ' Payroll at -1, and the department SALES.
        Exec(Company(dir), "INSERT INTO Users (Userid,Access,Payroll,UserDept) VALUES ('CLERK',0,0,NULL), ('SALESMGR',-1,-1,'SALES')")
        Ui.Run(Sub()
                   Start(dir, "CLERK")
                   Dim w = Window()
                   ' For CLERK the checks are on Available, so the items must be hidden; for
                   ' SALESMGR they are on Enabled, with whole menus and ToolStripButton4 greyed
                   ' out while ToolStripButton6, hidden for CLERK, stays usable.
                   Assert.False(w.AdminMenu.Available Or w.BackupToolStripMenuItem.Available Or w.RestrictedUserToolStripMenuItem.Available)
                   Assert.False(w.ToolStripButton6.Available Or w.StaffToolStripMenuItem.Available)
                   Assert.True(w.ToolStripButton4.Available)
                   Start(dir, "SALESMGR")
                   w = Window()
                   Assert.False(w.FileMenu.Enabled Or w.AdminMenu.Enabled Or w.ToolStripButton4.Enabled)
                   Assert.True(w.ToolStripButton6.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub CalcPeriods_JanuaryStartFillsTenYearsOtherStartsSix()
        ' CalcPeriods works from the shared cy and Startmnth, set here directly without starting
        ' the program.
        _peldeRen.Main.cy = 2020
        _peldeRen.Main.Startmnth = "Jan"
        _peldeRen.Main.CalcPeriods()
        ' With a January start the ten years fill Periods 1 to 120, ending Dec,2029, and last and
        ' prior years start Jan,2019 and Jan,2018.
        Assert.Equal({"Jan,2020", "Dec,2020", "Jan,2021", "Dec,2029", "Jan,2019", "Jan,2018"},
                     {Periods(1), Periods(12), Periods(13), Periods(120), PeriodsLY(1), PeriodsPY(1)})
        _peldeRen.Main.Startmnth = "Apr"
        _peldeRen.Main.CalcPeriods()
        ' From April, Periods(10) crosses into 2021 and Periods(61) is Apr,2025, 60 months on;
        ' Periods(72), Mar,2026, closes the sixth year.
        Assert.Equal({"Apr,2020", "Dec,2020", "Jan,2021", "Mar,2021", "Apr,2025", "Mar,2026", "Apr,2019"},
                     {Periods(1), Periods(9), Periods(10), Periods(12), Periods(61), Periods(72), PeriodsLY(1)})
    End Sub
End Class
