' Lays out a balance sheet on the active sheet of a Spread control, starting at the row given by
' Line. Labels go in column 1. Detail rows are filled by LineItem, which gets a filter on the
' leading characters of TYPE. Subtotal rows get relative R1C1 formulas set across value columns 2
' to the second-last. The shared Rowcnt holds the current row, and every formula offset assumes
' each LineItem call fills one row and leaves Rowcnt one row further on.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Math
Imports FarPoint.Win
Imports Microsoft.VisualBasic.FileIO

Partial Module Module1

    ''' <summary>
    ''' Line sets the first row, and the layout spans 26 rows, so with Line = 5 the last row,
    ''' Capital &amp; Reserves, is row 30.
    ''' </summary>
    Public Sub BSStatFormat(ss As Object, Flds As Object, Line As Object)
        ' The row count is raised first so every row written below exists, and it is cut back at
        ' the end.
        ss.ActiveSheet.Rows.Count = 2000
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        ' Totals show whole numbers with thousands separators, bounded to plus or minus
        ' 9999999999999, and every total row below shares this one cell type object.
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        Rowcnt = Line
        ' This must come before the formulas. Each R[-n]C string means n rows up in the same
        ' column, so one string set on a whole row range works out each column separately.
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "FIXED ASSETS"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Cost"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BFA'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Accumulated Depreciation"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BDE'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Total Fixed Assets"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' Cost and accumulated depreciation are added rather than subtracted, so the total depends
        ' on the sign held in the depreciation row.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-2]C+R[-1]C"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "CURRENT ASSETS"
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Stock"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BST'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Debtors"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BSL'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Other Debtors"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BWD'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Cash"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BCA'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Total Current Assets"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' This covers the four rows Stock to Cash, so adding another current asset line means
        ' widening the range.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "Sum(R[-4]C:R[-1]C)"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "CURRENT LIABILITIES"
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Trade Creditors"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BPL'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Other Creditors"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BWC'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "VAT"
        ' VAT matches on two characters, not three, so any TYPE starting with BV is included.
        LineItem(ss, Flds, Rowcnt, "left(TYPE,2)='BV'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "PAYE/NIC"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BPT'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Corporation Tax"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BTA'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Dividends"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BDI'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Total Current Liabilities"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "Sum(R[-6]C:R[-1]C)"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Net Current Assets/(Liabilities)"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' Nine rows up is Total Current Assets and one row up is Total Current Liabilities. With
        ' Line = 0 these are rows 9 and 17, and the result lands in row 18.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-9]C+R[-1]C"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Loans/HP/Leases"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='BLO'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Net Assets"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' This adds Loans (one up), Net Current Assets (two up) and Total Fixed Assets (17 up).
        ' With Line = 0 that is rows 19, 18 and 3 into row 20, and inserting any row above breaks
        ' these offsets.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "R[-1]C+R[-2]C+R[-17]C"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Share Capital"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='ESH'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Reserves"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='ERE'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "P&L Account B/f"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='EPB'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "P&L Account Current Year"
        LineItem(ss, Flds, Rowcnt, "left(TYPE,3)='EPC'")
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Capital & Reserves"
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).celltype = dbct
        ' This sums the four equity rows, Share Capital to P&L Account Current Year.
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Formula = "Sum(R[-4]C:R[-1]C)"
        ss.ActiveSheet.Cells(Rowcnt, 2, Rowcnt, ss.ActiveSheet.Columns.Count - 1).Font = New System.Drawing.Font("MS Sans Serif", 10, System.Drawing.FontStyle.Bold)
        ' Rows are zero based, so a count of Rowcnt + 1 keeps the Capital & Reserves row as the
        ' last one and drops the spare rows.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
    End Sub

End Module
