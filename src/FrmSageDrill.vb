' Lists Sage audit journal transactions for one nominal code (Main.Acc) over a chosen month, or
' over all twelve periods, of the current or last year. On load the form reads the ODBC data
' source name for cost centre Main.CCTemp from the local database over OleDb and asks for the
' manager password. Setting the period combo then triggers List. List works out the date range
' from Main.Periods, using the shared Mnthno that ConvertMnthtoMnthno sets. It then queries
' AUDIT_JOURNAL over ODBC and fills the spreadsheet, ending with a total row.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports FarPoint.Win.Spread.CellType

Public Class FrmSageDrill
    Dim SQL As String
    Dim i As Integer
    Dim txtcell As New TextCellType
    Dim nmbrcell As New NumberCellType
    Dim Vartext As String
    Dim Mnthno As Integer

    Private Sub FrmSageDrill_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        ToolStripLabel1.Text = Main.Acc
        ToolStripLabel2.Text = Main.CCTemp
        'get Dsn
        Using conn As OleDbConnection = New OleDbConnection(Main.strConnection)
            conn.Open()
            SQL = "SELECT dbase,userid,myserver from CC WHERE CC=?;"
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, conn)
            cmd.Parameters.AddWithValue("@CC", Main.CCTemp & "")
            Dim rdr As OleDbDataReader = cmd.ExecuteReader()
            ' If several CC rows match, the last one read sets the label; if none match, the label
            ' keeps its existing text.
            While rdr.Read()
                If IsDBNull(rdr.Item(0)) Then
                    ToolStripLabel3.Text = "SageLine50v23"
                Else
                    ToolStripLabel3.Text = rdr.Item(0)
                End If
            End While
        End Using
        'Password
        Vartext = InputBox("Please enter Sage Manager Password")
        nmbrcell.ShowSeparator = True
        nmbrcell.DecimalPlaces = 2
        nmbrcell.MaximumValue = 9999999999999.0
        nmbrcell.MinimumValue = -9999999999999.0
        ' This fires the ToolStripComboBox1 handler, which calls List even while Loading is True.
        ' The year combo's handler skips its call during load, so the grid is not built a second
        ' time.
        ToolStripComboBox1.SelectedIndex = Main.Period
        ToolStripComboBox2.SelectedIndex = 0  'current Year
        Loading = False
    End Sub

    Sub List()
        ' Any failure from here on, not only a connection failure, jumps to L3. There the sheet is
        ' cut to one row.
        On Error GoTo L3
        ss.Reset()
        ss.ActiveSheet.Rows.Count = 20000
        ss.ActiveSheet.Columns.Count = 10
        ss.ActiveSheet.SetColumnWidth(0, 90)
        ss.ActiveSheet.SetColumnWidth(3, 90)
        ss.ActiveSheet.SetColumnWidth(4, 95)
        ss.ActiveSheet.SetColumnWidth(5, 90)
        ss.ActiveSheet.SetColumnWidth(6, 90)
        ss.ActiveSheet.SetColumnWidth(7, 90)
        ss.ActiveSheet.SetColumnWidth(8, 200)
        ss.ActiveSheet.Columns(9).CellType = nmbrcell
        ss.ActiveSheet.Columns(3, 6).CellType = txtcell
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Dim ODBCString As String = ""
        ODBCString = "DSN=" & ToolStripLabel3.Text & ";Uid=Manager;Pwd=" & Vartext & ""
        Dim Year1, Year2, Month1, Month2 As Integer
        ' Each Periods entry is read as a three-letter month at the start and a four-digit year at
        ' the end. The year text is converted implicitly to an integer, and "Last Year" subtracts
        ' one from it.
        If ToolStripComboBox1.Text = "ALL" Then
            ConvertMnthtoMnthno(Strings.Left(Main.Periods(1), 3))
            Month1 = Mnthno
            ConvertMnthtoMnthno(Strings.Left(Main.Periods(12), 3))
            Month2 = Mnthno
            If ToolStripComboBox2.Text = "Last Year" Then
                Year1 = Strings.Right(Main.Periods(1), 4) - 1
                Year2 = Strings.Right(Main.Periods(12), 4) - 1
            Else   'current year
                Year1 = Strings.Right(Main.Periods(1), 4)
                Year2 = Strings.Right(Main.Periods(12), 4)
            End If
        Else
            If ToolStripComboBox2.Text = "Last Year" Then
                ' Here Periods is looked up by the combo's text rather than by a numeric position.
                Year1 = Strings.Right(Main.Periods(ToolStripComboBox1.Text), 4) - 1
            Else
                Year1 = Strings.Right(Main.Periods(ToolStripComboBox1.Text), 4)
            End If
            ' This sets Mnthno, which the single-month query and label below rely on.
            ConvertMnthtoMnthno(Strings.Left(Main.Periods(ToolStripComboBox1.Text), 3))
        End If
        If ToolStripComboBox1.Text = "ALL" Then
            ' For example, Periods(1)="Apr 2023" and Periods(12)="Mar 2024" give 2023-04-01 to
            ' 2024-03-31.
            SQL = "Select AUDIT_JOURNAL.TRAN_NUMBER, AUDIT_JOURNAL.TYPE, AUDIT_JOURNAL.DATE, AUDIT_JOURNAL.ACCOUNT_REF, AUDIT_JOURNAL.NOMINAL_CODE, AUDIT_JOURNAL.BANK_CODE, AUDIT_JOURNAL.INV_REF, AUDIT_JOURNAL.USER_NAME, AUDIT_JOURNAL.DETAILS, AUDIT_JOURNAL.AMOUNT FROM AUDIT_JOURNAL WHERE (AUDIT_JOURNAL.NOMINAL_CODE='" & Replace(Main.Acc, "'", "''") & "') AND (AUDIT_JOURNAL.DATE>={d '" & Year1 & "-" & Format(Month1, "00") & "-01'}) AND (AUDIT_JOURNAL.DATE<={d '" & Year2 & "-" & Format(Month2, "00") & "-" & Date.DaysInMonth(Year2, Month2) & "'});"
            ToolStripLabel8.Text = "From " & Year1 & "-" & Month1 & "-01 to " & Year2 & "-" & Month2 & "-" & Date.DaysInMonth(Year2, Month2)
        Else
            ' For example, an entry "Feb 2024" gives the range 2024-02-01 to 2024-02-29, because
            ' DaysInMonth allows for the leap year.
            SQL = "Select AUDIT_JOURNAL.TRAN_NUMBER, AUDIT_JOURNAL.TYPE, AUDIT_JOURNAL.DATE, AUDIT_JOURNAL.ACCOUNT_REF, AUDIT_JOURNAL.NOMINAL_CODE, AUDIT_JOURNAL.BANK_CODE, AUDIT_JOURNAL.INV_REF, AUDIT_JOURNAL.USER_NAME, AUDIT_JOURNAL.DETAILS, AUDIT_JOURNAL.AMOUNT FROM AUDIT_JOURNAL WHERE (AUDIT_JOURNAL.NOMINAL_CODE='" & Replace(Main.Acc, "'", "''") & "') AND (AUDIT_JOURNAL.DATE>={d '" & Year1 & "-" & Format(Mnthno, "00") & "-01'}) AND (AUDIT_JOURNAL.DATE<={d '" & Year1 & "-" & Format(Mnthno, "00") & "-" & Date.DaysInMonth(Year1, Mnthno) & "'});"
            ' Unlike the query, the label shows the month without zero padding, for example
            ' 2024-2-01.
            ToolStripLabel8.Text = "From " & Year1 & "-" & Mnthno & "-01 to " & Year1 & "-" & Mnthno & "-" & Date.DaysInMonth(Year1, Mnthno)
        End If
        Using conn As OdbcConnection = New OdbcConnection(ODBCString)
            conn.Open()
            Dim cmd As OdbcCommand = New OdbcCommand(SQL, conn)
            Dim rdr As OdbcDataReader = cmd.ExecuteReader()
            'Column Headings
            Rowcnt = 0
            For i = 0 To rdr.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(Rowcnt, i).Text = rdr.GetName(i)
            Next
            'add data rows
            If rdr.HasRows Then
                While rdr.Read()
                    ' The sheet grows by doubling when the preset 20000 rows fill up, so row 20000
                    ' takes it to 40000.
                    If Rowcnt >= ss.ActiveSheet.Rows.Count Then ss.ActiveSheet.Rows.Count = Rowcnt * 2
                    For i = 0 To rdr.FieldCount - 1
                        ' Null fields become empty text. Every value is written as cell text, in
                        ' the reader's column order.
                        ss.ActiveSheet.Cells(Rowcnt, i).Text = If(IsDBNull(rdr(i)), "", rdr(i))
                    Next
                    Rowcnt = Rowcnt + 1
                End While
            End If
            conn.Close()
        End Using
        ' This trims the sheet to the data rows plus one total row.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 8).Text = "Total:"
        If Rowcnt > 0 Then
            ' The formula relies on the R1C1 style set earlier. With Rowcnt=5 it sits in row 5 and
            ' sums R[-5]C:R[-1]C, which covers rows 0 to 4 of the AMOUNT column.
            ss.ActiveSheet.Cells(Rowcnt, 9).Formula = "sum(R[-" & Rowcnt & "]C:R[-1]C)"
        Else
            ' An empty result would make the range R[-0]C:R[-1]C invalid, so a plain zero is
            ' written instead.
            ss.ActiveSheet.Cells(Rowcnt, 9).Value = 0
        End If
        Exit Sub
L3:
        MsgBox("Error connecting to Sage. Check Password and DSN")
        ss.ActiveSheet.Rows.Count = 1
    End Sub
    ''' <summary>
    ''' An abbreviation not in the list leaves Mnthno at whatever the previous call set.
    ''' </summary>
    Public Sub ConvertMnthtoMnthno(Mnth)
        If Mnth = "Jan" Then
            Mnthno = 1
        ElseIf Mnth = "Feb" Then
            Mnthno = 2
        ElseIf Mnth = "Mar" Then
            Mnthno = 3
        ElseIf Mnth = "Apr" Then
            Mnthno = 4
        ElseIf Mnth = "May" Then
            Mnthno = 5
        ElseIf Mnth = "Jun" Then
            Mnthno = 6
        ElseIf Mnth = "Jul" Then
            Mnthno = 7
        ElseIf Mnth = "Aug" Then
            Mnthno = 8
        ElseIf Mnth = "Sep" Then
            Mnthno = 9
        ElseIf Mnth = "Oct" Then
            Mnthno = 10
        ElseIf Mnth = "Nov" Then
            Mnthno = 11
        ElseIf Mnth = "Dec" Then
            Mnthno = 12
        End If
    End Sub
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Dbchecks.Savexlsx(SaveFileDialog1, ss)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Main.FrmCloseMgt()
        Main.FrmOpenMgt(FrmFcastDrill)
    End Sub

    ''' <summary>
    ''' Rowcnt is shared between List and its total-row logic.
    ''' </summary>
    Dim Rowcnt As Integer
    ''' <summary>
    ''' Loading is True only inside the Load handler.
    ''' </summary>
    Dim Loading As Boolean
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        List()
    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Not (Loading) Then
            List()
        End If
    End Sub
End Class
