' Builds an editable accruals or prepayments forecast grid on a Spread control from nominal-ledger
' rows that match a cost-centre pattern. Each account gets three rows: monthly forecast values
' with the sign flipped, invoiced/paid amounts unpacked from the INV text fields, and a
' carried-forward running total built with formulas. The totals are then split by sign and summed
' per month into closing "Accruals C/f" and "Prepayments C/f" rows. Months up to Period are
' locked, and the whole grid is locked when the pattern holds a "_" wildcard.
Partial Module Module1

    Public Sub Accruals(ss)

        ' R1C1 style is needed for the relative formula set on each Total row below.
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        ss.ActiveSheet.Columns.Count = Mnthsfwd + 4
        For i = 0 To 2
            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i).Text = " "
        Next
        ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 3).Text = "B/f"
        For i = 1 To Mnthsfwd
            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i + 3).Text = Periods(i)
        Next
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(0).Width = 70
        ss.ActiveSheet.Columns(1).Width = 200
        ss.ActiveSheet.Rows.Count = 0
        ss.ActiveSheet.LockBackColor = System.Drawing.Color.BlanchedAlmond
        Dim BC1(Mnthsfwd + 1) As Object
        Dim BC2(Mnthsfwd + 1) As Object
        Dim BC3(Mnthsfwd + 1) As Object
        Dim lineBorder As New FarPoint.Win.LineBorder(Color.Black, 1, False, False, True, False)
        ss.ActiveSheet.Rows.Count = 2000
        ' Month i sits in column i+3, so column 15 is month 12; these borders mark each
        ' twelve-month block, and the extra four apply only to longer horizons.
        ss.ActiveSheet.Columns(15).Border = lineBorder
        ss.ActiveSheet.Columns(27).Border = lineBorder
        ss.ActiveSheet.Columns(39).Border = lineBorder
        ss.ActiveSheet.Columns(51).Border = lineBorder
        ss.ActiveSheet.Columns(63).Border = lineBorder
        If Yrsfwd > 6 Then
            ss.ActiveSheet.Columns(75).Border = lineBorder
            ss.ActiveSheet.Columns(87).Border = lineBorder
            ss.ActiveSheet.Columns(99).Border = lineBorder
            ss.ActiveSheet.Columns(111).Border = lineBorder
        End If
        ' "Accruals" picks non-income accounts marked ACCRUE; any other action picks income
        ' accounts marked ACCRUE or PREPAY.
        If Action1 = "Accruals" Then
            SQL = "Select ACCT,ACCTName,CC,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,BFPP," + nTSBYPER + " from NL where Meth1 = 'ACCRUE' and left(Type,3) <> 'INC' and CC like ? Order by ACCT;"
        Else
            SQL = "Select ACCT,ACCTName,CC,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,BFPP," + nTSBYPER + " from NL where (Meth1 = 'ACCRUE' or Meth1 = 'PREPAY') and left(Type,3) = 'INC' and CC like ? Order by ACCT;"
        End If
        Using ocn As New System.Data.OleDb.OleDbConnection(strConnection)
            ocn.Open()
            Dim cmd1 As New System.Data.OleDb.OleDbCommand(SQL, ocn)
            cmd1.Parameters.AddWithValue("?", "" & CC)
            Dim rdr1 = cmd1.ExecuteReader
            ' Fields 0 to 13 are fixed and the period fields follow, so FieldCount-10 gives four
            ' label columns plus one per period field; this replaces the count set earlier.
            i = rdr1.FieldCount - 10
            ss.ActiveSheet.Columns.Count = i
            ss.ActiveSheet.Cells(0, 3, ss.ActiveSheet.Rows.Count - 1, Mnthsfwd + 3).CellType = dbct
            Rowcnt = 0
            For i = 0 To Mnthsfwd
                BC1(i) = 0
                BC2(i) = 0
                BC3(i) = 0
            Next
            If rdr1.HasRows = True Then
                While rdr1.Read
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = rdr1(0)
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = rdr1(1)
                    ss.ActiveSheet.Cells(Rowcnt, 2).Text = rdr1(2)
                    ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, 3).Locked = True
                    ' Field 14 maps to column 4 (month 1), and so on; values are negated as they
                    ' are shown.
                    For i = 14 To rdr1.FieldCount - 1
                        If Not IsDBNull(rdr1.Item(i)) Then
                            ss.ActiveSheet.Cells(Rowcnt, i - 10).Text = -rdr1.Item(i)
                        End If
                    Next
                    ' Months up to the current Period are locked so only later months can be
                    ' edited.
                    If Period > 0 Then
                        ss.ActiveSheet.Cells(Rowcnt, 4, Rowcnt, 3 + Period).Locked = True
                    End If
                    Rowcnt += 1
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Invoiced/Paid"
                    ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, 2).Locked = True
                    ' Field 13 (BFPP) seeds the brought-forward column, with zero when null.
                    If IsDBNull(rdr1.Item(13)) Then
                        ss.ActiveSheet.Cells(Rowcnt, 3).Text = 0
                    Else
                        ss.ActiveSheet.Cells(Rowcnt, 3).Text = rdr1.Item(13)
                    End If
                    For x = 1 To Invx
                        ' INVx is field x+2, and each one fills twelve columns starting at
                        ' 4+12*(x-1); for example INV2 fills columns 16 to 27. Exactly 11 commas
                        ' means twelve comma-separated values. Anything else is read as twelve
                        ' fixed 9-character slices.
                        If Not IsDBNull(rdr1.Item(x + 2)) AndAlso Len(rdr1.Item(x + 2)) - Len(rdr1.Item(x + 2).Replace(",", "")) = 11 Then
                            Vartext = rdr1.Item(x + 2)
                            Dim barz() As String = Vartext.Split(",")
                            For i = 0 To 11
                                ss.ActiveSheet.Cells(Rowcnt, i + 4 + (12 * (x - 1))).Text = barz(i)
                            Next
                        Else
                            For i = 0 To 11
                                If Not IsDBNull(rdr1.Item(x + 2)) Then
                                    ss.ActiveSheet.Cells(Rowcnt, i + 4 + (12 * (x - 1))).Text = Mid(rdr1.Item(x + 2), (9 * i) + 1, 9)
                                Else
                                    ss.ActiveSheet.Cells(Rowcnt, i + 4 + (12 * (x - 1))).Text = 0
                                End If
                            Next i
                        End If
                    Next x
                    Rowcnt += 1
                    ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Total"
                    ss.ActiveSheet.Cells(Rowcnt, 1).Text = "C/f"
                    ' Each cell is this row's previous column plus the invoiced row plus the
                    ' forecast row, so the balance runs forward. For example, the month 1 cell =
                    ' B/f total + month 1 invoiced + month 1 forecast.
                    ss.ActiveSheet.Cells(Rowcnt, 3, Rowcnt, Mnthsfwd + 3).Formula = "RC[-1]+R[-1]C+R[-2]C"
                    ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, Mnthsfwd + 3).Locked = True
                    ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    ss.ActiveSheet.Cells(Rowcnt, 3).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                    ' Reads each computed C/f value as text and truncates it with Int. Positive
                    ' balances are added to the prepayment sums (BC3); zero or negative balances
                    ' go to the accrual sums (BC2). Index i-4 lines up with month numbers 1, 2,
                    ' and so on.
                    For i = 5 To rdr1.FieldCount - 10
                        ss.ActiveSheet.Cells(Rowcnt, i - 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                        If ss.ActiveSheet.Cells(Rowcnt, i - 1).Text <> "" Then
                            BC1(i - 4) = Int(ss.ActiveSheet.Cells(Rowcnt, i - 1).Text)
                            If BC1(i - 4) > 0 Then
                                BC3(i - 4) += BC1(i - 4)
                            Else
                                BC2(i - 4) += BC1(i - 4)
                            End If
                        End If
                    Next
                    Rowcnt += 1
                End While
            End If
            ocn.Close()
        End Using
        ' This row follows the last Total row, is left blank, and is locked as a separator.
        ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, Mnthsfwd + 3).Locked = True
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Accruals C/f"
        ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        ' Only months 1 to Mnthsfwd are written out, so slot 0 of each sum array is never shown.
        For i = 1 To Mnthsfwd
            ss.ActiveSheet.Cells(Rowcnt, i + 3).Text = BC2(i)
            ss.ActiveSheet.Cells(Rowcnt, i + 3).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
        Rowcnt += 1
        ss.ActiveSheet.Cells(Rowcnt, 1).Text = "Prepayments C/f"
        ss.ActiveSheet.Cells(Rowcnt, 0, Rowcnt, Mnthsfwd + 3).Locked = True
        ss.ActiveSheet.Cells(Rowcnt, 1).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        For i = 1 To Mnthsfwd
            ss.ActiveSheet.Cells(Rowcnt, i + 3).Text = BC3(i)
            ss.ActiveSheet.Cells(Rowcnt, i + 3).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
        Next
        ' Trims the 2000 pre-allocated rows to those actually used.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
        ' In a LIKE pattern "_" matches any single character, so the grid can span several cost
        ' centres; in that case it is made fully read-only.
        If InStr(CC, "_") <> 0 Then
            ss.ActiveSheet.Cells(0, 0, ss.ActiveSheet.Rows.Count - 1, Mnthsfwd + 3).Locked = True
        End If
    End Sub

End Module
