Imports System.Data.OleDb

Public Class FrmFAMatrix
    Dim SQL As String
    Dim i, r As Integer

    Private Sub FrmFAMatrix_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If CC = Nothing Then CC = "______"
        List()
    End Sub

    ''' <summary>
    ''' One row per fixed asset cost account (BFA). Columns: 0 Ref (hidden), 1 ACCT, 2 ACCTName,
    ''' 3 accumulated depreciation account (DDays), 4 depreciation account(s) (CDays), 5 method
    ''' (Meth1), 6 rate (Meth2), 7 CC. FrmAccLookup fills columns 3 and 4.
    ''' </summary>
    Sub List()
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.Columns.Count = 8
        ss.ActiveSheet.Rows.Count = 5000
        SQL = "Select Ref,ACCT,ACCTName,DDays,CDays,Meth1,Meth2,CC from NL" & VER & " where left(TYPE,3)='BFA' and CC like ? order by CC,ACCT"
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand(SQL, cn)
            cmd.Parameters.AddWithValue("?", CC & "")
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            r = 0
            While rdr.Read
                For i = 0 To rdr.FieldCount - 1
                    If Not IsDBNull(rdr(i)) Then ss.ActiveSheet.Cells(r, i).Text = rdr(i)
                Next
                r += 1
            End While
        End Using
        ss.ActiveSheet.Rows.Count = r
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "ACCT"
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "ACCTName"
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "AccumDep Acct"
        ss.ActiveSheet.ColumnHeader.Cells(0, 4).Text = "Dep Acct"
        ss.ActiveSheet.ColumnHeader.Cells(0, 5).Text = "Method"
        ss.ActiveSheet.ColumnHeader.Cells(0, 6).Text = "Rate"
        ss.ActiveSheet.ColumnHeader.Cells(0, 7).Text = "CC"
        ss.ActiveSheet.SetColumnVisible(0, False)
        ss.ActiveSheet.Columns(2).Width = 200
        ss.ActiveSheet.Columns(3).Width = 100
        ss.ActiveSheet.Columns(4).Width = 100
        ss.ActiveSheet.Columns(5).Width = 100
        ss.ActiveSheet.Columns(1).Locked = True
        ss.ActiveSheet.Columns(2).Locked = True
        ss.ActiveSheet.Columns(7).Locked = True
    End Sub

    ''' <summary>
    ''' Looks up the account for the active cell: BDE accounts for column 3, DEP for column 4, in
    ''' the row's CC.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If ss.ActiveSheet.Rows.Count > 0 And (ss.ActiveSheet.ActiveColumn.Index = 3 Or ss.ActiveSheet.ActiveColumn.Index = 4) Then
            Fm1 = If(ss.ActiveSheet.ActiveColumn.Index = 3, "FrmFAMatrix", "FrmFAMatrix1")
            CCTemp = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 7).Text
            FrmAccLookup.Show()
        Else
            MsgBox("Please select the AccumDep Acct or Dep Acct column to choose an account")
        End If
    End Sub

    ''' <summary>
    ''' Saves every row by Ref, then recalculates depreciation as FrmFAAcct does after its save.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("Update NL" & VER & " Set DDays=?,CDays=?,Meth1=?,Meth2=? where Ref=?", cn)
            For r = 0 To ss.ActiveSheet.Rows.Count - 1
                cmd.Parameters.Clear()
                For i = 3 To 6
                    cmd.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, i).Text)
                Next
                cmd.Parameters.AddWithValue("?", CLng(ss.ActiveSheet.Cells(r, 0).Text))
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' The depreciation is recalculated for each company of the saved rows.
        For Each CCTemp In Enumerable.Range(0, ss.ActiveSheet.Rows.Count).Select(Function(row) ss.ActiveSheet.Cells(row, 7).Text).Distinct().ToList()
            FACalc()
            TSCalcLoop()
        Next
        MsgBox("Data Saved")
    End Sub
End Class
