Imports System.Data.OleDb

''' <summary>
''' Companies: the CC table, one cost centre a row with every column (Ref hidden), saved through
''' OleDbCommandBuilder. Add gives a blank row that Save inserts; Delete removes the row at once.
''' </summary>
Public Class FrmCC
    ' The table, its key column and the words of the messages; FrmUser edits Users the same way.
    Protected Table As String = "CC", KeyCol As String = "CC", Noun As String = "CC", Saved As String = "Companies saved"
    Dim da As OleDbDataAdapter
    Dim dt As DataTable
    Dim i, r As Integer
    Dim Vartext As String

    Private Sub FrmCC_Load(sender As Object, e As EventArgs) Handles Me.Load
        List()
    End Sub

    Private Sub List()
        dt = New DataTable
        da = New OleDbDataAdapter("Select * from " & Table & " order by " & KeyCol, strConnection)
        da.Fill(dt)
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.Rows.Count = dt.Rows.Count
        ss.ActiveSheet.Columns.Count = dt.Columns.Count
        For i = 0 To dt.Columns.Count - 1
            ss.ActiveSheet.SetColumnLabel(0, i, dt.Columns(i).ColumnName)
            For r = 0 To dt.Rows.Count - 1
                ss.ActiveSheet.Cells(r, i).Text = dt.Rows(r)(i).ToString
            Next
        Next
        ss.ActiveSheet.SetColumnVisible(dt.Columns("Ref").Ordinal, False)
    End Sub

    ''' <summary>
    ''' Only changed cells are written. Ref is never written, and a blank number or yes/no
    ''' cell is saved as 0, so the readers of the table never meet a null there.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Dim n As Integer = dt.Rows.Count
        For r = 0 To ss.ActiveSheet.Rows.Count - 1
            If r >= n And ss.ActiveSheet.Cells(r, dt.Columns(KeyCol).Ordinal).Text = "" Then Continue For
            Dim row As DataRow = If(r < n, dt.Rows(r), dt.NewRow)
            For i = 0 To dt.Columns.Count - 1
                Vartext = ss.ActiveSheet.Cells(r, i).Text
                If i <> dt.Columns("Ref").Ordinal And (Vartext <> row(i).ToString Or r >= n) Then
                    If Vartext <> "" Then
                        row(i) = Vartext
                    ElseIf dt.Columns(i).DataType Is GetType(String) Then
                        row(i) = DBNull.Value
                    Else
                        row(i) = 0
                    End If
                End If
            Next
            If r >= n Then dt.Rows.Add(row)
        Next
        Dim cb As New OleDbCommandBuilder(da)
        da.Update(dt)
        List()
        MsgBox(Saved)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ss.ActiveSheet.Rows.Count = ss.ActiveSheet.Rows.Count + 1
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        r = ss.ActiveSheet.ActiveRowIndex
        If r < 0 Then Exit Sub
        If MsgBox("Are you sure you want to delete " & Noun & " " & ss.ActiveSheet.Cells(r, dt.Columns(KeyCol).Ordinal).Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        If r < dt.Rows.Count Then
            dt.Rows(r).Delete()
            Dim cb As New OleDbCommandBuilder(da)
            da.Update(dt)
        End If
        ss.ActiveSheet.RemoveRows(r, 1)
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.Close()
    End Sub
End Class
