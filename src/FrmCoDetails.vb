Imports System.Data.OleDb

''' <summary>
''' Setup: the company settings of Ass (Ref=1) that FrmCoSelector loads, one setting a row. Ref,
''' Version, BSN and Dept are locked: the version check, Utilities and Departments set them. Saved
''' settings apply when the company is next opened. Spread Profiles opens FrmProfile.
''' </summary>
Public Class FrmCoDetails
    Dim da As OleDbDataAdapter
    Dim dt As New DataTable
    Dim i As Integer
    Dim Vartext As String

    Private Sub FrmCoDetails_Load(sender As Object, e As EventArgs) Handles Me.Load
        da = New OleDbDataAdapter("Select * from Ass where Ref=1", strConnection)
        da.Fill(dt)
        ss.ActiveSheet.Columns.Count = 2
        ss.ActiveSheet.Rows.Count = dt.Columns.Count
        ss.ActiveSheet.SetColumnLabel(0, 0, "Setting")
        ss.ActiveSheet.SetColumnLabel(0, 1, "Value")
        ss.ActiveSheet.Columns(0).Width = 200
        ss.ActiveSheet.Columns(1).Width = 200
        ss.ActiveSheet.Columns(0).Locked = True
        For i = 0 To dt.Columns.Count - 1
            ss.ActiveSheet.Cells(i, 0).Text = dt.Columns(i).ColumnName
            ss.ActiveSheet.Cells(i, 1).Text = dt.Rows(0)(i).ToString
            If InStr(",REF,VERSION,BSN,DEPT,", "," & UCase(dt.Columns(i).ColumnName) & ",") > 0 Then ss.ActiveSheet.Cells(i, 1).Locked = True
        Next
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        For i = 0 To dt.Columns.Count - 1
            Vartext = ss.ActiveSheet.Cells(i, 1).Text
            If Vartext <> dt.Rows(0)(i).ToString Then
                If Vartext <> "" Then
                    dt.Rows(0)(i) = Vartext
                ElseIf dt.Columns(i).DataType Is GetType(String) Then
                    dt.Rows(0)(i) = DBNull.Value
                Else
                    dt.Rows(0)(i) = 0
                End If
            End If
        Next
        Dim cb As New OleDbCommandBuilder(da)
        da.Update(dt)
        MsgBox("Settings saved. They apply when the company is next opened.")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        FrmCloseMgt()
        FrmOpenMgt(FrmProfile)
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.Close()
    End Sub
End Class
