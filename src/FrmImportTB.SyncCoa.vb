' Brings the chart of accounts (the NL table) into line with an Excel sheet, and records each
' added or orphaned account as a row in the on-form spreadsheet ss. InitSync first checks the file
' for a Sect column and then calls DeleteOrphans. It then reads each row of NLTemp and either
' inserts it into NL or updates the matching NL row, after which it optionally calls IMPAcctgp1
' and IMPSect and finishes with four tidy-up calls. The procedures share the form-level fields
' SQL, Cnt, dt, da, Rowcnt and Vartext, so Cnt and Rowcnt carry state from one step to the next.
Imports System.Data.OleDb
Partial Public Class FrmImportTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TBorNL is spliced into SQL as a table name and also compared as text. Both "TB" and
    ''' "[Sheet1$]" select the short column set without ACCTGP1 to ACCTGP4; any other value selects
    ''' the long one.
    ''' </summary>
    Sub InitSync(ByVal TBorNL As Object)
        If ToolStripTextBox1.Text = "" Then
            MsgBox("Please Choose File using 'Get File'")
            Exit Sub
        End If
        ' Sect and Gtyp are only read on the insert path when Cnt = 1, and both are reassigned
        ' there before use.
        Dim Sect As String = "0"
        Dim Gtyp As String = "0"
        ' Check excel file for a Sect column
        Dim strCN As String
        ' The same connection string is rebuilt in IMPSect, so a change to the provider or the
        ' extended properties must be made in both places.
        strCN = "PROVIDER=" & Provider & ";DATA SOURCE=" & ToolStripTextBox1.Text & ";Extended Properties=Excel 12.0;"
        Dim dtconExcel As New OleDbConnection(strCN)
        dtconExcel.Open()
        ' Cnt acts as a flag for the rest of the sync: 1 means the sheet has no Sect column, 0
        ' means it has one. Every later column index depends on it.
        Cnt = 0
        SQL = "Select TOP 1 * from  " & TBorNL & ";"
        da = New OleDbDataAdapter(SQL, dtconExcel)
        ' Fill appends to whatever dt already holds. The table is therefore replaced with a new
        ' DataTable straight after the check, so the next caller starts empty.
        da.Fill(dt)
        If dt.Columns.IndexOf("Sect") = -1 Then
            Cnt = 1
        End If
        dt = New DataTable
        dtconExcel.Close()

        ' This runs before the CoA connection below is opened, and the reader that follows then
        ' takes its rows from NLTemp.
        Call DeleteOrphans(TBorNL)

        Using dtconCoA As New OleDbConnection(strConnection)
            dtconCoA.Open()
            Dim comCoA As New OleDbCommand
            comCoA.Connection = dtconCoA

            ' The four SELECTs fix the reader's column positions. Without Sect, index 5 to 8 are
            ' ACCTGP1 to ACCTGP4. With Sect, Sect is index 5 and ACCTGP1 to ACCTGP4 move to 6 to
            ' 9. This is why the two update branches below read the same fields one index apart.
            If Cnt = 1 Then
                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                    SQL = "Select ACCT,ACCTName,CC,ACCTGP0,TYPE from NLTemp;"
                Else
                    SQL = "Select ACCT,ACCTName,CC,ACCTGP0,TYPE,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4 from NLTemp;"
                End If
            Else
                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                    SQL = "Select ACCT,ACCTName,CC,ACCTGP0,TYPE,Sect from NLTemp;"
                Else
                    SQL = "Select ACCT,ACCTName,CC,ACCTGP0,TYPE,Sect,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4 from NLTemp;"
                End If
            End If
            Dim comSYNC As New OleDbCommand(SQL, dtconCoA)
            Dim drSYNC As OleDbDataReader
            drSYNC = comSYNC.ExecuteReader
            If drSYNC.HasRows Then
                While drSYNC.Read
                    ' Appending "" turns a DBNull ACCT into an empty string, so rows with a blank
                    ' account code are skipped entirely.
                    If Not drSYNC(0) & "" = "" Then
                        ' CC is bound to a LIKE pattern, so a CC value with no wildcard characters
                        ' behaves as an exact match, and any wildcard characters it does contain
                        ' are matched as a pattern.
                        SQL = "SELECT ACCT FROM NL where ACCT=? and CC like ?"
                        Dim comFilt00 As New OleDbCommand(SQL, dtconCoA)
                        comFilt00.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                        comFilt00.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                        Dim drFilt00 As OleDbDataReader
                        drFilt00 = comFilt00.ExecuteReader
                        ' No NL row for this ACCT and CC, so the account is inserted. Otherwise
                        ' the existing row is updated in the branch further down.
                        If Not drFilt00.HasRows Then
                            If Cnt = 1 Then
                                ' With no Sect column, ACCTGP0 defaults to "Other Creditors" when
                                ' blank and TYPE defaults to "BWC".
                                If drSYNC(3) & "" = "" Then
                                    Sect = "Other Creditors"
                                Else
                                    Sect = drSYNC(3)
                                End If
                                If drSYNC(4) & "" = "" Then
                                    Gtyp = "BWC"
                                Else
                                    Gtyp = drSYNC(4)
                                End If
                                ' Sect is derived from TYPE. Exact codes INC, DEP, XCT, INT, TAX
                                ' and DIV map to fixed names, and the prefixes CO and OV match on
                                ' the first two letters. For example, TYPE "COS2" gives Left =
                                ' "CO" and so "Cost of Sales", while an unlisted code such as
                                ' "BWC" gives "0".
                                If drSYNC(4) = "INC" Then
                                    Vartext = "Sales"
                                ElseIf Strings.Left(drSYNC(4), 2) = "CO" Then
                                    Vartext = "Cost of Sales"
                                ElseIf Strings.Left(drSYNC(4), 2) = "OV" Then
                                    Vartext = "Overheads"
                                ElseIf drSYNC(4) = "DEP" Then
                                    Vartext = "Depreciation"
                                ElseIf drSYNC(4) = "XCT" Then
                                    Vartext = "Exceptionals"
                                ElseIf drSYNC(4) = "INT" Then
                                    Vartext = "Interest"
                                ElseIf drSYNC(4) = "TAX" Then
                                    Vartext = "Corporation Tax"
                                ElseIf drSYNC(4) = "DIV" Then
                                    Vartext = "Dividends"
                                Else
                                    Vartext = "0"
                                End If

                                ' record changes
                                Rowcnt += 1
                                With ss.ActiveSheet
                                    .Cells(Rowcnt, 0).Text = drSYNC(0)
                                    .Cells(Rowcnt, 1).Text = drSYNC(1)
                                    .Cells(Rowcnt, 2).Text = drSYNC(2)
                                    .Cells(Rowcnt, 3).Text = drSYNC(4)
                                    .Cells(Rowcnt, 4).Text = drSYNC(3)
                                    .Cells(Rowcnt, 6).Text = "Account Added"
                                End With
                                ' Note the swap: the local Sect (the ACCTGP0 value or its default)
                                ' fills the ACCTGP0 column, and Vartext fills the Sect column.
                                ' ACCTGP is always inserted as '999'.
                                comCoA.CommandText = "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP,ACCTGP0,Sect) " & "VALUES(?,?,?,?,'999',?,?);"
                                comCoA.Parameters.Clear()
                                comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                comCoA.Parameters.AddWithValue("@TYPE", Gtyp)
                                ' Apostrophes are stripped from the account name, which is then
                                ' cut to the first fs characters.
                                comCoA.Parameters.AddWithValue("@ACCTName", Strings.Left(Replace(drSYNC(1), "'", ""), fs))
                                comCoA.Parameters.AddWithValue("@ACCTGP0", Sect)
                                comCoA.Parameters.AddWithValue("@Sect", Vartext)
                                comCoA.ExecuteNonQuery()
                            Else
                                'record changes
                                Rowcnt += 1
                                With ss.ActiveSheet
                                    .Cells(Rowcnt, 0).Text = drSYNC(0)
                                    .Cells(Rowcnt, 1).Text = drSYNC(1)
                                    .Cells(Rowcnt, 2).Text = drSYNC(2)
                                    .Cells(Rowcnt, 3).Text = drSYNC(4)
                                    .Cells(Rowcnt, 4).Text = drSYNC(3)
                                    .Cells(Rowcnt, 6).Text = "Account Added"
                                End With
                                comCoA.CommandText = "INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP,ACCTGP0,Sect) " & "VALUES(?,?,?,?,'999',?,?);"
                                comCoA.Parameters.Clear()
                                comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                comCoA.Parameters.AddWithValue("@TYPE", drSYNC(4).ToString())
                                comCoA.Parameters.AddWithValue("@ACCTName", Strings.Left(Replace(drSYNC(1), "'", ""), fs))
                                comCoA.Parameters.AddWithValue("@ACCTGP0", drSYNC(3).ToString())
                                comCoA.Parameters.AddWithValue("@Sect", drSYNC(5).ToString())
                                comCoA.ExecuteNonQuery()
                            End If
                        Else
                            ' For an existing account, the short TB layout only refreshes name,
                            ' ACCTGP0 and TYPE. The long layout either refreshes ACCTGP1 to
                            ' ACCTGP4 alone (CheckBox7 ticked) or every field.
                            If Cnt = 1 Then
                                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                                    comCoA.CommandText = "UPDATE NL Set ACCTName = ?,ACCTGP0 = ?,TYPE = ? where ACCT=? and CC like ?;"
                                    comCoA.Parameters.Clear()
                                    comCoA.Parameters.AddWithValue("@ACCTName", Trim(Replace(drSYNC(1), "'", "")))
                                    comCoA.Parameters.AddWithValue("@ACCTGP0", Trim(drSYNC(3)))
                                    comCoA.Parameters.AddWithValue("@TYPE", Trim(drSYNC(4)))
                                    comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                    comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                    comCoA.ExecuteNonQuery()
                                Else
                                    If CheckBox7.Checked Then
                                        comCoA.CommandText = "UPDATE NL Set ACCTGP1 = ?,ACCTGP2 = ?,ACCTGP3 = ?,ACCTGP4 = ? where ACCT=? and CC like ?;"
                                        comCoA.Parameters.Clear()
                                        comCoA.Parameters.AddWithValue("@ACCTGP1", Trim(drSYNC(5)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP2", Trim(drSYNC(6)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP3", Trim(drSYNC(7)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP4", Trim(drSYNC(8)))
                                        comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                        comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                        comCoA.ExecuteNonQuery()
                                    Else
                                        comCoA.CommandText = "UPDATE NL Set ACCTName = ?,ACCTGP0 = ?,TYPE = ?,ACCTGP1 = ?,ACCTGP2 = ?,ACCTGP3 = ?,ACCTGP4 = ? where ACCT=? and CC like ?;"
                                        comCoA.Parameters.Clear()
                                        comCoA.Parameters.AddWithValue("@ACCTName", Trim(Replace(drSYNC(1), "'", "")))
                                        comCoA.Parameters.AddWithValue("@ACCTGP0", Trim(drSYNC(3)))
                                        comCoA.Parameters.AddWithValue("@TYPE", Trim(drSYNC(4)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP1", Trim(drSYNC(5)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP2", Trim(drSYNC(6)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP3", Trim(drSYNC(7)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP4", Trim(drSYNC(8)))
                                        comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                        comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                        comCoA.ExecuteNonQuery()
                                    End If
                                End If
                            Else
                                ' Same choices as the no-Sect branch, but Sect is also written and
                                ' ACCTGP1 to ACCTGP4 are read from indexes 6 to 9.
                                If TBorNL = "TB" Or TBorNL = "[Sheet1$]" Then
                                    comCoA.CommandText = "UPDATE NL Set ACCTName = ?,ACCTGP0 = ?,TYPE = ?,Sect = ? where ACCT=? and CC like ?;"
                                    comCoA.Parameters.Clear()
                                    comCoA.Parameters.AddWithValue("@ACCTName", Trim(Replace(drSYNC(1), "'", "")))
                                    comCoA.Parameters.AddWithValue("@ACCTGP0", Trim(drSYNC(3)))
                                    comCoA.Parameters.AddWithValue("@TYPE", Trim(drSYNC(4)))
                                    comCoA.Parameters.AddWithValue("@Sect", Trim(drSYNC(5)))
                                    comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                    comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                    comCoA.ExecuteNonQuery()
                                Else
                                    If CheckBox7.Checked Then
                                        comCoA.CommandText = "UPDATE NL Set ACCTGP1 = ?,ACCTGP2 = ?,ACCTGP3 = ?,ACCTGP4 = ? where ACCT=? and CC like ?;"
                                        comCoA.Parameters.Clear()
                                        comCoA.Parameters.AddWithValue("@ACCTGP1", Trim(drSYNC(6)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP2", Trim(drSYNC(7)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP3", Trim(drSYNC(8)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP4", Trim(drSYNC(9)))
                                        comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                        comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                        comCoA.ExecuteNonQuery()
                                    Else
                                        comCoA.CommandText = "UPDATE NL Set ACCTName = ?,ACCTGP0 = ?,TYPE = ?,Sect = ?,ACCTGP1 = ?,ACCTGP2 = ?,ACCTGP3 = ?,ACCTGP4 = ? where ACCT=? and CC like ?;"
                                        comCoA.Parameters.Clear()
                                        comCoA.Parameters.AddWithValue("@ACCTName", Trim(Replace(drSYNC(1), "'", "")))
                                        comCoA.Parameters.AddWithValue("@ACCTGP0", Trim(drSYNC(3)))
                                        comCoA.Parameters.AddWithValue("@TYPE", Trim(drSYNC(4)))
                                        comCoA.Parameters.AddWithValue("@Sect", Trim(drSYNC(5)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP1", Trim(drSYNC(6)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP2", Trim(drSYNC(7)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP3", Trim(drSYNC(8)))
                                        comCoA.Parameters.AddWithValue("@ACCTGP4", Trim(drSYNC(9)))
                                        comCoA.Parameters.AddWithValue("@ACCT", Trim(drSYNC(0)))
                                        comCoA.Parameters.AddWithValue("@CC", drSYNC(2).ToString())
                                        comCoA.ExecuteNonQuery()
                                    End If
                                End If
                            End If
                        End If
                        ' The lookup reader is closed at the end of every row, so each pass opens
                        ' a fresh one for its own ExecuteReader.
                        drFilt00.Close()
                    End If
                End While
            End If
            ' Rows 0 to Rowcnt hold content, so the count is Rowcnt + 1. With two accounts added
            ' after an empty sheet, for example, Rowcnt is 2 and the sheet is sized to 3 rows.
            ss.ActiveSheet.RowCount = Rowcnt + 1

            'Import Acctgp1-4 relationships
            If CheckBox4.Checked Then
                Call IMPAcctgp1()
            End If

            ' Add Sections to Layout, from a sheet that has a Sect column (Cnt = 0)
            If CheckBox5.Checked AndAlso Cnt = 0 Then
                Call IMPSect(TBorNL)
            End If

            dtconCoA.Close()
        End Using
        ' These four run after the CoA connection has been released, in this order, on the data as
        ' it stands after the inserts and updates above.
        Call CheckSystemAcc()
        Call CheckMainTypes()
        Call RemoveBlanks()
        Call UpdateSort()

        MsgBox("The Accounts in COA have been sync'd with your spreadsheet")
    End Sub

    ''' <summary>
    ''' Adds a Layout row for each Sect name from the sheet that Layout does not yet hold, skipping
    ''' balance-sheet-style types.
    ''' </summary>
    Sub IMPSect(ByVal TBorNL As Object)
        Dim Sect As String
        Dim strCN As String
        strCN = "PROVIDER=" & Provider & ";DATA SOURCE=" & ToolStripTextBox1.Text & ";Extended Properties=Excel 12.0;"
        Using dtconExcel As New OleDbConnection(strCN)
            dtconExcel.Open()
            Using dtconCoA As New OleDbConnection(strConnection)
                dtconCoA.Open()
                Dim comCoA As New OleDbCommand
                comCoA.Connection = dtconCoA

                ' Rows whose TYPE starts with B or E, or equals STA, are excluded. Every remaining
                ' distinct Sect and TYPE pair is checked against Layout.
                SQL = "SELECT Distinctrow Sect,TYPE FROM " & TBorNL & " where Left(TYPE,1)<>'B' and Left(TYPE,1)<>'E' and TYPE<>'STA' Group by Sect,Type ;"
                ' This starting value is overwritten in the loop before any insert uses it.
                Sect = "Operating Profit"
                Dim comExcel As New OleDbCommand(SQL, dtconExcel)
                Dim drExcel As OleDbDataReader
                drExcel = comExcel.ExecuteReader
                If drExcel.HasRows Then
                    While drExcel.Read
                        SQL = "SELECT ACCTGP FROM Layout where ACCTGP=?;"
                        Dim comFilt00 As New OleDbCommand(SQL, dtconCoA)
                        ' The lookup sees rows inserted earlier in this same loop. A Sect read a
                        ' second time under another TYPE is found and not inserted again, so the
                        ' TYPE from the first pair read wins.
                        comFilt00.Parameters.AddWithValue("@ACCTGP", Trim(drExcel(0)))
                        Dim drFilt00 As OleDbDataReader
                        drFilt00 = comFilt00.ExecuteReader
                        If drFilt00.HasRows Then

                        Else
                            ' nTotal is "Gross Profit" for INC sections and "Operating Profit" for
                            ' everything else. For example, Sect "Sales" with TYPE "INC" that is
                            ' absent from Layout inserts ('999', 'INC', 'Sales', 'Gross Profit',
                            ' '-1').
                            If drExcel(1) = "INC" Then
                                Sect = "Gross Profit"
                            Else
                                Sect = "Operating Profit"
                            End If
                            comCoA.CommandText = "INSERT INTO Layout (Ref,TYPE,ACCTGP,nTotal,ShowSectTot) " & "VALUES('999',?,?,?,'-1');"
                            comCoA.Parameters.Clear()
                            comCoA.Parameters.AddWithValue("@TYPE", drExcel(1).ToString())
                            comCoA.Parameters.AddWithValue("@ACCTGP", drExcel(0).ToString())
                            comCoA.Parameters.AddWithValue("@nTotal", Sect)
                            comCoA.ExecuteNonQuery()
                        End If
                        drFilt00.Close()
                    End While
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds NLTEMP from the TB sheet, then deletes every NL account for the chosen CC that no
    ''' longer appears in that sheet, logging each deletion to ss.
    ''' </summary>
    Public Sub DeleteOrphansOld() Handles ToolStripButton6.Click
        Using dtconCoA As New OleDbConnection(strConnection)
            dtconCoA.Open()
            Dim comCoA As New OleDbCommand
            comCoA.Connection = dtconCoA
            ' Drop table NLTEMP
            comCoA.CommandText = "DROP TABLE NLTEMP;"
            ' SELECT INTO fails when the target table already exists, so the drop has to run
            ' first. The existence check stops it failing on a first run.
            If DoesTableExist("NLTEMP") Then comCoA.ExecuteNonQuery()
            ' create new NLTemp from the spreadsheet
            comCoA.CommandText = "SELECT TB.ACCT, TB.CC, TB.TYPE, TB.ACCTName, TB.ACCTGP0 INTO NLTEMP FROM TB IN '" & ToolStripTextBox1.Text & "' 'EXCEL 5.0;'"
            comCoA.ExecuteNonQuery()

            ' The LEFT JOIN on both CC and ACCT leaves NLTemp.ACCT null only for NL rows missing
            ' from the sheet. The SYSACC text is spliced in as a further condition, and the CC
            ' filter comes from the toolbar combo as a LIKE pattern.
            SQL = "SELECT NL.ACCT, NL.ACCTName, NL.CC, NL.TYPE, NL.ACCTGP0, NLTemp.ACCT FROM NL LEFT JOIN NLTemp ON (NL.CC = NLTemp.CC) AND (NL.ACCT = NLTemp.ACCT) WHERE (((NLTemp.ACCT) Is Null)) and " & SYSACC & " and NL.CC like  ?"

            Dim comDelete As New OleDbCommand(SQL, dtconCoA)
            comDelete.Parameters.AddWithValue("@CC", ToolStripComboBox1.Text)
            Dim drDelete As OleDbDataReader
            drDelete = comDelete.ExecuteReader
            If Not drDelete.HasRows Then
            Else
                ' Rowcnt is raised once before the loop and again after each row written. It
                ' therefore ends one past the last orphan logged, unlike InitSync, which raises it
                ' before each write.
                Rowcnt += 1
                While drDelete.Read
                    ' FieldCount - 2 stops before the last column, NLTemp.ACCT, which is always
                    ' null in these rows. The five NL fields fill cells 0 to 4.
                    For i = 0 To drDelete.FieldCount - 2
                        ss.ActiveSheet.Cells(Rowcnt, i).Text = drDelete(i) & ""
                    Next
                    ss.ActiveSheet.Cells(Rowcnt, 5).Text = "Orphaned Acct Deleted"
                    Rowcnt += 1
                    ' This removes only the NL row with this ACCT and the CC of the row just read.
                    comCoA.CommandText = "Delete FROM [NL] WHERE ACCT = ? and CC = ?"
                    comCoA.Parameters.Clear()
                    comCoA.Parameters.AddWithValue("@ACCT", drDelete(0).ToString())
                    ' CC is taken from index 2 of the reader, because the SELECT puts ACCTName at
                    ' index 1.
                    comCoA.Parameters.AddWithValue("@CC", drDelete(2).ToString())
                    comCoA.ExecuteNonQuery()
                End While
            End If
        End Using
    End Sub
End Class
