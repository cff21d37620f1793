Imports System.Data.OleDb

''' <summary>
''' P&amp;L Layout: the LAYOUT rows Module1.PL reads in Ref order. TYPE and ACCTGP pick the NL
''' rows of a section (ACCTGP is matched with NL.Sect), nTOTAL names the subtotal the section
''' rolls into and ShowSectTot adds a section total line.
''' </summary>
Public Class FrmLayout
    Dim SQL As String
    Dim i, r As Integer

    Private Sub FrmLayout_Load(sender As Object, e As EventArgs) Handles Me.Load
        ss.ActiveSheet.Columns.Count = 5
        ss.ActiveSheet.Columns(2).Width = 200
        ss.ActiveSheet.Columns(3).Width = 200
        List()
    End Sub

    Private Sub List()
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.Rows.Count = 500
        r = 0
        Using con As New OleDbConnection(strConnection)
            con.Open()
            SQL = "Select Ref,TYPE,ACCTGP,nTOTAL,ShowSectTot from LAYOUT order by Ref"
            Dim sdr As OleDbDataReader = New OleDbCommand(SQL, con).ExecuteReader()
            For i = 0 To sdr.FieldCount - 1
                ss.ActiveSheet.SetColumnLabel(0, i, sdr.GetName(i))
            Next
            While sdr.Read
                For i = 0 To sdr.FieldCount - 1
                    ss.ActiveSheet.Cells(r, i).Text = sdr(i).ToString
                Next
                r += 1
            End While
        End Using
        ss.ActiveSheet.Rows.Count = r
    End Sub

    ''' <summary>
    ''' Ref is the print order, not a key (IMPSect adds every new section as 999), so the table is
    ''' written again from the grid. Rows without an ACCTGP are left out.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Using con As New OleDbConnection(strConnection)
            con.Open()
            Dim cmd As New OleDbCommand("DELETE FROM LAYOUT;", con)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO LAYOUT (Ref,TYPE,ACCTGP,nTOTAL,ShowSectTot) VALUES(?,?,?,?,?);"
            For r = 0 To ss.ActiveSheet.Rows.Count - 1
                If ss.ActiveSheet.Cells(r, 2).Text <> "" Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?", Val(ss.ActiveSheet.Cells(r, 0).Text))
                    For i = 1 To 3
                        cmd.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, i).Text)
                    Next
                    cmd.Parameters.AddWithValue("?", ss.ActiveSheet.Cells(r, 4).Text = "True" Or ss.ActiveSheet.Cells(r, 4).Text = "-1")
                    cmd.ExecuteNonQuery()
                End If
            Next
        End Using
        List()
        MsgBox("Layout saved")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ss.ActiveSheet.Rows.Count = ss.ActiveSheet.Rows.Count + 1
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If ss.ActiveSheet.ActiveRowIndex >= 0 Then ss.ActiveSheet.RemoveRows(ss.ActiveSheet.ActiveRowIndex, 1)
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.Close()
    End Sub
End Class
