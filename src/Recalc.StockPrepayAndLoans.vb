' Recomputes stock and prepayment balances, loan interest and drawdown series, and account sort
' groups in the NL table named by VER. StockPrepayDays and LoanInterest read only the cost centre
' held in CCTemp. StockPrepayDays turns each stock or prepay account's monthly expense and day
' counts into a balance per month, then derives the monthly movement and writes it back as
' twelve-value comma lists in Inv1 onward. LoanInterest totals, across loan accounts, the interest
' kept in those Inv lists and the drawdowns implied by balance changes, then passes both series to
' FillAllTS. UpdateSort regroups every account through the ACCTGP table, and each sub opens its
' own connection.
Partial Module Recalc

    ''' <summary>
    ''' Reader columns come back as account, method, day string, Inv1 list, brought-forward balance,
    ''' then one expense column per month from index 5. Months before Period are rebuilt from actual
    ''' movements and later months from day counts.
    ''' </summary>
    Public Sub StockPrepayDays()

        Dim SQL As String
        Dim STKPP(Mnthsfwd) As Double
        Dim PPSTK(Mnthsfwd) As Double
        Dim XINV(Mnthsfwd) As Double
        Dim EXP(Mnthsfwd) As Double
        Dim arr As String()
        Dim X As Integer

        Using cnAddOpen As New OleDb.OleDbConnection(strConnection)

            cnAddOpen.Open()

            Dim cmdAddOpen As New OleDb.OleDbCommand
            cmdAddOpen.Connection = cnAddOpen

            SQL = "Select ACCT,Meth1,sdays,INV1,BFPP," & nTSBYPER & " from NL" & VER & " where (Meth1='PREPAY' or Meth1 = 'STOCK%' or Meth1='STOCK') and CC = ? Order by TYPE;"

            Dim cmdAddScript As New OleDb.OleDbCommand(SQL, cnAddOpen)
            cmdAddScript.Parameters.AddWithValue("?", If(CCTemp, String.Empty))

            Dim drAddScript As OleDb.OleDbDataReader = cmdAddScript.ExecuteReader

            If Not drAddScript.HasRows Then

                Exit Sub

            Else

                While drAddScript.Read()


                    ' Actual movements come from Inv1 only when it holds exactly twelve values
                    ' (eleven commas) and Period is not zero. Because only Inv1 is read, Period
                    ' must be 12 or less. Otherwise the past months are treated as having no
                    ' movement.
                    If Period <> 0 AndAlso Not IsDBNull(drAddScript(3)) AndAlso Len(drAddScript(3)) - Len(drAddScript(3).Replace(",", "")) = 11 Then

                        vartext = drAddScript(3)
                        arr = vartext.Split(",")

                        For X = 0 To Period - 1
                            XINV(X) = arr(X)
                        Next

                    Else

                        For X = 0 To Period - 1
                            XINV(X) = 0
                        Next

                    End If

                    For m = 0 To Mnthsfwd - 1

                        ' sdays holds one three-digit day count per forecast month. Month m reads
                        ' characters 3m+1 to 3m+3, so month 2 reads 7 to 9. Any other trimmed length
                        ' gives zero days for every month.
                        If Len(Trim(drAddScript(2))) = 3 * Mnthsfwd Then
                            STKPP(m) = CDbl(Mid(drAddScript(2), 3 * m + 1, 3))
                        Else
                            STKPP(m) = 0
                        End If

                    Next

                    For X = 0 To Mnthsfwd - 1

                        EXP(X) = drAddScript(X + 5)

                    Next

                    If Period = 0 Then
                        PPSTK(0) = (-EXP(0) * STKPP(0) / 30)
                    Else

                        ' Actual months roll the balance forward. The opening balance (BFPP for
                        ' month 0, else the previous month) loses the month's expense and gains
                        ' its movement. For example, BFPP 500, expense 200 and movement 300 give
                        ' 600.
                        For X = 0 To Period - 1
                            If X > 0 Then
                                PPSTK(X) = PPSTK(X - 1) - EXP(X) + XINV(X)
                            Else
                                PPSTK(0) = drAddScript(4) - EXP(0) + XINV(0)
                            End If
                        Next X

                    End If

                    ' A forecast balance is the expense times days over 30, negative for PREPAY
                    ' and positive for the stock methods. Past the first month, more than 30 days
                    ' spans two months' expense. For example, expenses of 600 then 300 with 45
                    ' days give (300+600)*45/60 = 675 rather than 300*45/30 = 450.
                    For X = Period To Mnthsfwd - 1

                        If drAddScript(1) = "PREPAY" Then

                            If STKPP(X) > 30 And X <> 0 Then
                                PPSTK(X) = -(EXP(X) + EXP(X - 1)) * STKPP(X) / 60
                            Else
                                PPSTK(X) = -EXP(X) * STKPP(X) / 30
                            End If
                        Else

                            If STKPP(X) > 30 And X <> 0 Then
                                PPSTK(X) = (EXP(X) + EXP(X - 1)) * STKPP(X) / 60
                            Else
                                PPSTK(X) = EXP(X) * STKPP(X) / 30
                            End If

                        End If

                    Next

                    ' Each forecast movement is the expense plus the change in balance, so
                    ' replaying it through the roll-forward above gives PPSTK back. For example,
                    ' expense 300 with the balance moving from 450 to 675 gives 525, and 450 - 300
                    ' + 525 = 675.
                    For X = Period To Mnthsfwd - 1

                        If X > 0 Then

                            XINV(X) = EXP(X) + PPSTK(X) - PPSTK(X - 1)

                        Else

                            XINV(0) = EXP(0) + PPSTK(0) - drAddScript(4)

                        End If

                    Next

                    ' The two positional parameters fill ACCT=? and then CC=? in every update
                    ' below, so they are rebuilt for each account and must stay in that order.
                    cmdAddOpen.Parameters.Clear()
                    cmdAddOpen.Parameters.AddWithValue("?", drAddScript(0))
                    cmdAddOpen.Parameters.AddWithValue("?", If(CCTemp, String.Empty))

                    ' Months are stored twelve per column, with Inv1 holding months 0 to 11 and
                    ' Inv6 holding months 60 to 71. These indexes need Mnthsfwd of at least 71.
                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv1='" & XINV(0) & "," & XINV(1) & "," & XINV(2) & "," & XINV(3) & "," & XINV(4) & "," & XINV(5) & "," & XINV(6) & "," & XINV(7) & "," & XINV(8) & "," & XINV(9) & "," & XINV(10) & "," & XINV(11) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv2='" & XINV(12) & "," & XINV(13) & "," & XINV(14) & "," & XINV(15) & "," & XINV(16) & "," & XINV(17) & "," & XINV(18) & "," & XINV(19) & "," & XINV(20) & "," & XINV(21) & "," & XINV(22) & "," & XINV(23) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv3='" & XINV(24) & "," & XINV(25) & "," & XINV(26) & "," & XINV(27) & "," & XINV(28) & "," & XINV(29) & "," & XINV(30) & "," & XINV(31) & "," & XINV(32) & "," & XINV(33) & "," & XINV(34) & "," & XINV(35) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv4='" & XINV(36) & "," & XINV(37) & "," & XINV(38) & "," & XINV(39) & "," & XINV(40) & "," & XINV(41) & "," & XINV(42) & "," & XINV(43) & "," & XINV(44) & "," & XINV(45) & "," & XINV(46) & "," & XINV(47) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv5='" & XINV(48) & "," & XINV(49) & "," & XINV(50) & "," & XINV(51) & "," & XINV(52) & "," & XINV(53) & "," & XINV(54) & "," & XINV(55) & "," & XINV(56) & "," & XINV(57) & "," & XINV(58) & "," & XINV(59) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv6='" & XINV(60) & "," & XINV(61) & "," & XINV(62) & "," & XINV(63) & "," & XINV(64) & "," & XINV(65) & "," & XINV(66) & "," & XINV(67) & "," & XINV(68) & "," & XINV(69) & "," & XINV(70) & "," & XINV(71) & "' where ACCT=? and CC = ?"
                    cmdAddOpen.ExecuteNonQuery()

                    ' Inv7 to Inv10 cover months 72 to 119 and are written only when Yrsfwd is
                    ' above 6, which then needs Mnthsfwd of at least 119.
                    If Yrsfwd > 6 Then

                        cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv7='" & XINV(72) & "," & XINV(73) & "," & XINV(74) & "," & XINV(75) & "," & XINV(76) & "," & XINV(77) & "," & XINV(78) & "," & XINV(79) & "," & XINV(80) & "," & XINV(81) & "," & XINV(82) & "," & XINV(83) & "' where ACCT=? and CC = ?"
                        cmdAddOpen.ExecuteNonQuery()

                        cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv8='" & XINV(84) & "," & XINV(85) & "," & XINV(86) & "," & XINV(87) & "," & XINV(88) & "," & XINV(89) & "," & XINV(90) & "," & XINV(91) & "," & XINV(92) & "," & XINV(93) & "," & XINV(94) & "," & XINV(95) & "' where ACCT=? and CC = ?"
                        cmdAddOpen.ExecuteNonQuery()

                        cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv9='" & XINV(96) & "," & XINV(97) & "," & XINV(98) & "," & XINV(99) & "," & XINV(100) & "," & XINV(101) & "," & XINV(102) & "," & XINV(103) & "," & XINV(104) & "," & XINV(105) & "," & XINV(106) & "," & XINV(107) & "' where ACCT=? and CC = ?"
                        cmdAddOpen.ExecuteNonQuery()

                        cmdAddOpen.CommandText = "Update NL" & VER & " Set Inv10='" & XINV(108) & "," & XINV(109) & "," & XINV(110) & "," & XINV(111) & "," & XINV(112) & "," & XINV(113) & "," & XINV(114) & "," & XINV(115) & "," & XINV(116) & "," & XINV(117) & "," & XINV(118) & "," & XINV(119) & "' where ACCT=? and CC = ?"
                        cmdAddOpen.ExecuteNonQuery()

                    End If


                End While
            End If

            drAddScript.Close()

        End Using

    End Sub

    ''' <summary>
    ''' Reader columns used here are Meth1 at 6, CCName at 9, Inv1 to Inv10 at 10 to 19, LYACT_12 at
    ''' 20, and the monthly columns from 21.
    ''' </summary>
    Public Sub LoanInterest()

        Dim XINVLN(Mnthsfwd + 1) As Object
        Dim INTP(Mnthsfwd + 1) As Integer
        Dim INTC(Mnthsfwd + 1) As Object
        Dim DRAWDOWNS(Mnthsfwd + 1) As Integer
        Dim MOS(Mnthsfwd + 1) As Integer

        Using SFcn As New OleDb.OleDbConnection(strConnection)

            SFcn.Open()

            Dim xCommand As New OleDb.OleDbCommand
            xCommand.Connection = SFcn

            SQL = "Select ACCT,Type,ddays,cdays,sdays,Ass1,Meth1,Meth2,Meth3,CCName,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,LYACT_12," & nTSBYPER & " from NL" & VER & " where Type='BLO' and CC = ? Order by TYPE;"

            Dim SLocal As New OleDb.OleDbCommand(SQL, SFcn)
            SLocal.Parameters.AddWithValue("?", If(CCTemp, String.Empty))

            Dim SReader As OleDb.OleDbDataReader = SLocal.ExecuteReader

            If Not SReader.HasRows Then

                ' With no rows, the jump leaves the Using block, which closes the connection, and
                ' hands the untouched all-zero interest and drawdown arrays to FillAllTS.
                GoTo NextFxLoop

            End If

            ' These arrays are cleared once, before the row loop, so INTP and DRAWDOWNS build
            ' totals over all selected accounts. DRAWDOWNS starts at zero as a new Integer array.
            For m = 0 To Mnthsfwd

                XINVLN(m) = 0
                INTP(m) = 0
                INTC(m) = 0
                MOS(m) = 0

            Next

            While SReader.Read()

                If SReader(6) = "LOAN" Then

                    ' Invx groups of twelve are unpacked one slot late, so Inv1's first value
                    ' lands in XINVLN(1) and lines up with INTC(1). A group stored as the text "0"
                    ' fills its twelve months with zero.
                    For y = 0 To Invx - 1

                        vartext = SReader(y + 10)

                        Dim arr As String() = vartext.Split(",")

                        For Z = 0 To 11

                            If vartext <> "0" Then XINVLN(Z + 1 + y * 12) = arr(Z) Else XINVLN(Z + 1 + y * 12) = 0

                        Next

                    Next

                Else

                    For m = 0 To Mnthsfwd

                        XINVLN(m) = 0

                    Next

                End If

                For m = 0 To Mnthsfwd - 1

                    ' Index 0 reads LYACT_12 and index m reads monthly column 20+m, all negated,
                    ' so INTC(0) is the prior year's closing figure that month 1 is measured
                    ' against.
                    INTC(m) = -SReader(m + 20)

                    If m > 0 Then

                        ' MOS is the previous negated balance plus the month's movement less the
                        ' current one. For example, 1000 + 50 - 1200 gives -150.
                        MOS(m) = INTC(m - 1) + XINVLN(m) - INTC(m)

                    End If

                Next

                ' The MOS figures above already used XINVLN for every LOAN row. Only after that is
                ' XINVLN cleared, unless column 9 also reads "1INT", so only such rows add
                ' interest.
                If Not (SReader(6) = "LOAN" And SReader(9) = "1INT") Then

                    For m = 0 To Mnthsfwd - 1

                        XINVLN(m) = 0

                    Next

                End If

                For m = 1 To Mnthsfwd - 1

                    ' Only negative movements count as drawdowns and positive ones are dropped, so
                    ' the example above adds 150 to DRAWDOWNS.
                    If MOS(m) >= 0 Then

                        MOS(m) = 0

                    End If

                    ' Month m is booked at index m-1, which undoes the one-slot shift. Interest is
                    ' rounded to whole units and held as Integer.
                    INTP(m - 1) = Math.Round(INTP(m - 1) + XINVLN(m), 0)

                    DRAWDOWNS(m - 1) = DRAWDOWNS(m - 1) - MOS(m)

                Next

            End While

        End Using


NextFxLoop:
        For v4 = 1 To 12

            ' The accumulated interest and drawdown totals go to FillAllTS under the labels "1INT"
            ' and "1DRAWDOWNS".
            FillAllTS("1INT", INTP, 0)
            FillAllTS("1DRAWDOWNS", DRAWDOWNS, 0)

        Next

    End Sub



    ''' <summary>
    ''' Every account first gets ACCTGP '999'. The join then overwrites it with Ref wherever ACCTGP0
    ''' matches a row of the ACCTGP table, so unmatched accounts keep '999'. Running the two
    ''' statements in the other order would leave '999' on every account.
    ''' </summary>
    Public Sub UpdateSort()

        Using SFcn As New OleDb.OleDbConnection(strConnection)

            SFcn.Open()

            Dim xCommand As New OleDb.OleDbCommand
            xCommand.Connection = SFcn
            xCommand.CommandText = "UPDATE NL" & VER & " SET NL" & VER & ".ACCTGP = '999';"

            Dim xUpdate As OleDb.OleDbCommand = xCommand
            xUpdate.ExecuteNonQuery()
            xUpdate.CommandText = "UPDATE NL" & VER & " INNER JOIN ACCTGP ON NL" & VER & ".ACCTGP0 = ACCTGP.ACCTGP SET NL" & VER & ".ACCTGP = [ACCTGP].[Ref];"
            xUpdate.ExecuteNonQuery()

            SFcn.Close()

        End Using

    End Sub




End Module
