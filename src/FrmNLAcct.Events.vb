' Event handlers for a ledger account editing form built around the spreadsheet grid SS. Toolbar
' buttons spread an amount typed in column 0 across the month columns, open an account lookup
' after setting Fm1, or save and switch to another form. Check boxes and a combo box write flags
' for the current account and cost centre (Acc, CCTemp) straight into the NL table named with the
' VER suffix, and most then call List to reload. The ToolStripComboBox1 and ComboBox2 handlers
' return early while Loading is True, so filling those controls does not trigger writes.
' SLBLEffect sets up rows 10–12 as formula-driven invoice, payment and carried-forward lines.
Imports System.Data.OleDb
Partial Public Class FrmNLAcct
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Amount read from column 0 of the active row, kept as text until it is written into the month
    ''' cells.
    ''' </summary>
    Dim Vartext1 As String
    ''' <summary>
    ''' First month index to fill; month n lives in grid column n + 2.
    ''' </summary>
    Dim nPer As Integer

    ''' <summary>
    ''' Scales VATPC in the invoice formula: VATPC 20 with zVAT 1 gives a multiplier of 1.2, and
    ''' zVAT 0 gives 1, which leaves VAT out.
    ''' </summary>
    Private zVAT As Double
    ''' <summary>
    ''' Next month index that receives the amount in the quarterly and half-yearly spreads; it is
    ''' advanced by 3 or 6 as each one is written.
    ''' </summary>
    Private cnt As Integer
    Dim RelatedAcc As String


    ''' <summary>
    ''' Saves before closing so edits are kept, then clears Action1 so a stale value does not decide
    ''' the routing the next time.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        SaveData()
        FrmCloseMgt()
        If Action1 = "PLACCTLEVEL" Then
            FrmOpenMgt(FrmAcct)
        Else
            FrmOpenMgt(FrmFcastDrill)
        End If
        Action1 = ""
    End Sub

    Private Sub SS_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles SS.Change
    End Sub

    Sub SLBLEffect()

        ' Rows 10–12 are the derived balance lines; column 1 holds their labels.
        SS.ActiveSheet.Cells(10, 1).Text = "Invoices + VAT"
        SS.ActiveSheet.Cells(11, 1).Text = "Payments"
        SS.ActiveSheet.Cells(12, 1).Text = "C/f"

        ' Columns 2 to Mnthsfwd + 2 span the months, and rows 9–12 are locked because their cells
        ' are computed.
        SS.ActiveSheet.Cells(10, 2, 12, Mnthsfwd + 2).CellType = dbct2
        SS.ActiveSheet.Cells(9, 0, 12, Mnthsfwd + 2).Locked = True

        ' The multiplier is joined into the formula text, so VATPC 20 and zVAT 1 give
        ' "R[-3]C*1.2", which is row 7 times 1.2; income rows are negated.
        If Left(Type1, 3) = "INC" Then
            SS.ActiveSheet.Cells(10, 3, 10, Mnthsfwd + 2).Formula = "-R[-3]C*" & 1 + VATPC * zVAT / 100 & ""
        Else
            SS.ActiveSheet.Cells(10, 3, 10, Mnthsfwd + 2).Formula = "R[-3]C*" & 1 + VATPC * zVAT / 100 & ""
        End If

        ' Payments balance the movement: minus last month's C/f, minus this month's invoices, plus
        ' this month's C/f.
        SS.ActiveSheet.Cells(11, 3, 11, Mnthsfwd + 2).Formula = "-R[1]C[-1]-R[-1]C+R[1]C"
        ' Row 4 (R[-8]C) is read as payment days. Under 31, C/f is invoices times days/30. From 31
        ' to 60 it is this month's invoices plus last month's times (days−30)/30. Otherwise it
        ' adds two months. For example, 45 days with 300 this month and 600 last gives 300 +
        ' 600×15/30 = 600.
        SS.ActiveSheet.Cells(12, 3, 12, Mnthsfwd + 2).Formula = "If(R[-8]C<31,R[-2]C*R[-8]C/30,If(R[-8]C<61,(R[-2]C+(R[-2]C[-1]*(R[-8]C-30)/30)),(R[-2]C+R[-2]C[-1]+(R[-2]C[-2]*(R[-8]C-60)/30))))"

    End Sub


    Sub CalcBLCF()
        If ToolStripComboBox3.Text = "Use Payment Profile" Then
        Else
        End If
    End Sub
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Vartext1 = SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Value
        ' Row 6 starts the spread after the current Period, so Period 3 fills from month 4; every
        ' other row starts at month 1.
        If SS.ActiveSheet.ActiveRow.Index = 6 Then
            nPer = Period + 1
        Else
            nPer = 1
        End If

        ' Blank or non-numeric input stops the spread before any cell is changed.
        If Vartext1 = "" Or IsNumeric(Vartext1) = False Then
            MsgBox("Please enter amount to spread")
            Exit Sub
        End If

        If ToolStripComboBox2.Text = "Amount Per Month" Then
            For IntA = nPer To Mnthsfwd
                SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = Vartext1
            Next
        ElseIf ToolStripComboBox2.Text = "Annual Amount" Then
            For IntA = nPer To Mnthsfwd
                ' The text amount is converted implicitly, so an annual 1200 writes 100 into each
                ' month.
                SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = Vartext1 / 12
            Next
        ElseIf ToolStripComboBox2.Text = "Quarterly to" Then
            ' Period1 or Period4 gives offset 1, Period2 or Period5 gives 2, and any other choice
            ' gives 3.
            If ToolStripComboBox3.Text = "Period1" Or ToolStripComboBox3.Text = "Period4" Then
                cnt = 1
            ElseIf ToolStripComboBox3.Text = "Period2" Or ToolStripComboBox3.Text = "Period5" Then
                cnt = 2
            Else
                cnt = 3
            End If


            ' Moves the first due month to nPer or later: offset 2 with nPer 4 becomes 5, so
            ' months 5, 8 and 11 get the amount and the other months get 0.
            Do While cnt < nPer : cnt += 3 : Loop
            For IntA = nPer To Mnthsfwd
                If IntA = cnt Then
                    cnt += 3
                    SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = Vartext1
                Else
                    SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = 0
                End If

            Next

        ElseIf ToolStripComboBox2.Text = "Half Yrly to" Then
            ' Offsets run from 1 to 6, and any unmatched choice falls to 6.
            If ToolStripComboBox3.Text = "Period1" Then
                cnt = 1
            ElseIf ToolStripComboBox3.Text = "Period2" Then
                cnt = 2
            ElseIf ToolStripComboBox3.Text = "Period3" Then
                cnt = 3
            ElseIf ToolStripComboBox3.Text = "Period4" Then
                cnt = 4
            ElseIf ToolStripComboBox3.Text = "Period5" Then
                cnt = 5
            Else
                cnt = 6
            End If

            ' For example, offset 3 with nPer 7 becomes 9, so months 9, 15 and so on get the
            ' amount.
            Do While cnt < nPer : cnt += 6 : Loop
            For IntA = nPer To Mnthsfwd
                If IntA = cnt Then
                    cnt += 6
                    SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = Vartext1
                Else
                    SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, IntA + 2).Text() = 0
                End If

            Next
        End If
        ' Blanks the input cell so the same amount is not spread again by mistake.
        SS.ActiveSheet.Cells(SS.ActiveSheet.ActiveRow.Index, 0).Text = " "
    End Sub



    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' Fm1 tells the lookup form which caller to return its choice to.
        Fm1 = "FrmNLAcct"
        FrmAccLookup.Show()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Accorig = Accbs
        ' An account type starting with "B" opens the lookup in P&L mode and any other type in BS
        ' mode, with Accbs saved in Accorig; ToolStripButton5 repeats this exactly.
        If Left(Type1, 1) = "B" Then
            Fm1 = "FrmNLAcctPL"
        Else
            Fm1 = "FrmNLAcctBS"
        End If
        FrmAccLookup.Show()
    End Sub


    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        Accorig = Accbs
        If Left(Type1, 1) = "B" Then
            Fm1 = "FrmNLAcctPL"
        Else
            Fm1 = "FrmNLAcctBS"
        End If
        FrmAccLookup.Show()
    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        ' The period selector only matters for the quarterly and half-yearly spreads.
        If ToolStripComboBox2.Text = "Quarterly to" Or ToolStripComboBox2.Text = "Half Yrly to" Then
            ToolStripComboBox3.Visible = True
        Else
            ToolStripComboBox3.Visible = False
        End If
    End Sub


    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        ' OleDb binds "?" markers by position, so the parameter order must match the placeholders.
        ' A null Acc or CCTemp becomes an empty string, and CC is matched with LIKE, so one update
        ' can change several rows.
        Using OleDbConnection As New OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim dataCmd1 = New OleDbCommand
            With dataCmd1
                .Connection = OleDbConnection
                .Parameters.AddWithValue("?", If(Acc, ""))
                .Parameters.AddWithValue("?", If(CCTemp, ""))

                ' Checked stores the ENTERRATE marker in CCName and resets Meth2 to '0'; unchecked
                ' stores '0'.
                If CheckBox4.Checked Then
                    .CommandText = "Update NL" & VER & " Set CCName='" & "ENTERRATE" & "', Meth2 = '" & 0 & "'  where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                Else
                    .CommandText = "Update NL" & VER & " Set CCName='" & "0" & "' where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                End If
            End With
        End Using
        List()
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        Using OleDbConnection As New OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim dataCmd1 = New OleDbCommand
            With dataCmd1
                .Connection = OleDbConnection
                .Parameters.AddWithValue("?", If(Acc, ""))
                .Parameters.AddWithValue("?", If(CCTemp, ""))

                ' PCENT is stored as -1 or 0, VB's True and False. Checking also shows rows 0–3
                ' and the rate controls, and unchecking leaves them as they are.
                If CheckBox5.Checked Then
                    .CommandText = "Update NL" & VER & " Set PCENT = -1 where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                    SS.Sheets(0).SetRowVisible(0, True)
                    SS.Sheets(0).SetRowVisible(1, True)
                    SS.Sheets(0).SetRowVisible(2, True)
                    SS.Sheets(0).SetRowVisible(3, True)
                    ToolStripTextBox2.Visible = True
                    ToolStripLabel8.Visible = True
                    ToolStripButton2.Visible = True
                Else
                    .CommandText = "Update NL" & VER & " Set PCENT = 0 where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                End If
            End With
        End Using
        List()
    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        Using OleDbConnection As New OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim dataCmd1 = New OleDbCommand
            With dataCmd1
                .Connection = OleDbConnection
                .Parameters.AddWithValue("?", If(Acc, ""))
                .Parameters.AddWithValue("?", If(CCTemp, ""))

                If CheckBox6.Checked Then
                    .CommandText = "Update NL" & VER & " Set SalesWIP = -1 where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                Else
                    .CommandText = "Update NL" & VER & " Set SalesWIP = 0 where ACCT = ? and CC like ?"
                    .ExecuteNonQuery()
                End If
            End With
        End Using
        List()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        FrmLoan.Show()
        ' Looked up by name in OpenForms so the loan form comes forward even if it was already
        ' open behind this one.
        Application.OpenForms("FrmLoan").BringToFront()
        FrmLoan.Button1.Visible = True
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading = True Then Exit Sub

        Using OleDbConnection As New OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim dataCmd1 = New OleDbCommand
            With dataCmd1
                .Connection = OleDbConnection

                ' First update: the selected value becomes CCName on the current account.
                .CommandText = "Update NL" & VER & " Set CCName = ? where ACCT = ? and CC like ?"
                .Parameters.AddWithValue("?", ToolStripComboBox1.ComboBox.SelectedValue.ToString)
                .Parameters.AddWithValue("?", If(Acc, ""))
                .Parameters.AddWithValue("?", If(CCTemp, ""))
                .ExecuteNonQuery()
                ' Cleared because the second command binds a different parameter list.
                .Parameters.Clear()

                ' "0" unlinks, so the account held in RelatedAcc gets CCName '0'. Any other value
                ' links back, so the selected account gets CCName = Acc, bound in the order
                ' CCName, ACCT.
                If ToolStripComboBox1.ComboBox.SelectedValue.ToString() = "0" Then
                    .CommandText = "Update NL" & VER & " Set CCName = '0' where ACCT = ? and CC like ?"
                    .Parameters.AddWithValue("?", If(RelatedAcc, ""))
                Else
                    .CommandText = "Update NL" & VER & " Set CCName = ? where ACCT = ? and CC like ?"
                    .Parameters.AddWithValue("?", If(Acc, ""))
                    .Parameters.AddWithValue("?", ToolStripComboBox1.ComboBox.SelectedValue.ToString)

                End If
                ' The CC pattern is added last in both branches to match the trailing "?".
                .Parameters.AddWithValue("?", If(CCTemp, ""))
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Excel is opened only when the file in Label1 has an NL sheet.
        File1 = Label1.Text
        If DoesTableExistxls("NL") Then
            OpenExcelss()
        End If
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Saves under the old selection before List reloads for the new one.
        If Loading = True Then Exit Sub
        SaveData()
        List()
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Using OleDbConnection As New OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim dataCmd1 = New OleDbCommand
            With dataCmd1
                .Connection = OleDbConnection
                ' Unlike the other updates, this targets the NL table with no VER suffix and
                ' matches CC exactly; it clears both link fields for the current account.
                .CommandText = "Update NL Set LinkFile = Null, LinkUpdated = Null  where ACCT=? and CC = ?"
                .Parameters.AddWithValue("?", If(Acc, ""))
                .Parameters.AddWithValue("?", If(CCTemp, ""))
                .ExecuteNonQuery()
            End With
        End Using
        List()
    End Sub
End Class
