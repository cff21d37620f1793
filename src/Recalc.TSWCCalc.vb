' Recomputes twelve monthly forecast values for control and VAT rows in the NL table selected by
' VER, for one cost-centre pattern (CCTemp), using column sets named by the time-series prefixes
' passed in. One connection runs four passes in a fixed order: income rows fill the DepN family of
' arrays, cost rows fill the DepVAT family, BFA rows fill the VATin family, and then control rows
' are loaded into a DataTable, overwritten from those arrays and written back through an adapter.
' Each array is indexed by forecast month 1 to 12 and summed over every matching row. Module-level
' settings such as Period, VATPC, Mnth1days, VAT60, MnthlyVAT and ENTERVATACT steer the maths.
Imports System.Data.OleDb
Imports System.Math

Partial Module Recalc

    ''' <summary>
    ''' nTS, bfTS and cfTS are column-name prefixes spliced into the SQL: bfTS gives months 9 to 12
    ''' before the year, nTS gives months 1 to 12, and cfTS gives month 1 after it. z is the
    ''' character offset into 216-character day strings, and zPer picks which block of INV values is
    ''' read.
    ''' </summary>
    Public Sub TSWCCalc(ByVal nTS, ByVal bfTS, ByVal cfTS, ByVal z, ByVal zPer)
        Dim drow As DataRow
        Dim dataset1 As New DataSet
        Dim datatable1 As DataTable
        Dim dataadapter1 As OleDbDataAdapter

        ' nPer is the first month that gets overwritten. When nTS is "CYFCT", months up to Period
        ' are left as they are, so with Period 4 only months 5 to 12 are recalculated. For other
        ' prefixes all twelve months are.
        If nTS = "CYFCT" Then
            nPer = Period + 1
        Else
            nPer = 1
        End If
        Dim reader1 As OleDbDataReader
        Dim i As Integer
        ' Month arrays use indexes 1 to 12, and index 0 is only ever reset. They run to 14
        ' elements so the 0 to 13 reset loops stay in range.
        Dim DepN(14) As Object
        Dim DepNRATotal(14) As Object
        Dim DepNBal(14) As Object
        Dim DepNORATotal(14) As Object
        Dim DepNRA(14) As Object
        Dim DepNORA(14) As Object
        ' MethS is a sliding window of monthly amounts: 0-3 hold the four months before the year,
        ' 4-15 hold months 1-12 and 16 holds the month after. Month i's own amount is MethS(i +
        ' 3), with MethS(i + 2) and MethS(i + 1) one and two months earlier.
        Dim MethS(17) As Double
        Dim Days(13) As Double
        Dim vatinotherm(14) As Object
        Dim vatinotheracct(14) As Object
        Dim VATTEMP1(14) As Object
        Dim DaysC(13) As Double
        Dim DepVATNRA(14) As Object
        Dim astr() As String
        Dim vartext As String
        Dim DepVATNRATotal(14) As Object
        Dim DepVATNRACont(14) As Object
        Dim DepVATNORATotal(14) As Object
        Dim DepVATNOBal(14) As Object
        Dim DepVATNRACumul(14) As Object
        Dim NM As Integer
        Dim TotalT(13) As Object
        Dim TotalVC(13) As Object

        ' NM names the INV column whose values supply the four months before the year. It is the
        ' same column as zPer for "CYFCT" and the previous one otherwise.
        If nTS = "CYFCT" Then
            NM = zPer
        Else
            NM = zPer - 1
        End If

        ' FIND Prepayment & Accrual
        Using conn1 As New OleDbConnection(strConnection)
            conn1.Open()
            ' Column positions matter below: 2 DDAYS, 3 ASS1, 4 ASS2, 6 METH1, 7 WHOLD, 8 and 9
            ' the two INV strings, 10-26 the seventeen monthly amounts (so reader1(i + 10) lines
            ' up with MethS(i)), and 27 MAPACCT. Only CC is a bound parameter; every other part is
            ' built from the arguments.
            SQL = "Select ACCT, TYPE, DDAYS, ASS1," & _
            " ASS2, SDAYS, METH1, WHOLD, INV" & NM & ", INV" & zPer & ", " & _
            bfTS & "_9, " & bfTS & "_10, " & bfTS & "_11, " & bfTS & "_12, " & _
            nTS & "_1, " & nTS & "_2, " & nTS & "_3, " & nTS & "_4, " & nTS & _
            "_5, " & nTS & "_6, " & nTS & "_7, " & nTS & "_8, " & nTS & "_9, " & _
            nTS & "_10, " & nTS & "_11, " & nTS & "_12, " & cfTS & "_1,MAPACCT from NL" & _
            VER & " WHERE left(TYPE,3)='INC' and Meth1 <> 'PROVISION' and CC like ?;"

            Dim command As New OleDbCommand(SQL, conn1)
            ' OleDb binds ? placeholders by position, so the name is only a label. Appending ""
            ' turns a Nothing CCTemp into an empty string.
            command.Parameters.AddWithValue("@CC", CCTemp & "")
            reader1 = command.ExecuteReader

            ' The window and all income accumulators start at zero once, before the row loop, so
            ' each month ends up as a sum over every income row.
            For i = 0 To 16
                MethS(i) = 0
            Next
            For i = 0 To 13
                DepN(i) = 0
                DepNRATotal(i) = 0
                DepNBal(i) = 0
                DepNORATotal(i) = 0
                DepNRA(i) = 0
                DepNORA(i) = 0
                vatinotherm(i) = 0
                vatinotheracct(i) = 0
                VATTEMP1(i) = 0
                DepVATNRA(i) = 0
            Next

            While reader1.Read
                ' A day string starting with "PRO" holds 3-character fields after the prefix, so
                ' Days(1) comes from characters 4-6. Only Days(3) to Days(8) are read later, and
                ' they are used as percentages.
                If Left(reader1(2) & "", 3) = "PRO" Then      'REAL Time Periods Test
                    For i = 1 To 11
                        If Not IsDBNull(reader1(2)) And reader1(2) <> "0" Then
                            Days(i) = Mid(reader1(2), 3 * i + 1, 3)
                        Else
                            Days(i) = 0
                        End If
                    Next
                ElseIf Len(Trim(reader1(2) & "")) = 216 Then  'Look for Date 216 if it is then use the Offset col
                    ' A 216-character string is read as consecutive 3-character fields starting at
                    ' offset z. With z = 1, Days(0) is characters 1-3 and Days(1) is characters
                    ' 4-6.
                    For i = 0 To 11
                        If Not IsDBNull(reader1(2)) And reader1(2) <> 0 Then
                            Days(i) = Int(Mid(reader1(2), 3 * i + z, 3))
                        Else
                            Days(i) = 0
                        End If
                    Next
                Else
                    ' Otherwise the single ASS2 value is used as the day count for every month.
                    For i = 0 To 11
                        If Not IsDBNull(reader1(4)) Then
                            Days(i) = reader1(4)
                        Else
                            Days(i) = 0
                        End If
                    Next
                End If

                ' The INV figures replace the period columns only when the INV string has exactly
                ' 11 commas, which gives twelve values. Accrual rows take this branch without that
                ' check.
                If reader1(6) = "ACCRUE" Or (reader1(6) = "PREPAY" AndAlso Not IsDBNull(reader1(9)) AndAlso Len(reader1(9)) - Len(reader1(9).Replace(",", "")) = 11) Then
                    vartext = reader1(9)
                    astr = vartext.Split(","c)
                    For i = 4 To 15
                        MethS(i) = astr(i - 4)
                    Next
                    MethS(16) = 0
                    ' Fields 8 to 11 of the NM INV string, the last four of its twelve, become the
                    ' four months before the year.
                    vartext = reader1(8)
                    astr = vartext.Split(","c)
                    For i = 0 To 3
                        MethS(i) = astr(i + 8)
                    Next
                    ' For "CYFCT" the pre-year months are zeroed, so any day band that reaches
                    ' back before month 1 adds nothing.
                    If nTS = "CYFCT" Then
                        MethS(0) = 0
                        MethS(1) = 0
                        MethS(2) = 0
                        MethS(3) = 0
                    End If
                Else
                    For i = 0 To 16
                        MethS(i) = reader1(i + 10)
                    Next
                End If
                For i = 1 To 12
                    If Left(reader1(2) & "", 3) = "PRO" Then
                        ' Percentage method: month i keeps (100 - Days(4))% of its own amount.
                        ' Each earlier month, back to MethS(i - 1), keeps 100% less the running
                        ' sum of the next Days value. Days(3)% of the six-month sum from MethS(i -
                        ' 1) to MethS(i + 4) is then added back, and the whole result is negated.
                        DepN(i) = -(-(MethS(i + 4) + MethS(i + 3) + MethS(i + 2) + MethS(i + 1) + MethS(i) + MethS(i - 1)) * (Days(3) / 100) + _
                            MethS(i + 3) * (1 - Days(4) / 100) + MethS(i + 2) * (1 - Days(5) / 100 - Days(4) / 100) + MethS(i + 1) * (1 - Days(6) / 100 - Days(5) / 100 - Days(4) / 100) + _
                            MethS(i) * (1 - Days(7) / 100 - Days(6) / 100 - Days(5) / 100 - Days(4) / 100) + MethS(i - 1) * (1 - Days(8) / 100 - Days(7) / 100 - Days(6) / 100 - Days(5) / 100 - Days(4) / 100))
                    ElseIf i = 1 And Mnth1days = True Then
                        ' With Mnth1days set, month 1 always uses the simple pro-rata formula,
                        ' even when its day count exceeds 30.
                        DepN(i) = -(MethS(i + 3) * Days(i - 1)) / 30
                    ElseIf Days(i - 1) < 31 Then
                        DepN(i) = -(MethS(i + 3) * Days(i - 1)) / 30
                    ElseIf Days(i - 1) < 61 Then
                        ' For 31-60 days the current month counts in full plus a share of the
                        ' prior one. At 45 days that is -(cur + prev × 15/30).
                        DepN(i) = -(MethS(i + 3) + MethS(i + 2) * (Days(i - 1) - 30) / 30)
                    ElseIf Days(i - 1) < 91 Then
                        ' For 61-90 days: two full months plus a share of the third. At 75 days
                        ' that is -(cur + prev + prev2 × 0.5).
                        DepN(i) = -(MethS(i + 3) + MethS(i + 2) + MethS(i + 1) * (Days(i - 1) - 60) / 30)
                    Else
                        ' From 91 days the three-month total is scaled by days/90, so 120 days
                        ' gives -(3-month sum × 4/3).
                        DepN(i) = -((MethS(i + 3) + MethS(i + 2) + MethS(i + 1)) * Days(i - 1)) / 90
                    End If
                    ' Grosses the balance up by VATPC% times ASS1 and keeps the (1 - WHOLD) share.
                    ' For example DepN -100, VATPC 20, ASS1 1 and WHOLD 0 add -120. Int rounds
                    ' toward negative infinity.
                    DepNRATotal(i) = Int(DepNRATotal(i) + ((DepN(i) + _
                        DepN(i) * ((VATPC / 100) * reader1(3))) * (1 - reader1(7))))
                    ' DepNRA is recomputed for each row: it is only the VAT part of the month's
                    ' own amount, with the sign reversed.
                    DepNRA(i) = -MethS(i + 3) * (VATPC / 100) * reader1(3) * (1 - reader1(7))
                    ' Only rows whose MAPACCT column equals 1 feed DepNBal and DepNORATotal, which
                    ' later fill the 1SLF and 1INVF rows.
                    If reader1(27) = 1 Then
                        DepNBal(i) = Round(DepNBal(i) + ((DepN(i) + DepN(i) * ((VATPC / 100) * reader1(3))) * (1 - reader1(7))), 0)
                        DepNORATotal(i) = Round(DepNORATotal(i) - MethS(i + 3) + DepNRA(i), 0)
                    End If
                    DepNORA(i) = Round(DepNORA(i) + DepNRA(i), 0)
                    ' Sums the WHOLD share of each month's amount with the sign reversed. This
                    ' later drives the WHOLD control rows.
                    DepVATNRA(i) = Int(DepVATNRA(i) - MethS(i + 3) * reader1(7))
                Next
            End While
            ' reader1 is closed before being reused, because one OleDb connection can serve only
            ' one open reader at a time.
            reader1.Close()

            'FIND ACCOUNTS where Depreciation is not simply added to Acc
            SQL = "Select ACCT, TYPE, CDAYS, ASS1," & _
                 " ASS2, SDAYS, METH1, WHOLD, INV" & NM & ", INV" & zPer & ", " & _
                 bfTS & "_9, " & bfTS & "_10, " & bfTS & "_11, " & bfTS & "_12, " & _
                 nTS & "_1, " & nTS & "_2, " & nTS & "_3, " & nTS & "_4, " & nTS & _
                 "_5, " & nTS & "_6, " & nTS & "_7, " & nTS & "_8, " & nTS & "_9, " & _
                 nTS & "_10, " & nTS & "_11, " & nTS & "_12, " & cfTS & "_1  from NL" & _
                 VER & " WHERE (left(TYPE,3)='OVH' or left(TYPE,3)='COS' or left(TYPE,3)='XCT') and ACCT<>'1DISP' and Meth1 <> 'PROVISION' and METH1<>'EMPLOY' and CC like ?;"

            ' Second pass over overhead and cost-of-sales types. It mirrors the income pass but
            ' reads CDAYS as column 2, has no MAPACCT column, and writes into the DepVAT family of
            ' arrays.
            Dim command8 As New OleDbCommand(SQL, conn1)
            command8.Parameters.AddWithValue("@CC", CCTemp & "")
            reader1 = command8.ExecuteReader

            For i = 0 To 16
                MethS(i) = 0
            Next
            For i = 0 To 13
                DepVATNRATotal(i) = 0
                DepVATNRACont(i) = 0
                DepVATNORATotal(i) = 0
                DepVATNOBal(i) = 0
                DepVATNRACumul(i) = 0
            Next
            ' The window is zeroed once before this loop rather than for each row. On the
            ' period-column path every entry is overwritten anyway.
            Do While reader1.Read
                If Left(reader1(2) & "", 3) = "PRO" Then      'REAL Time Periods Test
                    For i = 1 To 11
                        If Not IsDBNull(reader1(2)) And reader1(2) <> "0" Then
                            DaysC(i) = Mid(reader1(2), 3 * i + 1, 3)
                        Else
                            DaysC(i) = 0
                        End If
                    Next
                ElseIf Len(Trim(reader1(2) & "")) = 216 Then  'Look for Date 216 if it is then use the Offset col
                    For i = 0 To 11
                        If Not IsDBNull(reader1(2)) And reader1(2) <> "0" And reader1(2) <> 0 Then
                            DaysC(i) = Mid(reader1(2), 3 * i + z, 3)
                        Else
                            DaysC(i) = 0
                        End If
                    Next
                Else
                    For i = 0 To 11
                        If Not IsDBNull(reader1(4)) AndAlso reader1(4) <> 0 Then
                            DaysC(i) = reader1(4)
                        Else
                            DaysC(i) = 0
                        End If
                    Next
                End If

                'If vat is flagged as part of the calc then use the PL VAT figures otherwise use the Inv figures
                If (reader1(6) = "ACCRUE" Or Left(reader1(6), 5) = "STOCK") And (Not IsDBNull(reader1(9)) AndAlso Len(reader1(9)) - Len(reader1(9).Replace(",", "")) = 11) Then
                    ' Accrual rows and rows whose METH1 starts with "STOCK" use the INV figures,
                    ' but only when the string has exactly twelve values.
                    vartext = reader1(9)
                    ' Also stores the account code in the module-level vartext1 for use outside
                    ' this loop.
                    vartext1 = reader1(0)
                    astr = vartext.Split(","c)
                    For i = 4 To 15
                        MethS(i) = astr(i - 4)
                    Next
                    MethS(16) = 0
                    vartext = reader1(8)
                    astr = vartext.Split(","c)
                    For i = 0 To 3
                        MethS(i) = astr(i + 8)
                    Next
                    If nTS = "CYFCT" Then
                        MethS(0) = 0
                        MethS(1) = 0
                        MethS(2) = 0
                        MethS(3) = 0
                    End If
                Else
                    For i = 0 To 16
                        MethS(i) = reader1(i + 10)
                    Next
                End If
                For i = 1 To 12
                    If Left(reader1(2) & "", 3) = "PRO" Then
                        ' Unlike DepN, this value is per row and holds no VAT. The same band
                        ' formulas apply, using DaysC.
                        DepVATNRATotal(i) = -(-(MethS(i + 4) + MethS(i + 3) + MethS(i + 2) + MethS(i + 1) + MethS(i) + MethS(i - 1)) * (DaysC(3) / 100) + _
                            MethS(i + 3) * (1 - DaysC(4) / 100) + MethS(i + 2) * (1 - DaysC(5) / 100 - DaysC(4) / 100) + MethS(i + 1) * (1 - DaysC(6) / 100 - DaysC(5) / 100 - DaysC(4) / 100) + _
                            MethS(i) * (1 - DaysC(7) / 100 - DaysC(6) / 100 - DaysC(5) / 100 - DaysC(4) / 100) + MethS(i - 1) * (1 - DaysC(8) / 100 - DaysC(7) / 100 - DaysC(6) / 100 - DaysC(5) / 100 - DaysC(4) / 100))
                    ElseIf i = 1 And Mnth1days = True Then
                        DepVATNRATotal(i) = -(MethS(i + 3) * DaysC(i - 1)) / 30
                    ElseIf DaysC(i - 1) < 31 Then
                        DepVATNRATotal(i) = -(MethS(i + 3) * DaysC(i - 1)) / 30
                    ElseIf DaysC(i - 1) < 61 Then
                        DepVATNRATotal(i) = -(MethS(i + 3) + MethS(i + 2) * (DaysC(i - 1) - 30) / 30)
                    ElseIf DaysC(i - 1) < 91 Then
                        DepVATNRATotal(i) = -(MethS(i + 3) + MethS(i + 2) + MethS(i + 1) * (DaysC(i - 1) - 60) / 30)
                    Else
                        DepVATNRATotal(i) = -((MethS(i + 3) + MethS(i + 2) + MethS(i + 1)) * DaysC(i - 1)) / 90
                    End If
                    ' The grossed-up, WHOLD-reduced charge is summed across rows and rounded at
                    ' each step. It later fills the PLCON rows.
                    DepVATNRACont(i) = Round(DepVATNRACont(i) + ((DepVATNRATotal(i) + _
                        DepVATNRATotal(i) * ((VATPC / 100) * reader1(3))) * (1 - reader1(7))), 0)
                    ' The VAT part here keeps its positive sign, whereas DepNRA in the income pass
                    ' is negated.
                    DepVATNORATotal(i) = MethS(i + 3) * (VATPC / 100) * reader1(3) * (1 - reader1(7))
                    DepVATNOBal(i) = Round(DepVATNOBal(i) + DepVATNORATotal(i), 0)
                    ' Sums the WHOLD share across rows, floored. The non-BWD WHOLD rows later take
                    ' it with the sign reversed.
                    DepVATNRACumul(i) = Int(DepVATNRACumul(i) + MethS(i + 3) * reader1(7))
                Next i
            Loop
            reader1.Close()


            'FIND VAT IN AN ACC
            SQL = "Select ACCT,ASS1,ASS2,Inv1,Inv2,Inv3,Inv4,Inv5,Inv6 from NL" & _
                 VER & " WHERE (left(TYPE,3)='BFA') and CC like ?;"

            ' Third pass: BFA rows give a VAT rate factor (ASS1), a day count (ASS2) and a
            ' comma-separated Inv1 string.
            Dim command2 As New OleDbCommand(SQL, conn1)
            command2.Parameters.AddWithValue("@CC", CCTemp & "")
            reader1 = command2.ExecuteReader
            ' TotalD(0) is not reset here because every row sets it before use.
            Dim DaysVATin(13), VATin(13), TotalD(13), VatinBal(13), VatinBalCap(13) As Object
            For i = 1 To 12
                DaysVATin(i) = 0
                VATin(i) = 0
                VatinBal(i) = 0
                VatinBalCap(i) = 0
            Next
            While reader1.Read
                If IsDBNull(reader1(3)) Then
                    vartext = ZeroStr
                Else
                    ' Only an Inv1 string with exactly 71 commas (72 values) is used. Anything
                    ' else falls back to ZeroStr.
                    If (Len(reader1(3)) - Len(Replace(reader1(3), ",", ""))) = 71 Then
                        vartext = reader1(3)
                    Else
                        vartext = ZeroStr
                    End If
                End If

                astr = vartext.Split(","c)
                For i = 0 To 11
                    ' zPer picks the block of twelve values. With zPer 2, TotalD(1) to TotalD(12)
                    ' come from fields 12 to 23.
                    TotalD(i + 1) = astr(i + (12 * (zPer - 1)))
                    If TotalD(i + 1) = Nothing Or IsDBNull(TotalD(i + 1)) Then TotalD(i + 1) = 0
                Next
                If zPer = 1 Then
                    TotalD(0) = 0
                Else
                    ' TotalD(0) is the last value of the previous block (field 11 when zPer is 2),
                    ' so month 1 can reach back one month.
                    TotalD(0) = astr(12 * (zPer - 1) - 1)
                End If
                If TotalD(0) = Nothing Or IsDBNull(TotalD(0)) Then TotalD(0) = 0

                '-- Average meth
                For i = 1 To 12
                    If i = 1 And Mnth1days = True Then
                        DaysVATin(i) = TotalD(i) * reader1(2) / 30 * (1 + (VATPC / 100 * reader1(1)))
                    ElseIf reader1(2) > 30 Then
                        DaysVATin(i) = (TotalD(i) + TotalD(i - 1) * ((reader1(2) - 30) / 30)) * (1 + (VATPC / 100 * reader1(1)))
                    Else
                        DaysVATin(i) = (TotalD(i) * reader1(2) / 30) * (1 + (VATPC / 100 * reader1(1)))
                    End If
                    ' VATin sums the gross amount and VatinBalCap sums the VAT alone, both rounded
                    ' and summed across every BFA row.
                    VATin(i) = Round(VATin(i) + DaysVATin(i), 0)
                    VatinBal(i) = TotalD(i) * (VATPC / 100) * reader1(1)
                    VatinBalCap(i) = Round(VatinBalCap(i) + VatinBal(i), 0)
                Next i
            End While
            reader1.Close()

            'Find Flows, if End of Accrue or Prepay is PL Link Balancing Accts to the CF Flow in PL
            SQL = "Select Ref, Type, ACCT, Meth1, Ass1, " & bfTS & _
                 "_11, " & bfTS & "_12, " & nTS & "_1, " & nTS & "_2, " & nTS & _
                 "_3, " & nTS & "_4, " & nTS & "_5, " & nTS & "_6, " & nTS & _
                 "_7, " & nTS & "_8, " & nTS & "_9, " & nTS & "_10, " & nTS & _
                 "_11, " & nTS & "_12 from NL" & _
                 VER & " WHERE (Meth1='SLCON' OR Meth1='PLCON' OR Meth1='STKCON' OR Meth1='WHOLD' OR ACCT='1PLCAP' OR " & _
                 "ACCT='1SLF' OR ACCT='1INVF' OR TYPE='BVP' or ACCT='1PREPS' or ACCT='1ACCRS' or ACCT='1PREP' or ACCT='1ACCR' or ACCT='VATCONTRA') and CC = ? Order by Meth1,ACCT;"

            ' The command builder writes update commands from this SELECT, so Update at the end
            ' can save the edited rows. The CC filter here is an exact match, not LIKE.
            dataadapter1 = New OleDbDataAdapter(SQL, conn1)
            dataadapter1.SelectCommand.Parameters.AddWithValue("@CC", CCTemp & "")
            Dim commandbuilder1 As New OleDbCommandBuilder(dataadapter1)
            ' Row layout: 1 Type, 2 ACCT, 3 Meth1, 4 Ass1, 5 and 6 the last two months before the
            ' year, 7-18 months 1-12. So drow(i + 6) is month i, and drow(i + 5) is the month
            ' before it.
            dataadapter1.Fill(dataset1, "MyData2")
            datatable1 = dataset1.Tables("MyData2")

            With datatable1
                ' Rows arrive ordered by Meth1 then ACCT. Later branches read values that earlier
                ' branches capture (VATCON uses the 1VATC, 1VATO and 1VATI captures, and VATCONTRA
                ' uses TotalT and TotalVC), so that order affects the results.
                For Each drow In datatable1.Rows
                    ' Each control type overwrites months nPer to 12 with the matching accumulator
                    ' from the passes above.
                    If drow(3) = "SLCON" Then
                        For i = nPer To 12
                            drow(i + 6) = DepNRATotal(i)
                        Next
                    ElseIf drow(3) = "PLCON" Then
                        For i = nPer To 12
                            drow(i + 6) = DepVATNRACont(i)
                        Next
                    ElseIf drow(2) = "1PLCAP" Then   'Allocate DEP so shown as -ve
                        For i = nPer To 12
                            drow(i + 6) = -VATin(i)
                        Next
                    ElseIf drow(2) = "1SLF" Then
                        ' 1SLF and 1INVF rows are overwritten for all twelve months, whatever nPer
                        ' is.
                        For i = 1 To 12
                            drow(i + 6) = DepNBal(i)
                        Next
                    ElseIf drow(2) = "1INVF" Then
                        For i = 1 To 12
                            drow(i + 6) = DepNORATotal(i)
                        Next
                    ElseIf drow(3) = "WHOLD" Then
                        ' For BWD-type WHOLD rows, an Ass1 over 179 makes the value a running
                        ' balance built on the month just written. Otherwise each month takes the
                        ' monthly amount alone.
                        If Left(drow(1), 3) = "BWD" Then
                            For i = nPer To 12
                                If drow(4) > 179 Then
                                    drow(i + 6) = drow(i + 5) + DepVATNRA(i)
                                Else
                                    drow(i + 6) = DepVATNRA(i)
                                End If
                            Next
                        Else
                            For i = nPer To 12
                                drow(i + 6) = -DepVATNRACumul(i)
                            Next
                        End If
                    ElseIf drow(2) = "1VATC" Then
                        ' 1VATC is a running balance: each month is the month before plus that
                        ' month's VAT. For example 500 carried in plus 20 gives 520 for month 1.
                        ' With ENTERVATACT under "CYFCT", the months before nPer are zeroed first.
                        If ENTERVATACT = True And nTS = "CYFCT" Then
                            For i = 1 To nPer - 1
                                drow(i + 6) = 0
                            Next
                            For i = nPer To 12
                                drow(i + 6) = drow(i + 5) + VatinBalCap(i)
                            Next
                        Else
                            For i = 1 To 12
                                drow(i + 6) = drow(i + 5) + VatinBalCap(i)
                            Next
                        End If
                        For i = 0 To 13
                            ' The capture is shifted by one column: VATTEMP1(k) holds month k - 1,
                            ' and VATTEMP1(1) holds the column just before month 1.
                            VATTEMP1(i) = drow(i + 5)
                        Next
                    ElseIf drow(2) = "1VATO" Then
                        If ENTERVATACT = True And nTS = "CYFCT" Then
                            ' The values of months 1 to Period are saved before the forecast
                            ' months are rewritten, so VATCONTRA can use them later. The 1VATI
                            ' branch does the same with TotalVC.
                            For i = 1 To Period
                                TotalT(i) = drow(i + 6)
                            Next
                            For i = nPer To 12
                                drow(i + 6) = drow(i + 5) - DepNORA(i)
                            Next
                        Else
                            For i = 1 To 12
                                drow(i + 6) = drow(i + 5) - DepNORA(i)
                            Next
                        End If
                        For i = 0 To 13
                            vatinotherm(i) = drow(i + 5)
                        Next
                    ElseIf drow(2) = "1VATI" Then
                        If ENTERVATACT = True And nTS = "CYFCT" Then
                            For i = 1 To Period
                                TotalVC(i) = drow(i + 6)
                            Next i
                            For i = nPer To 12
                                drow(i + 6) = drow(i + 5) + DepVATNOBal(i)
                            Next
                        Else
                            For i = 1 To 12
                                drow(i + 6) = drow(i + 5) + DepVATNOBal(i)
                            Next
                        End If
                        For i = 0 To 13
                            vatinotheracct(i) = drow(i + 5)
                        Next

                    ElseIf drow(2) = "VATCONTRA" Then
                        ' Only for "CYFCT": months 1 to Period either become the negative sum of
                        ' the saved 1VATI and 1VATO values, or roll forward from the month before,
                        ' adjusted by three of the VAT accumulators.
                        If nTS = "CYFCT" Then
                            If ENTERVATACT = True Then
                                For i = 1 To Period
                                    drow(i + 6) = -(TotalVC(i) + TotalT(i))
                                Next
                            Else
                                For i = 1 To Period
                                    drow(i + 6) = drow(i + 5) - DepVATNOBal(i) + DepNORA(i) - VatinBalCap(i)
                                Next
                            End If
                        End If
                    ElseIf (drow(3) = "VATCON") Or drow(1) = "BVP" And drow(3) = "ENTER" And nTS = "CYFCT" And drow(2) <> "VATADJ" And drow(2) <> "VATCONTRA" Then
                        ' VB evaluates And before Or, so any row whose Meth1 is VATCON enters this
                        ' branch. A row with Meth1 ENTER enters only when its Type is BVP, nTS is
                        ' "CYFCT" and its ACCT is neither VATADJ nor VATCONTRA.
                        For i = nPer To 12
                            'MnthlyVAT = Vat confirmed monthly (not just forecast).
                            If drow(3) = "ENTER" Then
                                ' Rows whose Meth1 is ENTER have every forecast month zeroed.
                                drow(i + 6) = 0
                            Else
                                ' For monthly VAT, each month settles the negated sum of the three
                                ' captured VAT balances at the same index, or at index i - 1 when
                                ' VAT60 is set.
                                If MnthlyVAT = True Then
                                    'VAT60 one qtr in arrears
                                    If VAT60 = True Then
                                        If drow(3) = "ENTER" Then
                                            drow(i + 6) = 0
                                        Else
                                            drow(i + 6) = (-vatinotherm(i - 1) - vatinotheracct(i - 1) - VATTEMP1(i - 1))
                                        End If
                                    Else
                                        If drow(3) = "ENTER" Then
                                            drow(i + 6) = 0
                                        Else
                                            drow(i + 6) = (-vatinotherm(i) - vatinotheracct(i) - VATTEMP1(i))
                                        End If
                                    End If
                                Else
                                    If drow(3) = "ENTER" Then
                                        drow(i + 6) = 0
                                    ElseIf drow(4) = 3 Or drow(4) = 0 Then
                                        If VAT60 = True Then
                                            If i = 1 Then
                                                ' Months before the first settlement just copy the
                                                ' column before them.
                                                drow(i + 6) = drow(i + 5)
                                            ElseIf i = 2 Or i = 3 Or i = 4 Then
                                                drow(i + 6) = -(vatinotherm(1) + vatinotheracct(1) + VATTEMP1(1))
                                            ElseIf i = 5 Or i = 6 Or i = 7 Then
                                                drow(i + 6) = -(vatinotherm(4) + vatinotheracct(4) + VATTEMP1(4))
                                            ElseIf i = 8 Or i = 9 Or i = 10 Then
                                                drow(i + 6) = -(vatinotherm(7) + vatinotheracct(7) + VATTEMP1(7))
                                            ElseIf i = 11 Or i = 12 Then
                                                drow(i + 6) = -(vatinotherm(10) + vatinotheracct(10) + VATTEMP1(10))
                                            End If
                                        Else
                                            If i = 1 Or i = 2 Or i = 3 Then
                                                drow(i + 6) = -(vatinotherm(1) + vatinotheracct(1) + VATTEMP1(1))
                                            ElseIf i = 4 Or i = 5 Or i = 6 Then
                                                drow(i + 6) = -(vatinotherm(4) + vatinotheracct(4) + VATTEMP1(4))
                                            ElseIf i = 7 Or i = 8 Or i = 9 Then
                                                drow(i + 6) = -(vatinotherm(7) + vatinotheracct(7) + VATTEMP1(7))
                                            ElseIf i = 10 Or i = 11 Or i = 12 Then
                                                drow(i + 6) = -(vatinotherm(10) + vatinotheracct(10) + VATTEMP1(10))
                                            End If
                                        End If
                                    ElseIf drow(4) = 2 Then
                                        If VAT60 = True Then
                                            ' Ass1 2 with VAT60 groups months 1-3, 4-6, 7-9 and
                                            ' 10-12 on indexes 0, 3, 6 and 9. Without VAT60,
                                            ' months 1-2 carry the prior value and later groups
                                            ' use indexes 3, 6, 9 and 12.
                                            If i = 1 Or i = 2 Or i = 3 Then
                                                drow(i + 6) = -(vatinotherm(0) + vatinotheracct(0) + VATTEMP1(0))
                                            ElseIf i = 4 Or i = 5 Or i = 6 Then
                                                drow(i + 6) = -(vatinotherm(3) + vatinotheracct(3) + VATTEMP1(3))
                                            ElseIf i = 7 Or i = 8 Or i = 9 Then
                                                drow(i + 6) = -(vatinotherm(6) + vatinotheracct(6) + VATTEMP1(6))
                                            ElseIf i = 10 Or i = 11 Or i = 12 Then
                                                drow(i + 6) = -(vatinotherm(9) + vatinotheracct(9) + VATTEMP1(9))
                                            End If
                                        Else
                                            If i = 1 Or i = 2 Then
                                                drow(i + 6) = drow(i + 5)
                                            ElseIf i = 3 Or i = 4 Or i = 5 Then
                                                drow(i + 6) = -(vatinotherm(3) + vatinotheracct(3) + VATTEMP1(3))
                                            ElseIf i = 6 Or i = 7 Or i = 8 Then
                                                drow(i + 6) = -(vatinotherm(6) + vatinotheracct(6) + VATTEMP1(6))
                                            ElseIf i = 9 Or i = 10 Or i = 11 Then
                                                drow(i + 6) = -(vatinotherm(9) + vatinotheracct(9) + VATTEMP1(9))
                                            ElseIf i = 12 Then
                                                drow(i + 6) = -(vatinotherm(12) + vatinotheracct(12) + VATTEMP1(12))
                                            End If
                                        End If
                                    ElseIf drow(4) = 1 Then
                                        If VAT60 = True Then
                                            ' Ass1 1 with VAT60 carries months 1-2 and uses
                                            ' indexes 2, 5, 8 and 11. Without VAT60 only month 1
                                            ' carries, and groups 2-4, 5-7, 8-10 and 11-12 use the
                                            ' same indexes.
                                            If i = 1 Or i = 2 Then
                                                drow(i + 6) = drow(i + 5)
                                            ElseIf i = 3 Or i = 4 Or i = 5 Then
                                                drow(i + 6) = -(vatinotherm(2) + vatinotheracct(2) + VATTEMP1(2))
                                            ElseIf i = 6 Or i = 7 Or i = 8 Then
                                                drow(i + 6) = -(vatinotherm(5) + vatinotheracct(5) + VATTEMP1(5))
                                            ElseIf i = 9 Or i = 10 Or i = 11 Then
                                                drow(i + 6) = -(vatinotherm(8) + vatinotheracct(8) + VATTEMP1(8))
                                            ElseIf i = 12 Then
                                                drow(i + 6) = -(vatinotherm(11) + vatinotheracct(11) + VATTEMP1(11))
                                            End If
                                        Else
                                            If i = 1 Then
                                                drow(i + 6) = drow(i + 5)
                                            ElseIf i = 2 Or i = 3 Or i = 4 Then
                                                drow(i + 6) = -(vatinotherm(2) + vatinotheracct(2) + VATTEMP1(2))
                                            ElseIf i = 5 Or i = 6 Or i = 7 Then
                                                drow(i + 6) = -(vatinotherm(5) + vatinotheracct(5) + VATTEMP1(5))
                                            ElseIf i = 8 Or i = 9 Or i = 10 Then
                                                drow(i + 6) = -(vatinotherm(8) + vatinotheracct(8) + VATTEMP1(8))
                                            ElseIf i = 11 Or i = 12 Then
                                                drow(i + 6) = -(vatinotherm(11) + vatinotheracct(11) + VATTEMP1(11))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next i
                    End If
                Next
            End With
            Try
                ' Writes every changed row back through the generated commands. Only a concurrency
                ' conflict is caught; any other database error goes to the caller.
                dataadapter1.Update(dataset1, "MyData2")
            Catch ex As DBConcurrencyException
                ' The message includes the prefix and the failing row's Ref column so the user
                ' knows which run to repeat.
                MessageBox.Show("A file lock prevented update of database. Please rerun Recalc." & vbCrLf & nTS & ex.Row(0))
            End Try
            ' The table is cleared and the adapter disposed before leaving the Using block, which
            ' then closes the connection.
            datatable1.Clear()
            dataadapter1.Dispose()
        End Using
    End Sub

End Module
