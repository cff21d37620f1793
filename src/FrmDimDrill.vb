' Reads server, database and user details for the CCTemp prefix from the CC table and asks once
' for a password. List then loads the detail rows posted to Acc from that second database into the
' active sheet of SS, with a summed total row. Load must gather the connection details and
' password before it sets the period combo, because that change runs List at once. Each later
' period or year change rebuilds the sheet from scratch.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Public Class FrmDimDrill
    Dim SQL As String
    Dim i As Integer
    Dim txtcell As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
    Dim nmbrcell As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
    ''' <summary>
    ''' Vartext keeps the password typed at load, and each List call reuses it. Loading stops the
    ''' year combo from listing while Load sets it.
    ''' </summary>
    Dim Vartext As String, Mnthno As Integer, Loading As Boolean, Rowcnt As Integer
    Dim Nmyserver, Ndbase, Nuserid
    Private Sub FrmDimDrill_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Loading = True
        ToolStripLabel1.Text = Acc
        ToolStripLabel2.Text = CCTemp
        Using SQLConnection As OleDbConnection = New OleDbConnection(strConnection)
        SQLConnection.Open()
        ' The key is the first CoDigits characters of CCTemp padded with underscores to six
        ' characters. For example, with CoDigits 2 and CCTemp "AB1234", the compare value is
        ' "AB____". If several rows match, the last non-null row wins.
        SQL = "Select myserver,dbase,userid from CC " & _
        "WHERE CC = ?+left('______',?);"
            Dim SQLComm As OleDbCommand = New OleDbCommand(SQL, SQLConnection)
            SQLComm.Parameters.AddWithValue("?", Strings.Left(CCTemp, CoDigits))
            SQLComm.Parameters.AddWithValue("?", Int(6 - CoDigits))
            Dim rdr As OleDbDataReader = SQLComm.ExecuteReader()

            While rdr.Read()
                If Not IsDBNull(rdr(0)) Then
                    ToolStripLabel3.Text = rdr(0) & ";" & rdr(1)
                    Nmyserver = rdr(0)
                    Ndbase = rdr(1)
                    Nuserid = rdr(2)
                End If
            End While
        End Using

        Vartext = InputBox("Please enter Dims SA Password")
        nmbrcell.ShowSeparator = True
        nmbrcell.DecimalPlaces = 2
        nmbrcell.MaximumValue = 9999999999999
        nmbrcell.MinimumValue = -9999999999999
        ' This runs List immediately, since the period handler has no Loading guard. So the
        ' details and password above must already be set.
        ToolStripComboBox1.SelectedIndex = Period
        ' Loading is still True here, so this change does not list a second time.
        ToolStripComboBox2.SelectedIndex = 0
        Loading = False

    End Sub
    Sub List()
        ' Any failure, such as a wrong password or an unreachable server, jumps to L3.
        On Error GoTo L3
        SS.Reset()
        SS.ActiveSheet.Rows.Count = 20000
        ' The sheet has 13 columns, one for each field the query selects. Column 7 is AMOUNT.
        SS.ActiveSheet.Columns.Count = 13
        SS.ActiveSheet.SetColumnWidth(0, 90)
        SS.ActiveSheet.SetColumnWidth(1, 80)
        SS.ActiveSheet.SetColumnWidth(2, 100)
        SS.ActiveSheet.SetColumnWidth(3, 100)
        SS.ActiveSheet.SetColumnWidth(4, 95)
        SS.ActiveSheet.SetColumnWidth(5, 120)
        SS.ActiveSheet.SetColumnWidth(6, 300)
        SS.ActiveSheet.SetColumnWidth(7, 90)
        SS.ActiveSheet.SetColumnWidth(8, 90)
        SS.ActiveSheet.Columns(7).CellType = nmbrcell
        SS.ActiveSheet.Columns(3, 6).CellType = txtcell
        ' R1C1 style is needed for the relative total formula written at the end.
        SS.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Dim YR As String
        If ToolStripComboBox2.Text = "Last Year" Then YR = "L" Else YR = "C"
        Dim CNN = "PROVIDER=SQLOLEDB;DATA SOURCE=" & Nmyserver & ";UID=" & Nuserid & ";PWD=" & Vartext & ";DATABASE=" & Ndbase & ""

        ' "ALL" drops the period filter. Otherwise the first parameter is the period text.
        If ToolStripComboBox1.Text = "ALL" Then
            ' AMOUNT keeps DET_NETT for SL credit notes, PL invoices, NL rows with an empty credit
            ' nominal and ACR rows. All other rows are negated. Rows with DET_BATCH_FLAG 1 or zero
            ' nett are excluded.
            SQL = "Select DET_DATE,DET_TYPE,DET_HEADER_REF as [Ref],DET_ACCOUNT,DET_ORIGIN,DET_STOCK_CODE+DET_PRICE_CODE as [CODE],DET_DESCRIPTION," &
            "(CASE WHEN [DET_LEDGER] = 'SL' AND [DET_TYPE]='CRN' THEN [DET_NETT] WHEN [DET_LEDGER] = 'PL' AND [DET_TYPE]='INV' THEN [DET_NETT] WHEN [DET_LEDGER] = 'NL' AND [DET_NOMINALCR]='' THEN [DET_NETT] WHEN [DET_TYPE]='ACR' THEN [DET_NETT] ELSE -[DET_NETT] END) AS AMOUNT,DET_NOMINALDR as [NL-Dr],DET_NOMINALCR as [NL-Cr],DET_LEDGER as [Ledger],DET_PERIODNUMBR as [Period],DET_HEADER_KEY as [Key] from SL_PL_NL_DETAIL " &
            "WHERE (DET_YEAR='" & YR & "') AND (DET_NOMINALCR=? or DET_NOMINALDR=?) AND DET_BATCH_FLAG<>1 and DET_NETT<>0;"
        Else
            SQL = "Select DET_DATE,DET_TYPE,DET_HEADER_REF as [Ref],DET_ACCOUNT,DET_ORIGIN,DET_STOCK_CODE+DET_PRICE_CODE as [CODE],DET_DESCRIPTION," &
            "(CASE WHEN [DET_LEDGER] = 'SL' AND [DET_TYPE]='CRN' THEN [DET_NETT] WHEN [DET_LEDGER] = 'PL' AND [DET_TYPE]='INV' THEN [DET_NETT] WHEN [DET_LEDGER] = 'NL' AND [DET_NOMINALCR]='' THEN [DET_NETT] WHEN [DET_TYPE]='ACR' THEN [DET_NETT] ELSE -[DET_NETT] END) AS AMOUNT,DET_NOMINALDR as [NL-Dr],DET_NOMINALCR as [NL-Cr],DET_LEDGER as [Ledger],DET_PERIODNUMBR as [Period],DET_HEADER_KEY as [Key] from SL_PL_NL_DETAIL " &
            "WHERE (DET_PERIODNUMBR=?) AND (DET_YEAR='" & YR & "') AND (DET_NOMINALCR=? or DET_NOMINALDR=?) AND DET_BATCH_FLAG<>1 and DET_NETT<>0;"
        End If
        Using cn As OleDbConnection = New OleDbConnection(CNN)
            cn.Open()
            Dim mycommand As OleDbCommand = New OleDbCommand(SQL, cn)
            ' OleDb parameters are positional, so they must be added in the same order as the ?
            ' marks. That order is the period (if used) and then Acc twice, for credit or debit
            ' nominal.
            If ToolStripComboBox1.Text <> "ALL" Then mycommand.Parameters.AddWithValue("?", ToolStripComboBox1.Text)
            mycommand.Parameters.AddWithValue("?", Acc & "")
            mycommand.Parameters.AddWithValue("?", Acc & "")
            Dim myReader As OleDbDataReader = mycommand.ExecuteReader()
            Rowcnt = 0
            For i = 0 To myReader.FieldCount - 1
                ' Rowcnt is 0 here, so names go into the single header row.
                SS.ActiveSheet.ColumnHeader.Cells(Rowcnt, i).Text = myReader.GetName(i)
            Next

            If myReader.HasRows Then
                While myReader.Read
                    ' The row count doubles when full; reaching 20000 data rows grows it to 40000.
                    If Rowcnt >= SS.ActiveSheet.Rows.Count Then SS.ActiveSheet.Rows.Count = Rowcnt * 2
                    For i = 0 To myReader.FieldCount - 1
                        If Not IsDBNull(myReader(i)) Then SS.ActiveSheet.Cells(Rowcnt, i).Text = myReader(i)
                    Next
                    Rowcnt = Rowcnt + 1
                End While
            End If
            cn.Close()
        End Using
        ' This trims the sheet to the data rows plus one total row at index Rowcnt.
        SS.ActiveSheet.Rows.Count = Rowcnt + 1
        SS.ActiveSheet.Cells(Rowcnt, 6).Text = "Total:"
        ' With 3 data rows the formula is sum(R[-3]C:R[-1]C), which adds rows 0 to 2 of column 7.
        ' With no rows the total is 0.
        If Rowcnt > 0 Then SS.ActiveSheet.Cells(Rowcnt, 7).Formula = "sum(R[-" & Rowcnt & "]C:R[-1]C)" Else SS.ActiveSheet.Cells(Rowcnt, 7).Value = 0
        Exit Sub
L3:
        MsgBox("Error connecting to Dims. Check Password and DSN")
        ' On error only one row is left, so no earlier data remains.
        SS.ActiveSheet.Rows.Count = 1
    End Sub


    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Savexlsx(SaveFileDialog1, SS)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' The current form is closed before FrmFcastDrill is opened.
        FrmCloseMgt()
        FrmOpenMgt(FrmFcastDrill)
    End Sub
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' This handler has no Loading check, so it also fires during Load.
        List()
    End Sub
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        If Not Loading Then List()
    End Sub
End Class
