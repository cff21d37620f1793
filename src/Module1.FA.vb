' Builds a fixed-asset additions and disposals report in a Spread grid from NL rows of type BFA
' whose Meth1 is not ENTER and whose CC matches the CC filter. Each asset gets a details row,
' which also carries its additions list spread across monthly columns, then a disposals row, a
' carried-forward balance row and a blank spacer row. The code relies on shared module state set
' elsewhere: Rowcnt, Vartext, Yrsfwd, Mnthsfwd, Invx, the cell types txtcell, pctcell and dbct,
' and the borders bord and bordtopbottom. The sheet is oversized first and trimmed to the used
' rows at the end.
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing
Imports System.Drawing.Color
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports FarPoint.Win
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Math
Partial Module Module1
    ''' <summary>
    ''' ss is untyped, so every member access on it is late-bound and resolved at run time; the
    ''' object passed must expose ActiveSheet.
    ''' </summary>
    Public Sub FA(ss)
        ' Provisional row count so rows can be written freely; it is cut back to Rowcnt + 1 once
        ' the rows are built.
        ss.ActiveSheet.Rows.Count = 2000

        ss.ActiveSheet.Columns.Default.Width = 50
        ss.ActiveSheet.Columns(0).Width = 210
        ss.ActiveSheet.Columns(4).Width = 70 'first year total
        ss.ActiveSheet.Columns(10).Width = 70
        ss.ActiveSheet.Columns(11).Width = 70
        ' Columns 5 and 7 receive the raw comma-separated Inv1 and Inv2 lists, which are laid out
        ' across the period columns instead, so they stay hidden.
        ss.ActiveSheet.SetColumnVisible(5, False)
        ss.ActiveSheet.SetColumnVisible(7, False)
        ss.ActiveSheet.Columns(1).CellType = txtcell
        ss.ActiveSheet.Columns(6).CellType = pctcell
        ss.ActiveSheet.Columns(8).CellType = pctcell

        ' dbct is a single shared cell type, so these settings apply to every period and balance
        ' cell given dbct below.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999
        dbct.MinimumValue = -9999999999999

        pctcell.DecimalPlaces = 0

        Using cnSQL As New System.Data.OleDb.OleDbConnection(strConnection)

            ' Select order fixes the field indexes used later: 0 ACCTName through 10 Notes, 11
            ' LYACT_12, and the per-period columns from nTSBYPER from index 12 on.
            SQL = "SELECT ACCTName,ACCT,CC,Type,Meth1,Inv1,Meth2,Inv2,Ass1 as [%VATABLE],Ass2 as [DefDays],Notes,LYACT_12," & nTSBYPER & " from NL where TYPE='BFA' and Meth1<>'ENTER' and CC like ? Order by Type;"
            cnSQL.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, cnSQL)
            ' OleDb binds the ? placeholder by position, not by the @CC name; "" & CC turns a
            ' Nothing CC into an empty string.
            cmd.Parameters.AddWithValue("@CC", "" & CC)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader

            Rowcnt = 0
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Fixed Asset Additions/Disposals Report"
            ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Rowcnt += 1
            ' The column count follows the field count, so the headers below take the database
            ' field names, except where they are overwritten.
            ss.ActiveSheet.Columns.Count = rdr.FieldCount

            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 0).Text = " "

            '   Account columns titles
            For i = 0 To rdr.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i).Text = rdr.GetName(i)
            Next
            ' Column 6 holds Meth2 divided by 100, so its header is replaced with Rate.
            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 6).Text = "Rate"

            If rdr.HasRows Then
                While rdr.Read
                    ' Only fields 0 to 10 go on the details row; field 11 is used later for the
                    ' brought-forward cell.
                    For i = 0 To 10
                        If Not IsDBNull(rdr(i)) Then
                            If i = 6 Then
                                ' A stored 25 is written as 0.25 into the percent column.
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = rdr(i) / 100
                            ElseIf i = 10 Then 'add note
                                ' The note goes one row down, in the disposals row, spanning
                                ' columns 0 to 3, which that row otherwise leaves empty.
                                ss.ActiveSheet.Cells(Rowcnt + 1, 0).Text = "Note:" & rdr(i)
                                ss.ActiveSheet.AddSpanCell(Rowcnt + 1, 0, 1, 4)
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = rdr(i)
                            End If
                        End If
                    Next
                    ss.ActiveSheet.Cells(Rowcnt, 10).Text = "Additions"
                    ' Inv1 of "0" means no additions; any other value must split into at least 72
                    ' items, or 120 when Yrsfwd exceeds 6, or quarr(i - 1) fails. Item k lands in
                    ' column k + 12: item 0 in column 12 headed CY1, item 12 in column 24 headed
                    ' NY1, item 24 in column 36 headed FY1.
                    Vartext = rdr(5)
                    Dim quarr() As String
                    If Not Vartext = "0" Then
                        quarr = Vartext.Split(",")
                        For i As Integer = 1 To 12
                            ' Headers are written again for each asset that has additions; the
                            ' text is the same each time.
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "CY" & i
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        For i As Integer = 13 To 24
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "NY" & i - 12
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        For i As Integer = 25 To 36
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "FY" & i - 24
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        For i As Integer = 37 To 48
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr4-" & i - 36
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        For i As Integer = 49 To 60
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr5-" & i - 48
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        For i As Integer = 61 To 72
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr6-" & i - 60
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                        Next
                        ' More than six years forward extends the layout to ten years, filling
                        ' columns 84 to 131.
                        If Yrsfwd > 6 Then
                            For i As Integer = 73 To 84
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr7-" & i - 72
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                            Next
                            For i As Integer = 85 To 96
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr8-" & i - 84
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                            Next
                            For i As Integer = 97 To 108
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr9-" & i - 96
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                            Next
                            For i As Integer = 109 To 120
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 11).Text = "Yr10-" & i - 108
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr(i - 1)
                            Next
                        End If


                    End If
                    Rowcnt = Rowcnt + 1
                    ss.ActiveSheet.Cells(Rowcnt, 10).Text = "Disposals"
                    ' Disposals use Inv2 with the same "0" rule and the same item-to-column
                    ' mapping as additions, but they set no headers.
                    Vartext = rdr(7)
                    Dim quarr2() As String
                    If Not Vartext = "0" Then
                        quarr2 = Vartext.Split(",")
                        For i As Integer = 1 To 12
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next

                        For i As Integer = 13 To 24
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next
                        For i As Integer = 25 To 36
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next
                        For i As Integer = 37 To 48
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next
                        For i As Integer = 49 To 60
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next
                        For i As Integer = 61 To 72
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                        Next
                        If Yrsfwd > 6 Then
                            For i As Integer = 73 To 84
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                            Next
                            For i As Integer = 85 To 96
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                            Next
                            For i As Integer = 97 To 108
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                            Next
                            For i As Integer = 109 To 120
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = quarr2(i - 1)
                            Next
                        End If

                    End If
                    Rowcnt = Rowcnt + 1
                    ' The carried-forward row gets top and bottom borders on its label, its BF
                    ' cell and each monthly cell, to set it apart as a total.
                    ss.ActiveSheet.Cells(Rowcnt, 10).Text = "C/F Balance" 'closing balance
                    ss.ActiveSheet.Cells(Rowcnt, 10).border = bordtopbottom
                    ' Column 11 header becomes BF, replacing the LYACT_12 field name, because this
                    ' row puts the brought-forward balance there.
                    ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 11).Text = "BF"
                    ss.ActiveSheet.Columns(11).Width = 50

                    ss.ActiveSheet.Cells(Rowcnt, 11).CellType = dbct
                    ss.ActiveSheet.Cells(Rowcnt, 11).Text = rdr(11) 'brought forward cell value
                    ss.ActiveSheet.Cells(Rowcnt, 11).border = bordtopbottom
                    ' Field i + 11 goes to column i + 11, so the first nTSBYPER field (index 12)
                    ' sits under CY1, lining up with the additions and disposals above it.
                    For i As Integer = 1 To Mnthsfwd
                        ss.ActiveSheet.Columns(i + 11).Width = 50
                        ss.ActiveSheet.Cells(Rowcnt, i + 11).CellType = dbct
                        ss.ActiveSheet.Cells(Rowcnt, i + 11).border = bordtopbottom
                        ss.ActiveSheet.Cells(Rowcnt, i + 11).Text = rdr(i + 11)
                    Next
                    ' Column 12i + 11 is the last month of year block i: i = 1 gives column 23
                    ' (CY12), and i = 2 gives 35 (NY12), so bord marks each year boundary.
                    For i As Integer = 1 To Invx - 1
                        ss.ActiveSheet.Columns(i + 11 + (i * 11)).border = bord
                    Next
                    ' Skipping two rows leaves one blank row between assets.
                    Rowcnt = Rowcnt + 2
                End While
            End If
        End Using
        ' Rowcnt points past the last blank row. With no matching assets it stays 1, leaving two
        ' rows: the title and one empty row.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
    End Sub
End Module
