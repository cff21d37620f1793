Imports System.Data.OleDb

Partial Module Module1


    ''' <summary>
    ''' Refreshes the figures in a report sheet whose row 0 names a data column for each sheet
    ''' column and whose row 1 can mark a column with a version ("V" plus suffix). Data rows start
    ''' at sheet row 4: column 0 holds a row code, columns 1 to 4 hold account, master value, type
    ''' code and CC pattern, and column 6 receives a status. A first pass walks the columns from 8
    ''' and builds BuildStr, one Sum expression per column. For versioned columns it fills each
    ''' I/INEG row from the NL table with that suffix. A second pass over the rows fills every other
    ''' column from the base NL tables by row code, writing "Updated" or "Fail".
    ''' </summary>
    Public Sub RefreshRpt2(ByVal ss As Object)

        Dim MasVal, Cntdry, ColText, BuildStr, CntRow, InitType As String

        ' Integer compared with Nothing means compared with 0, so an empty sheet also gets 100. A
        ' count of 30 stays 30 and 250 is cut to 100; rows are capped at 500 the same way.
        Dim NumCols As Integer = If(ss.ActiveSheet.Columns.Count > 100  _
         Or ss.ActiveSheet.Columns.Count = Nothing, 100, ss.ActiveSheet.Columns.Count)

        Dim NumRows As Integer = If(ss.ActiveSheet.Rows.Count > 500  _
         Or ss.ActiveSheet.Rows.Count = Nothing, 500, ss.ActiveSheet.Rows.Count)

        Dim InitCC, BuildStr1, ColVer As String
        ' The header text in this cell is placed straight into the SQL as a column name for
        ' master-value lookups, and MasCtl2 likewise for type-code lookups.
        Dim MasCtl1 As String = ss.ActiveSheet.Cells(0, 2).Text 'Changed to accounts in ver 6.13
        Dim MasCtl2 As String = ss.ActiveSheet.Cells(0, 3).Text

        ' Every fetched figure is divided by this count; a blank cell gives 1, so values are
        ' written unchanged.
        Dim InvCnt As Integer
        If ss.ActiveSheet.Cells(1, 3).Text = Nothing Then
            InvCnt = 1
        Else
            InvCnt = ss.ActiveSheet.Cells(1, 3).Text
        End If


        ' Runs before the column loop, which reads CYFCTYTD, LYACTTOT and similar expression
        ' variables that are declared outside this method.
        Call YTD()

        CntRow = Nothing
        BuildStr = Nothing

        Dim Periods1, InvTyp As String
        Dim NC1 As Integer

        ' BuildStr is cumulative: when column i is handled it holds one Sum for each column from 8
        ' to i, in column order. The full string built here is reused by the whole second pass.
        For i = 8 To NumCols - 1
            ColText = ss.ActiveSheet.Cells(0, i).Text
            ColVer = ss.ActiveSheet.Cells(1, i).Text

            ' PER keys use the current Period number, so with Period=4 "CYFCT_PER" adds
            ' ",Sum(CYFCT_4)". QTR keys add three fixed months, e.g. QTR2 sums months 4 to 6.
            If ColText = "CYFCT_PER" Then
                BuildStr = BuildStr & ",Sum(CYFCT_" & Period & ")"
            ElseIf ColText = "CYFCT_YTD" Then
                BuildStr = BuildStr & ",Sum(" & CYFCTYTD & ")"
            ElseIf ColText = "CYFCT_TOT" Then
                BuildStr = BuildStr & ",Sum(" & CYFCTTOT & ")"
            ElseIf ColText = "CYBUD_PER" Then
                BuildStr = BuildStr & ",Sum(CYBUD_" & Period & ")"
            ElseIf ColText = "CYBUD_YTD" Then
                BuildStr = BuildStr & ",Sum(" & CYBUDYTD & ")"
            ElseIf ColText = "CYBUD_TOT" Then
                BuildStr = BuildStr & ",Sum(" & CYBUDTOT & ")"
            ElseIf ColText = "CYBUD2_PER" Then
                BuildStr = BuildStr & ",Sum(CYBUD2_" & Period & ")"
            ElseIf ColText = "CYBUD2_YTD" Then
                BuildStr = BuildStr & ",Sum(" & CYBUD2YTD & ")"
            ElseIf ColText = "CYBUD2_TOT" Then
                BuildStr = BuildStr & ",Sum(" & CYBUD2TOT & ")"
            ElseIf ColText = "NYFCT_TOT" Then
                BuildStr = BuildStr & ",Sum(" & NYFCTTOT & ")"
            ElseIf ColText = "FYFCT_TOT" Then
                BuildStr = BuildStr & ",Sum(" & FYFCTTOT & ")"
            ElseIf ColText = "FCT4_TOT" Then
                BuildStr = BuildStr & ",Sum(" & FCT4TOT & ")"
            ElseIf ColText = "FCT5_TOT" Then
                BuildStr = BuildStr & ",Sum(" & FCT5TOT & ")"
            ElseIf ColText = "FCT6_TOT" Then
                BuildStr = BuildStr & ",Sum(" & FCT6TOT & ")"
            ElseIf ColText = "LYACT_PER" Then
                BuildStr = BuildStr & ",Sum(LYACT_" & Period & ")"
            ElseIf ColText = "LYACT_YTD" Then
                BuildStr = BuildStr & ",Sum(" & LYACTYTD & ")"
            ElseIf ColText = "LYACT_TOT" Then
                BuildStr = BuildStr & ",Sum(" & LYACTTOT & ")"
            ElseIf ColText = "PYACT_TOT" Then
                BuildStr = BuildStr & ",Sum(" & PYACTTOT & ")"
            ElseIf ColText = "CYFCT_QTR1" Then
                BuildStr = BuildStr & ",Sum(CYFCT_1+CYFCT_2+CYFCT_3)"
            ElseIf ColText = "CYFCT_QTR2" Then
                BuildStr = BuildStr & ",Sum(CYFCT_4+CYFCT_5+CYFCT_6)"
            ElseIf ColText = "CYFCT_QTR3" Then
                BuildStr = BuildStr & ",Sum(CYFCT_7+CYFCT_8+CYFCT_9)"
            ElseIf ColText = "CYFCT_QTR4" Then
                BuildStr = BuildStr & ",Sum(CYFCT_10+CYFCT_11+CYFCT_12)"
            ElseIf ColText = "CYBUD_QTR1" Then
                BuildStr = BuildStr & ",Sum(CYBUD_1+CYBUD_2+CYBUD_3)"
            ElseIf ColText = "CYBUD_QTR2" Then
                BuildStr = BuildStr & ",Sum(CYBUD_4+CYBUD_5+CYBUD_6)"
            ElseIf ColText = "CYBUD_QTR3" Then
                BuildStr = BuildStr & ",Sum(CYBUD_7+CYBUD_8+CYBUD_9)"
            ElseIf ColText = "CYBUD_QTR4" Then
                BuildStr = BuildStr & ",Sum(CYBUD_10+CYBUD_11+CYBUD_12)"
            ElseIf ColText = "CYBUD2_QTR1" Then
                BuildStr = BuildStr & ",Sum(CYBUD2_1+CYBUD2_2+CYBUD2_3)"
            ElseIf ColText = "CYBUD2_QTR2" Then
                BuildStr = BuildStr & ",Sum(CYBUD2_4+CYBUD2_5+CYBUD2_6)"
            ElseIf ColText = "CYBUD2_QTR3" Then
                BuildStr = BuildStr & ",Sum(CYBUD2_7+CYBUD2_8+CYBUD2_9)"
            ElseIf ColText = "CYBUD2_QTR4" Then
                BuildStr = BuildStr & ",Sum(CYBUD2_10+CYBUD2_11+CYBUD2_12)"
            ElseIf ColText = "F1" Or ColText = "Import" Or Left(ColText, 6) = "ACCTGP" Or ColText = "ACCT" Or ColText = "CC" Or ColText = "TYPE" Or IsDBNull(ColText) Or ColText = Nothing Then
                BuildStr = BuildStr & ",Sum(Curr)"
            Else
                BuildStr = BuildStr & ",Sum(" & ColText & ")"
            End If

            If Left(ColVer, 1) = "V" Then

                CntRow = CntRow & ",Sum(Curr)"

                ' Each row gets its own connection, opened and disposed inside the Using block.
                For k As Integer = 1 To NumRows

                    Vartext = ss.ActiveSheet.Cells(k + 3, 0).Text

                    ' Only plain import rows are fetched per version; "I" keeps the stored sign
                    ' and "INEG" flips it.
                    If Vartext = "I" Or Vartext = "INEG" Then
                        ' Single quotes are doubled so the cell text can sit inside a quoted SQL
                        ' literal.
                        InitType = Replace(ss.ActiveSheet.Cells(k + 3, 1).Text, "'", "''")
                        MasVal = Replace(ss.ActiveSheet.Cells(k + 3, 2).Text, "'", "''")
                        Cntdry = Replace(ss.ActiveSheet.Cells(k + 3, 3).Text, "'", "''")
                        InitCC = Replace(ss.ActiveSheet.Cells(k + 3, 4).Text, "'", "''")

                        ' Lookup precedence: an account in column 1 wins, then a master value in
                        ' column 2, otherwise the first three letters of TYPE are matched against
                        ' column 3.
                        If InitType <> Nothing Then
                            BuildStr1 = "Select Distinct ACCT " & BuildStr & " from NL" & Replace(ColVer, "V", "") & " where ACCT = '" & InitType & "' and CC like '" & InitCC & "' group by ACCT;"
                        ElseIf MasVal <> Nothing Then
                            BuildStr1 = "Select Distinct " & MasCtl1 & " " & BuildStr & " from NL" & Replace(ColVer, "V", "") & " where " & MasCtl1 & " = '" & MasVal & "' and CC like '" & InitCC & "' group by " & MasCtl1 & ";"
                        Else
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & Replace(ColVer, "V", "") & " where left(TYPE,3) = '" & Cntdry & "' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        End If
                        Using conn = New OleDbConnection(strConnection)
                            conn.Open()
                            Dim comm As OleDbCommand = New OleDbCommand(BuildStr1, conn)
                            Dim dr As OleDbDataReader = comm.ExecuteReader()
                            ' No matching record marks the row "Fail" and writes 0 only in this
                            ' versioned column.
                            If dr.HasRows = False Then
                                ss.ActiveSheet.Cells(k + 3, 6).text = "Fail"
                                ss.ActiveSheet.Cells(k + 3, i).text = 0
                            Else
                                Do While dr.Read()
                                    ss.ActiveSheet.Cells(k + 3, 6).text = " "
                                    If Vartext = "I" Then
                                        ' Field 0 is the group key and field n is the nth Sum, so
                                        ' column i reads field i-7: column 10 reads field 3, the
                                        ' Sum for column 10.
                                        ss.ActiveSheet.Cells(k + 3, i).text = dr(i - 7) / InvCnt
                                    Else
                                        ss.ActiveSheet.Cells(k + 3, i).text = -(dr(i - 7)) / InvCnt
                                    End If
                                Loop
                            End If
                        End Using
                    End If
                Next k

            Else

                CntRow = CntRow & BuildStr

            End If

        Next i

        Dim MasCtl3 As String = ss.ActiveSheet.Cells(2, 2).Text

        ' One connection serves every row of the second pass, so each reader is closed before the
        ' next row's command runs on it.
        Using conn = New OleDbConnection(strConnection)
            conn.Open()

            ' Stops at NumRows-4 so that k+3 stays inside the sheet rows counted above.
            For k As Integer = 1 To NumRows - 4

                Vartext = ss.ActiveSheet.Cells(k + 3, 0).Text

                If Vartext = "I" Or Vartext = "INEG" Then

                    InitType = Replace(ss.ActiveSheet.Cells(k + 3, 1).Text, "'", "''")
                    MasVal = Replace(ss.ActiveSheet.Cells(k + 3, 2).Text, "'", "''")
                    Cntdry = Replace(ss.ActiveSheet.Cells(k + 3, 3).Text, "'", "''")
                    InitCC = Replace(ss.ActiveSheet.Cells(k + 3, 4).Text, "'", "''")

                    If InitType <> Nothing Then
                        ' An account lookup reads the base NL table, while the branches below read
                        ' the table suffixed with VER.
                        BuildStr1 = "Select Distinct ACCT " & BuildStr & " from NL where ACCT = '" & InitType & "' and CC like '" & InitCC & "' group by ACCT;"
                    ElseIf Cntdry <> Nothing And MasCtl2 = "TYPE" Then
                        If Cntdry = "COSEMP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (Meth1 = 'EMPLOY') and left(TYPE,3) = 'COS' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "PAYENIC" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = 'BPT' and (Meth1 = '%EMP' or Meth1 = 'EMPTAX') and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "OVE" Then
                            ' OVE and OVHP group by Curr, so several currencies can return several
                            ' records; the read loop below writes each in turn and the last one
                            ' stays.
                            BuildStr1 = "Select Distinct Curr " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'OVE' and CC like '" & InitCC & "') or (left(TYPE,3) = 'OVH' and Meth1 = 'EMPLOY' and CC like '" & InitCC & "')  or (left(TYPE,3) = 'XCT' and Meth1 = 'EMPLOY' and CC like '" & InitCC & "') group by Curr;"
                        ElseIf Cntdry = "OVH" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = 'OVH' and Meth1<>'EMPLOY' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "XCT" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = 'XCT' and Meth1<>'EMPLOY' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "OVHA" Then
                            BuildStr1 = "Select Distinct Curr " & BuildStr & " from NL" & VER & " where left(TYPE,3) = '" & Left(Cntdry, 3) & "' and Meth1='ACCRUE' and left(TYPE,3)<>'INC' and CC like '" & InitCC & "' group by Curr;"
                        ElseIf Cntdry = "COSP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'COS') and (Meth1='PROVISION') and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "OVHP" Then
                            BuildStr1 = "Select Distinct Curr " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'OVH' or left(TYPE,3) = 'XCT') and (Meth1='PROVISION') and CC like '" & InitCC & "' group by Curr;"
                        ElseIf Cntdry = "INCP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = '" & Left(Cntdry, 3) & "' and Meth1='PROVISION') and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "INTC" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = '" & Left(Cntdry, 3) & "' and (CC like '" & InitCC & "' and CCname<>'0') or (CC like '" & InitCC & "' and ACCT='1INT') group by left(TYPE,3);"
                        ElseIf Cntdry = "BLOC" Then 'Find Type with loan IF THERE IS COD FAILURE CHECK
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = '" & Left(Cntdry, 3) & "' and CC like '" & InitCC & "' and Meth1='LOAN' group by left(TYPE,3);"
                        ElseIf Cntdry = "INCP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = '" & Left(Cntdry, 3) & "' and (Meth1='PREPAY' or Meth1='ACCRUE') and left(TYPE,3)='INC' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "BWDF" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'BWD' or left(TYPE,3) = 'BWC') and Meth1='FACTOR' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "BSTP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'BST') and CCname<>'0' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "BSLP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'BSL') and CCname<>'0' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "BWCP" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where (left(TYPE,3) = 'BWC' or left(TYPE,3) = 'BWD') and CCname<>'0' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Cntdry = "SALESWIP" Then
                            BuildStr1 = "Select Distinct SalesWIP " & BuildStr & " from NL" & VER & " where SalesWIP = -1 and CC like '" & InitCC & "' group by SalesWIP;"
                        ElseIf Cntdry = "INTERCO" Then
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where Meth1='INTERCO' and CC like '" & InitCC & "' group by left(TYPE,3);"
                        ElseIf Len(Cntdry) = 1 Then
                            BuildStr1 = "Select Distinct left(TYPE,1) " & BuildStr & " from NL" & VER & " where left(TYPE,1) = '" & Left(Cntdry, 1) & "' " & DeptFilter & " and CC like '" & InitCC & "' group by left(TYPE,1);"
                        Else
                            BuildStr1 = "Select Distinct left(TYPE,3) " & BuildStr & " from NL" & VER & " where left(TYPE,3) = '" & Left(Cntdry, 3) & "' " & DeptFilter & " and CC like '" & InitCC & "' group by left(TYPE,3);"
                        End If
                    ElseIf MasVal <> Nothing And Cntdry = Nothing Then
                        ' Master value only: exact match on the MasCtl1 column.
                        BuildStr1 = "Select Distinct " & MasCtl1 & " " & BuildStr & " from NL" & VER & " where " & MasCtl1 & " = '" & MasVal & "' and CC like '" & InitCC & "' group by " & MasCtl1 & ";"
                    ElseIf MasVal = Nothing And Cntdry <> Nothing Then
                        ' Type code only with a non-TYPE MasCtl2: LIKE is used, so the code can
                        ' carry wildcards.
                        BuildStr1 = "Select Distinct " & MasCtl2 & " " & BuildStr & " from NL" & VER & " where " & MasCtl2 & " like '" & Cntdry & "' and CC like '" & InitCC & "' group by " & MasCtl2 & ";"
                    Else
                        ' Reached when both values are present, or both are blank, in which case
                        ' both columns are compared with empty strings.
                        BuildStr1 = "Select Distinct " & MasCtl1 & " " & BuildStr & " from NL" & VER & " where " & MasCtl1 & " = '" & MasVal & "' and " & MasCtl2 & " = '" & Cntdry & "' and CC like '" & InitCC & "' group by " & MasCtl1 & ";"
                    End If

                    Dim comm As OleDbCommand = New OleDbCommand(BuildStr1, conn)
                    Dim dr As OleDbDataReader = comm.ExecuteReader()

                    If dr.HasRows = False Then
                        ' Zeros every column from 8 to NumCols-1, versioned ones included, before
                        ' flagging the row.
                        For j As Integer = 1 To NumCols - 8
                            ss.ActiveSheet.Cells(k + 3, j + 7).Text = 0
                        Next
                        ss.ActiveSheet.Cells(k + 3, 6).text = "Fail"
                    End If

                    Do While dr.Read()
                        For j As Integer = 1 To NumCols - 8
                            Vartext1 = ss.ActiveSheet.Cells(0, j + 7).Text
                            ' Columns with a version in row 1 were filled by the first pass and
                            ' are left alone here, as are columns with no header.
                            If Vartext1 <> Nothing And ss.ActiveSheet.Cells(1, j + 7).Text = Nothing Then
                                If Vartext = "I" Then
                                    ' The final BuildStr holds one Sum per column from 8 on, so
                                    ' field j belongs to column j+7: j=3 fills column 10.
                                    ss.ActiveSheet.Cells(k + 3, j + 7).Text = dr(j) / InvCnt
                                Else
                                    ss.ActiveSheet.Cells(k + 3, j + 7).Text = -(dr(j)) / InvCnt
                                End If
                            End If
                        Next
                        ss.ActiveSheet.Cells(k + 3, 6).text = "Updated"
                    Loop
                    dr.Close()

                ElseIf Vartext = "IADD" Or Vartext = "IDIS" Then 'Add or subtract from account function


                    InitType = Replace(ss.ActiveSheet.Cells(k + 3, 1).Text, "'", "''")
                    InitCC = Replace(ss.ActiveSheet.Cells(k + 3, 4).Text, "'", "''")
                    ' Inv1 to Inv6 are comma-separated value lists; Inv1 serves IADD rows and Inv2
                    ' serves IDIS rows.
                    BuildStr1 = "Select ACCT,Inv1,Inv2,Inv3,Inv4,Inv5,Inv6,ACCTName from NL where ACCT = '" & InitType & "' and CC like '" & InitCC & "';"

                    Dim comm As OleDbCommand = New OleDbCommand(BuildStr1, conn)
                    Dim dr As OleDbDataReader = comm.ExecuteReader()

                    If dr.HasRows = False Then
                        ss.ActiveSheet.Cells(k + 3, 6).Text = "Fail"
                    Else

                        Do While dr.Read()

                            If Vartext = "IADD" Then
                                ' Vartext is reused to hold the chosen list, replacing the row
                                ' code.
                                Vartext = dr(1)
                            Else
                                Vartext = dr(2)
                            End If

                            ' Entries are laid out in blocks of twelve: CYFCT 0-11, NYFCT 12-23,
                            ' FYFCT 24-35, FCT4 36-47, FCT5 48-59, FCT6 60-71, so the list needs
                            ' enough entries for the blocks its columns read.
                            Dim StrAr() As String = Vartext.Split(",")

                            ' Cell index i-1 makes this walk sheet columns 6 to NumCols-1.
                            For i = 7 To NumCols
                                ColText = ss.ActiveSheet.Cells(0, i - 1).Text
                                ' A PER column reads the current period in its block: with
                                ' Period=3, "NYFCT_PER" gives index 3+11=14.
                                If Right(ColText, 3) = "PER" Then
                                    If Left(ColText, 6) = "CYFCT_" Then
                                        NC1 = Period - 1
                                    ElseIf Left(ColText, 6) = "NYFCT_" Then
                                        NC1 = Period + 11
                                    ElseIf Left(ColText, 6) = "FYFCT_" Then
                                        NC1 = Period + 23
                                    ElseIf Left(ColText, 5) = "FCT4_" Then
                                        NC1 = Period + 35
                                    ElseIf Left(ColText, 5) = "FCT5_" Then
                                        NC1 = Period + 47
                                    ElseIf Left(ColText, 5) = "FCT6_" Then
                                        NC1 = Period + 59
                                    Else
                                        NC1 = 999
                                    End If
                                    ' AndAlso keeps StrAr from being indexed with 999; an empty
                                    ' entry is written as 0.
                                    If NC1 <> 999 AndAlso StrAr(NC1) = Nothing Then
                                        StrAr(NC1) = 0
                                    End If
                                    If NC1 <> 999 Then ss.ActiveSheet.Cells(k + 3, i - 1).Text = StrAr(NC1)
                                ElseIf Right(ColText, 3) = "YTD" Then
                                    ' YTD columns are not written for these rows.
                                    NC1 = 999
                                ElseIf Right(ColText, 3) = "TOT" Then
                                    ' A TOT column adds the twelve entries of its block, each
                                    ' passed through Int; CYFCT_TOT adds entries 0 to 11.
                                    If Left(ColText, 6) = "CYFCT_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(0)) + Int(StrAr(1)) + Int(StrAr(2)) + Int(StrAr(3)) + Int(StrAr(4)) + Int(StrAr(5)) + Int(StrAr(6)) + Int(StrAr(7)) + Int(StrAr(8)) + Int(StrAr(9)) + Int(StrAr(10)) + Int(StrAr(11))
                                    ElseIf Left(ColText, 6) = "NYFCT_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(12)) + Int(StrAr(13)) + Int(StrAr(14)) + Int(StrAr(15)) + Int(StrAr(16)) + Int(StrAr(17)) + Int(StrAr(18)) + Int(StrAr(19)) + Int(StrAr(20)) + Int(StrAr(21)) + Int(StrAr(22)) + Int(StrAr(23))
                                    ElseIf Left(ColText, 6) = "FYFCT_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(24)) + Int(StrAr(25)) + Int(StrAr(26)) + Int(StrAr(27)) + Int(StrAr(28)) + Int(StrAr(29)) + Int(StrAr(30)) + Int(StrAr(31)) + Int(StrAr(32)) + Int(StrAr(33)) + Int(StrAr(34)) + Int(StrAr(35))
                                    ElseIf Left(ColText, 5) = "FCT4_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(36)) + Int(StrAr(37)) + Int(StrAr(38)) + Int(StrAr(39)) + Int(StrAr(40)) + Int(StrAr(41)) + Int(StrAr(42)) + Int(StrAr(43)) + Int(StrAr(44)) + Int(StrAr(45)) + Int(StrAr(46)) + Int(StrAr(47))
                                    ElseIf Left(ColText, 5) = "FCT5_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(48)) + Int(StrAr(49)) + Int(StrAr(50)) + Int(StrAr(51)) + Int(StrAr(52)) + Int(StrAr(53)) + Int(StrAr(54)) + Int(StrAr(55)) + Int(StrAr(56)) + Int(StrAr(57)) + Int(StrAr(58)) + Int(StrAr(59))
                                    ElseIf Left(ColText, 5) = "FCT6_" Then
                                        ss.ActiveSheet.Cells(k + 3, i - 1).Text = Int(StrAr(60)) + Int(StrAr(61)) + Int(StrAr(62)) + Int(StrAr(63)) + Int(StrAr(64)) + Int(StrAr(65)) + Int(StrAr(66)) + Int(StrAr(67)) + Int(StrAr(68)) + Int(StrAr(69)) + Int(StrAr(70)) + Int(StrAr(71))
                                    End If
                                Else
                                    If Left(ColText, 6) = "CYFCT_" Then
                                        ' The month number follows the prefix: "CYFCT_05" reads
                                        ' "05", giving index 4, and "NYFCT_10" gives 10+11=21. The
                                        ' shorter FCT4_ to FCT6_ prefixes read from character 6.
                                        NC1 = Int(Mid(ColText, 7, 2)) - 1
                                    ElseIf Left(ColText, 6) = "NYFCT_" Then
                                        NC1 = Int(Mid(ColText, 7, 2)) + 11
                                    ElseIf Left(ColText, 6) = "FYFCT_" Then
                                        NC1 = Int(Mid(ColText, 7, 2)) + 23
                                    ElseIf Left(ColText, 5) = "FCT4_" Then
                                        NC1 = Int(Mid(ColText, 6, 2)) + 35
                                    ElseIf Left(ColText, 5) = "FCT5_" Then
                                        NC1 = Int(Mid(ColText, 6, 2)) + 47
                                    ElseIf Left(ColText, 5) = "FCT6_" Then
                                        NC1 = Int(Mid(ColText, 6, 2)) + 59
                                    Else
                                        ' Headers with no known prefix get 999 and their cells are
                                        ' left unchanged.
                                        NC1 = 999
                                    End If
                                    If NC1 <> 999 Then ss.ActiveSheet.Cells(k + 3, i - 1).Text = StrAr(NC1)
                                End If
                            Next

                            ss.ActiveSheet.Cells(k + 3, 6).Text = "Updated"

                        Loop

                    End If
                    dr.Close()

                ElseIf Vartext = "IPER" Then

                    ' IPER rows need no query: each column whose header ends in a digit is filled
                    ' with its Periods entry.
                    For i = 7 To NumCols

                        ColText = ss.ActiveSheet.Cells(0, i - 1).Text
                        ' Default used when a header ends in a digit but has none of the prefixes
                        ' below, so such a column shows Periods(1).
                        Periods1 = Periods(1)

                        If IsNumeric(Right(ColText, 1)) = True Then
                            If Left(ColText, 6) = "CYFCT_" Then
                                NC1 = Int(Mid(ColText, 7, 2))
                                ' Periods is indexed from 1 with blocks of twelve: "FYFCT_02"
                                ' reads Periods(26).
                                Periods1 = Periods(NC1)
                            ElseIf Left(ColText, 6) = "NYFCT_" Then
                                NC1 = Int(Mid(ColText, 7, 2))
                                Periods1 = Periods(NC1 + 12)
                            ElseIf Left(ColText, 6) = "FYFCT_" Then
                                NC1 = Int(Mid(ColText, 7, 2))
                                Periods1 = Periods(NC1 + 24)
                            ElseIf Left(ColText, 5) = "FCT4_" Then
                                NC1 = Int(Mid(ColText, 6, 2))
                                Periods1 = Periods(NC1 + 36)
                            ElseIf Left(ColText, 5) = "FCT5_" Then
                                NC1 = Int(Mid(ColText, 6, 2))
                                Periods1 = Periods(NC1 + 48)
                            ElseIf Left(ColText, 5) = "FCT6_" Then
                                NC1 = Int(Mid(ColText, 6, 2))
                                Periods1 = Periods(NC1 + 60)
                            End If

                            ss.ActiveSheet.Cells(k + 3, i - 1).Text = Periods1
                        End If

                    Next

                    ss.ActiveSheet.Cells(k + 3, 6).Text = "Updated"


                ElseIf Vartext = "IINV" Then

                    InitType = Replace(ss.ActiveSheet.Cells(k + 3, 1).Text, "'", "''")
                    Cntdry = ss.ActiveSheet.Cells(k + 3, 3).Text
                    InitCC = Replace(ss.ActiveSheet.Cells(k + 3, 4).Text, "'", "''")

                    ' Ctr1 holds the value written into the current column once all records for it
                    ' have been read.
                    Dim Ctr1 As Integer

                    For i = 7 To NumCols
                        ColText = ss.ActiveSheet.Cells(0, i - 1).Text
                        InvTyp = "INV1"

                        ' And binds tighter than Or, so the first test is "starts with F but not
                        ' FYFCT or FCT". Columns caught by any test, such as PER/YTD/TOT, budget,
                        ' LY/PY and key columns, fall into the empty branch and are skipped.
                        If Left(ColText, 1) = "F" And Left(ColText, 5) <> "FYFCT" And Left(ColText, 3) <> "FCT" Or Right(ColText, 3) = "PER" Or Right(ColText, 3) = "YTD" Or Right(ColText, 3) = "TOT" Or Left(ColText, 3) = "CYB" Or Left(ColText, 2) = "LY" Or Left(ColText, 2) = "PY" _
                            Or ColText = "Import" Or Left(ColText, 6) = "ACCTGP" Or ColText = "ACCT" Or ColText = "CC" Or ColText = "TYPE" Or ColText = "" Or ColText = Nothing Then

                        Else

                            ' Each forecast prefix picks its own Inv column and a zero-based month
                            ' index: "FCT4_07" reads INV4 at index 6.
                            If Left(ColText, 6) = "CYFCT_" Then
                                InvTyp = "INV1"
                                NC1 = Int(Mid(ColText, 7, 2)) - 1
                            ElseIf Left(ColText, 6) = "NYFCT_" Then
                                InvTyp = "INV2"
                                NC1 = Int(Mid(ColText, 7, 2)) - 1
                            ElseIf Left(ColText, 6) = "FYFCT_" Then
                                InvTyp = "INV3"
                                NC1 = Int(Mid(ColText, 7, 2)) - 1
                            ElseIf Left(ColText, 5) = "FCT4_" Then
                                InvTyp = "INV4"
                                NC1 = Int(Mid(ColText, 6, 2)) - 1
                            ElseIf Left(ColText, 5) = "FCT5_" Then
                                InvTyp = "INV5"
                                NC1 = Int(Mid(ColText, 6, 2)) - 1
                            ElseIf Left(ColText, 5) = "FCT6_" Then
                                InvTyp = "INV6"
                                NC1 = Int(Mid(ColText, 6, 2)) - 1
                            End If

                            ' DRAWDOWN ignores the row's account and reads every INT record with
                            ' Meth1 'PYT/CHG' in the CC range; other codes read the row's own
                            ' account.
                            If Cntdry = "DRAWDOWN" Then
                                BuildStr1 = "Select ACCT, CC, " & InvTyp & " from NL where TYPE = 'INT' and Meth1 = 'PYT/CHG' and CC like '" & InitCC & "';"
                            Else
                                BuildStr1 = "Select ACCT, CC, " & InvTyp & " from NL where ACCT = '" & InitType & "' and CC like '" & InitCC & "';"
                            End If

                            Dim comm As OleDbCommand = New OleDbCommand(BuildStr1, conn)
                            Dim dr As OleDbDataReader = comm.ExecuteReader()

                            ' No record marks "Fail" and writes 0 in this column only; the loop
                            ' goes on with the next column.
                            If dr.HasRows = False Then
                                ss.ActiveSheet.Cells(k + 3, 6).Text = "Fail"
                                ss.ActiveSheet.Cells(k + 3, i - 1).Text = 0
                            Else
                                Ctr1 = 0
                                Do While dr.Read()
                                    Dim NYFCTInv As String = If(IsDBNull(dr(2)), "", dr(2).ToString())
                                    Dim DDArr As Object = Split(NYFCTInv, ",")
                                    ss.ActiveSheet.Cells(k + 3, 6).Text = "Updated"
                                    If Cntdry = "DRAWDOWN" Then
                                        ' AndAlso stops DDArr from being indexed when the list is
                                        ' "0" or empty. Only negative month values are added:
                                        ' records holding -50, 20 and -30 give -80.
                                        If NYFCTInv <> "0" And NYFCTInv <> Nothing AndAlso Int(DDArr(NC1)) < 0 Then
                                            Ctr1 = Ctr1 + Int(DDArr(NC1))
                                        End If
                                    ElseIf NYFCTInv <> "0" And NYFCTInv <> Nothing Then
                                        ' Outside DRAWDOWN each record replaces Ctr1, so with
                                        ' several matching records the last one is written.
                                        Ctr1 = Int(DDArr(NC1))
                                    Else
                                        Ctr1 = 0
                                    End If
                                Loop
                                ss.ActiveSheet.Cells(k + 3, i - 1).Text = Ctr1
                            End If
                            dr.Close()

                        End If

                    Next


                ElseIf Vartext = "IDAYS" Then

                    InitType = Replace(ss.ActiveSheet.Cells(k + 3, 1).Text, "'", "''")
                    InitCC = Replace(ss.ActiveSheet.Cells(k + 3, 4).Text, "'", "''")
                    ' IDAYS rows read the account's ASS2 value and put it in the status column,
                    ' not in a data column.
                    BuildStr1 = "Select ACCT, CC, ASS2 from NL where ACCT = '" & InitType & "' and CC like '" & InitCC & "';"

                    Dim comm As OleDbCommand = New OleDbCommand(BuildStr1, conn)
                    Dim dr As OleDbDataReader = comm.ExecuteReader()

                    If dr.HasRows = False Then
                        ss.ActiveSheet.Cells(k + 3, 6).Text = "Fail"
                    Else
                        Do While dr.Read()
                            ' Both values of Rptsect write the same ASS2 value into column 6.
                            If Rptsect = "Openxls" Then
                                ss.ActiveSheet.Cells(k + 3, 6).Text = dr(2)
                            Else
                                ss.ActiveSheet.Cells(k + 3, 6).Text = dr(2)
                            End If
                        Loop
                    End If
                    dr.Close()

                End If
            Next k
        End Using

    End Sub


End Module
