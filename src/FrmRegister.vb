Imports System.Data.OleDb

''' <summary>
''' Reads a licence key typed into TextBox2, decodes its characters into digits and, if the key
''' passes one of several checks, writes the product kind, option letters, install date and serial
''' number into the [Ass] table. The load handler shows the stored Serialno and Installdate, and the
''' renew path later compares the key against those values. Button2_Click first checks the key's
''' shape, then decodes it, then takes either a direct path (fixed literal or a digit pair) or a
''' path gated by digit rules and key age. Every accepted path then sets Register, and that value
''' picks the closing message before control returns to FrmLogin.
''' </summary>
Public Class FrmRegister

    Private Sub FrmRegister_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' TextBox1 must hold Serialno here, because the renew branch compares characters 4 to 7 of
        ' this text with the serial encoded in the key.
        TextBox1.Text = Serialno
        Label3.Text = "Last Renewed " & Installdate
    End Sub

    ''' <summary>
    ''' Loop counter for the wrap-around of decoded digits, kept at class level.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Option letters taken from the key and stored in the Pwd column; rebuilt on every click.
    ''' </summary>
    Dim Vartext
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Digits()
        Dim Serial1 As String
        Serial1 = Replace(TextBox2.Text, "-", "")
        ' Dashes are removed first, so positions count only key characters. The pattern needs any
        ' first character followed by eight digits, so the shortest accepted key has nine
        ' characters and positions 10 to 13 may be missing.
        If Not Serial1 Like "?########*" Then MsgBox("Incorrect key") : Exit Sub

        ' Each position gets its own fixed offset. Digits(0) stays the leading letter, Digits(1)
        ' stays the raw character, Digits(11) has no offset, and Digits(13) is never filled.
        ReDim Digits(13)
        Digits(0) = Mid(Serial1, 1, 1)
        Digits(1) = Mid(Serial1, 2, 1)
        Digits(2) = Int(Mid(Serial1, 3, 1)) + 1
        Digits(3) = Int(Mid(Serial1, 4, 1)) - 2
        Digits(4) = Int(Mid(Serial1, 5, 1)) + 2
        Digits(5) = Int(Mid(Serial1, 6, 1)) - 3
        Digits(6) = Int(Mid(Serial1, 7, 1)) + 3
        Digits(7) = Int(Mid(Serial1, 8, 1)) - 4
        Digits(8) = Int(Mid(Serial1, 9, 1)) + 4
        ' A missing or non-numeric character at positions 10 to 13 becomes 0 rather than making
        ' Int fail.
        If Mid(Serial1, 10, 1) = Nothing Or Not IsNumeric(Mid(Serial1, 10, 1)) = True Then
            Digits(9) = 0
        Else
            Digits(9) = Int(Mid(Serial1, 10, 1)) - 5
        End If

        If Mid(Serial1, 11, 1) = Nothing Or Not IsNumeric(Mid(Serial1, 11, 1)) = True Then
            Digits(10) = 0
        Else
            Digits(10) = Int(Mid(Serial1, 11, 1)) + 5
        End If
        If Mid(Serial1, 12, 1) = Nothing Or Not IsNumeric(Mid(Serial1, 12, 1)) = True Then
            Digits(11) = 0
        Else
            Digits(11) = Int(Mid(Serial1, 12, 1))
        End If
        If Mid(Serial1, 13, 1) = Nothing Or Not IsNumeric(Mid(Serial1, 13, 1)) = True Then
            Digits(12) = 0
        Else
            Digits(12) = Int(Mid(Serial1, 13, 1)) + 6
        End If

        ' Wraps each value back into 0 to 9. For example, a '0' at position 4 gives -2 and becomes
        ' 8, and a '7' at position 13 gives 13 and becomes 3. Index 0 is skipped because it holds
        ' the letter.
        For i = 1 To 12
            If Digits(i) < 0 Then
                Digits(i) = Digits(i) + 10
            ElseIf Digits(i) > 9 Then
                Digits(i) = Digits(i) - 10
            End If

        Next i
        ' Two forms skip all further rules: characters 2 to 9 equal the fixed literal, or
        ' Digits(1) is 1 and Digits(11) is 2. The leading letter then picks Register, and any
        ' other letter gives UnReg.
        If Mid(Serial1, 2, 8) = "46844684" Or (Digits(1) = "1" And Digits(11) = "2") Then
            If Strings.Left(Serial1, 1) = "L" Then
                Register = "RegL"
            ElseIf Strings.Left(Serial1, 1) = "P" Then
                Register = "RegN"
            ElseIf Strings.Left(Serial1, 1) = "S" Then
                Register = "RegSN"
            ElseIf Strings.Left(Serial1, 1) = "R" Then
                Register = "Reg"
            Else
                Register = "UnReg"
            End If
            Dim DistributorCode As String = "quabeRix"
            Vartext = ""
            If InStr(TextBox2.Text, "V") > 0 Then Vartext = Vartext & "V"
            If InStr(TextBox2.Text, "E") > 0 Then Vartext = Vartext & "E"
            If InStr(TextBox2.Text, "F") > 0 Then Vartext = Vartext & "F"
            If InStr(TextBox2.Text, "I") > 0 Then Vartext = Vartext & "I"
            If InStr(TextBox2.Text, "Z") > 0 Then Vartext = "Z"
            Dim StrConn As String = "Provider=" & Provider & ";Data Source=" & ProPath & "\quabeRix.mdb;" & "Jet OLEDB:Database Password=" & "DB_PASSWORD_PLACEHOLDER" & ";"
            Dim Conn As OleDbConnection = New OleDbConnection(StrConn)
            Conn.Open()
            Dim Command As OleDbCommand = New OleDbCommand
            Command.Connection = Conn

            ' The literal key stamps today's date and SN 9999. An R key leaves Test as it is, and
            ' other keys write Register. The date is built as pair (6,8)/pair (10,12)/20 plus pair
            ' (2,4), and SN comes from Digits 3, 5, 7 and 9.
            If Mid(Serial1, 2, 8) = "46844684" Then
                Command.CommandText = "UPDATE [Ass] SET Test = '" & Register & "', Distributor = '" & DistributorCode & "', Pwd = '" & Vartext & "',Installdate = '" & Today & "',Voltemp='-',SN='9999'"
            ElseIf Strings.Left(Serial1, 1) = "R" Then
                Command.CommandText = "UPDATE [Ass] SET Distributor = '" & DistributorCode & "', Pwd = '" & Vartext & "',Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) & "',SN='" & Digits(3) & Digits(5) & Digits(7) & Digits(9) & "',Voltemp='-'"
            Else
                Command.CommandText = "UPDATE [Ass] SET Test = '" & Register & "', Distributor = '" & DistributorCode & "', Pwd = '" & Vartext & "',Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) & "',SN='" & Digits(3) & Digits(5) & Digits(7) & Digits(9) & "',Voltemp='-'"
            End If
            Command.ExecuteNonQuery()
            Conn.Close()
        Else
            Vartext = ""
            If InStr(TextBox2.Text, "V") > 0 Then Vartext = Vartext & "V"
            If InStr(TextBox2.Text, "E") > 0 Then Vartext = Vartext & "E"
            If InStr(TextBox2.Text, "F") > 0 Then Vartext = Vartext & "F"
            If InStr(TextBox2.Text, "I") > 0 Then Vartext = Vartext & "I"
            If InStr(TextBox2.Text, "Z") > 0 Then Vartext = "Z"
            ' Otherwise Digits(1) must be 5, 8 or 9. L, P and S need Digits(11) to be 8, 7 and 6
            ' respectively, while R and T need no match. Digits(3) must be 0, and the two-digit
            ' pairs must be below 13 and below 32.
            If (Digits(1) = 5 Or Digits(1) = 8 Or Digits(1) = 9) And
               ((((Digits(11) = 8) And Digits(0) = "L") Or ((Digits(11) = 7) And Digits(0) = "P") Or ((Digits(11) = 6) And Digits(0) = "S")) Or Digits(0) = "R" Or Digits(0) = "T") And
               Digits(3) = 0 And (Digits(10) & Digits(12) < 13) And ((Digits(6) & Digits(8) < 32)) Then

                If Digits(0) = "L" Then
                    Register = "RegL"
                ElseIf Digits(0) = "P" Then
                    Register = "RegN"
                ElseIf Digits(0) = "S" Then
                    Register = "RegSN"
                ElseIf Digits(0) = "R" Then
                    Register = "RegRenew"
                Else
                    Register = "RegSQ"
                End If

                ' An Exit Sub inside this Using block still disposes the connection.
                Using Conn As New OleDbConnection(strConn4Cast)
                    Conn.Open()
                    Dim Command As OleDbCommand = New OleDbCommand
                    Command.Connection = Conn
                    If Strings.Left(TextBox2.Text, 1) = "L" Or Strings.Left(TextBox2.Text, 1) = "P" Or Strings.Left(TextBox2.Text, 1) = "S" Then
                        If Digits(1) = 5 Then
                            ' The built date string is converted to a Date and subtracted from
                            ' now, and a key older than five days is rejected. A 5 key does a full
                            ' update, an 8 key changes only Pwd, and a 9 key does a full update
                            ' without any age check.
                            If DateAndTime.Now.Subtract(Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4)).Days > 5 Then
                                MsgBox("Out of date key")
                                Exit Sub
                            End If
                            Command.CommandText = "UPDATE [Ass] SET Test = '" & Register & "', Distributor = 'quabeRix', Pwd = '" & Vartext & "',Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) & "',SN='" & Digits(3) & Digits(5) & Digits(7) & Digits(9) & "',Voltemp='-'"
                            Command.ExecuteNonQuery()
                        ElseIf Digits(1) = 8 Then
                            If DateAndTime.Now.Subtract(Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4)).Days > 5 Then
                                MsgBox("Out of date key")
                                Exit Sub
                            End If
                            Command.CommandText = "UPDATE [Ass] SET Pwd = '" & Vartext & "'"
                            Command.ExecuteNonQuery()
                        ElseIf Digits(1) = 9 Then
                            Command.CommandText = "UPDATE [Ass] SET Test = '" & Register & "', Distributor = 'quabeRix', Pwd = '" & Vartext & "',Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) & "',SN='" & Digits(3) & Digits(5) & Digits(7) & Digits(9) & "',Voltemp='-'"
                            Command.ExecuteNonQuery()
                        End If
                        'Renew a local key
                    ElseIf Strings.Left(TextBox2.Text, 1) = "R" Then
                        ' A renewal needs the key's serial and date to match what is stored; the
                        ' year pair is then increased by one, so a key carrying 25 writes year
                        ' 2026.
                        If ((Digits(3) & Digits(5) & Digits(7) & Digits(9)) <> Mid(TextBox1.Text, 4, 4)) Then
                            MsgBox("S/N does not match")
                            Exit Sub
                        End If
                        If (Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) <> Installdate) Then
                            MsgBox("Incorrect installdate")
                            Exit Sub
                        End If
                        Command.CommandText = "UPDATE [Ass] SET Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & (Digits(2) & Digits(4)) + 1 & "'"
                        Command.ExecuteNonQuery()
                    Else

                        ' Any other leading letter, for example T, is accepted only within ten
                        ' days and resets the product to the UnReg trial state.
                        If DateAndTime.Now.Subtract(Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4)).Days > 10 Then
                            MsgBox("Out of date key")
                            Exit Sub
                        End If

                        Register = "UnReg"
                        Command.CommandText = "UPDATE [Ass] SET Test = '" & Register & "', Distributor = 'quabeRix', Pwd = '" & Vartext & "', Installdate = '" & Digits(6) & Digits(8) & "/" & Digits(10) & Digits(12) & "/20" & Digits(2) & Digits(4) & "'"
                        Command.ExecuteNonQuery()
                    End If
                End Using
            Else
                MsgBox("Incorrect key")
                Exit Sub
            End If
        End If

        ' The closing message is chosen by the Register value set on whichever path ran.
        If Register = "RegN" Then
            MsgBox("OK Code Accepted & Full Corp Product Registered")
        ElseIf Register = "RegSN" Then
            MsgBox("OK Code Accepted & Single User Corp Product Registered")
        ElseIf Register = "RegSQ" Then
            MsgBox("OK Code Accepted & SQL Product Registered")
        ElseIf Register = "UnReg" Then
            MsgBox("OK Code Accepted.  You have another 30 day trial")
        ElseIf Register = "RegL" Then
            MsgBox("OK Code Accepted & Light Product Registered")
        Else
            MsgBox("Incorrect key")
        End If
        ' After closing this form and the MDI parent, control is handed back to FrmLogin by
        ' calling InitialChecks and then showing it.
        Close()
        Changeco = True
        MDIParent1.Close()
        FrmLogin.InitialChecks()
        FrmLogin.Show()
    End Sub

End Class
