Imports System.Data.OleDb
Imports FarPoint.Win.Spread.CellType

Public Class FrmLoan
    Dim i As Integer
    Dim Pmt As Double
    ' Per month from the start month: 0 drawdown, 1 interest, 2 repayment, 3 balance.
    Dim Sch(,) As Double
    ReadOnly dbct As New NumberCellType

    Private Sub FrmLoan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 2
        For i = 1 To Mnthsfwd
            ComboBox1.Items.Add(Periods(i))
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = Math.Min(CInt(Val(Period)), ComboBox1.Items.Count - 1)
        ' FrmFADrill sets "Finance" to add a financed asset; the value is used up here.
        If Action1 = "Finance" Then
            Action1 = ""
            Label8.Visible = True
            ComboBox2.Visible = True
            Button3.Visible = True
            Using cn As New OleDbConnection(strConnection)
                cn.Open()
                Dim cmd As New OleDbCommand("Select ACCT from NL" & VER & " where left(TYPE,3)='BLO' and CC = ? order by ACCT", cn)
                cmd.Parameters.AddWithValue("?", CCTemp & "")
                Dim rdr As OleDbDataReader = cmd.ExecuteReader
                While rdr.Read
                    ComboBox2.Items.Add(CStr(rdr(0)))
                End While
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The amount less deposit is drawn in the start month, then Term equal monthly repayments
    ''' bring it down to the balloon, which is paid with the last one. The first IntFreeMnths
    ''' months carry no interest.
    ''' </summary>
    Sub Calc()
        Dim Amt As Double = Val(TextBox1.Text) - Val(TextBox2.Text)
        Dim Rte As Double = Val(TextBox3.Text) / 1200
        Dim n As Integer = Val(TextBox4.Text)
        Dim f As Integer = Val(TextBox5.Text)
        Dim Bln As Double = Val(TextBox6.Text)
        ' G is the growth of 1 over the term, S the growth of a repayment of 1 a month.
        Dim G As Double = 1, S As Double = 0
        For i = n To 1 Step -1
            S += G
            If i > f Then G *= 1 + Rte
        Next
        Pmt = If(n > 0, (Amt * G - Bln) / S, 0)
        Label9.Text = "Repayment: " & Format(Pmt, "#,##0.00")
        ReDim Sch(n, 3)
        Sch(0, 0) = Amt
        Sch(0, 3) = Amt
        For i = 1 To n
            Sch(i, 1) = If(i > f, Sch(i - 1, 3) * Rte, 0)
            Sch(i, 2) = Pmt + If(i = n, Bln, 0)
            Sch(i, 3) = Sch(i - 1, 3) + Sch(i, 1) - Sch(i, 2)
        Next
        With ss.ActiveSheet
            .Reset()
            .RowHeaderVisible = False
            .Columns.Count = 5
            .Rows.Count = n + 1
            .Columns(1, 4).CellType = dbct
            .Columns(0).Width = 80
            .Columns.Default.Width = 100
            .ColumnHeader.Cells(0, 0).Text = "Period"
            .ColumnHeader.Cells(0, 1).Text = "Drawdown"
            .ColumnHeader.Cells(0, 2).Text = "Interest"
            .ColumnHeader.Cells(0, 3).Text = "Repayment"
            .ColumnHeader.Cells(0, 4).Text = "Balance"
            For i = 0 To n
                .Cells(i, 0).Text = If(ComboBox1.SelectedIndex + 1 + i <= Mnthsfwd, Periods(ComboBox1.SelectedIndex + 1 + i), CStr(i))
                For c As Integer = 0 To 3
                    .Cells(i, c + 1).Text = Math.Round(Sch(i, c), 2)
                Next
            Next
        End With
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Calc()
    End Sub

    ''' <summary>
    ''' Copies the schedule into the open account editor, in the rows its SaveData reads for a
    ''' loan: row 6 interest (negated), row 7 interest (the Inv lists), row 8 balance (stored
    ''' negative), from the start month to the last forecast month. It is saved there.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        Calc()
        Dim k As Integer
        For m As Integer = ComboBox1.SelectedIndex + 1 To Mnthsfwd
            k = m - ComboBox1.SelectedIndex - 1
            With FrmNLAcct.SS.ActiveSheet
                If k <= UBound(Sch, 1) Then
                    .Cells(6, m + 2).Text = -Math.Round(Sch(k, 1))
                    .Cells(7, m + 2).Text = Math.Round(Sch(k, 1))
                    .Cells(8, m + 2).Text = -Math.Round(Sch(k, 3))
                Else
                    .Cells(6, m + 2).Text = 0
                    .Cells(7, m + 2).Text = 0
                    .Cells(8, m + 2).Text = 0
                End If
            End With
        Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds the financed asset to FA for the cost account and CC FrmFADrill shows: its loan
    ''' terms, the loan account, and the cost as an addition in the start month.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        Calc()
        Dim Col As String = Split(TSBYPER, ",")(Math.Min(ComboBox1.SelectedIndex, 71))
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("INSERT INTO FA (ACCT,CC,Description,Cost,Rate,Term,Deposit,Repayment,IntFreeMnths,Balloon,LOANACCT," & Col & ") VALUES(?,?,'New Asset',?,?,?,?,?,?,?,?,?)", cn)
            For Each v As Object In New Object() {Acc & "", CCTemp & "", Val(TextBox1.Text), Val(TextBox3.Text), Val(TextBox4.Text), Val(TextBox2.Text), Math.Round(Pmt, 2), Val(TextBox5.Text), Val(TextBox6.Text), ComboBox2.Text, Val(TextBox1.Text)}
                cmd.Parameters.AddWithValue("?", v)
            Next
            cmd.ExecuteNonQuery()
        End Using
        FrmFADrill.List()
        Me.Close()
    End Sub
End Class
