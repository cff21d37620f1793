' Fills a spreadsheet with a key-assumptions report for the CC value in Main.CC, read from the NL
' table through three successive OleDb queries on one connection. Each query's records are written
' one spreadsheet row each under a bold heading, and the module counter Rowcnt carries the next
' free row from one section to the next. The first section splits comma lists of monthly
' percentages into 24 cells. The second section splits a packed days string into 24 cells in
' columns 12 to 35. The sheet is over-sized at the start and trimmed to the rows used at the end.
Imports System.Data.OleDb
Imports System.Math
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports FarPoint.Excel
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Printing

Partial Module Module1


    ''' <summary>
    ''' ss is late bound, so every member call is resolved at run time and it must expose an
    ''' ActiveSheet with Rows, Columns, Cells and ColumnHeader.
    ''' </summary>
    Public Sub KeyAssumptions(ByVal ss As Object)
        ' Rows are over-allocated so that writes never run past the sheet, and the final line
        ' trims the count to what was written.
        ss.ActiveSheet.Rows.Count = 2000
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(0).Width = 210
        ss.ActiveSheet.Columns(1).Width = 70
        ss.ActiveSheet.Columns(11).Width = 400
        ' Column 7 holds the raw Meth3 list and column 10 holds the packed days string, and both
        ' are shown expanded into the monthly columns instead.
        ss.ActiveSheet.SetColumnVisible(7, False)
        ss.ActiveSheet.SetColumnVisible(10, False)
        ss.ActiveSheet.Columns(1).CellType = txtcell
        ss.ActiveSheet.Columns(6).CellType = txtcell
        ss.ActiveSheet.Columns(7).CellType = pctcell
        pctcell.DecimalPlaces = 0
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        ' These limits let the day cells hold values of up to thirteen digits of either sign.
        dbct.MaximumValue = 9999999999999
        dbct.MinimumValue = -9999999999999

        Dim Balonly As Integer
        Using cn = New OleDbConnection(Main.strConnection)
            ' The twelve selected columns fix the indexes used below: 3 is Type, 4 Meth1, 5 PCENT,
            ' 6 Meth2, 7 Meth3, 8 and 9 the VAT and deferral assumptions, 10 days and 11 Notes.
            ' Order by Type keeps rows of one type together.
            SQL = "SELECT ACCTName,ACCT,CC,Type,Meth1,PCENT,Meth2,Meth3,Ass1 as [%VATABLE],Ass2 as [DefDays],Ddays + Cdays as [DaysbyMnth],Notes from NL " &
                    "where TYPE<>'BFA' and Type<>'BLO' and Meth1<>'ENTER' and Meth1<>'PYT/CHG' and Meth1<>'PYT/CHG' and CC like ? Order by Type;"
            cn.Open()
            Dim cmd As New OleDbCommand(SQL, cn)
            ' Appending "" turns a null Main.CC into an empty string, so the LIKE parameter always
            ' has a value.
            cmd.Parameters.AddWithValue("@CC", Main.CC & "")
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            Rowcnt = 0
            Balonly = 0
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Balance Sheet Key Assumptions"
            ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Rowcnt += 1
            ' With 12 fields this gives 36 columns, 0 to 35, which is exactly enough for the 24
            ' monthly cells that start at column 12 in both sections.
            ss.ActiveSheet.Columns.Count = reader.FieldCount + 24
            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, 0).Text = " "
            For i = 0 To reader.FieldCount - 1
                ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, i).Text = reader.GetName(i)
            Next
            If reader.HasRows Then
                Do While reader.Read()
                    For i = 0 To reader.FieldCount - 1
                        If Not IsDBNull(reader(i)) Then
                            ' The first non-null field of the first record whose Type does not
                            ' start with "B" inserts the P&L heading. Balonly then stays 1, so the
                            ' heading appears once and every later record is treated as P&L.
                            If Microsoft.VisualBasic.Left(reader(3), 1) <> "B" And Balonly = 0 Then
                                Balonly = 1
                                ss.ActiveSheet.Cells(Rowcnt, 0).Text = "P&L Account Key Assumptions"
                                ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                                Rowcnt += 1
                            End If
                            If i = 6 Then
                                ' A Meth2 of "0" is left blank rather than shown.
                                If reader(i) <> "0" Then
                                    ss.ActiveSheet.Cells(Rowcnt, i).Text = reader(i)
                                End If
                            ElseIf i = 7 Then
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = reader(i)
                                ' Only the listed percentage-style methods, or PCENT rows holding
                                ' a comma list, are expanded. The list needs at least 24 entries,
                                ' or strArray(j - 1) is out of range.
                                If reader(4) = "%ACCT" Or reader(4) = "%EMP" Or reader(4) = "%PBT" Or reader(4) = "FACTOR" Or (reader(5) = "True" And InStr(reader(i), ",") <> 0) Then
                                    Vartext = CStr(reader(i))
                                    If Vartext <> "0" Then
                                        Dim strArray() As String = Vartext.Split(",")
                                        ' Entry 1 goes to column 12 labelled CY1, and entry 13
                                        ' goes to column 24 labelled NY1. An entry of "25" becomes
                                        ' 0.25 in a percentage cell.
                                        For j As Integer = 1 To 12 ' write out 1 to 12
                                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, j + 11).Text = "CY" & j
                                            ss.ActiveSheet.Columns(j + 11).Width = 32
                                            ss.ActiveSheet.Cells(Rowcnt, j + 11).CellType = pctcell
                                            ss.ActiveSheet.Cells(Rowcnt, j + 11).Text = strArray(j - 1) / 100
                                        Next
                                        For j = 13 To 24
                                            ss.ActiveSheet.ColumnHeader.Cells(ss.ActiveSheet.ColumnHeader.RowCount - 1, j + 11).Text = "NY" & j - 12
                                            ss.ActiveSheet.Columns(j + 11).Width = 32
                                            ss.ActiveSheet.Cells(Rowcnt, j + 11).CellType = pctcell
                                            ss.ActiveSheet.Cells(Rowcnt, j + 11).Text = strArray(j - 1) / 100
                                        Next
                                    End If
                                End If
                            ElseIf Not ((i = 8 Or i = 9) And Balonly = 0 And reader(4) <> "FACTOR") Then
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = reader(i)
                            End If
                            ' For factoring rows, column 9 holds the maximum facility, so a cell
                            ' note explains it.
                            If reader(4) = "FACTOR" Then ss.ActiveSheet.Cells(Rowcnt, 9).Note = "This Cell gives Max facility. %'s is facility as a % of factorable debtors "
                        End If
                    Next
                    ' Rowcnt advances once per record, however many of its fields were null.
                    Rowcnt += 1
                Loop
            End If
            ' End of Balance Sheet Assumptions, start on Revenue and expnese Assumptions
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Accounts set as Days by month"
            ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Rowcnt += 1
            ' Here DaysbyMnth joins Ddays and Cdays with ";", so the parser below can detect and
            ' skip a zero Ddays value.
            SQL = "SELECT ACCTName,ACCT,CC,Type,Meth1,PCENT,Meth2,Meth3,Ass1 as [%VATABLE],Ass2 as [DefDays],Ddays + ';' + Cdays as [DaysbyMnth],Notes from NL " &
                    "where (Ddays<>'0' or Cdays<>'0') and left(TYPE,1)<>'B' and Meth1<>'PROVISION' and CC like ? Order by Type;"
            Dim cmd2 As New OleDbCommand(SQL, cn)
            cmd2.Parameters.AddWithValue("@CC", Main.CC & "")
            Dim reader2 As OleDbDataReader = cmd2.ExecuteReader()
            If Not reader2.HasRows Then
                ' An empty section still leaves a blank row before the next heading.
                Rowcnt += 1
            Else
                Do While reader2.Read()
                    For i = 0 To reader2.FieldCount - 1
                        If Not IsDBNull(reader2(i)) Then
                            If i = 6 Then
                                If reader2(i) <> "0" Then
                                    ss.ActiveSheet.Cells(Rowcnt, i).Text = reader2(i)
                                End If
                            ElseIf i = 10 Then
                                ' The raw string stays in hidden column 10, while 24
                                ' three-character slices go to columns 12 to 35. Mid gives short
                                ' or empty text once the string runs out.
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = reader2(i)
                                For j = 0 To 23
                                    ss.ActiveSheet.Cells(Rowcnt, j + 12).CellType = dbct
                                    ' Each month is three characters long, and month j starts at
                                    ' character 3j+1. For example, j = 2 reads characters 7 to 9
                                    ' into column 14. A leading "0;" (zero debtor days) is skipped first.
                                    ss.ActiveSheet.Cells(Rowcnt, j + 12).Text = Mid(CStr(reader2(i)), If(Microsoft.VisualBasic.Left(CStr(reader2(i)), 2) = "0;", 3, 1) + (3 * j), 3)
                                Next
                            Else
                                ss.ActiveSheet.Cells(Rowcnt, i).Text = reader2(i)

                            End If
                        End If
                    Next
                    Rowcnt += 1
                Loop
            End If
            ss.ActiveSheet.Cells(Rowcnt, 0).Text = "Other Accounts with Notes:"
            ss.ActiveSheet.Cells(Rowcnt, 0).Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
            Rowcnt += 1
            ' This section cannot repeat rows from the earlier ones: the first section excludes
            ' ENTER, and the second requires non-zero days.
            SQL = "SELECT ACCTName,ACCT,CC,Type,Meth1,PCENT,Meth2,Meth3,Ass1 as [%VATABLE],Ass2 as [DefDays],Ddays + ';' + Cdays as [DaysbyMnth],Notes from NL " &
                    "where (Ddays='0' and Cdays='0' and Meth1='ENTER') and Notes IS NOT NULL and CC Like ? Order by Type;"
            Dim cmd3 As New OleDbCommand(SQL, cn)
            cmd3.Parameters.AddWithValue("@CC", Main.CC & "")
            Dim reader3 As OleDbDataReader = cmd3.ExecuteReader()
            If Not reader3.HasRows Then
            Else
                Do While reader3.Read()
                    For i = 0 To reader3.FieldCount - 1
                        If Not IsDBNull(reader3(i)) Then
                            ' Every non-null field is copied as it stands, with no skipping or
                            ' expansion.
                            ss.ActiveSheet.Cells(Rowcnt, i).Text = reader3(i)
                        End If
                    Next
                    Rowcnt += 1
                Loop
            End If
        End Using
        ' Trims the 2000 pre-allocated rows to the rows written plus one.
        ss.ActiveSheet.Rows.Count = Rowcnt + 1
    End Sub

End Module
