' Copies chart-of-account columns from the Excel workbook named in the toolbar text box into a
' scratch NLTEMP table. It then finds NL rows that have no matching NLTEMP row and deletes each
' one, listing it in the grid. Cnt and the source name decide which columns are copied. Button2
' passes the chosen source name to InitSync.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Math

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    Public Sub DeleteOrphans(TBorNL)

        Using myCon = New OleDbConnection(strConnection)
            myCon.Open()
            Dim mycommand = New OleDbCommand With {.Connection = myCon}

            ' SELECT INTO cannot overwrite a table, so the old NLTEMP copy, if any, is dropped before
            ' each rebuild.
            Dim DropCommand As New OleDbCommand With {.Connection = myCon, .CommandText = "DROP TABLE NLTEMP;"}
            If DoesTableExist("NLTEMP") Then DropCommand.ExecuteNonQuery()

            ' When Cnt is 1, the Sect column is left out of the copy.
            If Cnt = 1 Then
                ' TB and Sheet1 sources carry only ACCTGP0, while any other source also brings
                ' ACCTGP1 to ACCTGP4. Apostrophes in the workbook path are doubled so that the
                ' path stays inside its quoted literal.
                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                    mycommand.CommandText = "SELECT ACCT, CC, TYPE, ACCTName, ACCTGP0 INTO NLTEMP" & " FROM " & TBorNL & " IN '" & Replace(Me.ToolStripTextBox1.Text, "'", "''") & "' 'EXCEL 5.0;'"

                Else
                    mycommand.CommandText = "SELECT ACCT, CC, TYPE, ACCTName, ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4 INTO NLTEMP" & " FROM " & TBorNL & " IN '" & Replace(Me.ToolStripTextBox1.Text, "'", "''") & "' 'EXCEL 5.0;'"

                End If
                mycommand.ExecuteNonQuery()
            Else

                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                    mycommand.CommandText = "SELECT ACCT, CC, TYPE, ACCTName, Sect, ACCTGP0 INTO NLTEMP" & " FROM " & TBorNL & " IN '" & Replace(Me.ToolStripTextBox1.Text, "'", "''") & "' 'EXCEL 5.0;'"

                Else
                    mycommand.CommandText = "SELECT ACCT, CC, TYPE, ACCTName, Sect, ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4 INTO NLTEMP" & " FROM " & TBorNL & " IN '" & Replace(Me.ToolStripTextBox1.Text, "'", "''") & "' 'EXCEL 5.0;'"
                End If
                mycommand.ExecuteNonQuery()

            End If

            Me.ss.ActiveSheet.ColumnCount = 7
            Me.ss.ActiveSheet.RowCount = 5000

            ' A ticked CheckBox6 skips the orphan search, but NLTEMP has still been rebuilt.
            If CheckBox6.Checked = False Then
                ' An orphan is an NL row with no NLTEMP row matching on both CC and ACCT. Cash,
                ' accrual, prepayment, VAT, ledger-control and Z accounts are spared, as are rows
                ' whose TYPE starts with S. CC is matched with LIKE, so wildcards in the combo
                ' text can cover several cost centres.
                SQL = "SELECT NL.ACCT, NL.ACCTName, NL.CC, NL.TYPE, NL.ACCTGP0, NLTemp.ACCT FROM NL LEFT JOIN NLTemp ON (NL.CC = NLTemp.CC) AND (NL.ACCT = NLTemp.ACCT) WHERE (((NLTemp.ACCT) Is Null)) and (NL.ACCT <> '1CASH' and left(NL.ACCT,5) <> '1ACCR' and left(NL.ACCT,5) <> '1PREP' and NL.ACCT <> '1DISP' and NL.ACCT <> 'VATCONTRA' and left(NL.ACCT,3) <> '1PL' and left(NL.ACCT,3) <> '1SL' and NL.ACCT <> '1INT' and left(NL.TYPE,1) <> 'S' and left(NL.ACCT,4) <> '1VAT' and left(NL.ACCT,1) <> 'Z') and NL.CC like ?"
                Dim mycommand2 As New OleDbCommand(SQL, myCon)
                mycommand2.Parameters.AddWithValue("?", Me.ToolStripComboBox1.Text)
                Dim myreader4 As OleDbDataReader
                myreader4 = mycommand2.ExecuteReader()

                If myreader4.HasRows Then
                    Rowcnt = 0
                    While myreader4.Read()

                        ' FieldCount is 6, so columns 0 to 4 are copied. After the loop i is 5,
                        ' which puts the note in column 6 and leaves column 5, the always-null
                        ' NLTemp.ACCT, blank.
                        For i = 0 To myreader4.FieldCount() - 2
                            ss.ActiveSheet.Cells(Rowcnt, i).Text = myreader4.Item(i) & ""
                        Next i
                        ss.ActiveSheet.Cells(Rowcnt, i + 1).Text = "Orphaned ACCT Deleted"
                        Rowcnt += 1
                        mycommand.CommandText = "Delete FROM [NL] WHERE ACCT = ? and CC = ?"
                        ' OleDb binds parameters by position, so the previous row's two values
                        ' must be cleared first.
                        mycommand.Parameters.Clear()
                        ' Reader columns 0 and 2 are NL.ACCT and NL.CC.
                        mycommand.Parameters.AddWithValue("?", myreader4(0))
                        mycommand.Parameters.AddWithValue("?", myreader4(2))
                        mycommand.ExecuteNonQuery()
                    End While
                End If

            End If

        End Using
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        If ComboBox1.Text = "NL" Then
            InitSync("NL")
        ElseIf ComboBox1.Text = "TB" Then
            InitSync("TB")
        Else
            InitSync("[Sheet1$]")
        End If

    End Sub
End Class
