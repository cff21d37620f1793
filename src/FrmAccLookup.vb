' Lists account rows from table NL in a four-column sheet, filtered by CCTemp, and hands the
' chosen account back to whichever form Fm1 names. On load, Fm1 and other shared values (the
' FrmNLAcct label, Meth, Type1, EnterDep) pick one query. The query's rows fill the sheet after
' zero, one or two fixed leading rows. ReturnData runs from the toolbar button or a double-click.
' It reads the active row's code and name and joins the codes of all ticked rows, then writes them
' into the target form. For some targets it also rewrites NL rows and asks FrmNLAcct to
' recalculate before the form closes.
Imports FarPoint.Win.Spread
Imports System.Data.OleDb
Imports FarPoint.Excel
Public Class FrmAccLookup
    ''' <summary>
    ''' Stays 0 until ReturnData meets the first ticked row and is then 1, so only later codes get a
    ''' leading comma.
    ''' </summary>
    Dim Cnt As Integer
    ''' <summary>
    ''' Set once in Load. Every query has one "?" for CC, except the FrmProcess query, which has a
    ''' second one.
    ''' </summary>
    Dim strSql As String
    ''' <summary>
    ''' Column 0 (code) of the active row when ReturnData runs; Vartext2 holds column 1 (name) of
    ''' that row.
    ''' </summary>
    Dim Vartext As String
    Dim Vartext2 As String
    ''' <summary>
    ''' Comma-joined codes of ticked rows, for example "4000,4100". It stays Nothing when no row is
    ''' ticked.
    ''' </summary>
    Dim Var1 As String
    ''' <summary>
    ''' Next free sheet row while filling. After the loop it equals the number of rows used and
    ''' becomes the row count.
    ''' </summary>
    Dim Rowcnt As Integer

    ''' <summary>
    ''' Column 3 uses the checkbox type, whose cell text reads "True" when ticked; ReturnData tests
    ''' for exactly that text.
    ''' </summary>
    Private ReadOnly chkbx As New FarPoint.Win.Spread.CellType.CheckBoxCellType()
    Private ReadOnly txt As New FarPoint.Win.Spread.CellType.TextCellType()

    ''' <summary>
    ''' OleDb binds "?" markers by position and ignores the names, so values must come in the same
    ''' order as the markers in the SQL. Clearing first lets one command be reused across several
    ''' statements without leftover values, and Nothing is sent as an empty string.
    ''' </summary>
    Private Shared Sub SetParams(cmd As OleDbCommand, ParamArray values() As String)
        cmd.Parameters.Clear()
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next
    End Sub

    Private Sub FrmAccLookup_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The sheet is sized generously first and trimmed to the filled rows at the end of Load.
        ss.ActiveSheet.Rows.Count = 10000
        ss.ActiveSheet.Columns.Count = 4
        ss.ActiveSheet.Columns(0).CellType = txt
        ss.ActiveSheet.Columns(3).CellType = chkbx
        ss.ActiveSheet.ColumnHeader.Cells(0, 0).Text = "ACCT"
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = "ACCTName"
        ss.ActiveSheet.ColumnHeader.Cells(0, 2).Text = "CC"
        ss.ActiveSheet.ColumnHeader.Cells(0, 3).Text = "Select:"
        ' The Select column is hidden by default. It is shown only for FrmNLAcct, FrmNLAcct2, and
        ' FrmFAMatrix1 when EnterDep is True.
        ss.ActiveSheet.SetColumnVisible(3, False)
        ss.ActiveSheet.Columns(0).Width = 90
        ss.ActiveSheet.Columns(1).Width = 250
        ss.ActiveSheet.Columns(3).Width = 50

        If Fm1 = "FrmNLAcct" Or Fm1 = "FrmNLAcct2" Then
            ss.ActiveSheet.SetColumnVisible(3, True)
            ' For the FrmNLAcct forms, the text of FrmNLAcct's label picks the filter. These
            ' queries put TYPE, not CC, in the third column under the "CC" header.
            If FrmNLAcct.ToolStripLabel5.Text = "%SALES" Then
                strSql = "SELECT ACCT,ACCTName,Type from NL WHERE CC = ? and left(TYPE,3)<>'STA' and left(TYPE,3)='INC' order by ACCT;"
            Else
                If FrmNLAcct.ToolStripLabel5.Text = "%EMP" Then
                    strSql = "SELECT ACCT,ACCTName,Type from NL WHERE CC = ? and left(TYPE,3)<>'STA' and METH1='EMPLOY' order by ACCT;"
                Else
                    If FrmNLAcct.ToolStripLabel5.Text = "QTYPRICE" Then
                        strSql = "SELECT ACCT,ACCTName,Type from NL WHERE CC = ? and left(TYPE,3)='STA' order by ACCT;"
                    Else
                        ' FACTOR lists BSL types plus the single account 1SLF. Otherwise every
                        ' type not starting with E, P or Q is listed, except 1DEP.
                        If Meth = "FACTOR" Then
                            strSql = "SELECT ACCT,ACCTName,Type from NL WHERE CC = ? and (Left(TYPE,3)='BSL' or ACCT='1SLF') order by ACCT;"
                        Else
                            strSql = "SELECT ACCT,ACCTName,Type from NL WHERE CC = ? and Left(TYPE,1)<>'E' and Left(TYPE,1)<>'P' and Left(TYPE,1)<>'Q' and ACCT<>'1DEP' order by ACCT;"
                        End If
                    End If
                End If
            End If
        Else
            If Fm1 = "FrmProcess" Then
                ' The column named by Dept is placed into the SQL text itself, and its value is
                ' compared with the second parameter, Acc.
                strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and " & Dept & " = ? and (left(TYPE,3) = 'COS' or left(TYPE,2) = 'OV') order by ACCT;"
            Else
                If Fm1 = "FrmFAMatrix" Then
                    strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='BDE' order by ACCT;"
                Else
                    If Fm1 = "FrmFAMatrix1" Then
                        If EnterDep = True Then
                            ss.ActiveSheet.SetColumnVisible(3, True)
                        End If
                        strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and (TYPE='DEP') order by ACCT;"
                    Else
                        If Fm1 = "FrmFAAcct3" Then
                            strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='BDE' order by ACCT;"
                        Else
                            If Fm1 = "FrmFAAcct4" Then
                                strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and (TYPE='DEP') order by ACCT;"
                            Else
                                ' The PL and BS branches mirror each other (BLO/INT, BTA/TAX,
                                ' DIV/BDI). Only rows whose CCName is '0' appear, and ReturnData
                                ' uses '0' to mean "not paired".
                                If Fm1 = "FrmNLAcctPL" Then
                                    If Type1 = "BLO" Then
                                        strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='INT' and CCName='0' order by ACCT;"
                                    Else
                                        If Type1 = "BTA" Then
                                            strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='TAX' and CCName='0' order by ACCT;"
                                        Else
                                            strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='DIV' and CCName='0' order by ACCT;"
                                        End If
                                    End If
                                Else
                                    If Fm1 = "FrmNLAcctBS" Then
                                        If Type1 = "INT" Then
                                            strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='BLO' and CCName='0' order by ACCT;"
                                        Else
                                            If Type1 = "TAX" Then
                                                strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='BTA' and CCName='0' order by ACCT;"
                                            Else
                                                If Type1 = "DIV" Then
                                                    strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and left(TYPE,3)='BDI' and CCName='0' order by ACCT;"
                                                Else
                                                    strSql = "SELECT ACCT,ACCTName,CC from NL WHERE CC = ? and (left(TYPE,3)='BST' or left(TYPE,3)='BSL' or left(TYPE,3)='BWC' or left(TYPE,3)='BWD') and CCName='0' and Meth1='ENTER' order by ACCT;"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If


        Using ocn As New OleDbConnection(strConnection)
            ocn.Open()
            Dim cmd As New OleDbCommand(strSql, ocn)
            If Fm1 = "FrmProcess" Then
                ' The values follow the marker order: CC first, then the Dept column.
                SetParams(cmd, CCTemp, Acc)
            Else
                SetParams(cmd, CCTemp)
            End If
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            ' These forms get a "None" entry with code 0 in row 0, so choosing it sends back "0".
            ' Data always starts at row 1 unless the block below moves it.
            If Fm1 = "FrmFAMatrix" Or Fm1 = "FrmFAMatrix1" Or Fm1 = "FrmFAMatrix2" Or Fm1 = "FrmNLAcctPL" Or Fm1 = "FrmNLAcctBS" Or Fm1 = "FrmNLAcctCOS" Then
                ss.ActiveSheet.Cells(0, 0).Text = 0
                ss.ActiveSheet.Cells(0, 1).Text = "None"
            End If
            If Fm1 = "FrmProcess" Then
                ' FrmProcess also gets a "None" row, but its code cell is left blank.
                ss.ActiveSheet.Cells(0, 1).Text = "None"
                ss.ActiveSheet.Cells(0, 2).Text = CCTemp
            End If
            Rowcnt = 1
            ' Rows 0 and 1 are overwritten with the %SALES and %EMP entries, so query rows start
            ' at row 2.
            If Fm1 = "FrmNLAcct" And (Meth = "%ACCT" Or FrmNLAcct.CheckBox5.Checked = True) Then
                ss.ActiveSheet.Cells(0, 0).Text = "%SALES"
                ss.ActiveSheet.Cells(0, 1).Text = "Use % of Sales"
                ss.ActiveSheet.Cells(0, 2).Text = CCTemp
                ss.ActiveSheet.Cells(1, 0).Text = "%EMP"
                ss.ActiveSheet.Cells(1, 1).Text = "Use % of Employment"
                ss.ActiveSheet.Cells(1, 2).Text = CCTemp
                Rowcnt = 2
            End If
            Do While reader.Read
                For i As Integer = 0 To reader.FieldCount - 1
                    ' Fields are copied by position, so each query's three selected columns land
                    ' in sheet columns 0–2. Example: three matches starting at row 1 fill rows 1–3
                    ' and leave Rowcnt at 4.
                    ss.ActiveSheet.Cells(Rowcnt, i).Text = reader(i)
                Next
                Rowcnt += 1
            Loop
        End Using
        ss.ActiveSheet.Rows.Count = Rowcnt


    End Sub
    ''' <summary>
    ''' Vartext always comes from the active row, whether or not it is ticked. Var1 comes only from
    ''' the ticked rows.
    ''' </summary>
    Public Sub ReturnData()
        Var1 = Nothing
        Cnt = 0
        Vartext = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 0).Text
        Vartext2 = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text
        ' Scans every row; this works because Load trimmed the row count to the filled rows.
        For I As Integer = 0 To ss.ActiveSheet.Rows.Count - 1
            If ss.ActiveSheet.Cells(I, 3).Text = "True" Then
                If Cnt = 0 Then
                    Var1 += ss.ActiveSheet.Cells(I, 0).Text
                Else
                    Var1 += "," & ss.ActiveSheet.Cells(I, 0).Text
                End If
                Cnt = 1
            End If
        Next
        If Fm1 = "FrmNLAcct" Then
            ' The joined codes are stored in Meth2 of the NL table named with VER, for account
            ' Acc. Then FrmNLAcct refills either the percentage lines or the quantity-price lines,
            ' depending on Meth.
            FrmNLAcct.ToolStripTextBox2.Text = Var1
            Using ocn As New OleDbConnection(strConnection)
                ocn.Open()
                Dim cmdcc2 As New OleDbCommand
                cmdcc2.Connection = ocn
                cmdcc2.CommandText = "Update NL" & VER & " Set Meth2=? where ACCT=? and CC like ?"
                ' Order matches the markers: Meth2 value, ACCT, CC.
                SetParams(cmdcc2, Var1, Acc, CCTemp)
                cmdcc2.ExecuteNonQuery()
            End Using
            If Meth <> "QTYPRICE" Then
                FrmNLAcct.Fill_LinePCent1and2()
            Else
                FrmNLAcct.Fill_Line1and2()
            End If
        ElseIf Fm1 = "FrmNLAcct2" Then
            ' FrmNLAcct2 only fills the text box and refreshes; nothing is written to the
            ' database.
            FrmNLAcct.ToolStripTextBox4.Text = Var1
            FrmNLAcct.Fill_Line1and2()
        ElseIf Fm1 = "FrmProcess" Then
            ' The code goes into whichever cell is active on FrmProcess.
            FrmProcess.ss.ActiveSheet.Cells(FrmProcess.ss.ActiveSheet.ActiveRow.Index, FrmProcess.ss.ActiveSheet.ActiveColumn.Index).Text = Vartext
        ElseIf Fm1 = "FrmFAMatrix" Then
            FrmFAMatrix.ss.ActiveSheet.Cells(FrmFAMatrix.ss.ActiveSheet.ActiveRow.Index, 3).Text = Vartext
        ElseIf Fm1 = "FrmFAMatrix1" Then
            ' Mirrors Load: without EnterDep there are no ticks, so the active row's code is used.
            ' With EnterDep, the ticked list is used.
            If EnterDep = False Then
                FrmFAMatrix.ss.ActiveSheet.Cells(FrmFAMatrix.ss.ActiveSheet.ActiveRow.Index, 4).Text = Vartext
            Else
                FrmFAMatrix.ss.ActiveSheet.Cells(FrmFAMatrix.ss.ActiveSheet.ActiveRow.Index, 4).Text = Var1
            End If
        ElseIf Fm1 = "FrmFAAcct3" Then
            FrmFAAcct.ToolStripTextBox3.Text = Vartext
            FrmFAAcct.ToolStripLabel4.Text = Vartext2
        ElseIf Fm1 = "FrmFAAcct4" Then
            FrmFAAcct.ToolStripTextBox4.Text = Vartext
            FrmFAAcct.ToolStripLabel5.Text = Vartext2
        ElseIf Fm1 = "FrmNLAcctPL" Then
            FrmNLAcct.ToolStripTextBox4.Text = Vartext
            Using ocm As New OleDbConnection(strConnection)
                ocm.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = ocm
                ' The link to the previous account is undone only when the choice differs from it and
                ' the previous one is not 1INT. Its Meth1 and CCName are reset, and its forecasts are
                ' zeroed.
                If Accorig <> "1INT" And Vartext <> Accorig Then
                    cmd.CommandText = "UPDATE NL SET Meth1='ENTER',CCName='0' where ACCT = ? and CC = ?;"
                    SetParams(cmd, Accorig, CCTemp)
                    cmd.ExecuteNonQuery()
                    ' Current-year forecasts are cleared only for months after Period. If Period
                    ' is 12, this loop does not run.
                    For i = Period + 1 To 12
                        ' The column name is built from the month, for example 5 gives CYFCT_5.
                        cmd.CommandText = "UPDATE NL SET CYFCT_" & i & " = 0 where ACCT = ? and CC = ?;"
                        SetParams(cmd, Accorig, CCTemp)
                        cmd.ExecuteNonQuery()
                    Next
                    ' All twelve months of the other forecast sets are cleared for the previous
                    ' account.
                    For i As Integer = 1 To 12
                        cmd.CommandText = "UPDATE NL SET NYFCT_" & i & " = 0,FYFCT_" & i & " = 0,FCT4_" & i & " = 0,FCT5_" & i & " = 0,FCT6_" & i & " = 0 where ACCT = ? and CC = ?;"
                        SetParams(cmd, Accorig, CCTemp)
                        cmd.ExecuteNonQuery()
                    Next
                End If
                ' 1INT gets no back-link to Acc.
                If Vartext <> "1INT" Then
                    cmd.CommandText = "Update NL Set CCName=? where ACCT=? and CC like ?"
                    SetParams(cmd, Acc, Vartext, CCTemp)
                    cmd.ExecuteNonQuery()
                End If
                cmd.CommandText = "Update NL Set CCName=? where ACCT=? and CC like ?"
                ' Choosing the "None" row stores "0" here, which marks Acc as unpaired again.
                SetParams(cmd, Vartext, Acc, CCTemp)
                cmd.ExecuteNonQuery()
                ' For any Meth other than LOAN, both partners switch to PYT/CHG, except those
                ' already PROVISION or %PBT.
                If Meth <> "LOAN" Then
                    cmd.CommandText = "UPDATE NL SET Meth1='PYT/CHG' where ACCT = ? and CC = ? and Meth1 <> 'PROVISION' and Meth1 <> '%PBT';"
                    SetParams(cmd, Vartext, CCTemp)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE NL SET Meth1='PYT/CHG' where ACCT = ? and CC = ?  and Meth1 <> 'PROVISION' and Meth1 <> '%PBT';"
                    SetParams(cmd, Acc, CCTemp)
                    cmd.ExecuteNonQuery()
                End If
            End Using
            If Vartext <> "0" Then
                Accbs = Vartext
                FrmNLAcct.Line6and7()
            End If
        ElseIf Fm1 = "FrmNLAcctBS" Then
            ' Same pairing as PL, except that the previous account is always reset, no forecasts
            ' are cleared, and PYT/CHG is applied regardless of Meth.
            FrmNLAcct.ToolStripTextBox4.Text = Vartext
            Using ocm As New OleDbConnection(strConnection)
                ocm.Open()
                Dim cmd As New OleDbCommand
                cmd.Connection = ocm
                cmd.CommandText = "UPDATE NL SET Meth1='ENTER',CCName='0' where ACCT = ? and CC = ?;"
                SetParams(cmd, Accorig, CCTemp)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL Set CCName=? where ACCT=? and CC like ?"
                SetParams(cmd, Vartext, Acc, CCTemp)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Update NL Set CCName=? where ACCT=? and CC like ?"
                SetParams(cmd, Acc, Vartext, CCTemp)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE NL SET Meth1='PYT/CHG' where ACCT = ? and CC = ? and Meth1 <> 'PROVISION' and Meth1 <> '%PBT';"
                SetParams(cmd, Vartext, CCTemp)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE NL SET Meth1='PYT/CHG' where ACCT = ? and CC = ? and Meth1 <> 'PROVISION' and Meth1 <> '%PBT';"
                SetParams(cmd, Acc, CCTemp)
                cmd.ExecuteNonQuery()
            End Using
            If Vartext <> "0" Then
                Accbs = Vartext
                FrmNLAcct.Line6and7()
            End If
        End If
        ' The form closes whatever Fm1 is, including names that match no branch.
        Me.Close()
    End Sub
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        ReturnData()
    End Sub

    ''' <summary>
    ''' Uses the sheet's active row rather than the clicked cell passed in e.
    ''' </summary>
    Private Sub SS_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles ss.CellDoubleClick
        ReturnData()
    End Sub
End Class
