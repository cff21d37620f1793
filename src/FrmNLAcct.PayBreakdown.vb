' Fills the spreadsheet grid for the current account and cost centre with monthly figures from the
' NL table, using OleDb. Fill_Line7and9 places the account's row and two fixed accounts, 1INVF and
' 1SLF, into fixed grid rows. Fill_PAYENICBreakdown lists each matching payroll-tax account from
' row 11 onward and ends with a totals row of R1C1 sum formulas. Both methods read month i from
' query column i + 3 and write it to grid column i + 2.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports FarPoint.Win

Partial Public Class FrmNLAcct
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared query text, overwritten by each fill method.
    ''' </summary>
    Dim SQL As String

    Public Sub Fill_Line7and9()
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            ' Columns 0 to 2 precede the monthly values, so reader(i + 3) is month i.
            SQL = "Select Distinct ACCT, ACCT, Meth2, Sum(LYACT_12), " & Main.nTSSUMBYPER & " from NL" & Main.VER & " where (ACCT='1INVF' or ACCT='1SLF' or ACCT=?) and CC=? GROUP BY ACCT,Meth2"
            Dim cmd As New OleDbCommand(SQL, conn)
            ' If() replaces Nothing with an empty string, so the parameter is always bound. OleDb
            ' binds ? by position, so these calls must follow the query order.
            cmd.Parameters.AddWithValue("@ACCT", If(Main.Acc, ""))
            cmd.Parameters.AddWithValue("@CC", If(Main.CCTemp, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            If reader.HasRows Then
                While reader.Read()
                    ' With Mnthsfwd 12, this writes grid columns 2 to 14.
                    For i = 0 To Main.Mnthsfwd
                        If reader(0) = "1INVF" Then
                            ' 1INVF writes only months after Main.Period. With Period 3, months 4
                            ' onward are written.
                            If i > Main.Period Then
                                SS.ActiveSheet.Cells(6, i + 2).Text = reader(i + 3)
                            End If
                        ElseIf reader(0) = "1SLF" Then
                            ' 1SLF leaves month 0 unwritten.
                            If i > 0 Then
                                SS.ActiveSheet.Cells(8, i + 2).Text = reader(i + 3)
                            End If
                        Else
                            SS.ActiveSheet.Cells(4, i + 2).Text = reader(i + 3)
                            ' Row 12 receives only months 0 through Period.
                            If i < Main.Period + 1 Then
                                SS.ActiveSheet.Cells(12, i + 2).Text = reader(i + 3)
                            End If
                            ' An empty or "0" Meth2 falls back to "%SALES".
                            If reader(2) <> "" And reader(2) <> "0" Then
                                ToolStripTextBox2.Text = reader(2)
                            Else
                                ToolStripTextBox2.Text = "%SALES"
                            End If
                        End If
                    Next
                End While
            End If
        End Using
    End Sub

    Public Sub Fill_PAYENICBreakdown()
        SS.ActiveSheet.Rows.Count = 50
        SS.ActiveSheet.Cells(10, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS.ActiveSheet.Cells(10, 1).Text = "C/F Payroll Tax Accounts:"
        ' Rows 11 to 49 are given the dbct cell type before any data is written.
        SS.ActiveSheet.Cells(11, 2, 49, Main.Mnthsfwd + 2).CellType = dbct
        Dim nRow As Integer = 11
        Using conn As New OleDbConnection(Main.strConnection)
            conn.Open()
            SQL = "Select ACCT,Type, ACCTName, LYACT_12," & Main.nTSBYPER & " from NL" & Main.VER & " where (ACCT=? or (Type = 'BPT' And Meth1 = 'EMPTAX')) and CC = ? Order by ACCT;"
            Dim cmd As New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@ACCT", If(Main.Acc, ""))
            cmd.Parameters.AddWithValue("@CC", If(Main.CCTemp, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            If reader.HasRows Then
                While reader.Read()
                    ' The label joins the account code and name with a semicolon.
                    SS.ActiveSheet.Cells(nRow, 1).Text = reader(0) & ";" & reader(2)
                    For i = 0 To Main.Mnthsfwd
                        SS.ActiveSheet.Cells(nRow, i + 2).Text = reader(i + 3)
                    Next
                    nRow = nRow + 1
                End While
            End If
        End Using
        SS.ActiveSheet.Cells(nRow, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        SS.ActiveSheet.Cells(nRow, 1).Text = "C/F Totals:"
        SS.ActiveSheet.Rows(nRow).Border = bordTopBottom
        SS.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        For i = 0 To Main.Mnthsfwd
            ' With three accounts in rows 11 to 13, nRow is 14 and the formula sums R[-1]C:R[-3]C,
            ' which covers rows 13 up to 11.
            SS.ActiveSheet.Cells(nRow, i + 2).Formula = "sum(R[-1]C:R[-" & (nRow - 11) & "]C)"
        Next
        ' Shrinks the 50 preset rows so that the totals row is the last row.
        SS.ActiveSheet.Rows.Count = nRow + 1
    End Sub

End Class
