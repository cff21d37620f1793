' Exports accounting data from an OLE DB database into the form's spreadsheet control ss, saves
' the sheet as an .xlsx file under ProPath\Import and opens it with Openxlsx so the user can edit
' it and reimport it. Each export handler opens its own connection and reshapes ss.ActiveSheet to
' the columns it needs, with 5000 rows as working space. It then fills rows from a data reader and
' trims the row count to the rows written. The sheet is switched to A1 references just before
' SaveExcel. SQL, i, Rowcnt, Period, dbct, strConnection and ProPath are shared state declared
' outside these handlers.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Excel
Imports System.IO

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by ToolStripButton4_Click in this code; each click starts a new Excel instance and
    ''' overwrites both references.
    ''' </summary>
    Dim Excelapp As Microsoft.Office.Interop.Excel.Application
    Dim Excelbook As Microsoft.Office.Interop.Excel.Workbook

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Using dbconn As New OleDb.OleDbConnection(strConnection)
            dbconn.Open()
            ' Orders groups by type category: INC first, then types starting CO, OV and DEP, then
            ' XCT, INT, TAX and DIV, then types starting B, and every other type last (99); REF
            ' breaks ties within a category.
            SQL = "SELECT TYPE,ACCTGP FROM ACCTGP Order by IIf([TYPE]='INC',1,IIf(left([TYPE],2)='CO',2,IIf(left([TYPE],2)='OV',3,IIf(left([TYPE],3)='DEP',4,IIf([TYPE]='XCT',5,IIf([TYPE]='INT',6,IIf([TYPE]='TAX',7,IIf([TYPE]='DIV',8,IIf(left([TYPE],1)='B',9,99))))))))),REF;"
            Dim Dbcomm1 As New OleDb.OleDbCommand(SQL, dbconn)

            Dim Dbread As OleDbDataReader = Dbcomm1.ExecuteReader()
            With ss.ActiveSheet
                .Columns.Count = 2
                .Rows.Count = 5000
                ' Headings go in data row 0 rather than the column header, so they are saved as
                ' the first worksheet row and data starts at row 1.
                .Cells(0, 0).Text = "TYPE"
                .Cells(0, 1).Text = "ACCTGP"
                .Columns(1).Width = 250

                If Dbread.HasRows Then
                    i = 0
                    Do While Dbread.Read()
                        i += 1
                        .Cells(i, 0).Text = Dbread(0)
                        .Cells(i, 1).Text = Dbread(1)
                    Loop
                End If
                ' Row 0 holds the headings, so i data rows need i + 1 rows; for example, 40 groups
                ' leave 41 rows.
                .Rows.Count = i + 1
            End With
            dbconn.Close()
        End Using

        Dim CSFilespec As String = ProPath & "\Import\ACCTGP0.xlsx"
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        ss.ActiveSheet.Protect = False

        Try
            ss.SaveExcel(CSFilespec, CType(16, FarPoint.Excel.ExcelSaveFlags))
        Catch ex As Exception
            ' A failed save shows the error and the file is not opened.
            MsgBox(ex.Message)
            ' The reference style is restored on both the failure and the success path, so the
            ' sheet returns to R1C1 after the temporary A1 switch for saving.
            ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            Exit Sub
        End Try
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Openxlsx(CSFilespec)
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Label4.Text = "TB Data Exported"
        Dim acfx As String
        Dim bal As Double = 0
        ' Reader columns 5 to 16 hold the twelve monthly fields, so 4 + Period indexes the current
        ' period's field; Period 3 gives column 7, which is acfx & "3".
        Dim pervar As Integer = 4 + Int(Period)
        If ToolStripComboBox2.Text = "Current Period" Then
            acfx = "CYFCT_"
        Else
            acfx = "LYACT_"
        End If

        Using dbconn As New OleDb.OleDbConnection(strConnection)
            dbconn.Open()
            ' Account 1PLCY and types starting with S are excluded; the cost-centre text is passed
            ' as a parameter to LIKE, so wildcards typed in the combo box take effect.
            SQL = "SELECT ACCT,ACCTname,CC,TYPE,ACCTGP0," + acfx + "1, " + acfx + "2, " + acfx + "3, " + acfx + "4, " + acfx + "5, " + acfx + "6, " + acfx + "7, " + acfx + "8, " + acfx + "9, " + acfx + "10, " + acfx + "11, " + acfx + "12 FROM NL WHERE (ACCT <> '1PLCY' and left(TYPE,1) <> 'S') and CC like ? Order by ACCT;"
            Dim Dbcomm1 As New OleDb.OleDbCommand(SQL, dbconn)
            Dbcomm1.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)

            Dim Dbread As OleDbDataReader = Dbcomm1.ExecuteReader()
            With ss.ActiveSheet
                .Columns.Count = 6
                .Rows.Count = 5000
                ' Unlike the ACCTGP export, headings go in the column header here and data starts
                ' at row 0.
                .ColumnHeader.Cells(0, 0).Text = "ACCT"
                .ColumnHeader.Cells(0, 1).Text = "ACCTname"
                .Columns(1).Width = 150
                .ColumnHeader.Cells(0, 2).Text = "CC"
                .ColumnHeader.Cells(0, 3).Text = "TYPE"
                .ColumnHeader.Cells(0, 4).Text = "ACCTGP0"
                .ColumnHeader.Cells(0, 5).Text = "Balance"
                .Columns(5).CellType = dbct
                Rowcnt = 0
                If Dbread.HasRows Then
                    Do While Dbread.Read()
                        ' Only the first five reader columns are copied as read; the twelve
                        ' monthly fields feed the derived Balance column.
                        For i = 0 To 4
                            .Cells(Rowcnt, i).Text = Dbread(i)
                        Next
                        ' Types starting with E or B take the single stored figure for the period,
                        ' or month 12 for last year, while all other types are summed from month 1
                        ' up to the period.
                        If Microsoft.VisualBasic.Left(Dbread(3), 1) = "E" Or Microsoft.VisualBasic.Left(Dbread(3), 1) = "B" Then
                            If ToolStripComboBox2.Text = "Current Period" Then
                                .Cells(Rowcnt, 5).Text = Dbread(pervar)
                            Else
                                .Cells(Rowcnt, 5).Text = Dbread(4 + 12)
                            End If
                        Else
                            If ToolStripComboBox2.Text = "Current Period" Then
                                bal = 0
                                ' Example: Period 3 with monthly values 100, 50 and -20 gives a
                                ' balance of 130.
                                For i = 1 To Period
                                    bal = bal + Dbread(4 + i)
                                Next
                                .Cells(Rowcnt, 5).Text = bal
                            Else
                                ' Last-year figures for types other than E and B are the total of
                                ' all twelve months, reader columns 5 to 16.
                                .Cells(Rowcnt, 5).Text = Dbread(5) + Dbread(6) + Dbread(7) + Dbread(8) + Dbread(9) + Dbread(10) + Dbread(11) + Dbread(12) + Dbread(13) + Dbread(14) + Dbread(15) + Dbread(16)
                            End If
                        End If
                        Rowcnt += 1
                    Loop
                End If
                .Rows.Count = Rowcnt
            End With
            dbconn.Close()
        End Using
        Dim CSFilespec As String = ProPath & "\Import\TBimport.xlsx"
        ' A1 references are set just before saving; this handler does not switch back to R1C1
        ' afterwards.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        ss.ActiveSheet.Protect = False
        ss.SaveExcel(CSFilespec, CType(20, FarPoint.Excel.ExcelSaveFlags))
        MsgBox("Exported To " & ProPath & "\Import\TBimport.xlsx. Make any changes to TB balances then select this file and click TB Import to  reimport. Prerequisites: Name whole range TB.")
        Openxlsx(CSFilespec)

    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ' The help file is looked for under torriRen on the same drive as the running executable.
        Dim strHelpFile As String = System.IO.Path.Combine(Microsoft.VisualBasic.Left(Application.ExecutablePath, 1) & ":\torriRen\", "torriRen.chm")
        Help.ShowHelp(Me.ParentForm, strHelpFile, HelpNavigator.Topic, "ImportTB.htm")
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' Late-bound CreateObject starts a new Excel instance on every click and makes it visible
        ' before opening TB-NL.xlsx from the import folder.
        Excelapp = CreateObject("Excel.Application", "")
        Excelapp.Application.Visible = True
        Excelbook = Excelapp.Workbooks.Open(ProPath & "\Import\TB-NL.xlsx")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Label4.Text = "NL Data Exported:"
        Dim acfx As String
        Dim prevyr As String
        ' The brought-forward figure is always month 12 of the year before the chosen one:
        ' LYACT_12 for the current year and for the budget, PYACT_12 for last year.
        If ComboBox2.Text = "Current Yr" Then
            acfx = "CYFCT_"
            prevyr = "LYACT_12"
        ElseIf ComboBox2.Text = "Last Yr" Then
            acfx = "LYACT_"
            prevyr = "PYACT_12"
        Else
            acfx = "CYBUD_"
            prevyr = "LYACT_12"
        End If

        ' The sheet is reshaped before the query runs: columns 0 to 8 identify the account, column
        ' 9 is BF and columns 10 to 21 are the twelve months named after acfx.
        With ss.ActiveSheet
            .Columns.Count = 22
            .Rows.Count = 5000
            .ColumnHeader.Cells(0, 0).Text = "ACCT"
            .ColumnHeader.Cells(0, 1).Text = "ACCTname"
            .Columns(1).Width = 150
            .ColumnHeader.Cells(0, 2).Text = "CC"
            .ColumnHeader.Cells(0, 3).Text = "TYPE"
            .ColumnHeader.Cells(0, 4).Text = "ACCTGP0"
            .ColumnHeader.Cells(0, 5).Text = "ACCTGP1"
            .ColumnHeader.Cells(0, 6).Text = "ACCTGP2"
            .ColumnHeader.Cells(0, 7).Text = "ACCTGP3"
            .ColumnHeader.Cells(0, 8).Text = "ACCTGP4"
            .ColumnHeader.Cells(0, 9).Text = "BF"
            For i = 1 To 12
                .ColumnHeader.Cells(0, 9 + i).Text = acfx & i
            Next
            .Columns(9, 21).CellType = dbct
        End With

        Using dbconn As New OleDb.OleDbConnection(strConnection)
            dbconn.Open()
            ' Excludes 1CASH, 1DISP and VATCONTRA, accounts beginning 1ACCR, 1PREP, 1PL or 1VAT,
            ' and types starting with S; BF is aliased so that reader column 9 matches sheet
            ' column 9.
            SQL = "SELECT ACCT,ACCTname,CC,TYPE,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4," & prevyr & " as [BF], " + acfx + "1, " + acfx + "2, " + acfx + "3, " + acfx + "4, " + acfx + "5, " + acfx + "6, " + acfx + "7, " + acfx + "8, " + acfx + "9, " + acfx + "10, " + acfx + "11, " + acfx + "12 FROM NL WHERE (ACCT <> '1CASH' and left(ACCT,5) <> '1ACCR' and left(ACCT,5) <> '1PREP' and ACCT <> '1DISP' and ACCT <> 'VATCONTRA' and left(ACCT,3) <> '1PL' and left(TYPE,1) <> 'S' and left(ACCT,4) <> '1VAT') and CC like ? Order by ACCT;"
            Dim Dbcomm1 As New OleDb.OleDbCommand(SQL, dbconn)
            Dbcomm1.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)

            Dim Dbread As OleDbDataReader = Dbcomm1.ExecuteReader()
            With ss.ActiveSheet
                Rowcnt = 0
                If Dbread.HasRows Then
                    Do While Dbread.Read()
                        ' For E and B types, each month becomes the change from the previous
                        ' column, turning running balances into movements; BF 1000, month 1 of
                        ' 1200 and month 2 of 1100 give 200 and -100.
                        If Microsoft.VisualBasic.Left(Dbread(3), 1) = "E" Or Microsoft.VisualBasic.Left(Dbread(3), 1) = "B" Then
                            For i = 0 To 9
                                ' Appending an empty string turns a DBNull field into empty text.
                                .Cells(Rowcnt, i).Text = Dbread(i) & ""
                            Next
                            For i = 10 To 21
                                .Cells(Rowcnt, i).Text = Dbread(i) - Dbread(i - 1)
                            Next
                            ' EPB accounts get a zero first-month movement instead of the
                            ' difference from BF.
                            If Dbread(3) = "EPB" Then
                                .Cells(Rowcnt, 10).Text = "0"
                            End If
                        Else
                            For i = 0 To 21
                                .Cells(Rowcnt, i).Text = Dbread(i) & ""
                            Next
                            ' Other types keep their monthly values as read but have BF shown as
                            ' zero.
                            .Cells(Rowcnt, 9).Text = "0"
                        End If
                        Rowcnt += 1
                    Loop
                End If
                ' Trims the 5000 working rows to the rows actually written, so the saved file has
                ' no blank trailing rows.
                .Rows.Count = Rowcnt
            End With
            dbconn.Close()
        End Using

        Dim CSFilespec As String = ProPath & "\Import\NLimport.xlsx"
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        ss.ActiveSheet.Protect = False
        ss.SaveExcel(CSFilespec, CType(20, FarPoint.Excel.ExcelSaveFlags))
        MsgBox("Exported To " & ProPath & "\Import\NLimport.xlsx. You can make changes To Descriptions, Acctgp's,Balances and Add Accounts then select file click Import NL by month to reimport. Prerequisites: Name whole range NL.")
        Openxlsx(CSFilespec)
    End Sub
End Class
