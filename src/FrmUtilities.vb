' A maintenance form for the accounts database and the FrmCOA grid, where each button runs one
' separate task. The tasks are: removing duplicate account rows for the current company,
' find-and-replace in a chosen grid column, merging INCP/COSP types, switching between six- and
' ten-year forecasts, and resetting account groups. The handlers share the form fields SQL, Colno
' and i, and rely on the shared values CC, strConnection, VER, Use10 and Yrsfwd.
Imports System.Data.OleDb

Public Class FrmUtilities
    Dim SQL As String
    Dim Colno As Integer
    Dim i As Integer
    Private Sub FrmUtilities_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.Add("ACCT")
        ComboBox1.Items.Add("ACCTName")
        ComboBox1.Items.Add("CC")
        ComboBox1.Items.Add("TYPE")
        ComboBox1.Items.Add("ACCTGP0")
        ComboBox1.Items.Add("SECTION")
        ComboBox1.SelectedIndex = 0
        ' The label follows the current mode, so Button5 always offers the opposite conversion.
        If Use10 Then Button5.Text = "Convert dbase back to 6 Yrs"
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dr As DataRow, dt As DataTable, da As OleDbDataAdapter, ds As DataSet, acc As String

        If MsgBox("Please backup database first then proceed?", MsgBoxStyle.YesNo) = vbYes Then
            ' A CC containing an underscore is refused, as the message below explains.
            If InStr(CC, "_") = 0 Then
                acc = Nothing
                Using conn As OleDbConnection = New OleDbConnection(strConnection)
                    conn.Open()
                    ds = New DataSet
                    ' Sorting by ACCT then Ref puts duplicate accounts next to each other, so each
                    ' row only needs comparing with the one before it, and the lowest Ref is kept.
                    SQL = "SELECT ACCT, Ref from NL WHERE CC = ? order by ACCT,Ref;"
                    da = New OleDbDataAdapter(SQL, conn)
                    da.SelectCommand.Parameters.AddWithValue("@CC", CC & "")
                    ' The command builder supplies the DELETE command that da.Update uses for the
                    ' removed rows.
                    Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    da.Fill(ds, "MyData")
                    dt = ds.Tables("MyData")
                    For Each dr In dt.Rows
                        If dr(0) = acc Then
                            dr.Delete()
                            ' A deleted row's current values can no longer be read, so the
                            ' Original version is used here and below. For example, with ACCT 100
                            ' at Ref 1 and Ref 2, the Ref 2 row is removed.
                            MsgBox("Duplicate Account No " & dr(0, DataRowVersion.Original) & " removed")
                        End If
                        acc = CStr(dr(0, DataRowVersion.Original))
                    Next
                    ' The deletions reach the database only at this point.
                    da.Update(ds, "MyData")
                    dt.Clear()
                End Using
                MsgBox("Duplicates Deleted")
                FrmCOA.List()
                Me.Close()
            Else
                MsgBox("This routine can only be run with an Invividual Company selected")
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        'CHECK FIELDS
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd = New OleDbCommand With {.Connection = cn}
            ' Colno is the grid column for the chosen field, and column 5 is never targeted.
            If ComboBox1.Text = "ACCT" Then
                Colno = 1
            ElseIf ComboBox1.Text = "ACCTName" Then
                Colno = 2
            ElseIf ComboBox1.Text = "CC" Then
                Colno = 3
                ' Only CC is also changed directly in the table; the other fields change only in
                ' the grid until the user saves.
                cmd.CommandText = "Update NL" & VER & " Set CC = ? where CC = ?;"
                cmd.Parameters.AddWithValue("@NewCC", TextBox2.Text)
                cmd.Parameters.AddWithValue("@OldCC", TextBox1.Text)
                cmd.ExecuteNonQuery()
            ElseIf ComboBox1.Text = "TYPE" Then
                Colno = 4
            ElseIf ComboBox1.Text = "ACCTGP0" Then
                Colno = 6
            ElseIf ComboBox1.Text = "SECTION" Then
                Colno = 7
            End If

            ' The column is unlocked just long enough to write the replaced text, then locked
            ' again.
            FrmCOA.ss.ActiveSheet.Columns(Colno).Locked = False
            For i = 0 To FrmCOA.ss.ActiveSheet.Rows.Count - 1
                ' Replace swaps every occurrence inside the cell, so replacing "10" with "20"
                ' turns "1010" into "2020".
                FrmCOA.ss.ActiveSheet.Cells(i, Colno).Text = Replace(FrmCOA.ss.ActiveSheet.Cells(i, Colno).Text, TextBox1.Text, TextBox2.Text)
            Next
            FrmCOA.ss.ActiveSheet.Columns(Colno).Locked = True
        End Using
        MsgBox("Text Replaced. Please Save Changes")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CheckOfficeInstalled()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd = New OleDbCommand With {.Connection = cn,
                                          .CommandText = "UPDATE NL Set Type = 'INC' where left(Type,4) = 'INCP';"}
            cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE NL Set Type = 'COS' where left(Type,4) = 'COSP';"
            cmd.ExecuteNonQuery()
            cn.Close()
        End Using
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The data conversion runs first, and the stored flag and in-memory settings are switched
        ' afterwards.
        If Not Use10 Then ExtendtoTenYrs() Else BacktoSixYrs()

        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand With {.Connection = cn}
            If Not Use10 Then
                ' Row Ref=1 of Ass holds the mode flag, and Use10 and Yrsfwd are kept in step with
                ' it.
                cmd.CommandText = "UPDATE [Ass] SET BSN = True where Ref=1"
                Use10 = True
                Yrsfwd = 10
            Else
                cmd.CommandText = "UPDATE [Ass] SET BSN = False where Ref=1"
                Use10 = False
                Yrsfwd = 6
            End If
            cmd.ExecuteNonQuery()
            cn.Close()
        End Using
        MsgBox("Database converted to " & Yrsfwd & " Yr Forecast")
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        SetACCTGP()
        UpdateSort()
        MsgBox("Account Groups Reset")
        ' FrmCOA is closed and reopened so that it shows the reset groups.
        FrmCloseMgt()
        FrmOpenMgt(FrmCOA)
    End Sub
End Class
