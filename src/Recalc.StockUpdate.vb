' Rolls stock forecasts forward for one cost centre. Each NL row whose first method starts with
' STOCK builds a month-by-month running balance, and the balances of all such rows are summed.
' Each balance starts from BFPP and adds, month by month, the values from the comma-separated INV
' columns and the negated columns selected through nTSBYPER. The totals are then written to the
' cost centre's STKCON row: the current year from the month after Period, then each later year's
' twelve monthly columns.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
Imports System.Reflection

Partial Module Recalc
	
    Sub StockUpdate()
        ' for stock - available stock is accumulated based on the available
        ' stock assumption
        Dim strSQL As String
        ' Arrays run from 0 to Mnthsfwd, where index 0 is the opening balance; carryfwd holds the
        ' total across all STOCK rows.
        Dim Opening(Mnthsfwd), EndPeriod(Mnthsfwd), carryfwd(Mnthsfwd), BFP1(Mnthsfwd) As Object
        Dim TempArray As String()
        Using connection As New OleDbConnection(strConnection)
            connection.Open()
            Dim command As New OleDbCommand
            command.Connection = connection
            ' This parameter stays bound while CommandText changes below, so every UPDATE filters
            ' on the same cost centre; a null CCTemp is sent as an empty string.
            command.Parameters.AddWithValue("?", If(CCTemp, String.Empty))
            strSQL = "Select ACCT,Type,ddays,cdays,sdays,Ass1,Meth1,Meth2,Meth3,Ass2,INV1,INV2,INV3,INV4,INV5," & _
                     "INV6,INV7,INV8,INV9,INV10,BFPP,LYACT_12," & nTSBYPER & " from NL" & VER & " where left(Meth1,5) = 'STOCK'" & _
                     " and CC = ? Order by TYPE;"
            Dim commandSQL As OleDbCommand = New OleDbCommand(strSQL, connection)
            commandSQL.Parameters.AddWithValue("?", If(CCTemp, String.Empty))
            ' Execute the DataReader and access the data.
            Dim dr As OleDbDataReader = commandSQL.ExecuteReader()
            ' With no STOCK rows for the cost centre, nothing is written and the STKCON row keeps
            ' its values.
            If dr.HasRows Then
            Else
                Exit Sub
            End If
            For t = 0 To Mnthsfwd
                carryfwd(t) = 0
                EndPeriod(t) = 0
                Opening(t) = 0
                BFP1(t) = 0
            Next t

            While dr.Read()
                For x = 1 To Mnthsfwd
                    ' Column x+21 is the x-th column added through nTSBYPER (column 22 is the
                    ' first); its value is negated, and nulls count as zero.
                    If IsDBNull(dr(x + 21)) Then Opening(x) = 0 Else Opening(x) = -dr(x + 21)
                Next
                ' Each INV column holds twelve comma-separated months, so INV column i+1 fills
                ' months 12i+1 to 12i+12; for example, i = 1 fills months 13 to 24.
                For i = 0 To Invx - 1
                    vartext = (dr(i + 10))
                    TempArray = vartext.Split(",")
                    For x = 0 To 11
                        BFP1(x + 1 + (i * 12)) = TempArray(x)
                    Next
                Next
                ' Column 20 is BFPP, the starting balance for month 0.
                EndPeriod(0) = dr(20)
                For t = 1 To Mnthsfwd
                    ' With BFPP 100 and month-1 values of 20 and -5, month 1 ends at 115, and
                    ' month 2 builds on 115.
                    EndPeriod(t) = EndPeriod(t - 1) + BFP1(t) + Opening(t)
                    carryfwd(t) = carryfwd(t) + EndPeriod(t)
                Next
            End While
            ' The reader is closed before the same connection runs the updates.
            dr.Close()
            ' carryfwd(k) maps to month k of the current year; months up to Period are not
            ' written.
            For k = Period + 1 To 12
                command.CommandText = "UPDATE NL" + VER + " Set CYFCT_" & k & " = '" & carryfwd(k) & "' where " & _
                    "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
            Next
            ' Year n after the current one takes carryfwd(k + 12n), so NYFCT_3 gets month 15.
            For k As Integer = 1 To 12

                command.CommandText = "UPDATE NL" + VER + " Set NYFCT_" & k & " = '" & carryfwd(k + 12) & "' where " & _
                    "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
                command.CommandText = "UPDATE NL" + VER + " Set FYFCT_" & k & " = '" & carryfwd(k + 24) & "' where " & _
                   "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
                command.CommandText = "UPDATE NL" + VER + " Set FCT4_" & k & " = '" & carryfwd(k + 36) & "' where " & _
                       "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
                command.CommandText = "UPDATE NL" + VER + " Set FCT5_" & k & " = '" & carryfwd(k + 48) & "' where " & _
                       "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
                command.CommandText = "UPDATE NL" + VER + " Set FCT6_" & k & " = '" & carryfwd(k + 60) & "' where " & _
                       "Meth1='STKCON' and CC = ?"
                command.ExecuteNonQuery()
                ' Years seven to ten are written only when Yrsfwd exceeds 6, reaching carryfwd
                ' index 120.
                If Yrsfwd > 6 Then
                    command.CommandText = "UPDATE NL" + VER + " Set FCT7_" & k & " = '" & carryfwd(k + 72) & "' where " & _
                           "Meth1='STKCON' and CC = ?"
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE NL" + VER + " Set FCT8_" & k & " = '" & carryfwd(k + 84) & "' where " & _
                           "Meth1='STKCON' and CC = ?"
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE NL" + VER + " Set FCT9_" & k & " = '" & carryfwd(k + 96) & "' where " & _
                           "Meth1='STKCON' and CC = ?"
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE NL" + VER + " Set FCT10_" & k & " = '" & carryfwd(k + 108) & "' where " & _
                           "Meth1='STKCON' and CC = ?"
                    command.ExecuteNonQuery()
                End If
            Next
        End Using
	End Sub
End Module
