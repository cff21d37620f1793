' Acts as the application's main MDI window. Most menu and toolbar handlers close the open child
' screen with FrmCloseMgt, set shared selectors such as Action1, Rptsect, Type1 or Agn, and then
' show a form through FrmOpenMgt; the opened form reads those values to decide what to build. Load
' fills the period picker and the custom Excel reports menu from a Favourites folder under
' ProPath. The period and version drop-downs change the shared Period and VER values, and Period
' is also written to the PER table. Other handlers compact, back up and restore the database file
' named by Dbsource under ProPath\dbase.
Imports Microsoft.Office.Interop.Access
Imports System.Activator
Imports system.type
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.IO

Public Class MDIParent1

    Private Sub MDIParent1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These shared values are set to the same fixed defaults on every load, so any value left
        ' over from an earlier company is replaced.
        Dept = "ACCTGP2"
        Company = "ABC Ltd"
        Div = "______"
        ' The period picker offers 0 to 12. Several report handlers below treat Period 0
        ' differently from periods 1 to 12.
        ToolStripDropDownButton1.DropDownItems.Add("0")
        ToolStripDropDownButton1.DropDownItems.Add("1")
        ToolStripDropDownButton1.DropDownItems.Add("2")
        ToolStripDropDownButton1.DropDownItems.Add("3")
        ToolStripDropDownButton1.DropDownItems.Add("4")
        ToolStripDropDownButton1.DropDownItems.Add("5")
        ToolStripDropDownButton1.DropDownItems.Add("6")
        ToolStripDropDownButton1.DropDownItems.Add("7")
        ToolStripDropDownButton1.DropDownItems.Add("8")
        ToolStripDropDownButton1.DropDownItems.Add("9")
        ToolStripDropDownButton1.DropDownItems.Add("10")
        ToolStripDropDownButton1.DropDownItems.Add("11")
        ToolStripDropDownButton1.DropDownItems.Add("12")
        ' The Favourites folder is keyed by the database file name with ".mdb" removed. For
        ' example, a Dbsource of "Co1.mdb" gives ProPath\Custom\Co1\Favourites.
        If IO.Directory.Exists(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\Favourites") Then
            Dim d As New IO.DirectoryInfo(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\Favourites")
            Dim Fi As IO.FileInfo
            ' The pattern "*.xls*" matches .xls as well as the longer workbook extensions such as
            ' .xlsx and .xlsm. Each file name becomes a menu item that
            ' ExcelReportsToolStripMenuItem_DropDownItemClicked turns back into a path.
            Dim Files() As System.IO.FileInfo = d.GetFiles("*.xls*")
            For Each Fi In Files
                '----build the Custom Reports Menu
                ExcelReportsToolStripMenuItem.DropDownItems.Add(Fi.Name)
            Next
        Else
            ' When the folder is missing it is only created, so the reports menu gets no file
            ' items until the next load.
            IO.Directory.CreateDirectory(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\Favourites")
        End If
    End Sub
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        FrmCloseMgt()
        ' Action1 is set before FrmOpenMgt so the forecast form can read it when it opens. The
        ' same form serves the P&L with "PL" and the balance sheet with "BS".
        Action1 = "PL"
        FrmOpenMgt(FrmForecast)
    End Sub
    ''' <summary>
    ''' Frm is untyped, so MdiParent, Show and WindowState are resolved late. MdiParent must be set
    ''' before Show so the form opens inside this window rather than as a separate top-level window.
    ''' </summary>
    Public Sub FrmOpenMgt(Frm)
        Frm.MdiParent = Me
        Frm.Show()
        Frm.WindowState = FormWindowState.Maximized
    End Sub
    Public Sub FrmCloseMgt() 'Close Mdi windows if open
        ' Every screen handler calls this before FrmOpenMgt, so at most one child screen stays
        ' open. Closing a default form instance disposes it, and the next reference through its
        ' default name creates a fresh one.
        For Each ChildForm As Form In Me.MdiChildren
            ChildForm.Close()
        Next
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        FrmCloseMgt()
        Action1 = "CurrentYr"
        Rptsect = "CF"
        FrmOpenMgt(FrmStatRpt)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        FrmCloseMgt()
        Action1 = "BS"
        FrmOpenMgt(FrmForecast)
    End Sub
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmSales)
    End Sub
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCOA)
    End Sub
    Private Sub StatisticalAccountToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StatisticalAccountToolStripMenuItem.Click
        FrmCloseMgt()
        Type1 = "STA"
        ' Agn holds the condition fragment that narrows FrmFcastDrill to STA accounts.
        Agn = "TYPE = 'STA'"
        FrmOpenMgt(FrmFcastDrill)
    End Sub

    Private Sub EmploymentAccountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmploymentAccountsToolStripMenuItem.Click
        FrmCloseMgt()
        Type1 = ""
        ' Type1 is cleared here, so the drill screen is narrowed only by this Agn condition, which
        ' covers two kinds of account.
        Agn = "(Meth1 = 'EMPLOY' or TYPE='OVE')"
        FrmOpenMgt(FrmFcastDrill)
    End Sub


    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub ImportTBFromExcelFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportTBFromExcelFileToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmImportTB)
    End Sub

    Private Sub PLLayoutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLLayoutToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmLayout)
    End Sub
    Private Sub StatPLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StatPLToolStripMenuItem.Click
        FrmCloseMgt()
        ' Period 0 selects the current-year view, and any period from 1 to 12 selects the
        ' management accounts view.
        If Period = 0 Then
            Action1 = "CurrentYr"
        Else
            Action1 = "MgtAccts"
        End If
        Rptsect = "PL"
        FrmOpenMgt(FrmStatRpt)
    End Sub

    Private Sub ExcelReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExcelReportsToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(Frmxls)
    End Sub

    Private Sub StatBalanceSheetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StatBalanceSheetToolStripMenuItem.Click
        FrmCloseMgt()
        If Period = 0 Then
            ' At Period 0 the balance sheet passes a different selector string from the P&L and
            ' funds flow handlers, so FrmStatRpt receives "CurrentYr(CYFCT)" here.
            Action1 = "CurrentYr(CYFCT)"
        Else
            Action1 = "MgtAccts"
        End If

        Rptsect = "BS"
        FrmOpenMgt(FrmStatRpt)
    End Sub
    Private Sub FundsFlowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FundsFlowToolStripMenuItem.Click
        FrmCloseMgt()
        If Period = 0 Then
            Action1 = "CurrentYr"
        Else
            Action1 = "MgtAccts"
        End If
        Rptsect = "FF"
        FrmOpenMgt(FrmStatRpt)
    End Sub

    ''' <summary>
    ''' Despite the handler's name, it is wired to ChangeCoToolStripMenuItem and opens the company
    ''' selector.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangeCoToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCoSelector)
    End Sub
    Private Sub PLAccountToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLAccountToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "PL"
        FrmOpenMgt(FrmForecast)
    End Sub

    Private Sub BalanceSheetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BalanceSheetToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "BS"
        FrmOpenMgt(FrmForecast)
    End Sub

    Private Sub CashflowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CashflowToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "CurrentYr"
        Rptsect = "CF"
        FrmOpenMgt(FrmStatRpt)
    End Sub
    Private Sub CompaniesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompaniesToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCC)
    End Sub

    Private Sub SetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetupToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCoDetails)
    End Sub
    Private Sub DataEditToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DataEditToolStripMenuItem1.Click
        FrmCloseMgt()
        Action1 = "DE"
        FrmOpenMgt(FrmDE)
    End Sub

    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        FrmCloseMgt()
        Action1 = "Jnls"
        FrmOpenMgt(FrmDE)
    End Sub
    Private Sub FAMatrixToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FAMatrixToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmFAMatrix)
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        FrmCloseMgt()
        FrmOpenMgt(Frm5Plan)
    End Sub

    Private Sub SalesAccrualsPrepaymentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SalesAccrualsPrepaymentsToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "AccrualsSales"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub CostAccrualsPrepaymentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CostAccrualsPrepaymentsToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "Accruals"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub TradeDebtorsVATToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TradeDebtorsVATToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "TradeDebtors"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub TradeCreditorsVATToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TradeCreditorsVATToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "TradeCreditors"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub PLWithVarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLWithVarToolStripMenuItem.Click
        FrmCloseMgt()

        Action1 = "MgtAccts"
        Rptsect = "PLVar"

        FrmOpenMgt(FrmStatRpt)
    End Sub
    Private Sub VersioningToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles VersioningToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmVers)
    End Sub
    Private Sub CopyZeroTSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyZeroTSToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCopyTS)
    End Sub
    Private Sub DepartmentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DepartmentsToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "Depts"
        FrmOpenMgt(FrmProcess)
    End Sub
    Private Sub ImportFromSage50ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFromSage50ToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmImportSage)
    End Sub
    Private Sub FXImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FXImportToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmImportFX)
    End Sub
    Private Sub RestrictedUserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestrictedUserToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "UserRestrict"
        FrmOpenMgt(FrmUser)
    End Sub
    Private Sub CompactDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompactDatabaseToolStripMenuItem.Click
        If MsgBox("Are you sure you want to compact the database?", MsgBoxStyle.YesNo) = vbYes Then
            Dim oldDb As String
            Dim newDb As String

            ' Compacting writes a new file, DB2.mdb, beside the live database. Only once that
            ' succeeds is the original deleted and the copy renamed, so an exception from
            ' CompactDatabase leaves the original in place.
            oldDb = ProPath & "\dbase\" & Dbsource
            newDb = ProPath & "\dbase\DB2.mdb"

            Dim appcat As New DAO.DBEngine

            appcat.CompactDatabase(oldDb, newDb, ";LANGID=0x0409;CP=1252;COUNTRY=0", DAO.DatabaseTypeEnum.dbVersion120, ";pwd=YOUR_DB_PASSWORD")
            ' The delete must come first, because the rename below would fail while a file with
            ' Dbsource's name still exists in the folder.
            File.Delete(oldDb)
            ' RenameFile takes a bare file name, not a path, so the compacted copy keeps the same
            ' \dbase\ folder and takes the live file's name.
            My.Computer.FileSystem.RenameFile(newDb, Dbsource)
            MsgBox("Your database has been compacted")
        End If
    End Sub
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackupToolStripMenuItem.Click
        Dim FileNameFrom As String
        Dim FileNameTo As String
        Dim DbaseDesc As String
        FileNameFrom = ProPath & "\dbase\" & Dbsource
        ' If the live database file is missing, the handler does nothing and shows no message.
        If File.Exists(FileNameFrom) Then
            DbaseDesc = InputBox("Enter a description of backup less than 20 chars")
            ' Characters that cannot appear in a file name are turned into underscores by
            ' splitting on them and joining with "_". For example, "Q1/end" becomes "Q1_end". A
            ' cancelled InputBox gives an empty description.
            DbaseDesc = String.Join("_", DbaseDesc.Split(Path.GetInvalidFileNameChars()))
            ' Any Dbsource that does not contain ".mdb" is handled as an .accdb file. Both
            ' branches make two copies in \dbase\backup, which must already exist for File.Copy to
            ' succeed.
            If InStr(Dbsource, ".mdb") > 0 Then
                FileNameTo = ProPath & "\dbase\backup\" & Replace(Dbsource, ".mdb", "") & "bak.mdb"
                ' This fixed-name "bak" copy is overwritten on every backup. It is the file that
                ' RestoreToolStripMenuItem_Click copies back.
                File.Copy(FileNameFrom, FileNameTo, True)

                ' The second copy is stamped with the current time turned into text, with "/" and
                ' ":" replaced by "-" so the name stays valid. The description is cut to its first
                ' 20 characters.
                FileNameTo = ProPath & "\dbase\backup\" & Replace(Dbsource, ".mdb", "") & "-bak-" & Replace(Replace(Now, "/", "-"), ":", "-") & "-" & Strings.Left(DbaseDesc, 20) & ".mdb"
                File.Copy(FileNameFrom, FileNameTo, True)
            Else
                FileNameTo = ProPath & "\dbase\backup\" & Replace(Dbsource, ".accdb", "") & "bak.accdb"
                File.Copy(FileNameFrom, FileNameTo, True)

                FileNameTo = ProPath & "\dbase\backup\" & Replace(Dbsource, ".accdb", "") & "-bak-" & Replace(Replace(Now, "/", "-"), ":", "-") & "-" & Strings.Left(DbaseDesc, 20) & ".accdb"
                File.Copy(FileNameFrom, FileNameTo, True)
            End If
            MsgBox("Backup complete to .\dbase\backup directory")
        End If

    End Sub
    Private Sub RestoreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreToolStripMenuItem.Click
        Dim FileNameFrom As String
        Dim FileNameTo As String
        If MsgBox("Are you sure you want to restore the previous backup of the database?", MsgBoxStyle.YesNo) = vbYes Then
            FileNameTo = ProPath & "\dbase\" & Dbsource
            ' Only the fixed-name "bak" copy is restored, which is the file from the most recent
            ' backup. The timestamped copies are not used here.
            If InStr(Dbsource, ".mdb") > 0 Then
                FileNameFrom = ProPath & "\dbase\backup\" & Replace(Dbsource, ".mdb", "") & "bak.mdb" 'restore back to before any updates
            Else
                FileNameFrom = ProPath & "\dbase\backup\" & Replace(Dbsource, ".accdb", "") & "bak.accdb" 'restore back to before any updates
            End If
            If File.Exists(FileNameFrom) Then
                ' The copy overwrites the live database file in place.
                File.Copy(FileNameFrom, FileNameTo, True)
                MsgBox("Previous backup file restored")
            Else
                MsgBox("No previous backup file to restore")
                Exit Sub
            End If
            ' After a restore the company selector is shown so a company is reopened from the
            ' restored file. When no backup exists, Exit Sub skips this step.
            FrmCoSelector.Show()
        End If

    End Sub

    Private Sub ImportFromDimensionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFromDimensionsToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmImportDims)
    End Sub

    Private Sub MgtAccountsPackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MgtAccountsPackToolStripMenuItem.Click
        ' The management pack needs a period between 1 and 12, so at Period 0 no form is closed or
        ' opened.
        If Period = 0 Then
            MsgBox("You cannot run this report whilst Period is set to Zero")
        Else
            FrmCloseMgt()

            Action1 = "MgtPack"
            FrmOpenMgt(FrmRpt)
        End If

    End Sub
    Private Sub PlanPackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlanPackToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "PlanPack"
        Dim PlanPack As String
        ' Child forms are already closed and Action1 is already set before this prompt, so
        ' cancelling leaves no screen open.
        PlanPack = InputBox("Enter number of years forward 1-6 to forecast")
        ' A cancelled InputBox returns an empty string, which VB string comparison treats as equal
        ' to Nothing, so cancel exits quietly.
        If PlanPack = Nothing Then Exit Sub
        ' IsNumeric runs first and AndAlso short-circuits, so the late-bound numeric comparisons
        ' only see numeric text. The upper bound comes from Invx. For example, with Invx at 6, an
        ' entry of 3 sets Yrs to 3 and opens the report, while 7 shows the message.
        If IsNumeric(PlanPack) AndAlso PlanPack < Invx + 1 AndAlso PlanPack > 0 Then
            Yrs = CInt(PlanPack)
            FrmOpenMgt(FrmRpt)
        Else
            MsgBox("Please Enter a number 1-6")
        End If

    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmEmp)
    End Sub

    Private Sub LoanCalculatorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoanCalculatorToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmLoan)
    End Sub

    Private Sub ExcelReportsToolStripMenuItem_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ExcelReportsToolStripMenuItem.DropDownItemClicked
        ' The "Custom Excel Reporting" item is ignored here. Every other item is a Favourites file
        ' name added at load.
        If e.ClickedItem.Text = "Custom Excel Reporting" Then
        Else
            ' The "Favourites\" prefix plus the clicked file name rebuilds the name of a file
            ' found in the Favourites folder at load. File1 and Action1 are set before OpenExcelss
            ' so it can read them.
            File1 = "Favourites\" & e.ClickedItem.Text
            Action1 = "No"
            FrmCloseMgt()
            OpenExcelss()
        End If


    End Sub

    Private Sub COAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles COAToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCOA)
    End Sub

    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmDashboard)

    End Sub

    Private Sub ToolStripDropDownButton1_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStripDropDownButton1.DropDownItemClicked
        ' Moving to the same or a later period needs no confirmation. Moving earlier goes ahead
        ' unless the user answers No. For example, with Period at 5, choosing 3 prompts, while
        ' choosing 7 does not.
        If Val(e.ClickedItem.Text) >= Val(Period) OrElse MsgBox("Are you sure you want to change to an earlier period as imported data can be overwritten?", MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
            Using conn As New OleDbConnection(strConnection)
                conn.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                ' The UPDATE has no WHERE clause, so every row of PER gets the new period. OleDb
                ' binds "?" parameters by position, so the parameter name is only a label.
                cmd.CommandText = "UPDATE [PER] SET Period=?"
                cmd.Parameters.AddWithValue("@Period", e.ClickedItem.Text)
                cmd.ExecuteNonQuery()
                conn.Close()
            End Using
            Period = e.ClickedItem.Text
            ToolStripDropDownButton1.Text = e.ClickedItem.Text
            PeriodLabel()
            ' Only an open forecast screen is reopened to pick up the new period. Any other child
            ' form is left open as it was.
            If Not IsNothing(ActiveMdiChild) AndAlso ActiveMdiChild.Name = "FrmForecast" Then
                FrmCloseMgt()
                FrmOpenMgt(FrmForecast)
            End If
            Setmenus()
            MsgBox("The Period has been updated to " & e.ClickedItem.Text)
        End If
    End Sub

    ''' <summary>
    ''' Fills the version drop-down with Main and the versions in TBL. Called when a company is
    ''' opened and after FrmVers adds or deletes a version.
    ''' </summary>
    Public Sub ListVersions()
        Dim Versions As New DataTable
        Using da As New OleDbDataAdapter("Select TBL, Tblname from TBL order by TBL", strConnection)
            da.Fill(Versions)
        End Using
        ' The list is cleared first so repeated calls do not duplicate entries. Each version item
        ' is written as "TBL: Tblname", which the version drop-down handler parses back into VER.
        ToolStripDropDownButton2.DropDownItems.Clear()
        ToolStripDropDownButton2.DropDownItems.Add("Main")
        For Each v As DataRow In Versions.Rows
            ToolStripDropDownButton2.DropDownItems.Add(v("TBL") & ": " & v("Tblname"))
        Next
        ' NoVersions counts only the TBL rows, not "Main". For example, two rows give three menu
        ' items and a NoVersions of 2.
        NoVersions = Versions.Rows.Count
    End Sub

    Private Sub ToolStripDropDownButton2_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStripDropDownButton2.DropDownItemClicked
        ' The active child's name is captured before FrmCloseMgt closes it. The null-conditional
        ' gives an empty string when no child is open.
        Dim ActiveFrm As String = If(ActiveMdiChild?.Name, "")
        ToolStripDropDownButton2.Text = e.ClickedItem.Text
        ' VER is taken from the item text. "Main" becomes an empty string. For "3: Plan" the first
        ' two characters "3:" lose the colon, giving "3", and for "12: Plan" the result is "12".
        ' Only the first two characters are kept.
        VER = Replace(Strings.Left(Replace(e.ClickedItem.Text, "Main", ""), 2), ":", "")
        ' VER is assigned before RefreshStatusBar so the status bar sees the newly chosen version.
        RefreshStatusBar()
        FrmCloseMgt()
        If ActiveFrm <> "" Then
            Dim frmClass As New Form
            ' The form's Name must match its class name. Its default instance is reopened, the one
            ' other screens write to.
            frmClass = CallByName(My.Forms, ActiveFrm, CallType.Get)
            ' Reopening the same screen makes it reload under the newly selected version.
            If Not frmClass Is Nothing Then
                FrmOpenMgt(frmClass)
            End If

        End If
        MsgBox("The live version is now " & e.ClickedItem.Text)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RegisterToolStripMenuItem.Click 'Register
        FrmCloseMgt()
        FrmOpenMgt(FrmRegister)
    End Sub


    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        Application.Exit()
    End Sub
    Private Sub MDIParent1_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' When Changeco is set, closing this window does not end the application.
        If Not Changeco Then
            Application.Exit()
        End If
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        ' The help file is looked for on the same drive as the executable. For example, an exe on
        ' "D:\..." gives "D:\torriRen\torriRen.chm".
        Dim impt As String = System.IO.Path.Combine(Strings.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, impt, HelpNavigator.TableOfContents, Nothing)
    End Sub

    Private Sub SearchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SearchToolStripMenuItem.Click
        ' The typed text is passed as an index keyword. A cancelled prompt passes an empty string.
        Dim impt As String = InputBox("Topic to Search for")
        Dim str As String = System.IO.Path.Combine(Strings.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, str, HelpNavigator.Index, impt)
    End Sub


    Private Sub IndexToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IndexToolStripMenuItem.Click
        ' This builds the same help path as the Contents handler, but opens the file at its index
        ' with no keyword.
        Dim index As String = System.IO.Path.Combine(Strings.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, index, HelpNavigator.Index, Nothing)
    End Sub

    Private Sub HelpForumToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpForumToolStripMenuItem.Click
        ' Process.Start with a web address opens it with the system's default handler, not inside
        ' this application.
        System.Diagnostics.Process.Start("https://www.helpforum.example/general-7")
    End Sub

    Private Sub SalesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SalesToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmSales)
    End Sub

    Private Sub StaffToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StaffToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmEmp)
    End Sub

    Private Sub YrPlanToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles YrPlanToolToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(Frm5Plan)
    End Sub

    Private Sub CustomPack1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CustomPack1ToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmCustomPack)
    End Sub

    Private Sub AccountsSetAsACCTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AccountsSetAsACCTToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "PCentAcct"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub KeyAssumptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KeyAssumptionsToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "KeyAss"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub FixedAssetsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FixedAssetsToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "FixedAssets"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub LoansToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoansToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "Loans"
        FrmOpenMgt(FrmRpt)
    End Sub

    Private Sub ByPeriodToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByPeriodToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "BarProfit"
        FrmOpenMgt(FrmGraph)
    End Sub

    Private Sub CumulativesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CumulativesToolStripMenuItem.Click 'graph linear cumulatives
        FrmCloseMgt()
        ' The single space is a distinct Action1 value from an empty string, so FrmGraph can tell
        ' this choice apart from the other graph modes.
        Action1 = " "
        FrmOpenMgt(FrmGraph)
    End Sub

    Private Sub VBudgetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VBudgetToolStripMenuItem.Click
        FrmCloseMgt()
        Action1 = "LinevBud"
        FrmOpenMgt(FrmGraph)
    End Sub

    Private Sub PLAccountLevelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLAccountLevelToolStripMenuItem.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmAcct)
    End Sub

    Private Sub DetailedPLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetailedPLToolStripMenuItem.Click
        FrmCloseMgt()
        ' This report is always opened in the management accounts view, whatever the current
        ' period.
        Action1 = "MgtAccts"
        Rptsect = "PLDet"
        FrmOpenMgt(FrmStatRpt)
    End Sub

    Private Sub XeroCloudImporterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles XeroCloudImporterToolStripMenuItem.Click
        ' The web address is handed to the system to open. Nothing here waits for it or reads any
        ' result.
        System.Diagnostics.Process.Start("https://www.importer.example/XeroApp/XeroTB")
    End Sub
End Class
