Imports System.Data.OleDb

''' <summary>
''' Lists the NL accounts of the current version whose CC matches the company chosen in the
''' drop-down, lets them be edited in a grid, and writes every row back by Ref. Loading is set while
''' the drop-down is filled so its change event does not list early; List then runs once. Choosing
''' another company changes the shared CC and lists again. Saving calls UpdateSort before listing
''' again, so the locked ACCTGP column shows the new sort values.
''' </summary>
Public Class FrmCOA
    Dim SQL As String
    Dim i, r As Integer
    Dim Loading As Boolean

    Private Sub FrmCOA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' While True, the SelectedIndexChanged events raised by binding and selecting in CCList
        ' exit at once, so CC is not overwritten and List does not run early.
        Loading = True
        If CC = Nothing Then CC = "______"
        CCList(ToolStripComboBox1)
        Loading = False
        List()
    End Sub

    ''' <summary>
    ''' Fills a company drop-down from CCSQLStr as FrmDE does, value CC, and selects the current CC.
    ''' </summary>
    Friend Shared Sub CCList(cb As ToolStripComboBox)
        Dim Dict As New Dictionary(Of String, String)
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim rdr As OleDbDataReader = New OleDbCommand(CCSQLStr, cn).ExecuteReader
            While rdr.Read
                ' Keys come from the display text, so "~0" is dropped and "~-1" shows as "~A".
                ' Assigning by key keeps the last CC for a repeated text instead of throwing.
                Dict(Replace(Replace(CStr(rdr(1)), "~-1", "~A"), "~0", "")) = CStr(rdr(0))
            End While
        End Using
        ' The BindingSource exposes KeyValuePair items, so Key is the text shown and Value is the
        ' CC returned by SelectedValue.
        cb.ComboBox.DataSource = New BindingSource(Dict, Nothing)
        cb.ComboBox.DisplayMember = "Key"
        cb.ComboBox.ValueMember = "Value"
        cb.ComboBox.SelectedValue = CC
    End Sub

    ''' <summary>
    ''' Columns: 0 Ref (hidden key), 1 ACCT, 2 ACCTName, 3 CC, 4 TYPE, 5 ACCTGP (sort, set by
    ''' UpdateSort), 6 ACCTGP0, 7 Sect. FrmUtilities relies on these positions.
    ''' </summary>
    Public Sub List()
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.Columns.Count = 8
        ' Rows are made in advance so cells can be written while reading, then cut to the count
        ' read.
        ss.ActiveSheet.Rows.Count = 20000
        SQL = "Select Ref,ACCT,ACCTName,CC,TYPE,ACCTGP,ACCTGP0,Sect from NL" & VER & " where CC like ? order by ACCT,CC"
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand(SQL, cn)
            ' Appending "" turns a Nothing CC into an empty string, so the parameter always has a
            ' value.
            cmd.Parameters.AddWithValue("?", CC & "")
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            For i = 0 To rdr.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(0, i).Text = rdr.GetName(i)
            Next
            r = 0
            While rdr.Read
                For i = 0 To rdr.FieldCount - 1
                    If Not IsDBNull(rdr(i)) Then ss.ActiveSheet.Cells(r, i).Text = rdr(i)
                Next
                r += 1
            End While
        End Using
        ss.ActiveSheet.Rows.Count = r
        ss.ActiveSheet.SetColumnVisible(0, False)
        ss.ActiveSheet.Columns(2).Width = 250
        ss.ActiveSheet.Columns(6).Width = 150
        ss.ActiveSheet.Columns(7).Width = 150
        ' Save never writes ACCTGP; UpdateSort sets it.
        ss.ActiveSheet.Columns(5).Locked = True
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading Then Exit Sub
        CC = ToolStripComboBox1.ComboBox.SelectedValue
        List()
    End Sub

    ''' <summary>
    ''' Writes every grid row back by Ref (FrmUtilities edits cells in code, which raises no Change
    ''' event); a blank cell is stored as Null. UpdateSort then resets ACCTGP from ACCTGP0.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("Update NL" & VER & " Set ACCT=?,ACCTName=?,CC=?,TYPE=?,ACCTGP0=?,Sect=? where Ref=?", cn)
            For r = 0 To ss.ActiveSheet.Rows.Count - 1
                cmd.Parameters.Clear()
                ' Ref (0) and ACCTGP (5) are skipped. OleDb parameters are positional, so this
                ' order must match the SET list.
                For Each c As Integer In {1, 2, 3, 4, 6, 7}
                    Dim t As String = ss.ActiveSheet.Cells(r, c).Text
                    cmd.Parameters.AddWithValue("?", If(t = "", CObj(DBNull.Value), t))
                Next
                cmd.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(r, 0).Text))
                cmd.ExecuteNonQuery()
            Next
        End Using
        UpdateSort()
        List()
        MsgBox("Data Saved")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        FrmUtilities.Show()
    End Sub
End Class
