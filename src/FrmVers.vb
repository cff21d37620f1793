' Manages saved versions of the NL, EMP and VOL tables. Each version is a copy of those tables
' with its number as a suffix, listed by number and name in TBL. Loading finds the next free
' number, fills the CC and department pickers, and calls List to show TBL in the grid. Creating
' copies the main tables to the next number, deleting drops one version's tables unless it is VER,
' and restoring copies a version back over the main tables, either whole or for one CC and Dept.
' Editing a grid cell writes the name back to TBL.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread

Public Class FrmVers

    ''' <summary>
    ''' Version number read from grid column 0, shared by delete and by name edits.
    ''' </summary>
    Dim Vartext As String
    ''' <summary>
    ''' Suffix of the source tables. It is empty when creating, so copies come from NL, EMP and VOL,
    ''' and holds the selected version number when restoring.
    ''' </summary>
    Dim tblfrom As String
    Dim tblname As String
    Dim SQL As String
    ''' <summary>
    ''' Next version number to create. It is set by the load scan and moved past existing NL tables
    ''' after each create.
    ''' </summary>
    Dim Versno As Integer
    Dim RowCnt As Integer

    Private Sub FrmVers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "Version no"
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "Version Name"
        ss.ActiveSheet.Columns(1).Width = 250
        ss.ActiveSheet.LockBackColor = System.Drawing.Color.LightGray
        ' Column 0 holds the version number that delete, restore and name edits use as their key,
        ' so it is locked.
        ss.ActiveSheet.Columns(0).Locked = True

        Using cn As New OleDb.OleDbConnection(strConnection)
            Dim bm_oledbReader As OleDbDataReader

            cn.Open()

            ' The gap scan below depends on this ascending order: rows read as 2 then 1 would
            ' leave Versno at 2, a number already in use.
            SQL = "Select * from TBL Order by TBL"
            Dim bm_oledbdatacom As New OleDbCommand(SQL, cn)
            bm_oledbReader = bm_oledbdatacom.ExecuteReader

            ' Versno ends as the first number missing from an unbroken run starting at 1. With
            ' rows 1, 2 and 4 it ends as 3, so a new version fills the gap. Each new version
            ' moves it on to the next free number.
            Versno = 1
            While bm_oledbReader.Read
                If Int(bm_oledbReader(0)) = Versno Then
                    Versno = Int(bm_oledbReader(0)) + 1
                End If
            End While

            SQL = "Select * from CC where CC<>'MAIN'"
            Dim Cmd As New OleDbCommand(SQL, cn)
            Dim reader As OleDbDataReader
            reader = Cmd.ExecuteReader
            While reader.Read
                ' Concatenating with "" turns a DBNull into an empty string.
                ToolStripComboBox1.Items.Add("" & reader(0))
            End While
            ToolStripComboBox1.SelectedIndex = 0

            ' In VB, comparing a String with = Nothing is also true for an empty string, so both
            ' cases get the department list. Otherwise the department box stays empty.
            If UserDept = Nothing Then
                ' Added first so that index 0 selects it, which restore reads as every department.
                ToolStripComboBox2.Items.Add("ALL DEPTS")
                ' Dept holds the department column name and VER the suffix of the NL table in use.
                ' Rows whose TYPE starts with SYS, B or E, or equals STA, add no department.
                SQL = "Select Distinct " & Dept & " from NL" & VER & " WHERE CC like ? and left(TYPE,3) <> 'SYS' and left(TYPE,1) <> 'B' and left(TYPE,1) <> 'E' and TYPE <> 'STA' GROUP BY " & Dept & ""
                Dim cmd2 As New OleDbCommand(SQL, cn)
                cmd2.Parameters.AddWithValue("@CC", "" & CC)
                Dim reader2 As OleDbDataReader
                reader2 = cmd2.ExecuteReader
                If reader2.HasRows Then
                    Do While reader2.Read
                        ToolStripComboBox2.Items.Add(reader2(0))
                    Loop
                    ToolStripComboBox2.SelectedIndex = 0
                End If
            End If

            cn.Close()
        End Using
        List()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click

        ' With tblfrom empty and Versno 3, the first copy reads "SELECT NL.* INTO NL3 FROM NL;",
        ' so a new version is always taken from the main tables.
        tblfrom = ""
        tblname = ToolStripTextBox1.Text

        If ToolStripTextBox1.Text <> "" Then

            Using cn As New OleDb.OleDbConnection(strConnection)
                cn.Open()
                Dim cmd As New OleDbCommand()
                cmd.Connection = cn
                cmd.CommandText = "SELECT NL" & tblfrom & ".* INTO NL" & Versno & " FROM NL" & tblfrom & ";"
                cmd.ExecuteNonQuery()
                ' A table made by SELECT INTO carries no primary key, so Ref is set as the key
                ' again.
                cmd.CommandText = "ALTER TABLE NL" & Versno & " ADD PRIMARY KEY(Ref);"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "SELECT EMP" & tblfrom & ".* INTO EMP" & Versno & " FROM EMP" & tblfrom & ";"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "SELECT VOL" & tblfrom & ".* INTO VOL" & Versno & " FROM VOL" & tblfrom & ";"
                cmd.ExecuteNonQuery()
                ' OleDb binds ? placeholders by position, so the order of the AddWithValue calls,
                ' not their names, maps them to TBL and then Tblname.
                cmd.CommandText = "INSERT INTO [TBL] (TBL, Tblname) VALUES(?,?);"
                cmd.Parameters.AddWithValue("@TBL", CStr(Versno))
                cmd.Parameters.AddWithValue("@Tblname", tblname)
                cmd.ExecuteNonQuery()
                NoVersions = NoVersions + 1
                MDIParent1.ListVersions()
                MsgBox("Verion" & Versno & " has been created")
                ' Runs at least once. For example, after creating 3 with NL4 already present,
                ' Versno stops at 5.
                Do : Versno += 1 : Loop While DoesTableExist("NL" & Versno)
                cn.Close()
            End Using

        Else
            MsgBox("Please Complete Text Box")
        End If
        List()
    End Sub

    Public Sub List()

        ' 250 rows give room to write into before the count is cut back to the number of TBL rows
        ' read.
        ss.ActiveSheet.Rows.Count = 250
        ss.ActiveSheet.Columns.Count = 2

        Using cn As New OleDb.OleDbConnection(strConnection)
            Dim bm_oledbReader As OleDbDataReader

            SQL = "SELECT * from tbl;"

            cn.Open()
            Dim bm_oledbdatacom As New OleDbCommand(SQL, cn)
            bm_oledbReader = bm_oledbdatacom.ExecuteReader
            RowCnt = 0
            If bm_oledbReader.HasRows Then
                While bm_oledbReader.Read
                    For i = 0 To bm_oledbReader.FieldCount - 1
                        ss.ActiveSheet.Cells(RowCnt, i).Text = bm_oledbReader(i)
                    Next
                    RowCnt += +1
                End While
            End If
            cn.Close()
        End Using
        ' Trims the grid to the rows actually filled; with no TBL rows it ends with zero rows.
        ss.ActiveSheet.Rows.Count = RowCnt
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        If MsgBox("Are you sure you want to delete this record?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Vartext = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text

            ' VER names the tables in use, so they are never dropped.
            If Vartext = VER Then
                MsgBox("Cannot delete active version")
            Else

                Using cn As New OleDb.OleDbConnection(strConnection)
                    cn.Open()
                    Dim cmd As New OleDbCommand
                    cmd.Connection = cn
                    ' An exception from any DROP ends the sequence before the TBL row is removed.
                    ' NoVersions and the parent's version list change only after all four commands
                    ' succeed.
                    cmd.CommandText = "DROP TABLE NL" & Vartext & ";"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DROP TABLE EMP" & Vartext & ";"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DROP TABLE VOL" & Vartext & ";"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DELETE FROM [TBL] where TBL=?;"
                    cmd.Parameters.AddWithValue("@TBL", Vartext)
                    cmd.ExecuteNonQuery()
                    NoVersions = NoVersions - 1
                    MDIParent1.ListVersions()
                    MsgBox("Version " & Vartext & " has been deleted")
                    cn.Close()
                End Using
            End If
        End If
        ' Runs whether or not the delete was confirmed.
        List()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click

        tblfrom = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text
        Dim FullorCC As String

        Dim InputVar As MsgBoxResult = MsgBox("Are you sure you want to restore Version" & tblfrom & " to MAIN?", MsgBoxStyle.YesNo)
        If InputVar = MsgBoxResult.Yes Then

            Using cn As New OleDb.OleDbConnection(strConnection)
                cn.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = cn

                ' A full restore happens only when the CC box shows "______" and every department
                ' is chosen. The main tables are then dropped and rebuilt from the version's
                ' copies, with the Ref key added again.
                If ToolStripComboBox1.Text = "______" And ToolStripComboBox2.Text = "ALL DEPTS" Then
                    cmd.CommandText = "DROP TABLE NL;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DROP TABLE EMP;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DROP TABLE VOL;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT NL" & tblfrom & ".* INTO NL FROM NL" & tblfrom & ";"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE NL ADD PRIMARY KEY(Ref);"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT EMP" & tblfrom & ".* INTO EMP FROM EMP" & tblfrom & ";"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT VOL" & tblfrom & ".* INTO VOL FROM VOL" & tblfrom & ";"
                    cmd.ExecuteNonQuery()
                    MsgBox("Verion" & tblfrom & " has been set as MAIN Version for all CC's")
                Else
                    ' The parameters stay on cmd for both statements below, and CC is added before
                    ' Dept to match the placeholder order. For example, CC A1 with Dept D2 gives
                    ' "DELETE from NL where CC like ? and <Dept>=?" bound to A1 and then D2; with
                    ' ALL DEPTS only the CC placeholder is bound.
                    cmd.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
                    If ToolStripComboBox2.Text = "ALL DEPTS" Then
                        FullorCC = " "
                    Else
                        FullorCC = "and " & Dept & "=?"
                        cmd.Parameters.AddWithValue("@Dept", ToolStripComboBox2.Text)
                    End If
                    cmd.CommandText = "DELETE from NL where CC like ? " & FullorCC & ";"
                    cmd.ExecuteNonQuery()
                    ' Only NL is restored in this branch, so EMP and VOL keep their current rows.
                    ' SELECT * needs NL and the version's NL table to share the same column
                    ' layout.
                    cmd.CommandText = "INSERT INTO NL SELECT * FROM NL" & tblfrom & " where CC like ? " & FullorCC & ";"
                    cmd.ExecuteNonQuery()
                    MsgBox("CC " & ToolStripComboBox1.Text & " and Dept " & ToolStripComboBox2.Text & " have been retored from version" & tblfrom & " to MAIN")
                End If
                cn.Close()
            End Using
        End If
    End Sub

    Private Sub ss_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles ss.Change

        ' Column 0 of the changed row gives the key. The name is always taken from column 1,
        ' whichever cell in the row changed.
        Vartext = ss.ActiveSheet.Cells(e.Row, 0).Text

        Using cn As New OleDb.OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand
            cmd.Connection = cn
            cmd.CommandText = "UPDATE TBL SET TBLNAME = ? where TBL=?;"
            cmd.Parameters.AddWithValue("@TBLNAME", ss.ActiveSheet.Cells(e.Row, 1).Text)
            cmd.Parameters.AddWithValue("@TBL", Vartext)
            cmd.ExecuteNonQuery()
            cn.Close()
        End Using

    End Sub

End Class
