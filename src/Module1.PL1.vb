' Builds a profit-and-loss report in a FarPoint spreadsheet. It reads the LAYOUT table in Ref
' order and, for each layout section, queries the NL table for that section's account groups,
' writing one row per group. As the rows are written, the data columns from index 2 onward are
' added into three arrays: a running net total, an income total and an overheads total. The net
' total is shown whenever the layout's nTOTAL label changes and once more at the end; the other
' two appear as one-off summary rows. Rowcnt, dbct, SQL and strSql are module-level state shared
' with the rest of Module1, and Rowcnt ends on the last row written.
Imports vb = Microsoft.VisualBasic
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Math
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Module Module1

    Public Sub PL1(ss As Object, Flds As Object, StartRow As Object, StartCol As Object)
        ' Rows are preallocated so that writes never fall past the sheet's end; the count is
        ' trimmed to the rows actually used once the report is complete.
        ss.ActiveSheet.Rows.Count = 2000
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0

        Dim TotLabel As String = "Gross Profit"
        Dim Field As String
        Dim SectHdr As String = "ACCTGP,ACCTGP0"
        Dim Row1 As Integer, LastField As Integer
        ' ColHdr holds the running net total, Income the summed income and Overhead the summed
        ' overheads, each indexed by the reader's column number (2 and up). They start empty and
        ' accumulate across every section.
        Dim ColHdr(100), Income(200), Overhead(200) As Object, SecSects As Integer, SecSectTot As Integer, SectTot As Integer
        Dim TotFlag As Integer
        SecSects = 0
        SecSectTot = 0
        SectTot = 0
        TotFlag = 0
        ' Field names the layout TYPE that triggers the "Total Overheads" row. It is cleared once
        ' that row is written, so the row can appear at most once.
        If Main.DepBelowLine = True Then
            Field = "DEP"
        Else
            Field = "XCT"
        End If
        Using Conn4 As New OleDbConnection(Main.strConnection)
            Conn4.Open()
            'Set CC Report column headers (account names) into ss 
            SQL = "Select TYPE,ACCTGP,nTOTAL,ShowSectTot from LAYOUT Order by Ref"
            Dim Comm As New OleDbCommand(SQL, Conn4)
            Dim Reader As OleDbDataReader = Comm.ExecuteReader()

            Dim Comm2 As OleDbCommand
            Dim Reader2 As OleDbDataReader
            Dim FieldCnt As Integer

            ' Every write first increments Rowcnt, so the first row used is StartRow + 1.
            Rowcnt = StartRow
            Do While Reader.Read()
                ' Seeding TotLabel from the first layout row's nTOTAL means no running-total row
                ' is written before the first section; the "Gross Profit" default is replaced
                ' here.
                If SecSectTot = 0 Then
                    TotLabel = Reader(2)
                    SecSectTot = 1
                End If

                '32Get table data for rows
                strSql = "Select Distinct " & SectHdr & ", " & Flds & " from NL" & Main.VER & " WHERE Sect = ? and (left(TYPE,2)= ? or left(Type,3)='DEP') and CC like ? " & Main.DeptFilter & " GROUP BY " & SectHdr & " ORDER BY " & SectHdr & " Asc;"
                Comm2 = New OleDbCommand(strSql, Conn4)
                ' OleDb binds "?" placeholders by position, so these must be added in the order
                ' Sect, type prefix, CC. Appending "" turns a Nothing CC into an empty string.
                Comm2.Parameters.AddWithValue("?", Reader(1).ToString())
                Comm2.Parameters.AddWithValue("?", Microsoft.VisualBasic.Left(Reader(0), 2))
                Comm2.Parameters.AddWithValue("?", Main.CC & "")
                Reader2 = Comm2.ExecuteReader()

                If Reader(0) = Field And SectTot = 0 And Main.ShowOHActive Then
                    Field = ""
                    Rowcnt += 1
                    'Insert Total Overheads Label
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total Overheads"
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)

                    'Set Table data columns for totals row
                    For i = 2 To Reader2.FieldCount - 1
                        'Column for fill overheads fields
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = Overhead(i)
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
                    Next
                    SectTot = 1
                End If

                'Insert section Total
                If Reader(0) = "INC" Then SecSects += 1
                ' A "Total Income" row is written once, at the first COS or OVH section, and only
                ' when more than one INC section has come before it. Income is negated for
                ' display, in the same way as the income detail rows.
                If (Reader(0) = "COS" Or Reader(0) = "OVH") And TotFlag = 0 And SecSects > 1 Then
                    Rowcnt += 1
                    'Insert Total Income Label
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total Income"
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)

                    'Set Table data columns for totals row
                    For i = 2 To Reader2.FieldCount - 1
                        'Column for fill income fields
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -Income(i)
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
                    Next
                    TotFlag = 1
                End If

                '30Insert Labels
                If Reader(2) <> TotLabel Then
                    Rowcnt += 1
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = TotLabel
                    ss.ActiveSheet.Rows(Rowcnt).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)

                    'Set up table data fields for the report
                    For i = 2 To Reader2.FieldCount - 1
                        'Column for fill running total fields
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = ColHdr(i)
                    Next
                End If
                TotLabel = Reader(2)
                ' An OVH section with no accounts writes nothing. It also leaves FieldCnt
                ' unchanged, but Reader2 is still closed at the label.
                If Not Reader2.HasRows And Reader(0) = "OVH" Then GoTo ClearArrays 'No Overheads

                'Insert Rows into ss and accumulate Fields into Income or Overheads arrays
                Rowcnt += 1
                Row1 = Rowcnt
                Do While Reader2.Read()
                    If IsDBNull(Reader2(1)) Then
                        ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Unidentified"
                    Else
                        ' When ACCTGP0 is null, the row is labelled "Unidentified".
                        ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = Reader2(1)
                    End If

                    'Accumulate Fields
                    For i = 2 To Reader2.FieldCount - 1
                        If Not IsDBNull(Reader2(i)) Then
                            ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                            If Reader(0) = "INC" Then
                                ' Income amounts are shown with their sign flipped. The unflipped
                                ' value is what goes into the arrays below.
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = -Reader2(i)
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = Reader2(i)
                            End If

                            'subtract from ColHdr array
                            ColHdr(i) = ColHdr(i) - Reader2(i)
                            ' Depreciation rows count as overheads only when depreciation is not
                            ' placed below the line.
                            If Main.DepBelowLine = True Then
                                If Microsoft.VisualBasic.Left(Reader(0), 2) = "OV" Then
                                    Overhead(i) += Reader2(i) 'add to Overheads array
                                End If
                            Else
                                If Microsoft.VisualBasic.Left(Reader(0), 2) = "OV" Or Reader(0) = "DEP" Then
                                    Overhead(i) += Reader2(i) 'add to Overheads array
                                End If
                            End If
                            If Microsoft.VisualBasic.Left(Reader(0), 3) = "INC" Then Income(i) += Reader2(i) 'add to Income array
                        End If
                    Next
                    Rowcnt += 1
                Loop
                TotLabel = Reader(2)
                ' When ShowSectTot is true, the row after the last account becomes a section
                ' total. Otherwise Rowcnt steps back so that the next section starts right after
                ' the last account row.
                If Reader(3) = True Then
                    'Write Total Labels
                    LastField = Rowcnt
                    ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = "Total " & Reader(1)
                    ss.ActiveSheet.Rows(Rowcnt).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
                    ' R1C1 style is needed because the formula below uses relative R[-n]
                    ' references.
                    ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
                    ss.ActiveSheet.Cells(Rowcnt, 2 + StartCol, Rowcnt, Reader2.FieldCount + StartCol - 1).CellType = dbct
                    ' For example, with Row1 = 10 and three accounts, Rowcnt is 13 and the formula
                    ' is Sum(R[-3]C:R[-1]C), which covers rows 10 to 12. An empty section gets no
                    ' formula.
                    If LastField > Row1 Then ss.ActiveSheet.Cells(Rowcnt, 2 + StartCol, Rowcnt, Reader2.FieldCount + StartCol - 1).Formula = "Sum(R[-" & LastField - Row1 & "]C:R[-1]C)"
                Else
                    Rowcnt = Rowcnt - 1
                End If
                ' FieldCnt records the last data column index and sets how many columns the final
                ' total row fills.
                FieldCnt = Reader2.FieldCount - 1
ClearArrays:    'No Overheads

                Reader2.Close()
            Loop
            ' The final row shows the last nTOTAL label with the net total across all sections.
            Rowcnt = Rowcnt + 1
            ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Text = TotLabel
            ss.ActiveSheet.Cells(Rowcnt, StartCol + 1).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
            For i = 2 To FieldCnt
                'Column for fill running total fields
                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).CellType = dbct
                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Text = ColHdr(i)
                ss.ActiveSheet.Cells(Rowcnt, i + StartCol).Font = New System.Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
            Next
            ' The sheet is trimmed to end at Rowcnt, which is the zero-based index of the last row
            ' written.
            ss.ActiveSheet.Rows.Count = Rowcnt + 1
            Reader.Close()
            Conn4.Close()
        End Using

    End Sub

End Module
