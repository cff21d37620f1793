' Prepares a form for importing a chart of accounts from an Excel workbook. On load it sets up a
' six-column grid and a two-decimal number format, reads the size of the account-name field in the
' NL table into fs, and fills the cost-centre toolbar list from the CC table. The browse button
' lets the user pick an .xls or .xlsx file and shows its path in the toolbar text box.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form


    Private SQL As String
    ''' <summary>
    ''' Size of the ACCTName column in NL, set from the schema read at load; it stays zero until
    ''' then.
    ''' </summary>
    Private fs As Integer
    Private ReadOnly txt As New TextCellType
    Private ReadOnly dbct As New NumberCellType

    Private Sub FrmImportTB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 2
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        ToolStripProgressBar1.Visible = False
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "ACCT"
        ss.ActiveSheet.Columns(0).CellType = txt
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "ACCTDesc"
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "CC"
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "TYPE"
        ss.ActiveSheet.ColumnHeader.Cells(0, 4).Text = "ACCTGP0"
        ss.ActiveSheet.ColumnHeader.Cells(0, 5).Text = "Balance"
        ss.ActiveSheet.Columns.Count = 6
        ss.ActiveSheet.Columns(1).Width = 180.0F
        ss.ActiveSheet.Columns(4).Width = 180.0F
        ss.ActiveSheet.Columns(5).Width = 180.0F
        ss.ActiveSheet.Rows.Count = 100
        Dim cmd As New OleDbCommand
        Dim ds As DataTable
        Dim r1 As OleDbDataReader
        Dim dr As DataRow
        Using con As New OleDbConnection(Main.strConnection)
            con.Open()
            cmd.Connection = con
            cmd.CommandText = "SELECT ACCTName FROM NL"
            r1 = cmd.ExecuteReader(CommandBehavior.KeyInfo)
            ds = r1.GetSchemaTable
            For Each dr In ds.Rows
                ' Column 2 of a schema table is ColumnSize. Only ACCTName is selected, so there is
                ' one schema row and fs ends up as that field's size.
                fs = CInt(dr(2).ToString)
            Next
            r1.Close()
            ' RegL or UnReg limits the list to the single cost centre 001FCT; otherwise every cost
            ' centre except MAIN is listed in code order.
            If Main.Register = "RegL" Or Main.Register = "UnReg" Then
                SQL = "Select * from CC where CC='001FCT'"
            Else
                SQL = "Select * from CC where CC<>'MAIN' Order by CC"
            End If
            Dim cm1 As OleDbCommand = New OleDbCommand(SQL, con)
            Dim r2 As OleDbDataReader = cm1.ExecuteReader
            While r2.Read
                ToolStripComboBox1.Items.Add("" & r2.Item(0))
            End While
            ' Setting index 0 needs the query to have returned at least one cost centre.
            ToolStripComboBox1.SelectedIndex = 0
            ToolStripComboBox2.SelectedIndex = 0
            r2.Close()
        End Using
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        With OpenFileDialog1
            .InitialDirectory = Main.ProPath & "\import"
            .FileName = "*.xls"
            .Title = "COA to Import"
            .Filter = "xls file(*.xls)|*.xls|xlsx file(*.xlsx)|*.xlsx"
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
        End With
        ' On cancel the current path is kept.
        ToolStripTextBox1.Text = OpenFileDialog1.FileName
    End Sub

End Class
