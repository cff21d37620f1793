' Manages the Excel report workbooks kept in a folder for the current database and the booking-out
' records shown in the SS grid. On load the form makes sure the folder exists, copies in the base
' template, fills the template combo and calls Listitems and List. The toolstrip buttons act on
' the file named in TextBox1. They set the shared File1, Action1 and Rptsect values, then open the
' workbook directly or through FrmStatRpt. They can also add a workbook from a template, delete
' one, move it in or out of Favourites, or update its NL links. The grid reads the Custom table
' through List, and edits to it are written straight back.
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Public Class Frmxls
    ''' <summary>
    ''' Excelapp and Excelbook are only set by the add-in install button; the other open paths go
    ''' through OpenExcelss or FrmStatRpt.
    ''' </summary>
    Private Excelapp As Excel.Application
    Private Excelbook As Excel.Workbook
    Dim YourPath As String
    Dim FileToCopy As String
    Dim NewCopy As String
    ''' <summary>
    ''' Field used as the column counter inside List.
    ''' </summary>
    Private i As Integer
    Private row As DataRow
    Private ds As New DataSet
    Private dt As DataTable
    Private da As OleDbDataAdapter
    Private Cnt As Integer
    Dim RowCnt As Integer
    Dim SQL As String

    Private Sub Frmxls_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The folder is named after the database file without its extension, e.g. ProPath "C:\App"
        ' and Dbsource "Acme.mdb" give "C:\App\Custom\Acme".
        YourPath = ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "")
        If Directory.Exists(YourPath) = False Then
            Directory.CreateDirectory(YourPath)
        End If
        FileToCopy = ProPath & "\Rpt.xlsx"
        NewCopy = YourPath & "\Rpt.xlsx"
        If (File.Exists(FileToCopy) = True) Then
            ' Copying with overwrite set means the Rpt.xlsx in the folder is replaced by the
            ' template every time the form loads.
            System.IO.File.Copy(FileToCopy, NewCopy, True)
        End If
        CheckBox1.Checked = True
        ToolStripComboBox1.Items.Add("No")
        ToolStripComboBox1.Items.Add("StatPL")
        ToolStripComboBox1.Items.Add("MgtAcctPL")
        ToolStripComboBox1.Items.Add("SalesForecast")
        ToolStripComboBox1.Items.Add("OverheadForecast")
        ToolStripComboBox1.Items.Add("CustomPL")
        ToolStripComboBox1.Items.Add("FixedAssets")
        ToolStripComboBox1.Items.Add("Employees")
        ToolStripComboBox1.Items.Add("Factoring")
        ToolStripComboBox1.Items.Add("CustomCashflow")
        ToolStripComboBox1.Items.Add("MacroRpt")
        ' Index 0 is "No", so the form starts with no template kind chosen.
        ToolStripComboBox1.SelectedIndex = 0
        ' Listitems must run after YourPath is set and the folder exists, because it enumerates
        ' that folder.
        Listitems()
        List()
    End Sub
    ''' <summary>
    ''' Lists favourites first, each with a leading "*", then the workbooks in the main folder. Only
    ''' names matching *.xls* are listed, which covers .xls, .xlsx and .xlsm. It adds to ListBox1
    ''' without clearing it, so callers clear the list first to avoid duplicates.
    ''' </summary>
    Public Sub Listitems()
        Dim text1 As String = "*"
        If Directory.Exists(YourPath & "\Favourites") Then
            Dim dir2 As New DirectoryInfo(YourPath & "\Favourites")
            Dim files2() As FileInfo = dir2.GetFiles("*.xls*")
            For Each file2 As FileInfo In files2
                ListBox1.Items.Add(text1 & file2.Name)
            Next file2
        End If
        Dim folder As New DirectoryInfo(YourPath)
        Dim files() As FileInfo = folder.GetFiles("*.xls*")
        For Each xlsFile As FileInfo In files
            ListBox1.Items.Add(xlsFile.Name)
        Next xlsFile
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please select File to Open")
            Exit Sub
        End If
        ' A leading "*" on the selected item marks a favourite, so File1 becomes a path relative
        ' to YourPath, e.g. "*Budget.xlsx" gives "Favourites\Budget.xlsx".
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File1 = "Favourites\" & TextBox1.Text
        Else
            File1 = TextBox1.Text
        End If
        ' When the box is checked the workbook is opened directly in Excel. Otherwise the
        ' management forms are closed and FrmStatRpt is opened with Rptsect "Openxls", and Action1
        ' carries the template kind.
        If CheckBox1.Checked = True Then
            Action1 = ToolStripComboBox1.Text
            OpenExcelss()
        Else
            Action1 = ToolStripComboBox1.Text
            FrmCloseMgt()
            Rptsect = "Openxls"
            FrmOpenMgt(FrmStatRpt)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking an entry behaves the same as the open button.
    ''' </summary>
    Private Sub ListBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        If TextBox1.Text = Nothing Then
            MsgBox("Please select File to Open")
            Exit Sub
        End If
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File1 = "Favourites\" & TextBox1.Text
        Else
            File1 = TextBox1.Text
        End If
        If CheckBox1.Checked = True Then
            Action1 = ToolStripComboBox1.Text
            OpenExcelss()
        Else
            Action1 = ToolStripComboBox1.Text
            FrmCloseMgt()
            Rptsect = "Openxls"
            FrmOpenMgt(FrmStatRpt)
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' TextBox1 holds the bare file name; the favourite marker is stripped here and restored
        ' into File1 by the handlers.
        TextBox1.Text = Replace(ListBox1.SelectedItem, "*", "")
    End Sub

    Private Sub ToolStripButton5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton5.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please Select Item")
            Exit Sub
        End If
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File1 = "Favourites\" & TextBox1.Text
        Else
            File1 = TextBox1.Text
        End If
        FrmCloseMgt()
        ' "RefreshnSave" is passed to FrmStatRpt in place of the template kind.
        Action1 = "RefreshnSave"
        Rptsect = "Openxls"
        FrmOpenMgt(FrmStatRpt)
    End Sub

    Private Sub ToolStripButton3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton3.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please Select Item")
            Exit Sub
        End If
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File1 = "Favourites\" & TextBox1.Text
        Else
            File1 = TextBox1.Text
        End If
        ' File1 already includes "Favourites\" for a favourite, so this single path covers both
        ' folders.
        File.Delete(YourPath & "\" & File1)
        ListBox1.Items.Clear()
        Listitems()
        TextBox1.Text = Nothing
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        ' ChangeData is checked first, so users without that right cannot copy any template.
        If ChangeData = False Then
            MsgBox("User rights do not allow you to add a report")
            Exit Sub
        End If
        If ToolStripTextBox1.Text = Nothing Then
            MsgBox("Please Enter Name for File to Add")
            Exit Sub
        End If
        Dim pathString As Object
        ' The combo text selects the template file. Any text not matched here, including "No",
        ' falls back to the plain rpt.xlsx.
        If ToolStripComboBox1.Text = "CustomCashflow" Then
            pathString = (ProPath & "\CustomCashflow.xlsx")
        ElseIf ToolStripComboBox1.Text = "CustomPL" Then
            pathString = (ProPath & "\Custom\CustPL.xlsx")
        ElseIf ToolStripComboBox1.Text = "FixedAssets" Then
            pathString = (ProPath & "\Custom\FixedAssetForecast.xlsm")
        ElseIf ToolStripComboBox1.Text = "Employees" Then
            pathString = (ProPath & "\Custom\Employees.xlsm")
        ElseIf ToolStripComboBox1.Text = "Factoring" Then
            pathString = (ProPath & "\Custom\Factoring.xlsx")
        ElseIf ToolStripComboBox1.Text = "Dashboard" Then
            pathString = (ProPath & "\Custom\Dashboard.xlsx")
        ElseIf ToolStripComboBox1.Text = "MacroRpt" Then
            pathString = (ProPath & "\rpt.xlsm")
        Else
            pathString = (ProPath & "\rpt.xlsx")
        End If
        ' CONTROLLER saves under the bare name; every other user's copy is prefixed with their id
        ' and a dash. For example, user "JS" adding "Budget" as CustomPL gives "JS-Budget.xlsx".
        ' The copy overwrites an existing file of the same name.
        If strUserid = "CONTROLLER" Then
            ' The three macro-enabled template kinds are saved as .xlsm and all others as .xlsx.
            If ToolStripComboBox1.Text = "MacroRpt" Or ToolStripComboBox1.Text = "Employees" Or ToolStripComboBox1.Text = "FixedAssets" Then
                My.Computer.FileSystem.CopyFile(pathString, ProPath & "\custom\" & Replace(Dbsource, ".mdb", "") & "\" & ToolStripTextBox1.Text & ".xlsm", True)
            Else
                My.Computer.FileSystem.CopyFile(pathString, ProPath & "\custom\" & Replace(Dbsource, ".mdb", "") & "\" & ToolStripTextBox1.Text & ".xlsx", True)
            End If
        Else
            If ToolStripComboBox1.Text = "MacroRpt" Or ToolStripComboBox1.Text = "Employees" Or ToolStripComboBox1.Text = "FixedAssets" Then
                My.Computer.FileSystem.CopyFile(pathString, ProPath & "\custom\" & Replace(Dbsource, ".mdb", "") & "\" & strUserid & "-" & ToolStripTextBox1.Text & ".xlsm", True)
            Else
                My.Computer.FileSystem.CopyFile(pathString, ProPath & "\custom\" & Replace(Dbsource, ".mdb", "") & "\" & strUserid & "-" & ToolStripTextBox1.Text & ".xlsx", True)
            End If
        End If
        ListBox1.Items.Clear()
        ' The list is rebuilt so the new workbook appears before it is opened.
        Listitems()

        If CheckBox1.Checked = True Then
            Action1 = ToolStripComboBox1.Text
            ' File1 must name the file just copied, so AddedFileName repeats the naming rules used
            ' in the copy above.
            File1 = AddedFileName()
            MsgBox("The file: " & ToolStripTextBox1.Text & " has been added from template. Use 'Refresh' button on Excel Add-in to refresh report data")
            OpenExcelss()
        Else
            MsgBox("The file: " & ToolStripTextBox1.Text & " has been added")
            Action1 = ToolStripComboBox1.Text
            File1 = AddedFileName()
            FrmCloseMgt()
            Rptsect = "Openxls"
            FrmOpenMgt(FrmStatRpt)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the name given to a newly added workbook from the name box, the user id and the
    ''' template kind. It must match the copy branches in ToolStripButton2_Click, or the opened file
    ''' would not be the one created.
    ''' </summary>
    Private Function AddedFileName() As String
        Dim name As String = ToolStripTextBox1.Text
        If strUserid <> "CONTROLLER" Then
            name = strUserid & "-" & name
        End If
        If ToolStripComboBox1.Text = "MacroRpt" Or ToolStripComboBox1.Text = "Employees" Or ToolStripComboBox1.Text = "FixedAssets" Then
            Return name & ".xlsm"
        End If
        Return name & ".xlsx"
    End Function

    Private Sub ToolStripButton7_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton7.Click
        ' Late-bound Excel is made visible and the add-in install workbook is left open for the
        ' user to finish.
        Excelapp = CreateObject("Excel.Application")
        Excelapp.Application.Visible = True
        Excelbook = Excelapp.Workbooks.Open(ProPath & "\quaberixAddinInstall.xls")
        MsgBox("Add-in Installed")
    End Sub

    Private Sub ToolStripButton6_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton6.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please Select Item")
            Exit Sub
        End If
        ' Toggles the favourite state by copying the file to the other folder and deleting the
        ' original. File.Copy is called without overwrite, so it throws if the target name already
        ' exists.
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File.Copy(YourPath & "\Favourites\" & TextBox1.Text, YourPath & "\" & TextBox1.Text)
            File.Delete(YourPath & "\Favourites\" & TextBox1.Text)
            ' When a favourite is removed, the parent window's Excel Reports menu is rebuilt from
            ' the Favourites folder. When one is added, its name is simply appended to that menu.
            MDIParent1.ExcelReportsToolStripMenuItem.DropDownItems.Clear()
            Dim folder As New DirectoryInfo(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\Favourites")
            Dim files() As FileInfo = folder.GetFiles("*.xls*")
            For Each xlsFile As FileInfo In files
                MDIParent1.ExcelReportsToolStripMenuItem.DropDownItems.Add(xlsFile.Name)
            Next xlsFile
        Else
            ' CreateDirectory does nothing if Favourites already exists, so it is safe to call
            ' every time.
            Directory.CreateDirectory(YourPath & "\Favourites")
            File.Copy(YourPath & "\" & TextBox1.Text, YourPath & "\Favourites\" & TextBox1.Text)
            File.Delete(YourPath & "\" & TextBox1.Text)
            MDIParent1.ExcelReportsToolStripMenuItem.DropDownItems.Add(TextBox1.Text)
        End If
        ListBox1.Items.Clear()
        Listitems()
    End Sub

    Private Sub ToolStripButton4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton4.Click
        ' The help file is looked for on the executable's drive, e.g. an exe on D: gives
        ' D:\torriRen\torriRen.chm.
        Dim helpPath As String = System.IO.Path.Combine(Microsoft.VisualBasic.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, helpPath, HelpNavigator.Topic, "custom.htm")
    End Sub

    Private Sub ToolStripButton8_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton8.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please Select Item")
            Exit Sub
        End If
        If InStr(ListBox1.SelectedItem, "*") = 1 Then
            File1 = "Favourites\" & TextBox1.Text
        Else
            File1 = TextBox1.Text
        End If
        ' Each of the three NL tables is updated only if DoesTableExistxls finds it, so a workbook
        ' may have any of them.
        If DoesTableExistxls("NL") Then
            Updatexlslink("NL")
        End If
        If DoesTableExistxls("NL_1") Then
            Updatexlslink("NL_1")
        End If
        If DoesTableExistxls("NL_2") Then
            Updatexlslink("NL_2")
        End If
    End Sub

    Private Sub ToolStripButton9_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton9.Click
        If TextBox1.Text = Nothing Then
            MsgBox("Please select File to Book out")
        Else
            Using conn As New OleDbConnection(strConnection)
                conn.Open()
                Dim cmd2 As New OleDbCommand
                cmd2.Connection = conn
                ' A booking-out record uses Rptno 0, the marker that List filters on. Company gets
                ' a fixed text, and Dept gets the current date and time as text.
                cmd2.CommandText = "INSERT INTO Custom (Rptno, SheetName, Company, Dept) VALUES (0, ?, 'Somebody', ?)"
                ' Apostrophes are removed from the file name before it is stored.
                cmd2.Parameters.AddWithValue("@SheetName", Replace(TextBox1.Text, "'", ""))
                cmd2.Parameters.AddWithValue("@Dept", CStr(Date.Now))
                cmd2.ExecuteNonQuery()
                List()
            End Using
        End If
        List()
    End Sub

    ''' <summary>
    ''' Rebuilds the SS grid from the booking-out records in Custom. Reader field i goes straight
    ''' into column i, so the query's column order sets the layout. Ref sits in hidden column 0.
    ''' SheetName, Company, Dept and Rpt appear under the File, Bookedoutto, Date and Task headers.
    ''' </summary>
    Sub List()
        SS.Reset()
        SS.ActiveSheet.Columns(1).Locked = True
        SS.ActiveSheet.SetColumnVisible(0, False)
        SS.ActiveSheet.Columns(1).Width = 180
        SS.ActiveSheet.Columns(2).Width = 240
        SS.ActiveSheet.Columns(3).Width = 110
        SS.ActiveSheet.Columns(4).Width = 300
        ' The sheet is given 250 rows while it is filled and then cut down to the number of
        ' records read.
        SS.ActiveSheet.Rows.Count = 250
        SS.ActiveSheet.Columns.Count = 5
        SS.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "File"
        SS.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "Bookedoutto"
        SS.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Date"
        SS.ActiveSheet.ColumnHeader.Cells(0, 4).Text = "Task"
        Using conn As New OleDbConnection(strConnection)
            SQL = "SELECT Ref,SheetName,Company,Dept,Rpt from Custom where Rptno = 0;"
            conn.Open()
            Dim cmd As New OleDbCommand(SQL, conn)
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            RowCnt = 0
            If reader.HasRows = True Then
                While reader.Read
                    For i = 0 To reader.FieldCount - 1
                        ' Null fields leave their cells blank because of the Reset above.
                        If Not IsDBNull(reader(i)) Then
                            SS.ActiveSheet.Cells(RowCnt, i).Text = reader(i)
                        End If
                    Next
                    RowCnt += 1
                End While
            End If
            conn.Close()
        End Using
        ' With no matching records the grid ends with zero rows, which the delete button tests
        ' for.
        SS.ActiveSheet.Rows.Count = RowCnt
    End Sub
    Private Sub ToolStripButton10_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton10.Click
        ' A row can be deleted only if one is active and its hidden Ref cell holds a number. This
        ' also rejects blank rows.
        If SS.ActiveSheet.RowCount = 0 OrElse SS.ActiveSheet.ActiveRow Is Nothing OrElse Not IsNumeric(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Text) Then
            MsgBox("Please Select Item")
            Exit Sub
        End If
        If MsgBox("Are you sure you want to delete this record?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Using conn As New OleDbConnection(strConnection)
                conn.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "DELETE * from Custom where Ref = ?;"
                ' Ref comes from the hidden column of the active row, checked above to hold a number.
                cmd.Parameters.AddWithValue("@Ref", CLng(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Text))
                cmd.ExecuteNonQuery()
                conn.Close()
            End Using
            ' The grid is reloaded so the deleted row disappears.
            List()
        End If
    End Sub
    ''' <summary>
    ''' Each cell edit writes Company, Dept and Rpt for the edited row back to Custom. Company is
    ''' cut to 25 characters and Rpt to 50, matching the widths set in the Catch block.
    ''' </summary>
    Private Sub SS_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles SS.Change
        Using conn As New OleDbConnection(strConnection)
            Try
                conn.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "UPDATE Custom SET Company = ?, Dept = ?, Rpt = ? where Ref = ?;"
                cmd.Parameters.AddWithValue("@Company", Microsoft.VisualBasic.Left(SS.ActiveSheet.Cells(e.Row, 2).Text, 25))
                cmd.Parameters.AddWithValue("@Dept", SS.ActiveSheet.Cells(e.Row, 3).Text)
                cmd.Parameters.AddWithValue("@Rpt", Microsoft.VisualBasic.Left(SS.ActiveSheet.Cells(e.Row, 4).Text, 50))
                cmd.Parameters.AddWithValue("@Ref", CLng(SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Text))
                cmd.ExecuteNonQuery()
                conn.Close()
            Catch
                Dim cmd As New OleDbCommand
                cmd.Connection = conn
                cmd.CommandText = "ALTER TABLE Custom ALTER SheetName Text(50);"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE Custom ALTER Sheet Text(10);"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE Custom ALTER Company Text(25);"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE Custom ALTER Rpt Text(50);"
                cmd.ExecuteNonQuery()
                conn.Close()
            End Try
        End Using
    End Sub
End Class
