' Writes the active sheet of a Spread control back to the NL table through an OleDb connection,
' one row at a time, using the values in columns 1 and 4 as ACCT and CC. Column 5 picks the
' action. E and ENEG write each column named in header row 0. EINV patches single entries of
' comma-separated INV fields. EADD, EDIS, EDEPDIS and ESP replace a whole 72-entry list. Column 6
' of each row gets Updated or Fail, and the module values strConnection, Dbsource, Period and
' File1 must already be set.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports FarPoint.Win.Spread


Partial Module Module1
    ''' <summary>
    ''' ss has no declared type, so every call on it is late-bound and a missing member only fails
    ''' at run time.
    ''' </summary>
    Public Sub Savetodb(ss)
        Dim xf As Integer
        Dim yf As Integer
        Dim VarAcct As String
        Dim VarCC As String
        Dim VarField As String = ""
        Dim VartextSTR As String
        ' Has 73 slots (0 to 72); the loop below fills indices 0 to 71.
        Dim InvSplit(72) As Object
        ' Cell (3,1) can give the column limit and cell (4,1) the row limit; blank or non-numeric
        ' text leaves the limit at 0.
        If ss.ActiveSheet.cells(3, 1).text <> "" And IsNumeric(ss.ActiveSheet.cells(3, 1).text) Then
            yf = 1 * ss.ActiveSheet.cells(3, 1).text    'Column Number
        End If
        If ss.ActiveSheet.cells(4, 1).text <> "" And IsNumeric(ss.ActiveSheet.cells(4, 1).text) Then
            xf = 1 * ss.ActiveSheet.cells(4, 1).text 'Row Number
        End If
        ' An Integer equals Nothing only when it is 0, so a missing limit falls back to the sheet
        ' size, capped at 100 columns and 200 rows.
        If yf = Nothing Then
            If ss.ActiveSheet.Columns.Count > 99 Or ss.ActiveSheet.Columns.Count = Nothing Then
                yf = 100
            Else
                yf = ss.ActiveSheet.Columns.Count
            End If
        End If
        If xf = Nothing Then
            If ss.ActiveSheet.Rows.Count > 199 Or ss.ActiveSheet.Rows.Count = Nothing Then
                xf = 200
            Else
                xf = ss.ActiveSheet.Rows.Count
            End If
        End If
        ' These warnings only inform; the save still goes ahead with the larger limit.
        If xf > 199 Then
            MsgBox("Use Excel Add-in if you need to save more than 200 rows")
        End If
        If yf > 99 Then
            MsgBox("Use Excel Add-in if you need to save more than 100 Columns")
        End If
        ' The connection is opened before the Dbsource check, and the Return inside Using still
        ' disposes it.
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim oCmd As New OleDbCommand()
            oCmd.Connection = conn
            ' QuoteIdentifier asks the provider for its quote characters, so header text is used
            ' as a quoted column name instead of raw SQL.
            Dim quoter As New OleDbCommandBuilder()
            If Dbsource = Nothing Then
                MsgBox("Row 2 Connection Data needed to Export data to torriRen")
                Return
            End If
            ' Data rows start at row 3 and end at xf - 1; for example, xf = 200 covers rows 3 to
            ' 199.
            For i = 3 To xf - 1
                VarAcct = ss.ActiveSheet.cells(i, 1).text
                VarCC = ss.ActiveSheet.cells(i, 4).text
                Vartext = ss.ActiveSheet.Cells(i, 5).text
                If Vartext = "E" Or Vartext = "ENEG" Then   'NL POST
                    If VarAcct = Nothing Or VarCC = Nothing Or VarCC = "______" Then
                        MsgBox("Invalid ACCT/CC combination")
                    Else
                        ' Covers columns 7 to yf - 1, so with yf = 100 it visits columns 7 to 99.
                        For [iF] = 1 To yf - 7
                            VartextSTR = ss.ActiveSheet.Cells(0, [iF] + 6).text
                            ' Blank headers and the two name columns are never written.
                            If VartextSTR <> Nothing And VartextSTR <> ("CCName") And VartextSTR <> ("ACCTName") Then
                                ' Skips CYFCT_ headers whose two digits after the first underscore
                                ' are not past Period. With Period = 3, CYFCT_03 is skipped (3 <
                                ' 4) and CYFCT_04 is written.
                                If Not (Left(VartextSTR, 6) = "CYFCT_" AndAlso Int(Mid(VartextSTR, InStr(1, VartextSTR, "_") + 1, 2)) < Period + 1) Then
                                    Vartext1 = ss.ActiveSheet.Cells(i, [iF] + 6).value
                                    ' ENEG stores the negated cell value; E stores the value as it
                                    ' is, or an empty string when the cell value is Nothing.
                                    If Vartext = "ENEG" Then
                                        oCmd.CommandText = "Update NL Set " & quoter.QuoteIdentifier(VartextSTR, conn) & " = ? where ACCT=? and CC = ?"
                                        oCmd.Parameters.Clear()
                                        oCmd.Parameters.AddWithValue("@Value", -Vartext1)
                                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                                        oCmd.ExecuteNonQuery()
                                    Else
                                        oCmd.CommandText = "Update NL Set " & quoter.QuoteIdentifier(VartextSTR, conn) & " = ? where ACCT=? and CC = ?"
                                        oCmd.Parameters.Clear()
                                        oCmd.Parameters.AddWithValue("@Value", If(Vartext1, ""))
                                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                                        oCmd.ExecuteNonQuery()
                                    End If
                                    ' The last update is executed once more here, and its
                                    ' affected-row count sets this row's status.
                                    If oCmd.ExecuteNonQuery() = 0 Then
                                        ss.ActiveSheet.Cells(i, 6).text = "Fail"
                                    Else
                                        ss.ActiveSheet.Cells(i, 6).text = "Updated"
                                    End If
                                End If
                            End If
                        Next
                        ' Records which file did the save and when. The time is put into the SQL
                        ' as text in the current culture's format, not as a parameter.
                        oCmd.CommandText = "Update NL Set LinkFile = ?, LinkUpdated = '" & DateTime.Now & "'  where ACCT=? and CC = ?"
                        oCmd.Parameters.Clear()
                        oCmd.Parameters.AddWithValue("@LinkFile", If(File1, ""))
                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                        oCmd.ExecuteNonQuery()
                    End If
                ElseIf Vartext = "EINV" Then
                    ' Covers columns 7 to yf, one column more than the E/ENEG loop.
                    For [iF] = 1 To yf - 6
                        VartextSTR = ss.ActiveSheet.Cells(0, [iF] + 6).Text
                        ' The header prefix picks the INV field, and the two digits that follow
                        ' give a zero-based entry index. NYFCT_05 selects INV2 entry 4, and
                        ' FCT4_12 selects INV4 entry 11.
                        If Left(VartextSTR, 6) = "CYFCT_" Then
                            VarField = "INV1"
                            x = Int(Mid(VartextSTR, 7, 2)) - 1
                        ElseIf Left(VartextSTR, 6) = "NYFCT_" Then
                            VarField = "INV2"
                            x = Int(Mid(VartextSTR, 7, 2)) - 1
                        ElseIf Left(VartextSTR, 6) = "FYFCT_" Then
                            VarField = "INV3"
                            x = Int(Mid(VartextSTR, 7, 2)) - 1
                        ElseIf Left(VartextSTR, 5) = "FCT4_" Then
                            VarField = "INV4"
                            x = Int(Mid(VartextSTR, 6, 2)) - 1
                        ElseIf Left(VartextSTR, 5) = "FCT5_" Then
                            VarField = "INV5"
                            x = Int(Mid(VartextSTR, 6, 2)) - 1
                        ElseIf Left(VartextSTR, 5) = "FCT6_" Then
                            VarField = "INV6"
                            x = Int(Mid(VartextSTR, 6, 2)) - 1
                        Else
                            VarField = ""
                        End If
                        If VarField <> "" And VartextSTR <> Nothing And VartextSTR <> ("CCName") And VartextSTR <> ("ACCTName") Then
                            ' CC is matched with LIKE here, so wildcard characters in the CC cell
                            ' can return several rows. The update below matches CC exactly.
                            SQL = "Select ACCT, CC, " & VarField & ", Ref from NL where ACCT = ? and CC like ?;"
                            Dim command As New OleDbCommand(SQL, conn)
                            command.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                            command.Parameters.AddWithValue("@CC", If(VarCC, ""))
                            Dim reader As OleDbDataReader = command.ExecuteReader()
                            ' No matching NL row marks the sheet row as Fail and writes nothing
                            ' for this column.
                            If Not reader.HasRows Then
                                ss.ActiveSheet.Cells(i, 6).Text = "Fail"
                            Else
                                While (reader.Read())
                                    Vartext1 = reader.Item(2)
                                    ' The stored value is a comma-separated list, padded with 0
                                    ' to at least 12 entries, and all of its entries are written back.
                                    Dim arr() As String = Split(Vartext1, ",")
                                    ' Short lists are padded with ",0" until they reach index 11.
                                    ' For example, "5,6,7" has UBound 2, so nine ",0" are added,
                                    ' giving 12 entries.
                                    If UBound(arr) < 11 Then arr = Split(Vartext1 & Replace(Space(11 - UBound(arr)), " ", ",0"), ",")
                                    Dim CellText As String = ss.ActiveSheet.Cells(i, [iF] + 6).Text
                                    ' A blank cell clears the entry. Otherwise the entry becomes
                                    ' the cell text truncated by Int.
                                    If CellText <> "" Then arr(x) = Int(CellText) Else arr(x) = ""
                                    ' A String equals Nothing when it is empty, so a blank cell
                                    ' skips the update. A 0 in the cell is still written.
                                    If Not arr(x) = Nothing Then
                                        oCmd.CommandText = "Update NL Set " & VarField & " = ? where ACCT=? and CC = ?"
                                        oCmd.Parameters.Clear()
                                        oCmd.Parameters.AddWithValue("@Value", Join(arr, ","))
                                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                                        oCmd.ExecuteNonQuery()
                                    End If
                                    ' Set for every row read, including when the update above was
                                    ' skipped.
                                    ss.ActiveSheet.Cells(i, 6).Text = "Updated"
                                End While
                            End If
                            ' The reader and command are closed on each pass, so the next header
                            ' column can open its own.
                            reader.Close()
                            command.Dispose()
                        End If
                    Next
                ElseIf Vartext = "EADD" Or Vartext = "EDIS" Or Vartext = "EDEPDIS" Or Vartext = "ESP" Then
                    Vartext1 = ""
                    x = 0
                    Do
                        ' The 72 values come from columns 23 to 94 of the same row.
                        InvSplit(x) = ss.ActiveSheet.cells(i, x + 23).text
                        ' Blank cells count as 0, so the list always has 72 entries.
                        If InvSplit(x) = Nothing Or IsDBNull(InvSplit(x)) Then
                            InvSplit(x) = 0
                        End If
                        ' Stores the absolute value of the floored number. For example, -3.7
                        ' floors to -4 and is stored as 4, while 2.2 is stored as 2. Only the last
                        ' entry (x = 71) has no trailing comma.
                        If InvSplit(x) < 0 Then
                            If x = 71 Then
                                Vartext1 = Vartext1 & Trim(CStr(-Int(InvSplit(x))))
                            Else
                                Vartext1 = Vartext1 & Trim(CStr(-Int(InvSplit(x)))) & ","
                            End If
                        Else
                            If x = 71 Then
                                Vartext1 = Vartext1 & Trim(CStr(Int(InvSplit(x))))
                            Else
                                Vartext1 = Vartext1 & Trim(CStr(Int(InvSplit(x)))) & ","
                            End If
                        End If
                        x = x + 1
                    Loop Until x > 71
                    ' EADD writes Inv1, EDIS writes Inv2, EDEPDIS writes Inv3, and ESP writes
                    ' SDAYS.
                    If Vartext = "EADD" Then
                        oCmd.CommandText = "Update NL Set Inv1=? where ACCT=? and CC = ?"
                        oCmd.Parameters.Clear()
                        oCmd.Parameters.AddWithValue("@Value", Vartext1)
                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                        oCmd.ExecuteNonQuery()
                    ElseIf Vartext = "EDIS" Then
                        oCmd.CommandText = "Update NL Set Inv2=? where ACCT=? and CC = ?"
                        oCmd.Parameters.Clear()
                        oCmd.Parameters.AddWithValue("@Value", Vartext1)
                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                        oCmd.ExecuteNonQuery()
                    ElseIf Vartext = "EDEPDIS" Then
                        oCmd.CommandText = "Update NL Set Inv3=? where ACCT=? and CC = ?"
                        oCmd.Parameters.Clear()
                        oCmd.Parameters.AddWithValue("@Value", Vartext1)
                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                        oCmd.ExecuteNonQuery()
                    Else
                        oCmd.CommandText = "Update NL Set SDAYS=? where ACCT=? and CC = ?"
                        oCmd.Parameters.Clear()
                        oCmd.Parameters.AddWithValue("@Value", Vartext1)
                        oCmd.Parameters.AddWithValue("@ACCT", If(VarAcct, ""))
                        oCmd.Parameters.AddWithValue("@CC", If(VarCC, ""))
                        oCmd.ExecuteNonQuery()
                    End If
                    ' The chosen update is executed again, and its affected-row count sets the
                    ' status in column 6.
                    If oCmd.ExecuteNonQuery() = 0 Then
                        ss.ActiveSheet.Cells(i, 6).Text = "Fail"
                    Else
                        ss.ActiveSheet.Cells(i, 6).Text = "Updated"
                    End If
                End If
            Next
            ' Using disposes the connection anyway; this Close only runs after every row is done.
            conn.Close()
        End Using
    End Sub
End Module
