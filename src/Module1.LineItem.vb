' Writes one spreadsheet row of figures from the NL table for the Typ condition and CC pattern,
' negating some values, then advances the shared Rowcnt once.
Imports System.Data.OleDb
Imports System.Drawing.Printing.PrintDocument
Imports System.Data.SqlClient

Partial Module Module1
    Sub LineItem(ss, Flds, Line, Typ)
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        dbct.MaximumValue = 9999999999999.0
        dbct.MinimumValue = -9999999999999.0
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim strSQL As String = "Select Distinct Curr," & Flds & " from NL" & VER & " WHERE (" & Typ & ") and CC like ? GROUP BY Curr;"
            Dim cmd As New OleDbCommand(strSQL, conn)
            ' OleDb binds the ? positionally, and "" & CC turns Nothing into an empty string.
            cmd.Parameters.AddWithValue("@CC", "" & CC)
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            ' Every returned row writes into the same Line, so the last row read leaves its
            ' values.
            While reader.Read
                ' Starting at 1 skips Curr, so field i lands in sheet column i+1.
                For i = 1 To reader.FieldCount - 1
                    ss.ActiveSheet.Cells(Line, i + 1).celltype = dbct
                    ' Only the first 18 characters are checked for income, so any Typ starting
                    ' with the INC test negates all columns; otherwise only VAR columns or the
                    ' four listed types flip sign.
                    If Left(Typ, 18) = "left(TYPE,3)='INC'" Or (Left(Typ, 18) <> "left(TYPE,3)='INC'" And Left(reader.GetName(i), 3) = "VAR") Or Typ = "left(TYPE,3)='ESH'" Or Typ = "left(TYPE,3)='ERE'" Or Typ = "left(TYPE,3)='EPB'" Or Typ = "left(TYPE,3)='EPC'" Then
                        ss.ActiveSheet.Cells(Line, i + 1).Text = -reader.Item(i)
                    Else
                        ss.ActiveSheet.Cells(Line, i + 1).Text = reader.Item(i)
                    End If
                Next
            End While
            ' Each type takes one row, with no accounts or with several currencies, so the
            ' subtotals' R[-n] offsets hold.
            Rowcnt = Rowcnt + 1
        End Using
    End Sub
End Module
