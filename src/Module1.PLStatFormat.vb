' Lays out a profit and loss statement on a Spread sheet. For each section it writes a caption,
' passes LineItem a criteria string on the account TYPE prefix along with the shared Rowcnt, and
' then writes a bold subtotal row whose cells hold relative R1C1 formulas. Each subtotal subtracts
' the row just above it from the row two above, so the section order and the row LineItem leaves
' in Rowcnt decide what each result means. The module-level Rowcnt, dbct and Type1 carry state
' between this routine and LineItem. When Type1 is "MgtAccs(with Var)", three column pairs add
' those two rows instead of subtracting.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win


Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient
Partial Module Module1


    ''' <summary>
    ''' Writing starts at row line, and Flds is passed unchanged to every LineItem call.
    ''' </summary>
    Public Sub PLStatFormat(ByVal ss As Object, ByVal Flds As Object, ByVal line As Object)
        ' Reserves 2000 rows so the sections can be written without resizing the sheet; the count
        ' is cut back at the end.
        ss.ActiveSheet.Rows.Count = 2000
        ' Every subtotal row uses dbct, which shows thousands separators and no decimals and
        ' limits values to plus or minus 9999999999999.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = +9999999999999.0
        dbct.MinimumValue = -9999999999999.0

        Rowcnt = line
        ' This must be set before any Formula below, because those strings use R1C1 relative
        ' notation such as R[-2]C.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Revenue"
        Dim Criteria
        ' Criteria strings pick account rows by the first three characters of TYPE, so this
        ' section takes only rows starting with INC.
        Criteria = "left(TYPE,3)='INC'"

        ' The caption goes on Rowcnt as it stands, and whatever row LineItem leaves in Rowcnt gets
        ' the next caption or subtotal.
        Call LineItem(ss, Flds, Rowcnt, Criteria)
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Cost of Sales"
        Criteria = "left(TYPE,3)='COS'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)


        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Gross Profit"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' Covers every column from 2 to the last one. For example, 500 two rows up and 300 one row
        ' up give 200.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"

        If Type1 = "MgtAccs(with Var)" Then
            ' Overwrites the subtraction just set for columns 5-6, 10-11 and 15-16 with an
            ' addition, so the same 500 and 300 give 800.
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)


        ' Moves past the subtotal row so the next caption does not overwrite it.
        Rowcnt = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Operating Expenses"

        ' Three TYPE prefixes are joined with OR, so a single LineItem call fills the whole
        ' operating expenses section.
        Criteria = "left(TYPE,3)='OVH' or left(TYPE,3)='OVE' or left(TYPE,3)='XCT'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)


        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "EBITDA"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' The formula is relative, so EBITDA depends on whichever two rows sit just above it, not
        ' on the Gross Profit row by address.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"

        If Type1 = "MgtAccs(with Var)" Then
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        Rowcnt = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Depreciation"
        Criteria = "left(TYPE,3)='DEP'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)


        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "EBIT"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' EBIT follows the same pattern: the row two above minus the row one above, with the
        ' variance pairs added instead.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"
        If Type1 = "MgtAccs(with Var)" Then
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        Rowcnt = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Interest"
        Criteria = "left(TYPE,3)='INT'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)


        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "PBT"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' PBT uses the same relative formula, so inserting a row between Interest and this line
        ' would change what it subtracts.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"
        If Type1 = "MgtAccs(with Var)" Then
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        Rowcnt = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Tax"
        Criteria = "left(TYPE,3)='TAX'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)

        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Profit after tax"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' Profit after tax subtracts the row above, holding the Tax section result, from the row
        ' two above.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"

        If Type1 = "MgtAccs(with Var)" Then
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        Rowcnt = Rowcnt + 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Dividends"
        Criteria = "left(TYPE,3)='DIV'"
        Call LineItem(ss, Flds, Rowcnt, Criteria)


        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Profit retained"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' Profit retained is the last subtotal, and Rowcnt still points at it when the loop of
        ' sections ends.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C-R[-1]C"

        If Type1 = "MgtAccs(with Var)" Then
            ss.ActiveSheet.Cells(Rowcnt, 5, Rowcnt, 6).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 10, Rowcnt, 11).Formula = "R[-2]C+R[-1]C"
            ss.ActiveSheet.Cells(Rowcnt, 15, Rowcnt, 16).Formula = "R[-2]C+R[-1]C"
        End If
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)

        ' Keeps rows 0 through Rowcnt, so Profit retained becomes the last row and the spare rows
        ' reserved at the start are dropped.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1


    End Sub

End Module
