Imports System.Data.OleDb

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    ''' <summary>Sets nTbl, the table the TB import reads: the named range TB if the workbook has one, else its first sheet.</summary>
    Sub FileCheck()
        Using cn As New OleDbConnection("PROVIDER=" & Main.Provider & ";DATA SOURCE=" & ToolStripTextBox1.Text & ";Extended Properties='Excel 12.0 Xml;HDR=YES';")
            cn.Open()
            nTbl = If(cn.GetSchema("Tables", New String() {Nothing, Nothing, "TB", Nothing}).Rows.Count > 0, "TB", "[Sheet1$]")
        End Using
    End Sub

    ''' <summary>After Sync COA from an NL sheet: gives every NL account of a group (ACCTGP0) the ACCTGP1-4 the sheet holds for it.</summary>
    Sub IMPAcctgp1()
        If ComboBox1.Text <> "NL" Then
            MsgBox("ACCTGP1-4 can only be imported from an NL sheet")
            Exit Sub
        End If
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("UPDATE NL INNER JOIN NLTEMP ON NL.ACCTGP0 = NLTEMP.ACCTGP0 SET NL.ACCTGP1 = NLTEMP.ACCTGP1, NL.ACCTGP2 = NLTEMP.ACCTGP2, " &
                "NL.ACCTGP3 = NLTEMP.ACCTGP3, NL.ACCTGP4 = NLTEMP.ACCTGP4 WHERE NLTEMP.ACCTGP1 Is Not Null", cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Import NL by month: reads range NL (else the first sheet) of the chosen file, in the layout Button4 exports, back into NL
    ''' for the series in ComboBox2. B and E rows come as BF plus monthly movements and are stored as
    ''' balances; missing accounts are added. The ledger is then recalculated.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ToolStripTextBox1.Text = "" Then
            MsgBox("Please Choose File using 'Get File'")
            Exit Sub
        End If
        Dim acfx As String = "CYBUD_", prevyr As String = "LYACT_12"
        If ComboBox2.Text = "Current Yr" Then
            acfx = "CYFCT_"
        ElseIf ComboBox2.Text = "Last Yr" Then
            acfx = "LYACT_"
            prevyr = "PYACT_12"
        End If
        Dim Num = Function(o As Object) If(IsDBNull(o) OrElse CStr(o) = "", 0, CDbl(o))
        Label4.Text = "NL Data Imported; Accounts Added:"
        ss.ActiveSheet.Rows.Count = 5000
        Rowcnt = 0
        Using cnXL As New OleDbConnection("PROVIDER=" & Provider & ";DATA SOURCE=" & ToolStripTextBox1.Text & ";Extended Properties='Excel 12.0 Xml;HDR=YES';"),
              cn As New OleDbConnection(strConnection)
            cnXL.Open()
            cn.Open()
            Dim src As String = If(cnXL.GetSchema("Tables", New String() {Nothing, Nothing, "NL", Nothing}).Rows.Count > 0, "NL", "[Sheet1$]")
            Dim rdr As OleDbDataReader = New OleDbCommand("SELECT * FROM " & src, cnXL).ExecuteReader()
            Dim cmd As New OleDbCommand With {.Connection = cn}
            While rdr.Read()
                If IsDBNull(rdr("ACCT")) Then Continue While
                Dim acct As String = Trim(rdr("ACCT")), cc As String = rdr("CC") & "", typ As String = rdr("TYPE") & ""
                Dim bs As Boolean = Strings.Left(typ, 1) = "B" Or Strings.Left(typ, 1) = "E"
                cmd.CommandText = "SELECT Count(*) FROM NL WHERE ACCT=? and CC=?"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("?", acct)
                cmd.Parameters.AddWithValue("?", cc)
                If CInt(cmd.ExecuteScalar()) = 0 Then
                    cmd.CommandText = "INSERT INTO NL (ACCT,CC,TYPE,ACCTGP) VALUES (?,?,?,999)"
                    cmd.Parameters.AddWithValue("?", typ)
                    cmd.ExecuteNonQuery()
                    For i = 0 To 4
                        ss.ActiveSheet.Cells(Rowcnt, i).Text = rdr(i) & ""
                    Next
                    ss.ActiveSheet.Cells(Rowcnt, 5).Text = "Account Added From NL file"
                    Rowcnt += 1
                End If
                cmd.Parameters.Clear()
                cmd.CommandText = "UPDATE NL SET ACCTName=?,ACCTGP0=?,ACCTGP1=?,ACCTGP2=?,ACCTGP3=?,ACCTGP4=?"
                cmd.Parameters.AddWithValue("?", Strings.Left(Replace(rdr("ACCTname") & "", "'", ""), If(fs > 0, fs, 255)))
                For i = 0 To 4
                    cmd.Parameters.AddWithValue("?", rdr("ACCTGP" & i) & "")
                Next
                ' EPB months are set by the recalculation, as the export leaves out last year's profit.
                If typ <> "EPB" Then
                    Dim bal As Double = If(bs, Num(rdr("BF")), 0)
                    If bs Then
                        cmd.CommandText &= "," & prevyr & "=?"
                        cmd.Parameters.AddWithValue("?", bal)
                    End If
                    For m = 1 To 12
                        bal = If(bs, bal, 0) + Num(rdr(acfx & m))
                        cmd.CommandText &= "," & acfx & m & "=?"
                        cmd.Parameters.AddWithValue("?", bal)
                    Next
                End If
                cmd.CommandText &= " WHERE ACCT=? and CC=?"
                cmd.Parameters.AddWithValue("?", acct)
                cmd.Parameters.AddWithValue("?", cc)
                cmd.ExecuteNonQuery()
            End While
            rdr.Close()
        End Using
        ss.ActiveSheet.Rows.Count = Rowcnt

        RemoveBlanks()
        CheckSystemAcc()
        CheckMainTypes()
        UpdateSort()
        CCTemp = ToolStripComboBox1.Text
        If acfx = "CYFCT_" Then
            BSrecalc()
        Else
            TS = Replace(acfx, "_", "")
            TSBSRecalc("BS")
            TS = "CYFCT"
        End If
        MsgBox("The NL by month (" & ComboBox2.Text & ") has been imported from " & ToolStripTextBox1.Text)
    End Sub
End Class
