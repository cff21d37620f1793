Imports FarPoint.Win.Spread
Imports System.Data.OleDb
Imports FarPoint.Win.Spread.Model
Imports System.Windows.Forms
Partial Module Recalc

    ''' <summary>
    ''' Writes one account's forecast into the period columns of the rows matching nAcc and CCTemp,
    ''' taking twelve array slots per year. A zero nPer sends the whole current year in one
    ''' statement. Any other nPer writes only the months after the module's Period. The next five
    ''' years are always written, and FCT7 to FCT10 only when Yrsfwd &gt; 6, so nVal needs at least
    ''' 72 entries.
    ''' </summary>
    Public Sub FillAllTS(ByVal nAcc As String, ByVal nVal() As Integer, ByVal nPer As Integer)

        ' Each call opens its own connection and disposes of it at End Using, separate from any
        ' connection the caller holds.
        Using OleDbConnection As New OleDb.OleDbConnection(strConnection)
            OleDbConnection.Open()
            Dim command As OleDbCommand = New OleDbCommand
            ' The one command and its two parameters serve every UPDATE below. Only CommandText
            ' changes, and each text keeps the ACCT-then-CC placeholder order.
            command.Connection = OleDbConnection
            ' OLE DB binds "?" placeholders by position, not by name, so ACCT must be added before
            ' CC to match the WHERE clause.
            command.Parameters.AddWithValue("@ACCT", If(nAcc, ""))
            ' If turns a Nothing account or cost centre into empty text before it is bound.
            command.Parameters.AddWithValue("@CC", If(CCTemp, ""))
            If nPer = 0 Then
                ' Each Integer is spliced into the text as a quoted literal; for example nVal(0) =
                ' -42 becomes CYFCT_1 = '-42'.
                command.CommandText = "UPDATE NL" & VER & " Set CYFCT_1 = '" & nVal(0) & "', CYFCT_2 = '" & nVal(1) & "', CYFCT_3 = '" & nVal(2) & "', CYFCT_4 = '" & nVal(3) & "', CYFCT_5 = '" & nVal(4) & "', CYFCT_6 = '" & nVal(5) & "', CYFCT_7 = '" & nVal(6) & "', CYFCT_8 = '" & nVal(7) & "', CYFCT_9 = '" & nVal(8) & "', CYFCT_10 = '" & nVal(9) & "', CYFCT_11 = '" & nVal(10) & "', CYFCT_12 = '" & nVal(11) & "' where ACCT=? and CC = ?"
                command.ExecuteNonQuery()
            Else
                ' The months come from Period, not from nPer. With Period = 3 this runs nine
                ' UPDATEs, from CYFCT_4 with nVal(3) to CYFCT_12 with nVal(11), and Period = 12
                ' writes no current-year month.
                For I = Period + 1 To 12
                    command.CommandText = "UPDATE NL" & VER & " Set CYFCT_" & I & " = '" & nVal(I - 1) & "' where ACCT=? and CC = ?"
                    command.ExecuteNonQuery()
                Next
            End If
            ' nVal holds 12 slots per year: 0-11 current year, 12-23 next year, 24-35 the year
            ' after, then 36-47 for FCT4, and so on.
            command.CommandText = "UPDATE NL" & VER & " Set NYFCT_1 = '" & nVal(12) & "', NYFCT_2 = '" & nVal(13) & "', NYFCT_3 = '" & nVal(14) & "', NYFCT_4 = '" & nVal(15) & "', NYFCT_5 = '" & nVal(16) & "', NYFCT_6 = '" & nVal(17) & "', NYFCT_7 = '" & nVal(18) & "', NYFCT_8 = '" & nVal(19) & "', NYFCT_9 = '" & nVal(20) & "', NYFCT_10 = '" & nVal(21) & "', NYFCT_11 = '" & nVal(22) & "', NYFCT_12 = '" & nVal(23) & "' where ACCT=? and CC = ?"
            ' The later years are written in full whichever branch ran above.
            command.ExecuteNonQuery()

            command.CommandText = "UPDATE NL" & VER & " Set FYFCT_1 = '" & nVal(24) & "', FYFCT_2 = '" & nVal(25) & "', FYFCT_3 = '" & nVal(26) & "', FYFCT_4 = '" & nVal(27) & "', FYFCT_5 = '" & nVal(28) & "', FYFCT_6 = '" & nVal(29) & "', FYFCT_7 = '" & nVal(30) & "', FYFCT_8 = '" & nVal(31) & "', FYFCT_9 = '" & nVal(32) & "', FYFCT_10 = '" & nVal(33) & "', FYFCT_11 = '" & nVal(34) & "', FYFCT_12 = '" & nVal(35) & "' where ACCT=? and CC = ?"
            command.ExecuteNonQuery()

            command.CommandText = "UPDATE NL" & VER & " Set FCT4_1 = '" & nVal(36) & "', FCT4_2 = '" & nVal(37) & "', FCT4_3 = '" & nVal(38) & "', FCT4_4 = '" & nVal(39) & "', FCT4_5 = '" & nVal(40) & "', FCT4_6 = '" & nVal(41) & "', FCT4_7 = '" & nVal(42) & "', FCT4_8 = '" & nVal(43) & "', FCT4_9 = '" & nVal(44) & "', FCT4_10 = '" & nVal(45) & "', FCT4_11 = '" & nVal(46) & "', FCT4_12 = '" & nVal(47) & "' where ACCT=? and CC = ?"
            command.ExecuteNonQuery()

            command.CommandText = "UPDATE NL" & VER & " Set FCT5_1 = '" & nVal(48) & "', FCT5_2 = '" & nVal(49) & "', FCT5_3 = '" & nVal(50) & "', FCT5_4 = '" & nVal(51) & "', FCT5_5 = '" & nVal(52) & "', FCT5_6 = '" & nVal(53) & "', FCT5_7 = '" & nVal(54) & "', FCT5_8 = '" & nVal(55) & "', FCT5_9 = '" & nVal(56) & "', FCT5_10 = '" & nVal(57) & "', FCT5_11 = '" & nVal(58) & "', FCT5_12 = '" & nVal(59) & "' where ACCT=? and CC = ?"
            command.ExecuteNonQuery()

            command.CommandText = "UPDATE NL" & VER & " Set FCT6_1 = '" & nVal(60) & "', FCT6_2 = '" & nVal(61) & "', FCT6_3 = '" & nVal(62) & "', FCT6_4 = '" & nVal(63) & "', FCT6_5 = '" & nVal(64) & "', FCT6_6 = '" & nVal(65) & "', FCT6_7 = '" & nVal(66) & "', FCT6_8 = '" & nVal(67) & "', FCT6_9 = '" & nVal(68) & "', FCT6_10 = '" & nVal(69) & "', FCT6_11 = '" & nVal(70) & "', FCT6_12 = '" & nVal(71) & "' where ACCT=? and CC = ?"
            command.ExecuteNonQuery()

            ' FCT7 to FCT10 read nVal up to index 119, so nVal needs at least 120 entries when
            ' Yrsfwd > 6.
            If Yrsfwd > 6 Then
                command.CommandText = "UPDATE NL" & VER & " Set FCT7_1 = '" & nVal(72) & "', FCT7_2 = '" & nVal(73) & "', FCT7_3 = '" & nVal(74) & "', FCT7_4 = '" & nVal(75) & "', FCT7_5 = '" & nVal(76) & "', FCT7_6 = '" & nVal(77) & "', FCT7_7 = '" & nVal(78) & "', FCT7_8 = '" & nVal(79) & "', FCT7_9 = '" & nVal(80) & "', FCT7_10 = '" & nVal(81) & "', FCT7_11 = '" & nVal(82) & "', FCT7_12 = '" & nVal(83) & "' where ACCT=? and CC = ?"
                command.ExecuteNonQuery()

                command.CommandText = "UPDATE NL" & VER & " Set FCT8_1 = '" & nVal(84) & "', FCT8_2 = '" & nVal(85) & "', FCT8_3 = '" & nVal(86) & "', FCT8_4 = '" & nVal(87) & "', FCT8_5 = '" & nVal(88) & "', FCT8_6 = '" & nVal(89) & "', FCT8_7 = '" & nVal(90) & "', FCT8_8 = '" & nVal(91) & "', FCT8_9 = '" & nVal(92) & "', FCT8_10 = '" & nVal(93) & "', FCT8_11 = '" & nVal(94) & "', FCT8_12 = '" & nVal(95) & "' where ACCT=? and CC = ?"
                command.ExecuteNonQuery()

                command.CommandText = "UPDATE NL" & VER & " Set FCT9_1 = '" & nVal(96) & "', FCT9_2 = '" & nVal(97) & "', FCT9_3 = '" & nVal(98) & "', FCT9_4 = '" & nVal(99) & "', FCT9_5 = '" & nVal(100) & "', FCT9_6 = '" & nVal(101) & "', FCT9_7 = '" & nVal(102) & "', FCT9_8 = '" & nVal(103) & "', FCT9_9 = '" & nVal(104) & "', FCT9_10 = '" & nVal(105) & "', FCT9_11 = '" & nVal(106) & "', FCT9_12 = '" & nVal(107) & "' where ACCT=? and CC = ?"
                command.ExecuteNonQuery()

                command.CommandText = "UPDATE NL" & VER & " Set FCT10_1 = '" & nVal(108) & "', FCT10_2 = '" & nVal(109) & "', FCT10_3 = '" & nVal(110) & "', FCT10_4 = '" & nVal(111) & "', FCT10_5 = '" & nVal(112) & "', FCT10_6 = '" & nVal(113) & "', FCT10_7 = '" & nVal(114) & "', FCT10_8 = '" & nVal(115) & "', FCT10_9 = '" & nVal(116) & "', FCT10_10 = '" & nVal(117) & "', FCT10_11 = '" & nVal(118) & "', FCT10_12 = '" & nVal(119) & "' where ACCT=? and CC = ?"
                command.ExecuteNonQuery()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds month-end balances for INC rows set to ACCRUE or PREPAY in cost centre CCTemp. Each
    ''' row starts at BFPP, then adds its planned amounts from INV1 onward and each month's negated
    ''' actual. Positive balances are summed into nPrep and negative ones into nAcc across all rows.
    ''' Both totals are then written through FillAllTS, with Period deciding which current-year
    ''' months are kept.
    ''' </summary>
    Public Sub SalesAccruals()
        Dim inSql As String
        Dim i As Integer
        ' These arrays run from 0 to Mnthsfwd + 1. actYTD(0) holds the opening balance, nVal(0)
        ' stays zero, and months use indexes 1 to Mnthsfwd.
        Dim actYTD(Mnthsfwd + 1) As Object
        Dim actMTH(Mnthsfwd + 1) As Object
        Dim nPrep(Mnthsfwd + 1) As Double
        Dim nAcc(Mnthsfwd + 1) As Double
        Dim nVal(Mnthsfwd + 1) As Object
        Dim Ar() As String
        Using InOleDbConnection As New OleDb.OleDbConnection(strConnection)

            InOleDbConnection.Open()
            Dim Incommand As OleDbCommand = New OleDbCommand

            Incommand.Connection = InOleDbConnection

            inSql = "Select ACCT,Type,ddays,cdays,sdays,Ass1,Meth1,Meth2,Meth3,Ass2,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,BFPP,LYACT_12," & TSBYPER & " from NL" & VER & " where (Meth1='ACCRUE' or Meth1='PREPAY') and left(Type,3)='INC' and CC = ? Order by TYPE;"

            Dim InOleDbCommand As OleDbCommand = New OleDbCommand(inSql, InOleDbConnection)
            InOleDbCommand.Parameters.AddWithValue("@CC", If(CCTemp, ""))
            Dim DatareaderSets As OleDbDataReader = InOleDbCommand.ExecuteReader()

            ' These arrays are zeroed once, not for each row, so nPrep and nAcc add up over every
            ' row. Each row overwrites nVal slots 1 to 12 * Invx.
            For I = 0 To Mnthsfwd
                nPrep(I) = 0
                nAcc(I) = 0
                nVal(I) = 0
                actYTD(I) = 0
                actMTH(I) = 0
            Next

            ' With no matching rows the loop is skipped, and the zero arrays are still passed on
            ' below.
            If DatareaderSets.HasRows Then

                While DatareaderSets.Read()

                    For I = 1 To Mnthsfwd
                        If IsDBNull(DatareaderSets((I + 21))) Then
                            actMTH(I) = 0
                        Else
                            ' Negating makes a recorded actual reduce the running balance.
                            actMTH(I) = -DatareaderSets((I + 21))
                        End If
                    Next

                    ' Year X + 1 comes from column X + 10, so Invx can be at most 10 here. nVal
                    ' must also reach index 12 * Invx.
                    For X = 0 To Invx - 1
                        ' Exactly 11 commas means 12 comma-separated values. Anything else is read
                        ' as consecutive 9-character fixed-width fields.
                        If Not IsDBNull(DatareaderSets(X + 10)) AndAlso Len(DatareaderSets(X + 10)) - Len(DatareaderSets(X + 10).Replace(",", "")) = 11 Then
                            vartext = DatareaderSets(X + 10)
                            Ar = vartext.Split(","c)

                            For i = 0 To 11
                                ' Month i + 1 of INV(X + 1) lands at nVal(i + 1 + X * 12), so
                                ' month one is index 1 and index 0 is not filled here.
                                nVal(i + 1 + X * 12) = Ar(i)
                            Next
                        Else
                            ' A null column joined with empty text gives an empty slice, so a null
                            ' INV column yields twelve zeros in this branch.
                            For i = 0 To 11
                                ' A slice past the end of a short string is empty, equals Nothing,
                                ' and is taken as 0.
                                If Mid(DatareaderSets(X + 10) & "", 1 + i * 9, 9) = Nothing Then
                                    nVal(i + 1 + X * 12) = 0
                                Else
                                    ' CDbl converts the slice. A slice that is not numeric text
                                    ' raises an error and ends the run.
                                    nVal(i + 1 + X * 12) = 0 + CDbl(Mid(DatareaderSets(X + 10), 1 + i * 9, 9))
                                End If
                            Next i
                        End If

                    Next X

                    ' The running balance starts from the brought-forward BFPP figure.
                    If IsDBNull(DatareaderSets(20)) Then
                        actYTD(0) = 0
                    Else
                        actYTD(0) = DatareaderSets(20)
                    End If

                    For I = 1 To Mnthsfwd
                        ' For example, BFPP 100, nVal(1) 50 and a raw month value of 200 give 100
                        ' + 50 - 200 = -50, which is added to nAcc(0).
                        actYTD(I) = actYTD(I - 1) + nVal(I) + actMTH(I)
                        If actYTD(I) > 0 Then
                            ' Results shift down one slot so that month 1 is at index 0, where
                            ' FillAllTS reads CYFCT_1. Totals add up across every matching row.
                            ' These Double arrays keep the fractional balance as it is added.
                            nPrep(I - 1) += actYTD(I)
                            nAcc(I - 1) += 0
                        Else
                            nAcc(I - 1) += actYTD(I)
                            nPrep(I - 1) += 0
                        End If
                    Next

                End While

            End If

            ' The reader is closed and the connection released before the two writes, which open
            ' their own connections.
            DatareaderSets.Close()

        End Using

        ' When no rows match, both accounts are still written with all zeros.
        FillAllTS("1ACCRS", Array.ConvertAll(nAcc, Function(v) CInt(v)), Period)
        ' CInt rounds each balance half to even, so 2.5 becomes 2 and 3.5 becomes 4. Positive
        ' balances go to 1PREPS, and negative ones went to 1ACCRS on the line above. Passing
        ' Period means that a zero Period rewrites the whole current year; otherwise months up to
        ' Period are left as they are.
        FillAllTS("1PREPS", Array.ConvertAll(nPrep, Function(v) CInt(v)), Period)

    End Sub

End Module
