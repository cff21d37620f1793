' Maintains department records in a Process table against the ledger tables NL, NL1, NL2 and NL
' plus a version suffix, and shows them on the active sheet of ss. List is the one loader. Each
' action handler writes through its own short-lived OleDb connection and then calls List, so the
' sheet matches the database again. The shared Action1 value decides which columns and buttons
' appear. Every ledger query names its group column from the shared Dept value, which the combo
' box can change. The stage handlers move a department through stages 0 to 2 and can copy its
' ledger rows between versions on the way.
Imports System.Data.OleDb
Imports System.IO
Imports FarPoint.Win.Spread


Public Class FrmProcess

    ''' <summary>
    ''' SQL holds the statement text for ToolStripButton1 and List. It is declared without a type,
    ''' so it is an Object, and List always sets it before using it.
    ''' </summary>
    Dim SQL

    Dim i As Integer
    ''' <summary>
    ''' r counts sheet rows: List leaves it at the number of rows read, and ToolStripButton5 reuses
    ''' it as its loop counter.
    ''' </summary>
    Dim r As Integer

    Dim row As DataRow
    Dim ds As DataSet = New DataSet()
    ReadOnly dt As DataTable
    ReadOnly da As OleDbDataAdapter
    ''' <summary>
    ''' One text cell type, applied to columns 2 to 4 in the DeptCodes layout.
    ''' </summary>
    ReadOnly txtcell As CellType.TextCellType = New CellType.TextCellType()
    Dim Vartext As String
    ''' <summary>
    ''' Loading stays True until the form is first activated, so setting the combo selection during
    ''' Load does not raise the change-group prompt.
    ''' </summary>
    Dim Loading As Boolean = True

    Private Sub FrmProcess_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Loading = False
    End Sub
    Private Sub FrmProcess_Load(sender As Object, e As EventArgs) Handles Me.Load
        ToolStrip2.Visible = False
        ss.ActiveSheet.LockBackColor = Color.Beige
        ss.ActiveSheet.SetColumnWidth(1, 150)
        ss.ActiveSheet.SetColumnWidth(2, 90)
        ss.ActiveSheet.SetColumnWidth(3, 90)
        ss.ActiveSheet.SetColumnWidth(4, 90)
        ss.ActiveSheet.SetColumnWidth(5, 90)

        ' Only the CONTROLLER user sees ToolStripButton1, the department import, and
        ' ToolStripButton3, the stage reversal.
        If strUserid <> "CONTROLLER" Then
            ToolStripButton1.Visible = False
            ToolStripButton3.Visible = False
        End If

        ToolStripComboBox1.Items.Add("ACCTGP1")
        ' The RegL register offers only the first account group; every other register gets all
        ' eight.
        If Register <> "RegL" Then
            ToolStripComboBox1.Items.Add("ACCTGP2")
            ToolStripComboBox1.Items.Add("ACCTGP3")
            ToolStripComboBox1.Items.Add("ACCTGP4")
            ToolStripComboBox1.Items.Add("ACCTGP5")
            ToolStripComboBox1.Items.Add("ACCTGP6")
            ToolStripComboBox1.Items.Add("ACCTGP7")
            ToolStripComboBox1.Items.Add("ACCTGP8")
        End If

        ' The selection comes from the last character of Dept: "ACCTGP3" gives "3", minus 1 is
        ' index 2, the third item. The index must fall within the items added above, so under RegL
        ' Dept has to end in 1.
        ToolStripComboBox1.SelectedIndex = Strings.Right(Dept, 1) - 1
        List()
    End Sub


    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Picks each CC and group pair from the versioned ledger table NL & VER within the CC
        ' filter. Rows whose TYPE starts with SYS, B or E, or equals STA, are left out. GROUP BY
        ' makes each pair appear once.
        SQL = "Select " & DistinctStr & " CC," & Dept & " from NL" & VER & " WHERE CC like ? and left(TYPE,3) <> 'SYS' and left(TYPE,1) <> 'B' and left(TYPE,1) <> 'E' and TYPE <> 'STA' GROUP BY CC," & Dept & ""

        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            MyConnection.Open()

            With MyConnection
                Dim command As New OleDbCommand
                command.Connection = MyConnection

                Dim MyCommand As New OleDbCommand(SQL, MyConnection)
                MyCommand.Parameters.AddWithValue("?", CC & "")
                Dim MyReader As OleDbDataReader = MyCommand.ExecuteReader()
                If MyReader.HasRows = True Then
                    While MyReader.Read = True
                        ' For each pair the code looks for a Process row with the same Dept and
                        ' CC. A pair is inserted only when none is found and its Dept is not "0",
                        ' so running the import again adds no duplicates.
                        SQL = "SELECT Dept FROM Process where Dept=? and CC like ?"
                        Dim MyCommand2 As New OleDbCommand(SQL, MyConnection)
                        MyCommand2.Parameters.AddWithValue("?", MyReader.Item(1) & "")
                        MyCommand2.Parameters.AddWithValue("?", MyReader.Item(0) & "")
                        Dim MyReader2 As OleDbDataReader = MyCommand2.ExecuteReader()
                        If MyReader2.HasRows = False Then
                            If MyReader.Item(1) <> "0" Then
                                command.CommandText = "INSERT INTO Process (CC,Dept) VALUES (?,?)"
                                command.Parameters.Clear()
                                command.Parameters.AddWithValue("?", MyReader.Item(0) & "")
                                command.Parameters.AddWithValue("?", MyReader.Item(1) & "")
                                command.ExecuteNonQuery()
                            End If
                        End If
                    End While
                End If
            End With
        End Using
        ' Reloads the sheet so the imported departments show.
        List()
    End Sub

    Sub List()
        Dim FilterValue As String
        ' Room for 500 rows is made before reading, and at the end the row count is cut back to r,
        ' the number actually read.
        ss.ActiveSheet.Rows.Count = 500
        ' Action1 picks the layout. DeptCodes shows locked CC, Dept, Gross, erNIC and erPen
        ' columns. Depts shows only CC and Dept. Any other value shows CC, Dept and Stage plus
        ' three colour columns for the stages.
        If Action1 = "DeptCodes" Then
            ss.ActiveSheet.Columns.Count = 5
            SQL = "SELECT CC,Dept,Gross,erNIC,erPen from Process where CC like ?;"
            FilterValue = CC & ""
            ToolStripButton2.Visible = False
            ToolStripButton3.Visible = False
            ToolStripButton4.Visible = False
            ToolStripComboBox1.Visible = False
            ToolStripLabel2.Visible = False
            ss.ActiveSheet.Columns(0, 4).Locked = True
            ss.ActiveSheet.Columns(2, 4).CellType = txtcell
        ElseIf Action1 = "Depts" Then
            ss.ActiveSheet.Columns.Count = 2
            SQL = "SELECT CC,Dept from Process where CC like ?;"
            FilterValue = CC & ""
            ToolStripButton2.Visible = False
            ToolStripButton3.Visible = False
            ToolStripButton4.Visible = False
            ToolStripButton5.Visible = False
            ToolStripButton6.Visible = False
        Else
            ss.ActiveSheet.Columns.Count = 6
            ' When UserDept is set, only that department is listed; otherwise the CC filter
            ' applies.
            If UserDept <> Nothing Then
                SQL = "SELECT CC,Dept,Stage from Process where Dept=?;"
                FilterValue = UserDept & ""
            Else
                SQL = "SELECT CC,Dept,Stage from Process where CC like ?;"
                FilterValue = CC & ""
            End If

            ToolStripButton5.Visible = False
            ToolStripButton6.Visible = False
            ToolStripComboBox1.Visible = False
            ToolStripLabel2.Visible = False

        End If
        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            Dim MyCommand As New OleDbCommand(SQL, MyConnection)
            MyCommand.Parameters.AddWithValue("?", FilterValue)
            MyConnection.Open()
            Dim MyReader As OleDbDataReader
            MyReader = MyCommand.ExecuteReader()

            ' Header labels come from the query's field names. The three stage labels are set only
            ' when Action1 is exactly "Process", so another value that falls into the Else branch
            ' leaves those columns unlabelled by this code.
            ss.ActiveSheet.SetColumnLabel(0, 0, MyReader.GetName(0))
            ss.ActiveSheet.SetColumnLabel(0, 1, MyReader.GetName(1))
            If Action1 = "DeptCodes" Then
                ss.ActiveSheet.SetColumnLabel(0, 2, MyReader.GetName(2))
                ss.ActiveSheet.SetColumnLabel(0, 3, MyReader.GetName(3))
                ss.ActiveSheet.SetColumnLabel(0, 4, MyReader.GetName(4))
            ElseIf Action1 = "Process" Then
                ss.ActiveSheet.SetColumnLabel(0, 2, MyReader.GetName(2))
                ss.ActiveSheet.SetColumnLabel(0, 3, "Input Stage1")
                ss.ActiveSheet.SetColumnLabel(0, 4, "Review Stage2")
                ss.ActiveSheet.SetColumnLabel(0, 5, "Final")
            End If

            r = 0
            If MyReader.HasRows Then
                Do While MyReader.Read = True
                    For i = 0 To MyReader.FieldCount - 1
                        ' Null fields leave the cell blank. The stage colouring runs only when a
                        ' field and the Stage are not null.
                        If IsDBNull(MyReader.Item(i)) = False Then
                            ss.ActiveSheet.Cells(r, i).Text = MyReader.Item(i)
                            If Action1 = "Process" AndAlso Not IsDBNull(MyReader.Item(2)) Then
                                ' The Stage value colours columns 3 to 5, which hold no data.
                                ' Stage 0 gives LightYellow, White, White; 1 gives LightYellow,
                                ' Beige, White; 2 gives LightYellow, Beige, LightGreen. Any other
                                ' value leaves the colours as they were.
                                If MyReader.Item(2) = 0 Then
                                    ss.ActiveSheet.Cells(r, 3).BackColor = Color.LightYellow
                                    ss.ActiveSheet.Cells(r, 4).BackColor = Color.White
                                    ss.ActiveSheet.Cells(r, 5).BackColor = Color.White
                                ElseIf MyReader.Item(2) = 1 Then
                                    ss.ActiveSheet.Cells(r, 3).BackColor = Color.LightYellow
                                    ss.ActiveSheet.Cells(r, 4).BackColor = Color.Beige
                                    ss.ActiveSheet.Cells(r, 5).BackColor = Color.White
                                ElseIf MyReader.Item(2) = 2 Then
                                    ss.ActiveSheet.Cells(r, 3).BackColor = Color.LightYellow
                                    ss.ActiveSheet.Cells(r, 4).BackColor = Color.Beige
                                    ss.ActiveSheet.Cells(r, 5).BackColor = Color.LightGreen
                                End If
                            End If
                        End If
                    Next
                    r += 1
                Loop
            End If

        End Using
        ss.ActiveSheet.Rows.Count = r
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' enables user to progress the stage 
        On Error GoTo ErrHandle
        Dim VarStage As Object
        Dim VarDept As String
        ' The next stage is the current one plus one, wrapping after 2: 0 becomes 1, 1 becomes 2,
        ' 2 becomes 0. Val of a blank cell is 0, so a blank stage becomes 1.
        If Val(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text) < 2 Then
            VarStage = Val(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text) + 1
        Else
            VarStage = 0
        End If
        ' The update matches on Dept only, so every Process row with that department name changes,
        ' whatever its CC.
        VarDept = (ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text)
        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            MyConnection.Open()
            With MyConnection
                Dim command As New OleDbCommand
                command.Connection = MyConnection
                command.CommandText = "UPDATE Process Set Stage = ? where Dept=?;"
                command.Parameters.AddWithValue("?", VarStage)
                command.Parameters.AddWithValue("?", VarDept & "")
                command.ExecuteNonQuery()
                command.Parameters.Clear()
                ' The sheet still shows the stage from before the update, because List runs only
                ' at the end. A move from 0 to 1 offers the NL1 to NL2 copy, and a move from 1 to
                ' 2 offers the NL2 to NL copy. A move from 2 to 0 copies nothing.
                If Val(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text) = 0 Then
                    If MsgBox("Do you want to copy data from Version1 to Version2?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' The delete runs before the insert, so the department's rows in the
                        ' target are replaced rather than added to. One parameter serves both
                        ' statements because the collection is cleared only after the insert.
                        command.CommandText = "DELETE from NL2 where " & Dept & " = ?;"
                        command.Parameters.AddWithValue("?", VarDept & "")
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO NL2 SELECT * FROM NL1 where " & Dept & " = ?;"
                        command.ExecuteNonQuery()
                        command.Parameters.Clear()
                    End If
                ElseIf ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text = 1 Then
                    If MsgBox("Do you want to copy data from Version2 to MAIN?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        command.CommandText = "DELETE from NL where " & Dept & " = ?;"
                        command.Parameters.AddWithValue("?", VarDept & "")
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO NL SELECT * FROM NL2 where " & Dept & " = ?;"
                        command.ExecuteNonQuery()
                        command.Parameters.Clear()
                    End If

                End If

            End With
        End Using
        List()
        Exit Sub
' Any failure above lands here, including a missing version table. Statements that already ran,
' such as the stage update, stay applied, and the sheet is reloaded.
ErrHandle:

        MsgBox("Error Occurred Transferring Data between Versions - Have you created Version1 and Version2?")
        List()

    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        'to reverse stage
        Dim VarStage As Object
        Dim VarDept As String

        ' Reversing steps back one stage and stops at 0. No ledger data is copied or removed.
        If Val(ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text) > 0 Then
            VarStage = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 2).Text - 1
        Else
            VarStage = 0
        End If
        VarDept = (ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text)
        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            MyConnection.Open()
            With MyConnection
                Dim command As New OleDbCommand
                command.Connection = MyConnection
                command.CommandText = "UPDATE Process Set Stage = ? where Dept=?;"
                command.Parameters.AddWithValue("?", VarStage)
                command.Parameters.AddWithValue("?", VarDept & "")
                command.ExecuteNonQuery()
            End With
        End Using
        List()


    End Sub
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' to save codes

        Dim VarDept As String
        VarDept = (ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text)
        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            MyConnection.Open()
            With MyConnection
                Dim command As New OleDbCommand
                command.Connection = MyConnection
                ' Writes every grid row, each keyed by its CC in column 0 and Dept in column 1. Blank
                ' cells are stored as empty strings. The loop uses the class field r, which List resets.
                For r = 0 To ss.ActiveSheet.Rows.Count - 1
                    ' Parameters are matched by position, so they are cleared and added again in
                    ' placeholder order for each row: the three code values, then Dept, then CC.
                    command.CommandText = "UPDATE Process Set Gross = ?, erNIC = ?, erPen = ? where Dept=? and CC=?;"
                    command.Parameters.Clear()
                    command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 2).Text & "")
                    command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 3).Text & "")
                    command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 4).Text & "")
                    command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 1).Text & "")
                    command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 0).Text & "")
                    command.ExecuteNonQuery()
                Next

            End With
        End Using
        MsgBox("Data Saved")


    End Sub
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        ' choose account code from accounts download
        If ss.ActiveSheet.ActiveColumn.Index > 1 Then
            ' The form name, the row's department and its CC go into shared values before
            ' FrmAccLookup is shown.
            Fm1 = "FrmProcess"
            Acc = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text
            CCTemp = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text
            FrmAccLookup.Show()
        Else
            MsgBox("Please select Gross, erNIC or erPen columns to select code")
        End If
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        'delete a department from process table and accounts table

        Vartext = (ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text)
        If MsgBox("Are you sure you want to delete Dept " & Vartext & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Using MyConnection As New OleDb.OleDbConnection(strConnection)
                MyConnection.Open()
                With MyConnection
                    Dim command As New OleDbCommand
                    command.Connection = MyConnection
                    ' Process rows are matched on the trimmed department name. The optional ledger
                    ' delete reuses that same parameter and removes the NL rows whose current
                    ' group column equals it.
                    command.CommandText = "DELETE FROM Process where Dept = ?;"
                    command.Parameters.AddWithValue("?", Trim(Vartext))
                    command.ExecuteNonQuery()
                    If MsgBox("Delete Underlying Accounts too?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        command.CommandText = "DELETE FROM NL where " & Dept & " = ?;"
                        command.ExecuteNonQuery()
                    End If

                End With
            End Using
            ' The sheet is reloaded only when the delete was confirmed.
            List()
        End If
    End Sub
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        'add a department to process table and accounts table

        If ToolStrip2.Visible = False Then
            ' Each click flips ToolStrip2 between shown and hidden; Load starts it hidden.
            ToolStrip2.Visible = True
        Else
            ToolStrip2.Visible = False
        End If


    End Sub
    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click

        ' Both the new department name and the account suffix are required before anything is
        ' written.
        If ToolStripTextBox1.Text = Nothing Or ToolStripTextBox2.Text = Nothing Then
            MsgBox("Please Select a Name for CC and a suffix")
            Exit Sub
        End If
        Using MyConnection As New OleDb.OleDbConnection(strConnection)
            MyConnection.Open()
            With MyConnection
                Dim command As New OleDbCommand
                command.Connection = MyConnection
                ' Copies every NL row of the department in the active sheet row into a new
                ' department. ACCT gets the suffix appended, CC comes from the active row, CYFCT_1
                ' to CYFCT_12 start at 0, and the group column is set to the new name. For
                ' example, ACCT "4000" with suffix "B" becomes "4000B".
                command.CommandText = "INSERT INTO [NL] (ACCT, CC, TYPE, ACCTName, ACCTGP, ACCTGP0, Sect, ASS1, ASS2, CYFCT_1, CYFCT_2, CYFCT_3, CYFCT_4, CYFCT_5, CYFCT_6, CYFCT_7, CYFCT_8, CYFCT_9, CYFCT_10, CYFCT_11, CYFCT_12, " & Dept & ") Select ACCT & ? as ACCTNEW, ? as CC, TYPE, ACCTName, ACCTGP, ACCTGP0, Sect, ASS1, ASS2, 0 as CYFCT_1, 0 as CYFCT_2, 0 as CYFCT_3, 0 as CYFCT_4, 0 as CYFCT_5, 0 as CYFCT_6, 0 as CYFCT_7, 0 as CYFCT_8, 0 as CYFCT_9, 0 as CYFCT_10, 0 as CYFCT_11, 0 as CYFCT_12,? as Dept1 from NL where " & Dept & "=?;"
                ' Parameters bind in placeholder order: the suffix, the CC, the new department
                ' name, then the source department for the WHERE clause.
                command.Parameters.AddWithValue("?", ToolStripTextBox2.Text & "")
                command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text & "")
                command.Parameters.AddWithValue("?", ToolStripTextBox1.Text & "")
                command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text & "")
                command.ExecuteNonQuery()
                ' The Process row for the new department is added with no stage value.
                command.CommandText = "INSERT INTO Process (CC,Dept) VALUES (?,?)"
                command.Parameters.Clear()
                command.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text & "")
                command.Parameters.AddWithValue("?", ToolStripTextBox1.Text & "")
                command.ExecuteNonQuery()
            End With
        End Using
        List()

    End Sub
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged

        ' Changes made before the form is activated are ignored.
        If Loading = False Then
            If MsgBox("Are you sure you want to change the dept account group?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' On confirm, the shared Dept switches the group column for all later queries and
                ' is saved in the Ass row with ref 1. The sheet is not reloaded here.
                Dept = ToolStripComboBox1.Text
                Using MyConnection As New OleDb.OleDbConnection(strConnection)
                    MyConnection.Open()
                    With MyConnection
                        Dim command As New OleDbCommand
                        command.Connection = MyConnection
                        command.CommandText = "UPDATE Ass Set Dept = ? where ref=1;"
                        command.Parameters.AddWithValue("?", Dept & "")
                        command.ExecuteNonQuery()
                    End With
                End Using
            Else
                ' On refusal the selection is put back from Dept, using the same last-digit rule
                ' as Load.
                ToolStripComboBox1.SelectedIndex = Strings.Right(Dept, 1) - 1
            End If
        End If
    End Sub
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' The help file is looked for on the executable's drive. An exe on D: gives
        ' "D:\torriRen\torriRen.chm".
        Dim url As String = System.IO.Path.Combine(Microsoft.VisualBasic.Left(
        System.Windows.Forms.Application.ExecutablePath, 1) +
           ":\torriRen\", "torriRen.chm")
        ' Opens the Departments.htm topic of that help file, owned by the parent form.
        Help.ShowHelp(Me.ParentForm, url, HelpNavigator.Topic, "Departments.htm")


    End Sub
End Class
