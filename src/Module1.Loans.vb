' Builds a loans report on a FarPoint Spread sheet from the NL rows whose Meth1 is LOAN and whose
' CC matches the CC pattern, ordered by Type. Each loan takes four sheet rows: an interest row
' filled by splitting the comma lists INV1 to INV10 into twelve monthly cells per year, a drawdown
' row of relative formulas, a carried-forward balance row from the nTSBYPER columns, and a blank
' spacer. The drawdown formulas read the rows above and below them, so R1C1 style and the row
' order are both needed. The shared module values Rowcnt, dbct, Vartext, CC, Yrsfwd and Invx are
' read or updated along the way.
Imports System.Data.SqlClient
Imports System.Math
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.CalcEngine
Imports FarPoint.Win
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb

Partial Module Module1

    ''' <summary>
    ''' ss has no declared type, so every member call on it is resolved at run time, and Rowcnt is
    ''' the module-level cursor for the next sheet row to write.
    ''' </summary>
    Public Sub Loans(ss)
        ss.ActiveSheet.Rows.Count = 2000
        ss.ActiveSheet.Columns.Default.Width = 50
        ss.ActiveSheet.Columns(0).Width = 210
        ss.ActiveSheet.Columns(13).Width = 170
        ' R1C1 style is what lets the relative formula set in the drawdown row refer to
        ' neighbouring cells by offset.
        ss.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1

        ' Columns 3 to 12 receive the raw INV1 to INV10 comma lists, so they are hidden and only
        ' the per-month cells split from them are shown.
        For i = 3 To 12
            ss.ActiveSheet.SetColumnVisible(i, False)
        Next

        ' dbct is the shared cell type given to every monetary cell below: whole numbers with
        ' thousands separators, bounded to plus or minus 9999999999999.
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999
        dbct.MinimumValue = -9999999999999
        pctcell.DecimalPlaces = 0
        Using con As New OleDbConnection(strConnection)
            ' nTSBYPER is pasted in as extra select columns, and they become sheet columns 15
            ' onward. OleDb binds the ? by position, and CC & "" turns Nothing into an empty
            ' string.
            SQL = "SELECT ACCTName,ACCT,CC,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,Notes,LYACT_12," & nTSBYPER & " from NL where Meth1='LOAN' and CC like ? Order by Type;"
            con.Open()
            Dim cmd1 As New OleDbCommand(SQL, con)
            cmd1.Parameters.AddWithValue("@CC", CC & "")

            Dim sdr As OleDbDataReader = cmd1.ExecuteReader()
            ' Row 0 holds the title, so the first loan starts on row 1. With no matching rows
            ' Rowcnt stays 1 and the sheet is trimmed to two rows.
            Rowcnt = 0
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Loans Report"
            ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Rowcnt = Rowcnt + 1
            ' The column count follows the reader, so it is 15 plus the number of nTSBYPER
            ' columns. Every header starts as the field name, and month labels replace it only
            ' where a year has data.
            ss.ActiveSheet.Columns.Count = sdr.FieldCount
            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 0).Text = " "

            For i = 0 To sdr.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i).Text = sdr.GetName(i)
            Next

            If sdr.HasRows Then
                Do While sdr.Read()
                    ss.ActiveSheet.Cells(Rowcnt, 13).Text = "Interest Charge"
                    For i = 0 To 13
                        If Not IsDBNull(sdr.Item(i)) Then
                            If i = 13 Then
                                ' Notes go one row down, under the name, on the row that will hold
                                ' the drawdown formulas, spanning columns 0 to 3.
                                ss.ActiveSheet.Cells(Rowcnt + 1, 0).Text = "Note:" & sdr.Item(i)
                                ss.ActiveSheet.AddSpanCell(Rowcnt + 1, 0, 1, 4)

                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = sdr.Item(i)
                            End If
                        End If
                    Next

                    ' Month m of INV1 goes to column m+14, so i=1 puts parts(0) in column 15 under
                    ' the header CY1, and i=12 puts parts(11) in column 26.
                    For i As Integer = 1 To 12
                        Vartext = sdr.Item(3)
                        ' A year stored as "0" writes nothing, so its twelve cells stay empty and
                        ' their headers keep the field names.
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "CY" & i
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 1)

                        End If
                    Next
                    ' INV2 follows the same scheme twelve columns later: i=13 puts parts(0) in
                    ' column 27 as NY1.
                    For i As Integer = 13 To 24
                        Vartext = sdr.Item(4)
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "NY" & i - 12
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 13)

                        End If
                    Next
                    ' INV3 fills columns 39 to 50 as FY1 to FY12.
                    For i As Integer = 25 To 36
                        Vartext = sdr.Item(5)
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "FY" & i - 24
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 25)

                        End If
                    Next

                    ' INV4, INV5 and INV6 fill columns 51 to 86 in three twelve-column blocks
                    ' labelled Yr4 to Yr6.
                    For i As Integer = 37 To 48
                        Vartext = sdr.Item(6)
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr4-" & i - 36
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 37)

                        End If
                    Next
                    For i As Integer = 49 To 60
                        Vartext = sdr.Item(7)
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr5-" & i - 48
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 49)

                        End If
                    Next
                    For i As Integer = 61 To 72
                        Vartext = sdr.Item(8)
                        If Vartext = "0" Then
                        Else
                            Dim parts As String()
                            parts = Vartext.Split(",")
                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr6-" & i - 60
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 61)

                        End If
                    Next
                    ' Years seven to ten are read only when Yrsfwd is above 6, and a "0" year
                    ' again gets no monthly cells.
                    If Yrsfwd > 6 Then
                        ' When enabled, INV7 to INV10 continue the pattern in columns 87 to 134;
                        ' i=73 puts parts(0) in column 87 as Yr7-1.
                        For i As Integer = 73 To 84
                            Vartext = sdr.Item(9)
                            If Vartext <> "0" Then
                                Dim parts As String()
                                parts = Vartext.Split(",")
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr7-" & i - 72
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 73)
                            End If

                        Next
                        For i As Integer = 85 To 96
                            Vartext = sdr.Item(10)
                            If Vartext <> "0" Then
                                Dim parts As String()
                                parts = Vartext.Split(",")
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr8-" & i - 84
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 85)
                            End If

                        Next
                        For i As Integer = 97 To 108
                            Vartext = sdr.Item(11)
                            If Vartext <> "0" Then
                                Dim parts As String()
                                parts = Vartext.Split(",")
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr9-" & i - 96
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 97)
                            End If

                        Next
                        For i As Integer = 109 To 120
                            Vartext = sdr.Item(12)
                            If Vartext <> "0" Then
                                Dim parts As String()
                                parts = Vartext.Split(",")
                                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 14).Text = "Yr10-" & i - 108
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).CellType = dbct
                                ss.ActiveSheet.Cells(Rowcnt, i + 14).Text = parts(i - 109)
                            End If

                        Next
                    End If
                    Rowcnt = Rowcnt + 1
                    ' The drawdown row sits between the interest row above and the balance row
                    ' below, which is the layout its formula assumes.
                    ss.ActiveSheet.Cells(Rowcnt, 13).Text = "Drawdown/(Repayments)"
                    For i = 15 To sdr.FieldCount - 1
                        ss.ActiveSheet.Cells(Rowcnt, i).CellType = dbct
                        ' The formula takes the previous column of the balance row below, adds
                        ' this column of the interest row above, and subtracts this column of the
                        ' balance row below, then negates the result. So it equals the closing
                        ' balance minus the opening balance minus interest. With BF 1000, interest
                        ' 10 and closing 1200 in column 15: -(1000+10-1200) = 190.
                        ss.ActiveSheet.Cells(Rowcnt, i).Formula = "-(R[1]C[-1]+R[-1]C-R[1]C)"
                    Next
                    Rowcnt = Rowcnt + 1
                    For i = 15 To sdr.FieldCount - 1
                        If Not IsDBNull(sdr.Item(i)) Then
                            ss.ActiveSheet.Cells(Rowcnt, i).CellType = dbct
                            ss.ActiveSheet.Cells(Rowcnt, i).border = bordtopbottom
                            ' Balances are shown negated, as is the BF in column 14. Null months
                            ' leave the cell empty.
                            ss.ActiveSheet.Cells(Rowcnt, i).Text = -sdr.Item(i)
                        End If
                    Next

                    ss.ActiveSheet.Cells(Rowcnt, 13).Text = "C/F Balance"
                    ss.ActiveSheet.Cells(Rowcnt, 13).border = bordtopbottom
                    ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 13).Text = " "
                    ' The header labels are rewritten for every loan with the same values, so they
                    ' are correct even when one loan is read.
                    ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 14).Text = "BF"
                    ss.ActiveSheet.Columns(11).Width = 50
                    ss.ActiveSheet.Cells(Rowcnt, 14).CellType = dbct
                    ' The BF cell in column 14 is the opening balance that column 15's drawdown
                    ' formula reads as R[1]C[-1].
                    ss.ActiveSheet.Cells(Rowcnt, 14).Text = -sdr.Item(14)
                    ss.ActiveSheet.Cells(Rowcnt, 14).border = bordtopbottom
                    ' The column index is 12*ans+14, so ans=1 borders column 26 (CY12) and ans=2
                    ' borders column 38. Each border falls on the last month of a year block.
                    For ans As Integer = 1 To Invx - 1
                        ss.ActiveSheet.Columns(ans + 14 + (ans * 11)).border = bord
                    Next
                    ' Skipping two rows moves past the balance row and leaves one blank row before
                    ' the next loan's interest row.
                    Rowcnt = Rowcnt + 2

                Loop
            End If
        End Using
        ' The sheet started with 2000 rows, and here it is cut back to end just after the last
        ' spacer row written.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
    End Sub
End Module
