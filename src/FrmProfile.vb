' Lists the rows of the Phase table in a spreadsheet grid and keeps the table in step with it.
' Load sets the column layout and then calls List, which reloads every row. The add and delete
' buttons change the table and then call List again. Any edit in the grid writes its whole row
' back, matched on the Ref held in hidden column 0.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb

Public Class FrmProfile
    Dim SQL As String
    Dim i, r As Integer
    ''' <summary>
    ''' One number cell type is shared by the twelve period columns and the Total column of every
    ''' listed row.
    ''' </summary>
    ReadOnly dbct As New NumberCellType
    Private Sub FrmProfile_Load(sender As Object, e As EventArgs) Handles Me.Load
        SS.ActiveSheet.SetColumnVisible(0, False)
        ' The layout is Ref in hidden column 0, Description in column 1, Per1–Per12 in columns
        ' 2–13 and Total in column 14.
        SS.ActiveSheet.Columns.Count = 15
        SS.ActiveSheet.Columns(1).Width = 200
        For i = 0 To 11
            SS.ActiveSheet.Columns(i + 2).Width = 80
        Next
        List()
    End Sub
    Public Sub List()
        SS.Height = 600
        ' Rows are first set to 500 and then cut back to the number of records actually read.
        SS.ActiveSheet.Rows.Count = 500
        SQL = "Select Ref,Description,Per1,Per2,Per3,Per4,Per5,Per6,Per7,Per8,Per9,Per10,Per11,Per12 from Phase order by ref"
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim sdr As OleDbDataReader
            Dim cmd As New OleDbCommand(SQL, con)
            sdr = cmd.ExecuteReader()
            ' The query returns 14 fields, so the field names label columns 0–13 in the same order
            ' as the layout.
            For i = 0 To (sdr.FieldCount - 1)
                SS.ActiveSheet.SetColumnLabel(0, i, sdr.GetName(i))
            Next
            SS.ActiveSheet.SetColumnLabel(0, 14, "Total")
            r = 0
            If sdr.HasRows Then
                While sdr.Read
                    For i = 0 To (sdr.FieldCount - 1)
                        If Not IsDBNull(sdr(i)) Then
                            SS.ActiveSheet.Cells(r, i).Text = sdr(i)
                        End If
                    Next
                    r += 1
                End While
            End If
            con.Close()
        End Using
        SS.ActiveSheet.Rows.Count = r
        ' R1C1 makes the formula relative to each row. In any row, column 14's RC[-12]:RC[-1]
        ' covers columns 2–13 of that same row.
        SS.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
        ' With no records r is 0, and a range ending at row r-1 = -1 would be invalid.
        If r > 0 Then
            SS.ActiveSheet.Cells(0, 2, r - 1, 14).CellType = dbct
            SS.ActiveSheet.Cells(0, 14, r - 1, 14).Formula = "Sum(RC[-12]:RC[-1])"
        End If
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand()
            cmd.Connection = con
            ' Ref is not supplied, so the database assigns it. Every period is set to 1, and List
            ' then shows the new row.
            cmd.CommandText = "INSERT INTO Phase (Description,Per1,Per2,Per3,Per4,Per5,Per6,Per7,Per8,Per9,Per10,Per11,Per12) VALUES('NEW METHOD - Amend Me','1','1','1','1','1','1','1','1','1','1','1','1');"
            cmd.ExecuteNonQuery()
            con.Close()
        End Using
        List()
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        If SS.ActiveSheet.RowCount = 0 OrElse SS.ActiveSheet.ActiveRowIndex < 0 Then Exit Sub
        ' Despite its name, this holds column 0, the Ref. Val turns it into a number, and text
        ' with no leading digits gives 0.
        Dim mPhaseDescription As String = SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRowIndex, 0).Text
        If MsgBox("Are you sure you want to delete these records?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Using con As New OleDbConnection(strConnection)
                con.Open()
                Dim cmd As New OleDbCommand()
                cmd.Connection = con
                cmd.CommandText = "DELETE FROM Phase where Ref = ?;"
                cmd.Parameters.AddWithValue("?", Val(mPhaseDescription))
                cmd.ExecuteNonQuery()
                con.Close()
            End Using
            List()
        End If
    End Sub

    ''' <summary>
    ''' Any cell change rewrites the whole row. The Total column is not stored.
    ''' </summary>
    Private Sub SS_Change(sender As Object, e As ChangeEventArgs) Handles SS.Change
        Dim mPhase(12) As Double
        For i = 1 To 12
            ' An empty or non-numeric cell is stored as 0.
            Double.TryParse(SS.ActiveSheet.Cells(e.Row, i + 1).Text, mPhase(i))
        Next
        Dim mPhaseDescription As String = SS.ActiveSheet.Cells(e.Row, 1).Text
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand()
            cmd.Connection = con
            ' OleDb parameters are positional, so they are added in placeholder order:
            ' Description, Per1–Per12, then Ref.
            cmd.CommandText = "UPDATE Phase Set Description=?,Per1=?,Per2=?,Per3=?,Per4=?,Per5=?,Per6=?,Per7=?,Per8=?" _
            & ",Per9=?,Per10=?,Per11=?,Per12=? where Ref = ?;"
            cmd.Parameters.AddWithValue("?", mPhaseDescription)
            For i = 1 To 12
                cmd.Parameters.AddWithValue("?", mPhase(i))
            Next
            ' The row is matched on the Ref kept in hidden column 0.
            cmd.Parameters.AddWithValue("?", Val(SS.ActiveSheet.Cells(e.Row, 0).Text))
            cmd.ExecuteNonQuery()
            con.Close()
        End Using

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Me.Close()
    End Sub
End Class
