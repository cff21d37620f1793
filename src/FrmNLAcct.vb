' Sets up a FarPoint Spread grid when the form loads, with number formats, period column headings,
' year-end borders, drawdown choices and a copy/paste context menu. The Loading flag stays true
' until List() has filled the grid, so handlers can tell setup from user edits.
Imports FarPoint.Win.Spread.Model

Partial Public Class FrmNLAcct
    Inherits System.Windows.Forms.Form


    Dim i As Integer
    Private ReadOnly dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    Private ReadOnly dbct2 As New FarPoint.Win.Spread.CellType.NumberCellType
    Dim Match As Boolean
    Private ReadOnly bord As New FarPoint.Win.LineBorder(Color.Black, 1, False, False, True, False)
    Private ReadOnly bordTopBottom As New FarPoint.Win.LineBorder(Color.Black, 1, False, True, False, True)
    Dim Loading As Boolean


    Private Sub FrnNLAcct_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        Match = True

        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        ' The range is ±9999999999999. dbct shows whole numbers, and dbct2 below uses the same
        ' range with two decimal places.
        dbct.MaximumValue = 9999999999999.0R
        dbct.MinimumValue = -9999999999999.0R

        dbct2.ShowSeparator = True
        dbct2.DecimalPlaces = 2
        dbct2.MaximumValue = 9999999999999.0R
        dbct2.MinimumValue = -9999999999999.0R

        ' Button5 shows only for type BLO, or for type INT when Meth does not start with "%ACCT".
        If Type1 = "BLO" Or (Type1 = "INT" And Left(Meth, 5) <> "%ACCT") Then
            Button5.Visible = True
        End If

        ToolStripComboBox2.SelectedIndex = 0

        ToolStripComboBox3.Visible = False

        With SS.ActiveSheet()
            .LockBackColor = Color.BlanchedAlmond
            .Columns.Default.Width = 70
            .Columns(1).Width = 200
            .ReferenceStyle = ReferenceStyle.R1C1

            .RowHeaderVisible = False

            .Rows.Count = 9

            ' More than six years forward gives 120 period columns plus three leading ones (123);
            ' otherwise there are 72 plus three (75). Periods(i) goes in column i+2, so period 1
            ' sits just after B/f in column 2.
            If CDbl(Yrsfwd) > 6 Then
                .Columns.Count = 123

                For i = 1 To 120
                    .ColumnHeader.Cells(0, i + 2).Text = Periods(i)
                Next
            Else
                .Columns.Count = 75

                For i = 1 To 72
                    .ColumnHeader.Cells(0, i + 2).Text = Periods(i)
                Next
            End If

            .ColumnHeader.Cells(0, 0).Text = "Spread Amt"
            .ColumnHeader.Cells(0, 1).Text = "Spread Amt"
            .ColumnHeader.Cells(0, 2).Text = "B/f"

            ' Rows 2–8 get the whole-number format from column 2 through Mnthsfwd+2. For example,
            ' Mnthsfwd 24 covers columns 2 to 26.
            .Cells(2, 2, 8, Mnthsfwd + 2).CellType = dbct

            .Rows(8).Border = bordTopBottom
            ' Column 14 holds period 12, column 26 holds period 24, and so on, so these borders
            ' mark each twelfth period.
            .Columns(14).Border = bord
            .Columns(26).Border = bord
            .Columns(38).Border = bord
            .Columns(50).Border = bord
            .Columns(62).Border = bord


            If CDbl(Yrsfwd) > 6 Then
                ' Columns 74–110 exist only in the 123-column layout.
                .Columns(74).Border = bord
                .Columns(86).Border = bord
                .Columns(98).Border = bord
                .Columns(110).Border = bord
            End If

        End With

        ComboBox2.Items.Add("Full Drawdown")
        ComboBox2.Items.Add("Set Overdraft=Nil")
        ComboBox2.Items.Add("Enter Drawdown")

        Dim menuContext As New ContextMenu()
        menuContext.MenuItems.Add("&Copy", New EventHandler(AddressOf ContextMenu_Copy))
        menuContext.MenuItems.Add("&Paste", New EventHandler(AddressOf ContextMenu_Paste))
        SS.ContextMenu = menuContext


        ' List() runs after the layout and cell types are set, and Loading is cleared only once it
        ' returns.
        List()
        Loading = False
    End Sub

    Private Sub ContextMenu_Copy(sender As Object, e As EventArgs)
        SS.ActiveSheet.ClipboardCopy()
        SS.ActiveSheet.ClearSelection()
    End Sub

    Private Sub ContextMenu_Paste(sender As Object, e As EventArgs)
        SS.ActiveSheet.ClipboardPaste()
    End Sub


End Class
