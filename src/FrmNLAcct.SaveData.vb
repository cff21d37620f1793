Imports System.Data.OleDb

Partial Public Class FrmNLAcct
    Inherits Form

    Sub SaveData()
        Using conn As New OleDbConnection(strConnection)
            Dim k As Integer
            Dim nI(Mnthsfwd) As Integer
            conn.Open()
            Dim cmd As New OleDbCommand
            cmd.Connection = conn

            ' **** Inserting Plug Conditionaly updates TS before saving for heading of Rate/td Days,Stock Days or Ivestment Days
            'Note This Changes Plug Values for Opex FULLY INDEXED accounts 
            If Meth <> "ENTER" And Meth <> "FACTOR" And Type1 <> "BPT" AndAlso ToolStripTextBox1.Text <> "1INT" Then
                For k = Period + 1 To Mnthsfwd
                    If Meth = "%PBT" Then
                        nPL(k - 1) = -1 * SS.ActiveSheet.Cells(6, k + 2).Text
                    Else
                        If SS.ActiveSheet.Cells(6, k + 2).Text = Nothing Then
                            nPL(k - 1) = 0
                        Else
                            nPL(k - 1) = -Int(SS.ActiveSheet.Cells(6, k + 2).Text)
                        End If
                    End If
                Next k
                If Left(Type1, 1) = "B" Then
                    Call Recalc.FillAllTS(ToolStripTextBox4.Text, nPL, Period)
                Else
                    Call Recalc.FillAllTS(ToolStripTextBox1.Text, nPL, Period)
                End If
            End If


            If Type1 = "INT" Or Type1 = "BLO" Or Type1 = "TAX" Or Type1 = "DIV" Or Type1 = "BTA" Or Type1 = "BPT" Or Type1 = "BDI" Or Left(Type1, 2) = "BS" Or Left(Type1, 2) = "BW" And Meth <> "FACTOR" Or Meth = "PROVISION" Then
                For k = Period + 1 To Mnthsfwd
                    nBS(k - 1) = Int(SS.ActiveSheet.Cells(8, k + 2).Text)
                Next k
                If Left(Type1, 2) = "BW" And Left(Meth, 1) = "%" Then
                    If Left(Type1, 1) = "B" Then
                        Call Recalc.FillAllTS(ToolStripTextBox1.Text, nBS, Period)
                    Else
                        Call Recalc.FillAllTS(ToolStripTextBox4.Text, nBS, Period)
                    End If
                Else
                    If Left(Type1, 1) = "B" Then
                        If Type1 <> "BPT" Then
                            Call Recalc.FillAllTS(ToolStripTextBox1.Text, nBS, Period)
                        End If
                    Else
                        Call Recalc.FillAllTS(ToolStripTextBox4.Text, nBS, Period)
                    End If
                End If
            End If

            If Meth = "ACCRUE" Or Meth = "PREPAY" Or Meth = "LOAN" Or Meth = "PYT/CHG" And Type1 = "BLO" Or Left(Meth, 5) = "STOCK" Then
                For i = 0 To Mnthsfwd - 1
                    If SS.ActiveSheet.Cells(7, i + 3).Text = Nothing Then
                        nI(i) = 0
                    Else
                        If Meth = "LOAN" Or Meth = "PYT/CHG" And Type1 = "BLO" Then
                            nI(i) = -1 * SS.ActiveSheet.Cells(6, i + 3).Text
                            cmd.CommandText = "Update NL" & VER & " Set CCName = ? where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                            cmd.Parameters.AddWithValue("@CCName", ToolStripTextBox4.Text)
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()
                        Else
                            nI(i) = 1 * SS.ActiveSheet.Cells(7, i + 3).Text

                        End If
                    End If
                Next i
                cmd.CommandText = "Update NL" & VER & " Set Inv1='" & nI(0) & "," & nI(1) & "," & nI(2) & "," & nI(3) & "," & nI(4) & "," & nI(5) & "," & nI(6) & "," & nI(7) & "," & nI(8) & "," & nI(9) & "," & nI(10) & "," & nI(11) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set Inv2='" & nI(12) & "," & nI(13) & "," & nI(14) & "," & nI(15) & "," & nI(16) & "," & nI(17) & "," & nI(18) & "," & nI(19) & "," & nI(20) & "," & nI(21) & "," & nI(22) & "," & nI(23) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set Inv3='" & nI(24) & "," & nI(25) & "," & nI(26) & "," & nI(27) & "," & nI(28) & "," & nI(29) & "," & nI(30) & "," & nI(31) & "," & nI(32) & "," & nI(33) & "," & nI(34) & "," & nI(35) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set Inv4='" & nI(36) & "," & nI(37) & "," & nI(38) & "," & nI(39) & "," & nI(40) & "," & nI(41) & "," & nI(42) & "," & nI(43) & "," & nI(44) & "," & nI(45) & "," & nI(46) & "," & nI(47) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set Inv5='" & nI(48) & "," & nI(49) & "," & nI(50) & "," & nI(51) & "," & nI(52) & "," & nI(53) & "," & nI(54) & "," & nI(55) & "," & nI(56) & "," & nI(57) & "," & nI(58) & "," & nI(59) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set Inv6='" & nI(60) & "," & nI(61) & "," & nI(62) & "," & nI(63) & "," & nI(64) & "," & nI(65) & "," & nI(66) & "," & nI(67) & "," & nI(68) & "," & nI(69) & "," & nI(70) & "," & nI(71) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                cmd.ExecuteNonQuery()

                If Yrsfwd > 6 Then
                    cmd.CommandText = "Update NL" & VER & " Set Inv7='" & nI(72) & "," & nI(73) & "," & nI(74) & "," & nI(75) & "," & nI(76) & "," & nI(77) & "," & nI(78) & "," & nI(79) & "," & nI(80) & "," & nI(81) & "," & nI(82) & "," & nI(83) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "Update NL" & VER & " Set Inv8='" & nI(84) & "," & nI(85) & "," & nI(86) & "," & nI(87) & "," & nI(88) & "," & nI(89) & "," & nI(90) & "," & nI(91) & "," & nI(92) & "," & nI(93) & "," & nI(94) & "," & nI(95) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "Update NL" & VER & " Set Inv9='" & nI(96) & "," & nI(97) & "," & nI(98) & "," & nI(99) & "," & nI(100) & "," & nI(101) & "," & nI(102) & "," & nI(103) & "," & nI(104) & "," & nI(105) & "," & nI(106) & "," & nI(107) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "Update NL" & VER & " Set Inv10='" & nI(108) & "," & nI(109) & "," & nI(110) & "," & nI(111) & "," & nI(112) & "," & nI(113) & "," & nI(114) & "," & nI(115) & "," & nI(116) & "," & nI(117) & "," & nI(118) & "," & nI(119) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()

                End If
                If Meth <> "LOAN" Then 'BFP
                    If SS.ActiveSheet.Cells(7, 2).Text = Nothing Then
                        SS.ActiveSheet.Cells(7, 2).Text = 0
                    End If
                    ' Save BFPP if changed 
                    cmd.CommandText = "Update NL" & VER & " Set BFPP = '" & 1 * SS.ActiveSheet.Cells(7, 2).Text & "' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                End If
            End If

            If InStr(Meth, "%") <> 0 Or Meth = "FACTOR" Or Meth = "QTYPRICE" Or CheckBox5.Checked Then
                Vartext = ""
                Vartext1 = ""
                For i = 1 To Mnthsfwd
                    If i = Mnthsfwd Then
                        Vartext = Vartext & 1 * Replace(SS.ActiveSheet.Cells(1, i + 2).Text, "%", "")
                    Else
                        Vartext = Vartext & 1 * Replace(SS.ActiveSheet.Cells(1, i + 2).Text, "%", "") & ","
                    End If
                Next i
                For i = 1 To Mnthsfwd
                    ' A cleared month is kept as 0, so each later month stays in its own place.
                    If SS.ActiveSheet.Cells(0, i + 2).Text = Nothing Then SS.ActiveSheet.Cells(0, i + 2).Text = 0
                    If i = Mnthsfwd Then
                        Vartext1 = Vartext1 & 1 * SS.ActiveSheet.Cells(0, i + 2).Text
                    Else
                        Vartext1 = Vartext1 & 1 * SS.ActiveSheet.Cells(0, i + 2).Text & ","
                    End If
                Next i
                If Meth = "QTYPRICE" Then
                    If CheckBox4.Checked Then
                        cmd.CommandText = "Update NL" & VER & " Set Meth2=? where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        cmd.Parameters.AddWithValue("@Meth2", ToolStripTextBox2.Text)
                        cmd.ExecuteNonQuery()
                        cmd.Parameters.Clear()
                        For i = Period + 1 To Mnthsfwd
                            nPL(i - 1) = SS.ActiveSheet.Cells(0, i + 2).Text
                        Next i
                        Call Recalc.FillAllTS(ToolStripTextBox2.Text, nPL, Period)
                    Else
                        cmd.CommandText = "Update NL" & VER & " Set Meth2='" & Vartext1 & "' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()
                    End If
                Else
                    If Meth = "%SALES" Or Meth = "%EMP" Then ' If drop down does not change Rate do not change Meth2 Then
                    Else
                        cmd.CommandText = "Update NL" & VER & " Set Meth2=? where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        cmd.Parameters.AddWithValue("@Meth2", ToolStripTextBox2.Text)
                        cmd.ExecuteNonQuery()
                        cmd.Parameters.Clear()

                    End If

                End If
                cmd.CommandText = "Update NL" & VER & " Set Meth3='" & Vartext & "' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
            End If

            If Left(Type1, 3) = "COS" Or Left(Type1, 4) = "COSP" Or Left(Type1, 3) = "OVH" Or Meth = "PREPAY" Or Left(Meth, 5) = "STOCK" Then
                Dim nCrS(Mnthsfwd) As String
                For i = 0 To Mnthsfwd - 1
                    If ComboBox1.SelectedIndex = 0 Then nCrS(i) = SS.ActiveSheet.Cells(4, i + 3).Text
                Next i
                For i = 0 To Mnthsfwd - 1
                    If Len(nCrS(i)) < 1 Then
                        nCrS(i) = "000"
                    ElseIf Len(nCrS(i)) < 2 Then
                        nCrS(i) = "00" & nCrS(i)
                    ElseIf Len(nCrS(i)) < 3 Then
                        nCrS(i) = "0" & nCrS(i)
                    ElseIf Len(nCrS(i)) > 3 Then
                        MsgBox("Cannot have Cr Days > 999,Changes not Saved")
                        Exit Sub
                    End If
                Next i
                If ComboBox1.Text = "Use Payment Profile" Then nCrS(0) = "PRO"
                ' Since using profile no need to show all cr days
                If Meth = "PREPAY" Then
                    If CheckBox1.Checked Then
                        cmd.CommandText = "Update NL" & VER & " Set DDays=0 where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()
                    Else
                        If Yrsfwd > 6 Then
                            cmd.CommandText = "Update NL" & VER & " Set DDays='" & nCrS(0) & nCrS(1) & nCrS(2) & nCrS(3) & nCrS(4) & nCrS(5) & nCrS(6) & nCrS(7) & nCrS(8) & nCrS(9) & nCrS(10) & nCrS(11) & nCrS(12) & nCrS(13) & nCrS(14) & nCrS(15) & nCrS(16) & nCrS(17) & nCrS(18) & nCrS(19) & nCrS(20) & nCrS(21) & nCrS(22) & nCrS(23) & nCrS(24) & nCrS(25) & nCrS(26) & nCrS(27) & nCrS(28) & nCrS(29) & nCrS(30) & nCrS(31) & nCrS(32) & nCrS(33) & nCrS(34) & nCrS(35) & nCrS(36) & nCrS(37) & nCrS(38) & nCrS(39) & nCrS(40) & nCrS(41) & nCrS(42) & nCrS(43) & nCrS(44) & nCrS(45) & nCrS(46) & nCrS(47) & nCrS(48) & nCrS(49) & nCrS(50) & nCrS(51) & nCrS(52) & nCrS(53) & nCrS(54) & nCrS(55) & nCrS(56) & nCrS(57) & nCrS(58) & nCrS(59) & nCrS(60) & nCrS(61) & nCrS(62) & nCrS(63) & nCrS(64) & nCrS(65) & nCrS(66) & nCrS(67) & nCrS(68) & nCrS(69) & nCrS(70) & nCrS(71) & nCrS(72) & nCrS(73) & nCrS(74) & nCrS(75) & nCrS(76) & nCrS(77) & nCrS(78) & nCrS(79) & nCrS(80) & nCrS(81) & nCrS(82) & nCrS(83) & nCrS(84) & nCrS(85) & nCrS(86) & nCrS(87) & nCrS(88) & nCrS(89) & nCrS(90) & nCrS(91) & nCrS(92) & nCrS(93) & nCrS(94) & nCrS(95) & nCrS(96) & nCrS(97) & nCrS(98) & nCrS(99) & nCrS(100) & nCrS(101) & nCrS(102) & nCrS(103) & nCrS(104) & nCrS(105) & nCrS(106) & nCrS(107) & nCrS(108) & nCrS(109) & nCrS(110) & nCrS(111) & nCrS(112) & nCrS(113) & nCrS(114) & nCrS(115) & nCrS(116) & nCrS(117) & nCrS(118) & nCrS(119) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        Else
                            cmd.CommandText = "Update NL" & VER & " Set DDays='" & nCrS(0) & nCrS(1) & nCrS(2) & nCrS(3) & nCrS(4) & nCrS(5) & nCrS(6) & nCrS(7) & nCrS(8) & nCrS(9) & nCrS(10) & nCrS(11) & nCrS(12) & nCrS(13) & nCrS(14) & nCrS(15) & nCrS(16) & nCrS(17) & nCrS(18) & nCrS(19) & nCrS(20) & nCrS(21) & nCrS(22) & nCrS(23) & nCrS(24) & nCrS(25) & nCrS(26) & nCrS(27) & nCrS(28) & nCrS(29) & nCrS(30) & nCrS(31) & nCrS(32) & nCrS(33) & nCrS(34) & nCrS(35) & nCrS(36) & nCrS(37) & nCrS(38) & nCrS(39) & nCrS(40) & nCrS(41) & nCrS(42) & nCrS(43) & nCrS(44) & nCrS(45) & nCrS(46) & nCrS(47) & nCrS(48) & nCrS(49) & nCrS(50) & nCrS(51) & nCrS(52) & nCrS(53) & nCrS(54) & nCrS(55) & nCrS(56) & nCrS(57) & nCrS(58) & nCrS(59) & nCrS(60) & nCrS(61) & nCrS(62) & nCrS(63) & nCrS(64) & nCrS(65) & nCrS(66) & nCrS(67) & nCrS(68) & nCrS(69) & nCrS(70) & nCrS(71) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        End If
                        cmd.ExecuteNonQuery()
                    End If
                Else
                    If CheckBox1.Checked Then
                        cmd.CommandText = "Update NL" & VER & " Set CDays=0 where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()
                    Else
                        If Yrsfwd > 6 Then
                            cmd.CommandText = "Update NL" & VER & " Set CDays='" & nCrS(0) & nCrS(1) & nCrS(2) & nCrS(3) & nCrS(4) & nCrS(5) & nCrS(6) & nCrS(7) & nCrS(8) & nCrS(9) & nCrS(10) & nCrS(11) & nCrS(12) & nCrS(13) & nCrS(14) & nCrS(15) & nCrS(16) & nCrS(17) & nCrS(18) & nCrS(19) & nCrS(20) & nCrS(21) & nCrS(22) & nCrS(23) & nCrS(24) & nCrS(25) & nCrS(26) & nCrS(27) & nCrS(28) & nCrS(29) & nCrS(30) & nCrS(31) & nCrS(32) & nCrS(33) & nCrS(34) & nCrS(35) & nCrS(36) & nCrS(37) & nCrS(38) & nCrS(39) & nCrS(40) & nCrS(41) & nCrS(42) & nCrS(43) & nCrS(44) & nCrS(45) & nCrS(46) & nCrS(47) & nCrS(48) & nCrS(49) & nCrS(50) & nCrS(51) & nCrS(52) & nCrS(53) & nCrS(54) & nCrS(55) & nCrS(56) & nCrS(57) & nCrS(58) & nCrS(59) & nCrS(60) & nCrS(61) & nCrS(62) & nCrS(63) & nCrS(64) & nCrS(65) & nCrS(66) & nCrS(67) & nCrS(68) & nCrS(69) & nCrS(70) & nCrS(71) & nCrS(72) & nCrS(73) & nCrS(74) & nCrS(75) & nCrS(76) & nCrS(77) & nCrS(78) & nCrS(79) & nCrS(80) & nCrS(81) & nCrS(82) & nCrS(83) & nCrS(84) & nCrS(85) & nCrS(86) & nCrS(87) & nCrS(88) & nCrS(89) & nCrS(90) & nCrS(91) & nCrS(92) & nCrS(93) & nCrS(94) & nCrS(95) & nCrS(96) & nCrS(97) & nCrS(98) & nCrS(99) & nCrS(100) & nCrS(101) & nCrS(102) & nCrS(103) & nCrS(104) & nCrS(105) & nCrS(106) & nCrS(107) & nCrS(108) & nCrS(109) & nCrS(110) & nCrS(111) & nCrS(112) & nCrS(113) & nCrS(114) & nCrS(115) & nCrS(116) & nCrS(117) & nCrS(118) & nCrS(119) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        Else
                            cmd.CommandText = "Update NL" & VER & " Set CDays='" & nCrS(0) & nCrS(1) & nCrS(2) & nCrS(3) & nCrS(4) & nCrS(5) & nCrS(6) & nCrS(7) & nCrS(8) & nCrS(9) & nCrS(10) & nCrS(11) & nCrS(12) & nCrS(13) & nCrS(14) & nCrS(15) & nCrS(16) & nCrS(17) & nCrS(18) & nCrS(19) & nCrS(20) & nCrS(21) & nCrS(22) & nCrS(23) & nCrS(24) & nCrS(25) & nCrS(26) & nCrS(27) & nCrS(28) & nCrS(29) & nCrS(30) & nCrS(31) & nCrS(32) & nCrS(33) & nCrS(34) & nCrS(35) & nCrS(36) & nCrS(37) & nCrS(38) & nCrS(39) & nCrS(40) & nCrS(41) & nCrS(42) & nCrS(43) & nCrS(44) & nCrS(45) & nCrS(46) & nCrS(47) & nCrS(48) & nCrS(49) & nCrS(50) & nCrS(51) & nCrS(52) & nCrS(53) & nCrS(54) & nCrS(55) & nCrS(56) & nCrS(57) & nCrS(58) & nCrS(59) & nCrS(60) & nCrS(61) & nCrS(62) & nCrS(63) & nCrS(64) & nCrS(65) & nCrS(66) & nCrS(67) & nCrS(68) & nCrS(69) & nCrS(70) & nCrS(71) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                        End If
                        cmd.ExecuteNonQuery()
                    End If
                End If
            ElseIf Left(Type1, 3) = "INC" Or Left(Type1, 4) = "INCP" Then
                Dim nRS(Mnthsfwd) As String
                For i = 0 To Mnthsfwd - 1
                    If ComboBox1.SelectedIndex = 0 Then nRS(i) = SS.ActiveSheet.Cells(4, i + 3).Text
                Next i
                For i = 0 To Mnthsfwd - 1
                    If Len(nRS(i)) < 1 Then
                        nRS(i) = "000"
                    ElseIf Len(nRS(i)) < 2 Then
                        nRS(i) = "00" & nRS(i)
                    ElseIf Len(nRS(i)) < 3 Then
                        nRS(i) = "0" & nRS(i)
                    ElseIf Len(nRS(i)) > 3 Then
                        MsgBox("Cannot have row Days > 999,Changes not Saved" & Len(nRS(i)))
                        Exit Sub
                    End If
                Next i
                If ComboBox1.Text = "Use Payment Profile" Then nRS(0) = "PRO"
                If CheckBox1.Checked Then
                    cmd.CommandText = "Update NL" & VER & " Set DDays=0 where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                Else
                    If Yrsfwd > 6 Then
                        cmd.CommandText = "Update NL" & VER & " Set DDays='" & nRS(0) & nRS(1) & nRS(2) & nRS(3) & nRS(4) & nRS(5) & nRS(6) & nRS(7) & nRS(8) & nRS(9) & nRS(10) & nRS(11) & nRS(12) & nRS(13) & nRS(14) & nRS(15) & nRS(16) & nRS(17) & nRS(18) & nRS(19) & nRS(20) & nRS(21) & nRS(22) & nRS(23) & nRS(24) & nRS(25) & nRS(26) & nRS(27) & nRS(28) & nRS(29) & nRS(30) & nRS(31) & nRS(32) & nRS(33) & nRS(34) & nRS(35) & nRS(36) & nRS(37) & nRS(38) & nRS(39) & nRS(40) & nRS(41) & nRS(42) & nRS(43) & nRS(44) & nRS(45) & nRS(46) & nRS(47) & nRS(48) & nRS(49) & nRS(50) & nRS(51) & nRS(52) & nRS(53) & nRS(54) & nRS(55) & nRS(56) & nRS(57) & nRS(58) & nRS(59) & nRS(60) & nRS(61) & nRS(62) & nRS(63) & nRS(64) & nRS(65) & nRS(66) & nRS(67) & nRS(68) & nRS(69) & nRS(70) & nRS(71) & nRS(72) & nRS(73) & nRS(74) & nRS(75) & nRS(76) & nRS(77) & nRS(78) & nRS(79) & nRS(80) & nRS(81) & nRS(82) & nRS(83) & nRS(84) & nRS(85) & nRS(86) & nRS(87) & nRS(88) & nRS(89) & nRS(90) & nRS(91) & nRS(92) & nRS(93) & nRS(94) & nRS(95) & nRS(96) & nRS(97) & nRS(98) & nRS(99) & nRS(100) & nRS(101) & nRS(102) & nRS(103) & nRS(104) & nRS(105) & nRS(106) & nRS(107) & nRS(108) & nRS(109) & nRS(110) & nRS(111) & nRS(112) & nRS(113) & nRS(114) & nRS(115) & nRS(116) & nRS(117) & nRS(118) & nRS(119) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                    Else
                        cmd.CommandText = "Update NL" & VER & " Set DDays='" & nRS(0) & nRS(1) & nRS(2) & nRS(3) & nRS(4) & nRS(5) & nRS(6) & nRS(7) & nRS(8) & nRS(9) & nRS(10) & nRS(11) & nRS(12) & nRS(13) & nRS(14) & nRS(15) & nRS(16) & nRS(17) & nRS(18) & nRS(19) & nRS(20) & nRS(21) & nRS(22) & nRS(23) & nRS(24) & nRS(25) & nRS(26) & nRS(27) & nRS(28) & nRS(29) & nRS(30) & nRS(31) & nRS(32) & nRS(33) & nRS(34) & nRS(35) & nRS(36) & nRS(37) & nRS(38) & nRS(39) & nRS(40) & nRS(41) & nRS(42) & nRS(43) & nRS(44) & nRS(45) & nRS(46) & nRS(47) & nRS(48) & nRS(49) & nRS(50) & nRS(51) & nRS(52) & nRS(53) & nRS(54) & nRS(55) & nRS(56) & nRS(57) & nRS(58) & nRS(59) & nRS(60) & nRS(61) & nRS(62) & nRS(63) & nRS(64) & nRS(65) & nRS(66) & nRS(67) & nRS(68) & nRS(69) & nRS(70) & nRS(71) & " ' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                    End If
                    cmd.ExecuteNonQuery()
                End If
                If CheckBox3.Checked Then
                    cmd.CommandText = "Update NL" & VER & " Set MAPACCT='1' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                Else
                    cmd.CommandText = "Update NL" & VER & " Set MAPACCT='0' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                End If
            End If

            If Left(Meth, 5) = "STOCK" Or Meth = "PREPAY" Then
                Dim nSS(Mnthsfwd) As String
                For i = 0 To Mnthsfwd - 1
                    nSS(i) = SS.ActiveSheet.Cells(5, i + 3).Text
                Next i
                For i = 0 To Mnthsfwd - 1
                    If Len(nSS(i)) < 1 Then
                        nSS(i) = "000"
                    ElseIf Len(nSS(i)) < 2 Then
                        nSS(i) = "00" & nSS(i)
                    ElseIf Len(nSS(i)) < 3 Then
                        nSS(i) = "0" & nSS(i)
                    ElseIf Len(nSS(i)) > 3 Then
                        MsgBox("Cannot have Stock Days > 999,Changes not Saved")
                        Exit Sub
                    End If
                Next i
                If Yrsfwd > 6 Then
                    cmd.CommandText = "Update NL" & VER & " Set SDays='" & nSS(0) & nSS(1) & nSS(2) & nSS(3) & nSS(4) & nSS(5) & nSS(6) & nSS(7) & nSS(8) & nSS(9) & nSS(10) & nSS(11) & nSS(12) & nSS(13) & nSS(14) & nSS(15) & nSS(16) & nSS(17) & nSS(18) & nSS(19) & nSS(20) & nSS(21) & nSS(22) & nSS(23) & nSS(24) & nSS(25) & nSS(26) & nSS(27) & nSS(28) & nSS(29) & nSS(30) & nSS(31) & nSS(32) & nSS(33) & nSS(34) & nSS(35) & nSS(36) & nSS(37) & nSS(38) & nSS(39) & nSS(40) & nSS(41) & nSS(42) & nSS(43) & nSS(44) & nSS(45) & nSS(46) & nSS(47) & nSS(48) & nSS(49) & nSS(50) & nSS(51) & nSS(52) & nSS(53) & nSS(54) & nSS(55) & nSS(56) & nSS(57) & nSS(58) & nSS(59) & nSS(60) & nSS(61) & nSS(62) & nSS(63) & nSS(64) & nSS(65) & nSS(66) & nSS(67) & nSS(68) & nSS(69) & nSS(70) & nSS(71) & nSS(72) & nSS(73) & nSS(74) & nSS(75) & nSS(76) & nSS(77) & nSS(78) & nSS(79) & nSS(80) & nSS(81) & nSS(82) & nSS(83) & nSS(84) & nSS(85) & nSS(86) & nSS(87) & nSS(88) & nSS(89) & nSS(90) & nSS(91) & nSS(92) & nSS(93) & nSS(94) & nSS(95) & nSS(96) & nSS(97) & nSS(98) & nSS(99) & nSS(100) & nSS(101) & nSS(102) & nSS(103) & nSS(104) & nSS(105) & nSS(106) & nSS(107) & nSS(108) & nSS(109) & nSS(110) & nSS(111) & nSS(112) & nSS(113) & nSS(114) & nSS(115) & nSS(116) & nSS(117) & nSS(118) & nSS(119) & "' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                Else
                    cmd.CommandText = "Update NL" & VER & " Set SDays='" & nSS(0) & nSS(1) & nSS(2) & nSS(3) & nSS(4) & nSS(5) & nSS(6) & nSS(7) & nSS(8) & nSS(9) & nSS(10) & nSS(11) & nSS(12) & nSS(13) & nSS(14) & nSS(15) & nSS(16) & nSS(17) & nSS(18) & nSS(19) & nSS(20) & nSS(21) & nSS(22) & nSS(23) & nSS(24) & nSS(25) & nSS(26) & nSS(27) & nSS(28) & nSS(29) & nSS(30) & nSS(31) & nSS(32) & nSS(33) & nSS(34) & nSS(35) & nSS(36) & nSS(37) & nSS(38) & nSS(39) & nSS(40) & nSS(41) & nSS(42) & nSS(43) & nSS(44) & nSS(45) & nSS(46) & nSS(47) & nSS(48) & nSS(49) & nSS(50) & nSS(51) & nSS(52) & nSS(53) & nSS(54) & nSS(55) & nSS(56) & nSS(57) & nSS(58) & nSS(59) & nSS(60) & nSS(61) & nSS(62) & nSS(63) & nSS(64) & nSS(65) & nSS(66) & nSS(67) & nSS(68) & nSS(69) & nSS(70) & nSS(71) & "' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                End If
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "Update NL" & VER & " Set SDays='0' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
            End If

            If Trim(ToolStripTextBox6.Text) = Nothing Then
                cmd.CommandText = "Update NL" & VER & " Set Notes = NULL where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
            Else
                cmd.CommandText = "Update NL" & VER & " Set Notes = ? where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.Parameters.AddWithValue("@Notes", ToolStripTextBox6.Text)
            End If
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            If Meth = "%EMP" Then
                For i = 0 To Mnthsfwd - 1
                    nI(i) = 1 * SS.ActiveSheet.Cells(6, i + 3).Text
                Next i
                Call Recalc.FillAllTS("1PAYEACC", nI, 0)
            End If
            ' EBIT SPECIAL SAVE 
            If Meth = "FACTOR" Then
                If ComboBox2.Text = "Enter Drawdown" Then 'Investment FACTOR
                    For i = 0 To Mnthsfwd - 1
                        nI(i) = 1 * SS.ActiveSheet.Cells(11, i + 3).Text
                    Next i
                    cmd.CommandText = "Update NL" & VER & " Set Inv1='" & nI(0) & "," & nI(1) & "," & nI(2) & "," & nI(3) & "," & nI(4) & "," & nI(5) & "," & nI(6) & "," & nI(7) & "," & nI(8) & "," & nI(9) & "," & nI(10) & "," & nI(11) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "Update NL" & VER & " Set Inv2='" & nI(12) & "," & nI(13) & "," & nI(14) & "," & nI(15) & "," & nI(16) & "," & nI(17) & "," & nI(18) & "," & nI(19) & "," & nI(20) & "," & nI(21) & "," & nI(22) & "," & nI(23) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "Update NL" & VER & " Set Inv3='" & nI(24) & "," & nI(25) & "," & nI(26) & "," & nI(27) & "," & nI(28) & "," & nI(29) & "," & nI(30) & "," & nI(31) & "," & nI(32) & "," & nI(33) & "," & nI(34) & "," & nI(35) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "Update NL" & VER & " Set Inv4='" & nI(36) & "," & nI(37) & "," & nI(38) & "," & nI(39) & "," & nI(40) & "," & nI(41) & "," & nI(42) & "," & nI(43) & "," & nI(44) & "," & nI(45) & "," & nI(46) & "," & nI(47) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "Update NL" & VER & " Set Inv5='" & nI(48) & "," & nI(49) & "," & nI(50) & "," & nI(51) & "," & nI(52) & "," & nI(53) & "," & nI(54) & "," & nI(55) & "," & nI(56) & "," & nI(57) & "," & nI(58) & "," & nI(59) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "Update NL" & VER & " Set Inv6='" & nI(60) & "," & nI(61) & "," & nI(62) & "," & nI(63) & "," & nI(64) & "," & nI(65) & "," & nI(66) & "," & nI(67) & "," & nI(68) & "," & nI(69) & "," & nI(70) & "," & nI(71) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                    cmd.ExecuteNonQuery()

                    If Yrsfwd > 6 Then
                        cmd.CommandText = "Update NL" & VER & " Set Inv7='" & nI(72) & "," & nI(73) & "," & nI(74) & "," & nI(75) & "," & nI(76) & "," & nI(77) & "," & nI(78) & "," & nI(79) & "," & nI(80) & "," & nI(81) & "," & nI(82) & "," & nI(83) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()

                        cmd.CommandText = "Update NL" & VER & " Set Inv8='" & nI(84) & "," & nI(85) & "," & nI(86) & "," & nI(87) & "," & nI(88) & "," & nI(89) & "," & nI(90) & "," & nI(91) & "," & nI(92) & "," & nI(93) & "," & nI(94) & "," & nI(95) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()

                        cmd.CommandText = "Update NL" & VER & " Set Inv9='" & nI(96) & "," & nI(97) & "," & nI(98) & "," & nI(99) & "," & nI(100) & "," & nI(101) & "," & nI(102) & "," & nI(103) & "," & nI(104) & "," & nI(105) & "," & nI(106) & "," & nI(107) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()

                        cmd.CommandText = "Update NL" & VER & " Set Inv10='" & nI(108) & "," & nI(109) & "," & nI(110) & "," & nI(111) & "," & nI(112) & "," & nI(113) & "," & nI(114) & "," & nI(115) & "," & nI(116) & "," & nI(117) & "," & nI(118) & "," & nI(119) & " ' where ACCT='" & Acc & "' and CC = '" & CCTemp & "'"
                        cmd.ExecuteNonQuery()

                    End If

                    For k = Period + 1 To Mnthsfwd
                        If SS.ActiveSheet.Cells(12, k + 2).Text = Nothing Then
                            nPL(k - 1) = 0
                        Else
                            nPL(k - 1) = Int(SS.ActiveSheet.Cells(12, k + 2).Text)
                        End If
                    Next k
                    Call Recalc.FillAllTS(Acc, nPL, Period)
                    Call Recalc.FillAllTS("1DRF", nI, 0)
                End If
                cmd.CommandText = "Update NL" & VER & " Set Ass1 = '" & ComboBox2.SelectedIndex & "' where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL" & VER & " Set cdays = " & -1 * CheckBox1.Checked & " where ACCT='" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.ExecuteNonQuery()
                If TextBox5.Text = " " Or IsNumeric(TextBox5.Text) = False Then
                    Vartext = 0
                Else
                    Vartext = TextBox5.Text
                End If
                cmd.CommandText = "Update NL" & VER & " Set Ass2=" & Vartext & " where ACCT = '" & Acc & "' and CC like '" & CCTemp & "'"
                cmd.ExecuteNonQuery()

            End If

            conn.Close()
        End Using ' Disposes conn


        If Meth = "FACTOR" Then
            Call Recalc.RecalcPCLoop()
        Else
            If Meth = "ACCRUE" And Left(Type1, 3) <> "INC" Then
                Call Recalc.OHAccruals()
            ElseIf (Meth = "ACCRUE" Or Meth = "PREPAY") And Left(Type1, 3) = "INC" Then
                Call Recalc.SalesAccruals()
            ElseIf Type1 = "INT" Or Type1 = "BLO" Then
                Call Recalc.LoanInterest()
            ElseIf Left(Meth, 5) = "STOCK" Then
                If Meth = "STOCK" Or Meth = "STOCK%" Then Call Recalc.StockPrepayDays()
                Call Recalc.StockUpdate()
            End If

            Call Recalc.TSWCCalcLoop()    ' Recalcs All Accounts
        End If
        Call Recalc.TSCalcLoop() 'Recalc Molt and summbs TS values

    End Sub

End Class
