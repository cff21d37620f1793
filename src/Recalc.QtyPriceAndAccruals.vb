' Recalculates forecast period values for one cost centre, the one in CCTemp, in the NL table
' named by VER, through OleDb. FormulaUpdate multiplies per-period quantities by the period values
' of a linked account and passes integer results to FillAllTS. CTPyts rolls a balance forward from
' a BTA line's LYACT_12 value through TAX line amounts and writes the balances into the BTA
' PYT/CHG row one column at a time. OHAccruals rolls each ACCRUE row's balance forward and sums
' month-end balances by sign into two totals for FillAllTS. All three read module-level state
' (strConnection, VER, CCTemp, Mnthsfwd, nTSBYPER, Invx, Period), which must be set before they
' are called, and each opens its own connection.
Imports System.Data.OleDb
Imports System.Math
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.Windows.Forms
Imports System.Reflection

Partial Module Recalc

    ''' <summary>
    ''' For each QTYPRICE/ENTERRATE row, Meth3 (column 4) holds the comma list of quantities and
    ''' Meth2 (column 3) names the account whose period values are multiplied by them. The product
    ''' is written to the quantity row's own ACCT.
    ''' </summary>
    Public Sub FormulaUpdate()

        ' to calulate BS lines based on unit quantity and unit prices
        Using cnnOLEDB As New OleDbConnection(strConnection)
            cnnOLEDB.Open()
            ' Only indices 1 to Mnthsfwd are filled, so index 0 stays zero.
            Dim Qty(Mnthsfwd + 1) As Double
            SQL = "Select Ref,ACCT,Meth1,Meth2,Meth3,CCName, " & nTSBYPER & " from " & "NL" & VER & " where Meth1='QTYPRICE' and CCName='ENTERRATE' and CC = ?;"
            Dim cmdQty As New OleDbCommand(SQL, cnnOLEDB)
            cmdQty.Parameters.AddWithValue("@CC", CCTemp & "")
            Dim ReaderQty As OleDbDataReader = cmdQty.ExecuteReader
            Do While ReaderQty.Read()
                For i = 1 To Mnthsfwd
                    ' Meth3 is used only when it has exactly 71 or 119 commas, that is 72 or 120
                    ' values. A null value or any other count falls back to ZeroStr.
                    If IsDBNull(ReaderQty(4)) Then
                        vartext = ZeroStr
                    ElseIf Len(ReaderQty(4)) - Len(Replace(ReaderQty(4), ",", "")) = 71 Or Len(ReaderQty(4)) - Len(Replace(ReaderQty(4), ",", "")) = 119 Then
                        vartext = ReaderQty(4)
                    Else
                        vartext = ZeroStr
                    End If
                    ' Month i is at split index i - 1, so the chosen string must hold at least
                    ' Mnthsfwd values or the next line goes out of range.
                    Dim array1 = vartext.Split(New Char() {","c})
                    ' Qty is Double, so fractional quantities are kept when assigned.
                    Qty(i) = array1(i - 1)
                Next
                ' The ACCT parameter is the quantity row's Meth2, so every row of that account in
                ' the same cost centre is priced with the same Qty array.
                SQL1 = "Select Ref,ACCT,Meth1,Meth2,Meth3,CCName, " & nTSBYPER & " from " & "NL" & VER & " where ACCT=? and CC = ?;"
                Dim cmd1 As New OleDbCommand(SQL1, cnnOLEDB)
                cmd1.Parameters.AddWithValue("@ACCT", ReaderQty(3).ToString())
                cmd1.Parameters.AddWithValue("@CC", CCTemp & "")
                Dim Reader1 As OleDbDataReader = cmd1.ExecuteReader
                Do While Reader1.Read()
                    ' Amt is declared fresh for each price row, so no amounts carry over from the
                    ' previous row.
                    Dim Amt(Mnthsfwd + 1) As Double
                    For i = 1 To Mnthsfwd
                        ' The offset of 5 skips Ref through CCName, so i = 1 reads the first
                        ' period column. FillAllTS takes month i at index i - 1.
                        Amt(i - 1) = Qty(i) * Reader1(i + 5)
                    Next i
                    ' CInt rounds half to even. For example, a quantity of 2.5 times a price of 3
                    ' gives 7.5, which becomes 8, and 6.5 would become 6.
                    FillAllTS(ReaderQty(1), Array.ConvertAll(Amt, Function(v) CInt(v)), 0)
                Loop
                ' The price reader is closed before the next quantity row opens a new one on the
                ' same connection.
                Reader1.Close()
            Loop
        End Using

    End Sub

    ''' <summary>
    ''' The query sorts by TYPE, so the BTA row ('B') is read before the TAX rows ('T') and sets
    ''' OpenB(0) before they use it. Columns 10 to 15 are INV1 to INV6, 17 is LYACT_12, and the
    ''' period columns start at 18.
    ''' </summary>
    Public Sub CTPyts()

        Dim SQL As String

        Using cnnOLEDB As New OleDbConnection(strConnection)
            cnnOLEDB.Open()

            ' This command is reused for every UPDATE. Its single CC parameter is added once at
            ' the write stage and stays in place as CommandText changes.
            Dim cmd As New OleDbCommand
            cmd.Connection = cnnOLEDB
            SQL = "Select ACCT,Type,ddays,cdays,sdays,Ass1,Meth1,Meth2,Meth3,Ass2,INV1,INV2,INV3,INV4,INV5,INV6,BFPP,LYACT_12," & nTSBYPER & " from " & "NL" & VER & " where ((Meth1='%PBT' and Type='TAX') or Type='BTA') and CC = ? Order by TYPE;"

            Dim cmdA As New OleDbCommand(SQL, cnnOLEDB)
            cmdA.Parameters.AddWithValue("@CC", CCTemp & "")
            Dim readerA As OleDbDataReader = cmdA.ExecuteReader
            Dim INV(Mnthsfwd) As Object
            Dim OpenB(Mnthsfwd) As Object
            Dim Calc(Mnthsfwd) As Object

            ' Cnt is a module-level flag. It is reset here and set to 2 only when a TAX row is
            ' read, so the updates below run only in that case.
            For i = 0 To Mnthsfwd
                OpenB(i) = 0
                INV(i) = 0
                Calc(i) = 0
                Cnt = 0
            Next

            If readerA.HasRows = True Then

                Do While readerA.Read()

                    'Get the amount for the tax or bta line
                    If readerA(1) = "BTA" Then
                        ' The BTA row supplies only the opening balance, taken from LYACT_12.
                        OpenB(0) = readerA(17)

                    Else

                        Cnt = 2
                        For i = 1 To Mnthsfwd
                            If IsDBNull(readerA(i + 17)) Then
                                INV(i) = 0
                            Else
                                INV(i) = readerA(i + 17)
                            End If
                        Next i

                        ' Within each year j, only month 10 (index 10 + 12j) gets a charge. Year 0
                        ' gets minus the opening balance, and year j from 1 to 9 gets the sum of
                        ' the previous year's twelve INV months. For example, with Invx = 3,
                        ' Calc(10) = -OpenB(0), Calc(22) = INV(1..12) and Calc(34) = INV(13..24).
                        For j = 0 To Invx - 1
                            For k = 0 To 11
                                If j = 0 And k = 9 Then
                                    Calc(k + 1 + j * 12) = -OpenB(0)
                                ElseIf j = 1 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(1) + INV(2) + INV(3) + INV(4) + INV(5) + INV(6) + INV(7) + INV(8) + INV(9) + INV(10) + INV(11) + INV(12)
                                ElseIf j = 2 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(13) + INV(14) + INV(15) + INV(16) + INV(17) + INV(18) + INV(19) + INV(20) + INV(21) + INV(22) + INV(23) + INV(24)
                                ElseIf j = 3 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(25) + INV(26) + INV(27) + INV(28) + INV(29) + INV(30) + INV(31) + INV(32) + INV(33) + INV(34) + INV(35) + INV(36)
                                ElseIf j = 4 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(37) + INV(38) + INV(39) + INV(40) + INV(41) + INV(42) + INV(43) + INV(44) + INV(45) + INV(46) + INV(47) + INV(48)
                                ElseIf j = 5 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(49) + INV(50) + INV(51) + INV(52) + INV(53) + INV(54) + INV(55) + INV(56) + INV(57) + INV(58) + INV(59) + INV(60)
                                ElseIf j = 6 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(61) + INV(62) + INV(63) + INV(64) + INV(65) + INV(66) + INV(67) + INV(68) + INV(69) + INV(70) + INV(71) + INV(72)
                                ElseIf j = 7 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(73) + INV(74) + INV(75) + INV(76) + INV(77) + INV(78) + INV(79) + INV(80) + INV(81) + INV(82) + INV(83) + INV(84)
                                ElseIf j = 8 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(85) + INV(86) + INV(87) + INV(88) + INV(89) + INV(90) + INV(91) + INV(92) + INV(93) + INV(94) + INV(95) + INV(96)
                                ElseIf j = 9 And k = 9 Then
                                    Calc(k + 1 + j * 12) = INV(97) + INV(98) + INV(99) + INV(100) + INV(101) + INV(102) + INV(103) + INV(104) + INV(105) + INV(106) + INV(107) + INV(108)
                                Else
                                    Calc(k + 1 + j * 12) = 0
                                End If
                            Next k
                        Next j

                        ' The balance adds the charge and subtracts the period amount. For
                        ' example, if OpenB(0) = 100 and INV(1..10) = 10 each, then OpenB(9) = 10
                        ' and OpenB(10) = 10 - 100 - 10 = -100.
                        For i = 1 To Mnthsfwd
                            OpenB(i) = OpenB(i - 1) + Calc(i) - INV(i)
                        Next i

                    End If
                Loop

            End If

            ' When there are several TAX rows, each recomputes OpenB from the same OpenB(0), so
            ' the last row read is the one written.
            If Cnt = 2 Then
                cmd.Parameters.AddWithValue("@CC", CCTemp & "")
                ' Only the current-year months after Period are overwritten, and earlier months
                ' keep their stored values. Balances are placed into the SQL as quoted text, while
                ' CC stays a positional parameter.
                For i = Period + 1 To 12
                    cmd.CommandText = "UPDATE NL" & VER & " Set CYFCT_" & i & " = '" & OpenB(i) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                Next i

                Dim j As Integer
                ' Month j of each later year comes from OpenB(j + 12n). For example, with j = 3,
                ' NYFCT_3 takes OpenB(15) and FYFCT_3 takes OpenB(27). This reaches OpenB(72), so
                ' Mnthsfwd must be at least 72.
                For j = 1 To 12
                    cmd.CommandText = "UPDATE NL" & VER & " Set NYFCT_" & j & " = '" & OpenB(j + 12) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE NL" & VER & " Set FYFCT_" & j & " = '" & OpenB(j + 24) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE NL" & VER & " Set FCT4_" & j & " = '" & OpenB(j + 36) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE NL" & VER & " Set FCT5_" & j & " = '" & OpenB(j + 48) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE NL" & VER & " Set FCT6_" & j & " = '" & OpenB(j + 60) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                    cmd.ExecuteNonQuery()
                    ' The years from FCT7 to FCT10 read up to OpenB(120), so Mnthsfwd must reach
                    ' 120 whenever Yrsfwd is above 6.
                    If Yrsfwd > 6 Then
                        cmd.CommandText = "UPDATE NL" & VER & " Set FCT7_" & j & " = '" & OpenB(j + 72) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "UPDATE NL" & VER & " Set FCT8_" & j & " = '" & OpenB(j + 84) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "UPDATE NL" & VER & " Set FCT9_" & j & " = '" & OpenB(j + 96) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "UPDATE NL" & VER & " Set FCT10_" & j & " = '" & OpenB(j + 108) & "' where TYPE='BTA' and Meth1='PYT/CHG' and CC = ?"
                        cmd.ExecuteNonQuery()
                    End If
                Next j
            End If

        End Using

    End Sub

    Public Sub OHAccruals()

        'workings for ckecking fca fixed overheads
        Dim data(Mnthsfwd + 1) As Object
        ' closeB, data and accr are overwritten for each row, while totalCR and prepaid keep
        ' accumulating across every row read.
        Dim closeB(Mnthsfwd + 1) As Object
        ' totalCR and prepaid are Double, so fractional balances are kept as they are added.
        Dim totalCR(Mnthsfwd + 1) As Double
        Dim prepaid(Mnthsfwd + 1) As Double
        Dim accr(Mnthsfwd + 1) As Object
        Dim SQL As String

        Using cnnOLEDB As New OleDbConnection(strConnection)
            cnnOLEDB.Open()

            Dim cmd As New OleDbCommand
            cmd.Connection = cnnOLEDB
            ' Columns 10 to 19 are INV1 to INV10, 20 is BFPP, and the period columns start at 22.
            SQL = "Select ACCT,Type,ddays,cdays,sdays,Ass1,Meth1,Meth2,Meth3,Ass2,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10,BFPP,LYACT_12," & nTSBYPER & " from " & "NL" & VER & " where (left(Meth1,6) = 'ACCRUE' and left(Type,3) <> 'INC') and CC = ? Order by TYPE;"
            Dim cmdA As New OleDbCommand(SQL, cnnOLEDB)
            cmdA.Parameters.AddWithValue("@CC", CCTemp & "")
            Dim readerA As OleDbDataReader = cmdA.ExecuteReader
            For i = 0 To Mnthsfwd
                prepaid(i) = 0
                totalCR(i) = 0
                closeB(i) = 0
                data(i) = 0
                accr(i) = 0
            Next

            If readerA.HasRows = True Then

                Do While readerA.Read()
                    ' The row's account is copied into the module-level vartext1.
                    vartext1 = readerA(0)

                    For i = 1 To Mnthsfwd
                        If IsDBNull(readerA(i + 21)) Then

                            data(i) = 0
                        Else
                            ' Period values are negated before they are added to the balance.
                            data(i) = -readerA(i + 21)
                        End If

                    Next i

                    ' INV(rowc + 1) holds year rowc's twelve accrual amounts, filling accr(1 +
                    ' 12·rowc) to accr(12 + 12·rowc). It is either a comma list with exactly 11
                    ' commas or fixed-width fields.
                    For rowc = 0 To Invx - 1
                        If Not IsDBNull(readerA(rowc + 10)) AndAlso Len(readerA(rowc + 10)) - Len(readerA(rowc + 10).Replace(",", "")) = 11 Then
                            vartext = readerA(rowc + 10)
                            Dim arr1 As String() = vartext.Split(New Char() {","c})
                            For k = 0 To 11
                                accr(k + 1 + rowc * 12) = (arr1(k))
                            Next
                        Else
                            For k = 0 To 11
                                ' In the fixed-width case, month k is read from characters 9k + 1
                                ' to 9k + 9. Mid returns an empty string past the end or on a null
                                ' value, which compares equal to Nothing and gives 0. Otherwise, 0
                                ' + text converts the field to a number.
                                If Mid(readerA(rowc + 10) & "", 9 * k + 1, 9) = Nothing Then accr(k + 1 + rowc * 12) = 0 Else accr(k + 1 + rowc * 12) = 0 + (Mid(readerA(rowc + 10), 9 * k + 1, 9))
                            Next
                        End If
                    Next rowc

                    ' BFPP is the opening balance, and a null value counts as zero.
                    If IsDBNull(readerA(20)) Then
                        closeB(0) = 0
                    Else
                        closeB(0) = readerA(20)
                    End If
                    ' Each month-end balance is added at index i - 1: positive balances go to
                    ' totalCR, and zero or negative ones go to prepaid. For example, with BFPP 50,
                    ' accr(1) = 20 and a period value of 100, closeB(1) = 50 + 20 - 100 = -30, so
                    ' prepaid(0) receives -30.
                    For i = 1 To Mnthsfwd
                        closeB(i) = closeB(i - 1) + accr(i) + data(i)

                        If closeB(i) > 0 Then
                            totalCR(i - 1) = totalCR(i - 1) + closeB(i)
                            prepaid(i - 1) = prepaid(i - 1) + 0
                        Else
                            prepaid(i - 1) = prepaid(i - 1) + closeB(i)
                            totalCR(i - 1) = totalCR(i - 1) + 0
                        End If
                    Next i

                Loop

            End If
            readerA.Close()

        End Using
        ' The prepaid totals go to "1ACCR" and the totalCR totals go to "1PREP". Both are rounded
        ' by CInt and passed with Period as the third argument.
        FillAllTS("1ACCR", Array.ConvertAll(prepaid, Function(v) CInt(v)), Period)
        FillAllTS("1PREP", Array.ConvertAll(totalCR, Function(v) CInt(v)), Period)

    End Sub
End Module
