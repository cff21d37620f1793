Imports FarPoint.Win.Spread
Imports System.Data.Sql

Public Class FrmImportDims
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the global CC value while Button1 runs the import and recalculation, so it can be put
    ''' back afterwards.
    ''' </summary>
    Dim CCOrig As String
    Dim CCCrit As String
    ''' <summary>
    ''' Shared query text. Scrolling sets it to the CC query that ToolStripButton3 refills from, and
    ''' DimQuickImp assigns its own queries to the same field.
    ''' </summary>
    Dim SQL As String
    ''' <summary>
    ''' Rows loaded by Scrolling or ToolStripButton3. The navigation buttons index into it with n.
    ''' </summary>
    Dim dt As DataTable
    Dim da As System.Data.OleDb.OleDbDataAdapter
    Dim vartext As String
    Dim row As DataRow
    ''' <summary>
    ''' Zero-based index of the CC row shown in the boxes. The navigation buttons keep it between 0
    ''' and dt.Rows.Count - 1.
    ''' </summary>
    Dim n As Integer
    Dim Nmyserver As String
    Dim Ndbase As String
    Dim Nuserid As String
    Dim Npwd As String
    Dim NCompany As String
    Dim Ncategory As String
    ''' <summary>
    ''' Next free row in ss.ActiveSheet. Each logging step in DimQuickImp writes at this row and
    ''' then increments it, so entries from one run follow one another.
    ''' </summary>
    Dim RowCnt As Integer
    Dim strConn As String
    ''' <summary>
    ''' Reset to False at the start of DimQuickImp and set to True only by its error handler.
    ''' Button1 reads it to skip the recalculation after a failed import.
    ''' </summary>
    Dim ImportFailed As Boolean

    ''' <summary>
    ''' Fills the fixed choice lists, loads the CC codes for ComboBox4, and then shows the first CC
    ''' record through Scrolling.
    ''' </summary>
    Private Sub FrmImportDims_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' CheckBox3 drives SyncCC in Button1, so hiding it while CCs is False keeps the CC rebuild
        ' from being chosen.
        If CCs = False Then
            CheckBox3.Visible = False
        End If

        ComboBox3.Items.Add("1")
        ComboBox3.Items.Add("2")
        ComboBox3.Items.Add("3")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("5")
        ComboBox3.Items.Add("6")
        ComboBox3.Items.Add("7")
        ComboBox3.Items.Add("8")

        ComboBox8.Text = "NL_ACCOUNTS"
        ComboBox8.Items.Add("NL_ACCOUNTS")
        ComboBox8.Items.Add("NLCatCodes")

        ComboBox6.Items.Add("1")
        ComboBox6.Items.Add("2")
        ComboBox6.Items.Add("3")
        ComboBox6.Items.Add("4")
        ComboBox6.Items.Add("5")
        ComboBox6.Items.Add("6")
        ComboBox6.Items.Add("7")
        ComboBox6.Items.Add("8")
        ComboBox6.Items.Add("0")

        ComboBox5.Items.Add("1-4")
        ComboBox5.Items.Add("1-8")
        ComboBox5.Items.Add("1")
        ComboBox5.Items.Add("2")
        ComboBox5.Items.Add("3")
        ComboBox5.Items.Add("4")
        ComboBox5.Items.Add("5")
        ComboBox5.Items.Add("6")
        ComboBox5.Items.Add("7")
        ComboBox5.Items.Add("8")

        ComboBox5.SelectedIndex = 0

        ComboBox2.Text = "Current Yr"
        ComboBox2.Items.Add("Last Yr")
        ComboBox2.Items.Add("Current Yr")
        ComboBox2.Items.Add("Budget")

        ComboBox1.Text = "Current Yr"
        ComboBox1.Items.Add("Last Yr")
        ComboBox1.Items.Add("Current Yr")
        ComboBox1.Items.Add("Next Yr")
        ComboBox1.Items.Add("Budget")
        ComboBox1.Items.Add("NYBudget")

        Using conn As New System.Data.OleDb.OleDbConnection(strConnection)
            conn.Open()
            ' Set up the command object used to pull data from the database.

            SQL = "SELECT * from CC WHERE " & CCNodeTest & " and CC <> 'MAIN' and CC like ? Order by CC;"
            ' The ? placeholder is positional. The single parameter added next binds Div to the
            ' LIKE pattern, whatever name it is given.
            Dim cmd1 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, conn)
            cmd1.Parameters.AddWithValue("@Div", "" & Div)
            ' Set up the data reader.
            Dim CCDR As OleDb.OleDbDataReader = cmd1.ExecuteReader()
            'Read the SQL Database data
            ' Loop through the Dbase of CC's
            Do While CCDR.Read()
                ComboBox4.Items.Add(CCDR(0))
            Loop
            ' "-" is the value DimQuickImp treats as "no single CC": each new account then gets a
            ' CC built from its own category code.
            ComboBox4.Items.Add("-")
            conn.Close()   ' Close the Database connection
        End Using

        ' Runs after ComboBox4 is filled, so the SingleCC value that Populate writes into
        ' ComboBox4 is not replaced by the load.
        Scrolling()
    End Sub

    ''' <summary>
    ''' Runs the import for the company shown in TextBox2, using the server, database and user from
    ''' TextBox4 to TextBox6 and the password from TextBox1, and then runs the recalculation steps.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        If TextBox1.Text = "" Then
            MsgBox("Please Enter Password")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor


        Nmyserver = TextBox4.Text
        Ndbase = TextBox5.Text
        Nuserid = TextBox6.Text
        Npwd = TextBox1.Text

        ' The company prefix is the first CoDigits characters of the CC code. Any value other than
        ' 1 or 2 takes 3 characters; for example, CoDigits 2 and "AB7000" give "AB".
        If CoDigits = 1 Then
            NCompany = Strings.Left(TextBox2.Text, 1)
        ElseIf CoDigits = 2 Then
            NCompany = Strings.Left(TextBox2.Text, 2)
        Else
            NCompany = Strings.Left(TextBox2.Text, 3)
        End If

        If ComboBox3.Text = 9 Then
            Ncategory = 1
        Else
            ' Ncategory is later appended to column names, so "2" selects NCATEGORYCODE2 both in
            ' NLTEMP and on the remote NL_ACCOUNTS table.
            Ncategory = ComboBox3.Text
        End If

        ' With CheckBox7 ticked, no import runs; only Action1 is set when the Next Yr from Current
        ' Yr pairing is chosen.
        If CheckBox7.Checked Then
            If ComboBox1.Text = "Next Yr" And ComboBox2.Text = "Current Yr" Then
                Action1 = "BF"
            End If
        Else
            Dim SyncAccs As Boolean
            If CheckBox2.Checked = True Then
                SyncAccs = True
            Else
                SyncAccs = False
            End If

            Dim SyncCC As Boolean
            If CheckBox3.Checked = True Then
                SyncCC = True
            Else
                SyncCC = False
            End If

            Dim Orph As Boolean
            If CheckBox6.Checked = True Then
                Orph = True
            Else
                Orph = False
            End If

            Dim Acctgp2 As Integer
            ' The account group must be numeric because DimQuickImp appends it to NCATEGORYCODE
            ' and NL_CAT_CODE column names. Choosing 0 makes DimQuickImp use account names as the
            ' section.
            If Not IsNumeric(ComboBox6.Text) Then
                MsgBox("Please select an Account Group")
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            Acctgp2 = ComboBox6.Text

            Dim Singlecc As String

            ' Either a CC code from the list loaded on start-up or "-". DimQuickImp puts every new
            ' account under this code unless it is "-".
            Singlecc = ComboBox4.Text

            ' CC is saved here and restored at the end of this branch, because the recalculation
            ' below sets it to the form's code.
            CCOrig = CC
            DimQuickImp(NCompany, Nmyserver, Ndbase, Nuserid, Ncategory, Npwd, ss, ComboBox1.Text, ComboBox2.Text, Acctgp2, SyncAccs, SyncCC, Orph, Singlecc, ToolStripProgressBar1)
            ' DimQuickImp catches its own errors, so this flag is the only sign of failure. The
            ' recalculation is skipped and the progress bar is cleared.
            If ImportFailed Then
                ToolStripProgressBar1.Value = 0
                Cursor.Current = Cursors.Default
                Exit Sub
            End If


            If ComboBox1.Text = "Next Yr" And ComboBox2.Text = "Current Yr" Then
                Action1 = "BF"
            End If

            'Recalc
            CCTemp = TextBox2.Text
            ' FACalc runs with CCTemp set to the form's code, and then TSBSRecalc runs with CC set
            ' to the same code. The order is kept as written.
            FACalc()
            CC = TextBox2.Text
            TSBSRecalc("BS")

            ToolStripProgressBar1.Value = 0

            CC = CCOrig
            ' Action1 is cleared so that the "BF" flag set above does not carry into later work.
            Action1 = ""
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Picks which CC rows can be browsed, loads them into dt and shows the first one. When no row
    ''' matches, the boxes keep their current contents.
    ''' </summary>
    Sub Scrolling()
        ' In these modes every CC row is listed except those whose first character is an
        ' underscore, and except MAIN.
        If Register = "RegL" Or Register = "UnReg" Or CCs = False Then
            SQL = "SELECT CC,Name,myserver,dbase,userid,ncategorycode,Pwd,SingleCC,ref from CC where mid(CC,1,1) <> '_' and CC <> 'MAIN' Order by CC;"
        Else
            ' The RegSQ branch uses substring, while the other branch uses mid, so each branch
            ' matches a different SQL dialect. Both branches build the same filter.
            If Register = "RegSQ" Then
                If CoDigits = 1 Then
                    ' With = rather than LIKE, underscores are compared literally. With CoDigits
                    ' 2, "AB____" passes because its last four characters are underscores and its
                    ' second character is "B"; "A_____" fails.
                    CCCrit = "Right(CC,5) = '_____' and substring(CC,1,1) <> '_'"
                ElseIf CoDigits = 2 Then
                    CCCrit = "Right(CC,4) = '____' and substring(CC,2,1) <> '_'"
                Else
                    CCCrit = "Right(CC,3) = '___' and substring(CC,3,1) <> '_'"
                End If
            Else
                If CoDigits = 1 Then
                    CCCrit = "Right(CC,5) = '_____' and mid(CC,1,1) <> '_'"
                ElseIf CoDigits = 2 Then
                    CCCrit = "Right(CC,4) = '____' and mid(CC,2,1) <> '_'"
                Else
                    CCCrit = "Right(CC,3) = '___' and mid(CC,3,1) <> '_'"
                End If
            End If
            SQL = "SELECT CC,Name,myserver,dbase,userid,ncategorycode,Pwd,SingleCC,ref from CC WHERE " & CCCrit & " Order by CC;"
        End If
        Using conn As New System.Data.OleDb.OleDbConnection(strConnection)
            conn.Open()
            ' Set up the command object used to pull data from the database.
            Dim ds8 As New DataSet()
            ' The command builder derives the UPDATE from this SELECT when da.Update runs.
            ' ToolStripButton3 builds its own adapter the same way to save changes.
            da = New System.Data.OleDb.OleDbDataAdapter(SQL, conn)
            Dim cmdBuilder6 As New System.Data.OleDb.OleDbCommandBuilder(da)
            da.Fill(ds8, "MyData")
            dt = ds8.Tables("MyData")
            If dt.Rows.Count > 0 Then
                n = 0
                row = dt.Rows(n)
                Populate()
            End If
            conn.Close()   ' Close the Database connection
        End Using
    End Sub

    ''' <summary>
    ''' Copies columns 0 to 7 of the current row into the boxes in the order of the Scrolling
    ''' SELECT. Column 8, ref, is not shown. A NULL column shows as "-".
    ''' </summary>
    Public Sub Populate()
        If IsDBNull(row(0)) Then
            TextBox2.Text = "-"
        Else
            TextBox2.Text = row(0)
        End If
        If IsDBNull(row(1)) Then
            TextBox3.Text = "-"
        Else
            TextBox3.Text = row(1)
        End If
        If IsDBNull(row(2)) Then
            TextBox4.Text = "-"
        Else
            TextBox4.Text = row(2)
        End If
        If IsDBNull(row(3)) Then
            TextBox5.Text = "-"
        Else
            TextBox5.Text = row(3)
        End If
        If IsDBNull(row(4)) Then
            TextBox6.Text = "-"
        Else
            TextBox6.Text = row(4)
        End If
        ' A NULL or 0 category is shown as 1, so Button1 then reads category 1 and uses
        ' NCATEGORYCODE1 instead of a column with no number.
        If IsDBNull(row(5)) Then
            ComboBox3.Text = "1"
        Else
            If row(5) = 0 Then
                ComboBox3.Text = "1"
            Else
                ComboBox3.Text = row(5)
            End If
        End If

        If IsDBNull(row(6)) Then
            ComboBox6.Text = "-"
        Else
            ComboBox6.Text = row(6)
        End If

        ' A NULL SingleCC shows as "-", which DimQuickImp treats as "derive the CC from each
        ' account's category".
        If IsDBNull(row(7)) Then
            ComboBox4.Text = "-"
        Else
            ComboBox4.Text = row(7)
        End If


    End Sub

    ''' <summary>
    ''' Moves to the next row. When already on the last row, n is set back and the boxes are left
    ''' unchanged.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        n += 1
        If n > dt.Rows.Count - 1 Then
            n -= 1
        Else
            row = dt.Rows(n)
            Populate()
        End If
    End Sub

    ''' <summary>
    ''' Moves to the previous row, stopping at row 0.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        n -= 1
        If n = -1 Then
            n = 0
        Else
            row = dt.Rows(n)
            Populate()
        End If
    End Sub

    ''' <summary>
    ''' Saves the boxes back to the database row at index n. It reloads the rows first, so a fresh
    ''' adapter and command builder carry out the update.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton3.Click
        Using conn As New System.Data.OleDb.OleDbConnection(strConnection)
            conn.Open()
            Dim ds8 As New DataSet()
            ' This reuses the form-level SQL. The saved row is the one at index n only while that
            ' text still holds the Scrolling query, because DimQuickImp assigns other queries to
            ' SQL.
            da = New System.Data.OleDb.OleDbDataAdapter(SQL, conn)
            Dim cmdBuilder6 As New System.Data.OleDb.OleDbCommandBuilder(da)
            da.Fill(ds8, "MyData")
            dt = ds8.Tables("MyData")
            row = dt.Rows(n)
            row(0) = TextBox2.Text
            row(1) = TextBox3.Text
            row(2) = TextBox4.Text
            row(3) = TextBox5.Text
            row(4) = TextBox6.Text
            ' A non-numeric category choice is stored as 1, which matches how Populate shows a 0
            ' or NULL category.
            If IsNumeric(ComboBox3.Text) Then
                row(5) = ComboBox3.Text
            Else
                row(5) = 1
            End If
            row(6) = ComboBox6.Text
            row(7) = ComboBox4.Text

            ' The update goes through the command builder, so row(0) to row(7) are written back to
            ' the table in SELECT column order.
            da.Update(ds8, "MyData")
            MsgBox("Data Saved")
        End Using

    End Sub

    ''' <summary>
    ''' Runs the import in a fixed order: clear the log sheet, check the period, stage the remote
    ''' accounts in NLTEMP, optionally delete accounts, zero the target period columns, insert new
    ''' accounts, optionally remove orphans, update names and CCs, write period figures, optionally
    ''' rebuild CC rows, optionally copy category names. Nothing is wrapped in a transaction, so
    ''' steps finished before an error stay applied.
    ''' </summary>
    Sub DimQuickImp(ByVal NCompany, ByVal Nmyserver, ByVal Ndbase, ByVal Nuserid, ByVal Ncategory, ByVal Npwd, ByVal ss, ByVal Nfrom, ByVal Nto, ByVal Acctgp2, ByVal SyncAccs, ByVal SyncCC, ByVal Orph, ByVal SingleCC, ByVal ProgressBar1)

        ' The sheet is cleared and given 2000 rows for the log. RowCnt advances through those rows
        ' as accounts, orphans and CCs are processed.
        ss.ActiveSheet.Reset
        ss.ActiveSheet.Rows.Count = 2000
        ProgressBar1.Minimum = 0

        ProgressBar1.Maximum = 9

        ProgressBar1.Value = 0

        ImportFailed = False

        ' Any runtime error after this point jumps to Err_Handler. That handler sets ImportFailed
        ' and shows one generic connection message, whichever step failed.
        On Error GoTo Err_Handler

        Dim NoOfPeriods As Integer
        Dim FromFix As String
        Dim ToFix As String

        Dim Sect As String
        Dim DimCat As String
        Dim DimCC As String


        Using con1 As New System.Data.OleDb.OleDbConnection(strConnection)
            con1.Open()
            Dim cmd1 As OleDb.OleDbCommand = New OleDb.OleDbCommand()
            cmd1.Connection = con1

            'Delete Orphans, check periods and set flags

            If Period = 0 Then
                ' A global Period of 0 is turned into 1, both in the PER table and in the toolbar,
                ' so that the Current Yr target later copies at least one period.
                cmd1.CommandText = "UPDATE [PER]SET Period=1"
                cmd1.ExecuteNonQuery()
                Period = 1
                MDIParent1.ToolStripDropDownButton1.Text = 1
                PeriodLabel()
                MsgBox("The Period has been updated to Period 1")
            End If

            ProgressBar1.Value = 1

            ' FromFix picks the remote column or expression that becomes BF in NLTEMP. ToFix is
            ' the stem of the twelve period columns: for example, "Budget" reads NBUDGET_C1 to
            ' NBUDGET_C12.
            If Nfrom = "Last Yr" Then
                FromFix = "NOPENBALANCELY"
                ToFix = "NTURNOVER_L"
            ElseIf Nfrom = "Next Yr" Then
                ' For Next Yr, the opening balance is the current-year opening balance plus all
                ' thirteen current-year turnover columns.
                FromFix = "NOPENBALYEAR+NTURNOVER_C1+NTURNOVER_C2+NTURNOVER_C3+NTURNOVER_C4+NTURNOVER_C5+NTURNOVER_C6+NTURNOVER_C7+NTURNOVER_C8+NTURNOVER_C9+NTURNOVER_C10+NTURNOVER_C11+NTURNOVER_C12+NTURNOVER_C13"
                ToFix = "NTURNOVER_N"
            ElseIf Nfrom = "Budget" Then
                FromFix = "NOPENBALYEAR"
                ToFix = "NBUDGET_C"
            ElseIf Nfrom = "NYBudget" Then
                FromFix = "NOPENBALYEAR"
                ToFix = "NBUDGET_N"
            Else
                FromFix = "NOPENBALYEAR"
                ToFix = "NTURNOVER_C"
            End If

            ' NLTEMP is dropped first because SELECT INTO below creates it and fails if it already
            ' exists.
            If DoesTableExist("NLTemp") = True Then
                cmd1.CommandText = "DROP TABLE NLTEMP;"
                cmd1.ExecuteNonQuery()
            End If

            Dim Acctgp21 As Integer
            ' An account group of 0 still needs a real category join, so it falls back to group 1.
            ' Sect handling later still sees the original 0.
            If Acctgp2 = 0 Then
                Acctgp21 = 1
            Else
                Acctgp21 = Acctgp2
            End If
            ' The bracketed ODBC connect strings let the local engine read the remote NL_ACCOUNTS
            ' and NL_CATEGORY tables directly. The result has 19 columns in this order: NCODE,
            ' NNAME, category code, category name, NMAJORHEADCODE, BF, the twelve period columns
            ' and NTYPE.
            cmd1.CommandText = "SELECT NL_ACCOUNTS.NCODE, NL_ACCOUNTS.NNAME, NL_ACCOUNTS.NCATEGORYCODE" & Ncategory & ",NL_CATEGORY.NL_CATEGORYNAME, NL_ACCOUNTS.NMAJORHEADCODE," _
                               & "NL_ACCOUNTS." & FromFix & " as [BF], NL_ACCOUNTS." & ToFix & "1, NL_ACCOUNTS." & ToFix & "2, NL_ACCOUNTS." & ToFix & "3, NL_ACCOUNTS." & ToFix & "4, NL_ACCOUNTS." & ToFix & "5, NL_ACCOUNTS." & ToFix & "6, NL_ACCOUNTS." & ToFix & "7, NL_ACCOUNTS." & ToFix & "8, NL_ACCOUNTS." & ToFix & "9, NL_ACCOUNTS." & ToFix & "10, NL_ACCOUNTS." & ToFix & "11, NL_ACCOUNTS." & ToFix & "12 ,NL_ACCOUNTS.NTYPE " _
                               & "INTO NLTEMP FROM " _
                               & "[ODBC;Driver=ODBC Driver 17 for SQL Server;Server=" & Nmyserver & ";Database=" & Ndbase & ";Uid=" & Nuserid & ";Pwd=" & Npwd & ";].NL_ACCOUNTS " _
                               & "LEFT JOIN [ODBC;Driver=ODBC Driver 17 for SQL Server;Server=" & Nmyserver & ";Database=" & Ndbase & ";Uid=" & Nuserid & ";Pwd=" & Npwd & ";].NL_CATEGORY " _
                               & "ON NL_ACCOUNTS.NCATEGORYCODE" & Acctgp21 & " = NL_CATEGORY.NL_CAT_CODE" & Acctgp21 & ""
            cmd1.ExecuteNonQuery()

            ProgressBar1.Value = 2

            ' A missing or single-space name is replaced before NLTEMP rows are used as the name
            ' source for NL.
            cmd1.CommandText = "UPDATE NLTEMP Set NNAME = 'Unknown' where NNAME Is null or NNAME = ' ';"
            cmd1.ExecuteNonQuery()

            ' DimCat is the local NL column stem written to. Last Yr and Budget always fill 12
            ' periods; any other target fills only up to the current Period.
            If Nto = "Last Yr" Then
                DimCat = "LYACT_"
                NoOfPeriods = 12
            ElseIf Nto = "Budget" Then
                DimCat = "CYBUD_"
                NoOfPeriods = 12
            Else
                DimCat = "CYFCT_"
                NoOfPeriods = Period
            End If

            ProgressBar1.Value = 2

            ' Deletes every NL row whose CC matches the company pattern before accounts are
            ' re-added. For example, with CoDigits 2 and company "AB", the pattern is "AB" plus
            ' four underscores, so it matches every 6-character CC starting with AB.
            If SyncAccs = True Then ' delete accounts frm Actual
                cmd1.CommandText = "DELETE FROM NL where CC like ?;"
                cmd1.Parameters.Clear()
                cmd1.Parameters.AddWithValue("@CC", NCompany & "" & Strings.Left("_____", Int(6 - CoDigits)))
                cmd1.ExecuteNonQuery()
                cmd1.Parameters.Clear()
                MsgBox("Delete accounts complete")
            End If

            Dim Counter As Integer

            ' Zeroes the target columns for periods 1 to NoOfPeriods on this company's NL rows,
            ' except STA rows and the VAT accounts. Accounts that are not matched in NLTEMP
            ' therefore end up at 0.
            For Counter = 1 To NoOfPeriods
                cmd1.CommandText = "UPDATE NL Set " & DimCat & Counter & " = 0 where NL.TYPE<>'STA' and Left(ACCT,4)<>'1VAT' and ACCT<>'VATCONTRA' and left(CC," & CoDigits & ")=?;"
                cmd1.Parameters.Clear()
                cmd1.Parameters.AddWithValue("@CC", "" & NCompany)
                cmd1.ExecuteNonQuery()
            Next
            cmd1.Parameters.Clear()

            ProgressBar1.Value = 3

            ' The RIGHT JOIN with NL.ACCT Is Null returns only NLTEMP accounts that have no NL row
            ' under this company prefix. Comparing left(company & category, CoDigits) reduces to
            ' the company itself. NL.ACCT becomes column 19.
            SQL = "SELECT NLTEMP.*, NL.ACCT FROM NL RIGHT JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) AND (left(NL.CC," & CoDigits & ") = left(? & NLTEMP.NCATEGORYCODE" & Ncategory & "," & CoDigits & ")) WHERE NL.ACCT Is Null;"
            Dim cmd11 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, con1)
            cmd11.Parameters.AddWithValue("@Company", "" & NCompany)
            Dim dr1 = cmd11.ExecuteReader()
            'Read the SQL Database data

            Dim TypeText As String
            Dim ACCTName As String

            If dr1.HasRows Then
                RowCnt = 0
                Do While dr1.Read()
                    ' With account group 0, the section is the account's own name. Otherwise it is
                    ' the category name from the join, or "Other" when there is none.
                    If Acctgp2 = 0 Then
                        Sect = dr1(1)
                    Else
                        If (IsDBNull(dr1(3))) Then
                            Sect = "Other"
                        Else
                            Sect = dr1(3)
                        End If
                    End If
                    If IsDBNull(dr1(1)) Or dr1(1) = Nothing Then
                        ACCTName = "Unknown"
                    Else
                        ACCTName = dr1(1)
                    End If
                    ' NTYPE, column 18, is checked first, and B, C and D win whatever the major
                    ' head is. For example, NTYPE "D" gives BSL, while NTYPE "P" with
                    ' NMAJORHEADCODE 3 gives XCT.
                    If dr1(18) = "B" Then
                        TypeText = "BCA"
                    ElseIf dr1(18) = "D" Then
                        TypeText = "BSL"
                    ElseIf dr1(18) = "C" Then
                        TypeText = "BPL"
                    ElseIf dr1(4) = 1 Then
                        TypeText = "INC"
                    ElseIf dr1(4) = 2 Then
                        TypeText = "COS"
                    ElseIf dr1(4) = 3 Then
                        TypeText = "XCT"
                    ElseIf dr1(4) = 4 Then
                        TypeText = "OVH"
                    ElseIf dr1(4) = 5 Then
                        TypeText = "INT"
                    ElseIf dr1(4) = 6 Then
                        TypeText = "TAX"
                    ElseIf dr1(4) = 7 Then
                        TypeText = "BFA"
                    ElseIf dr1(4) = 9 Then
                        TypeText = "BWD"
                    ElseIf dr1(4) = 11 Then
                        TypeText = "BLO"
                    ElseIf dr1(4) = 12 Then
                        TypeText = "ESH"
                    Else
                        TypeText = "BWC"
                    End If

                    ' Maps the type code to the group label stored in Sect. INC, CO*, OV*, XCT,
                    ' INT and TAX get names, and any other code stores "0".
                    If TypeText = "INC" Then
                        vartext = "Sales"
                    ElseIf Microsoft.VisualBasic.Left(TypeText, 2) = "CO" Then
                        vartext = "Cost of Sales"
                    ElseIf Microsoft.VisualBasic.Left(TypeText, 2) = "OV" Then
                        vartext = "Overheads"
                    ElseIf TypeText = "DEP" Then
                        vartext = "Depreciation"
                    ElseIf TypeText = "XCT" Then
                        vartext = "Exceptionals"
                    ElseIf TypeText = "INT" Then
                        vartext = "Interest"
                    ElseIf TypeText = "TAX" Then
                        vartext = "Corporation Tax"
                    ElseIf TypeText = "DIV" Then
                        vartext = "Dividends"
                    Else
                        vartext = "0"
                    End If

                    ' Columns 0 to 18 are logged to the sheet; FieldCount - 2 leaves out the
                    ' trailing NL.ACCT column. Columns 2 to 4 are replaced with the derived CC,
                    ' the section and the type code.
                    For i = 0 To dr1.FieldCount - 2
                        If i = 2 Then
                            ' The CC is the company prefix plus the category code padded with
                            ' zeros to 6 - CoDigits characters. For example, CoDigits 2, "AB" and
                            ' category "7" give "AB" + Left("7000000", 4) = "AB7000".
                            ss.activesheet.cells(RowCnt, i).Text = (NCompany + Microsoft.VisualBasic.Left((dr1(2) + "000000"), Int(6 - CoDigits)))
                        ElseIf i = 3 Then
                            ss.activesheet.cells(RowCnt, i).Text = (Sect) ' Sect.
                        ElseIf i = 4 Then
                            ss.activesheet.cells(RowCnt, i).Text = (TypeText) ' Acct
                        Else
                            ss.activesheet.cells(RowCnt, i).Text = (dr1(i))
                        End If
                    Next
                    ' Unless a single CC is chosen, the inserted account goes under the CC derived
                    ' from its category, the same value logged above.
                    If Trim(SingleCC) = "-" Then
                        DimCC = NCompany + Microsoft.VisualBasic.Left((dr1(2) + "000000"), Int(6 - CoDigits))
                    Else
                        DimCC = RTrim(SingleCC)
                    End If


                    ' ACCTGP is always '999' for inserted accounts. The name has apostrophes
                    ' removed and is cut to 50 characters. Period columns are filled later by the
                    ' joined updates.
                    cmd1.CommandText = "INSERT INTO NL (ACCT,ACCTName,CC,ACCTGP,ACCTGP0,TYPE,Sect) VALUES(?,?,?,'999',?,?,?);"
                    cmd1.Parameters.Clear()
                    cmd1.Parameters.AddWithValue("@ACCT", "" & dr1(0))
                    cmd1.Parameters.AddWithValue("@ACCTName", Strings.Left(Replace(ACCTName, "'", ""), 50))
                    cmd1.Parameters.AddWithValue("@CC", DimCC)
                    cmd1.Parameters.AddWithValue("@ACCTGP0", Replace(Sect, "'", ""))
                    cmd1.Parameters.AddWithValue("@TYPE", TypeText)
                    cmd1.Parameters.AddWithValue("@Sect", vartext)
                    cmd1.ExecuteNonQuery()
                    cmd1.Parameters.Clear()

                    RowCnt += 1
                Loop
            End If
            dr1.Close()

            ProgressBar1.Value = 4

            'Loop through the NL accounts

            If Orph = True Then
                ' Finds this company's NL accounts that no longer appear in NLTEMP and that also
                ' meet the SYSACC condition, then logs and deletes each one by ACCT and CC.
                SQL = "SELECT NL.ACCT, NL.ACCTName,NL.CC,NL.ACCTGP0,NL.TYPE, NLTEMP.NCODE FROM NL LEFT JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) WHERE NLTEMP.NCODE Is Null and left(NL.CC," & CoDigits & ")=? and " & SYSACC & ";"
                Dim cmd12 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, con1)
                cmd12.Parameters.AddWithValue("@CC", "" & NCompany)
                dr1 = cmd12.ExecuteReader()
                If dr1.HasRows Then
                    'Read the SQL Database data
                    Do While dr1.Read()
                        For i = 0 To 4
                            If Not IsDBNull(dr1(i)) Then
                                ss.ActiveSheet.Cells(RowCnt, i).Text = dr1(i)
                            End If
                        Next
                        ss.ActiveSheet.Cells(RowCnt, 5).Text = "Orphan Account Removed"
                        cmd1.CommandText = "DELETE FROM NL where NL.ACCT=? and NL.CC=?;"
                        cmd1.Parameters.Clear()
                        cmd1.Parameters.AddWithValue("@ACCT", "" & dr1(0))
                        cmd1.Parameters.AddWithValue("@CC", "" & dr1(2))
                        cmd1.ExecuteNonQuery()
                        cmd1.Parameters.Clear()
                        RowCnt += 1
                    Loop

                End If
                dr1.Close()
                ProgressBar1.Value = 5

            End If

            'Update ACCTName

            cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL.ACCTName = NLTEMP.NNAME where left(NL.CC," & CoDigits & ")=?"
            ' This relies on the parameter collection being empty here, which the earlier Clear
            ' calls guarantee, so the single ? binds to the company.
            cmd1.Parameters.AddWithValue("@CC", "" & NCompany)
            cmd1.ExecuteNonQuery()

            'Update CC

            If SyncCC = True Then
                ' Moves each matched NL row to the CC derived from the account's current category
                ' code, using the same padding as the inserts. Both ? placeholders take the
                ' company prefix.
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL.CC = ? + left(NLTEMP.NCATEGORYCODE" & Ncategory & " + '000000',Int(6 - " & CoDigits & ")) where left(NL.CC," & CoDigits & ")=?"
                cmd1.Parameters.Clear()
                cmd1.Parameters.AddWithValue("@CC", "" & NCompany)
                cmd1.Parameters.AddWithValue("@CCCo", "" & NCompany)
                cmd1.ExecuteNonQuery()
                cmd1.Parameters.Clear()
            End If

            'Update Periods

            cmd1.Parameters.Clear()
            ' One company parameter is added once and reused by all twenty-four period updates
            ' below, because each of them has exactly one ?.
            cmd1.Parameters.AddWithValue("@CC", "" & NCompany)

            ' Rows with NMAJORHEADCODE below 7 get each period's own movement. Only periods up to
            ' NoOfPeriods are written, so with Period 3 and a Current Yr target, only periods 1 to
            ' 3 change.
            If NoOfPeriods > 0 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "1 = NLTEMP." & ToFix & "1 where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 1 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "2 = NLTEMP." & ToFix & "2 where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 2 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "3 = NLTEMP." & ToFix & "3  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 3 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "4 = NLTEMP." & ToFix & "4  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 4 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "5 = NLTEMP." & ToFix & "5  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 5 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "6 = NLTEMP." & ToFix & "6  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 6 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "7 = NLTEMP." & ToFix & "7  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 7 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "8 = NLTEMP." & ToFix & "8  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 8 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "9 = NLTEMP." & ToFix & "9  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 9 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "10 = NLTEMP." & ToFix & "10  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 10 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "11 = NLTEMP." & ToFix & "11  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 11 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "12 = NLTEMP." & ToFix & "12  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE<7"
                cmd1.ExecuteNonQuery()
            End If

            ProgressBar1.Value = 6

            ' Rows with NMAJORHEADCODE of 7 or above get running balances instead: BF plus every
            ' movement up to that period. For example, BF 100 with movements 10 and 20 gives 110
            ' for period 1 and 130 for period 2.
            If NoOfPeriods > 0 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "1 = NLTEMP.BF + NLTEMP." & ToFix & "1  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 1 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "2 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 2 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "3 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 3 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "4 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 4 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "5 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 5 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "6 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 6 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "7 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 7 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "8 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7 +  NLTEMP." & ToFix & "8  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 8 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "9 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7 +  NLTEMP." & ToFix & "8 + NLTEMP." & ToFix & "9  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 9 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "10 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7 +  NLTEMP." & ToFix & "8 + NLTEMP." & ToFix & "9 + NLTEMP." & ToFix & "10  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 10 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "11 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7 +  NLTEMP." & ToFix & "8 + NLTEMP." & ToFix & "9 + NLTEMP." & ToFix & "10 + NLTEMP." & ToFix & "11  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If
            If NoOfPeriods > 11 Then
                cmd1.CommandText = "UPDATE NL INNER JOIN NLTEMP ON (NL.ACCT = NLTEMP.NCODE) SET NL." & DimCat & "12 = NLTEMP.BF + NLTEMP." & ToFix & "1 + NLTEMP." & ToFix & "2 + NLTEMP." & ToFix & "3 + NLTEMP." & ToFix & "4 + NLTEMP." & ToFix & "5 + NLTEMP." & ToFix & "6 +  NLTEMP." & ToFix & "7 +  NLTEMP." & ToFix & "8 + NLTEMP." & ToFix & "9 + NLTEMP." & ToFix & "10 + NLTEMP." & ToFix & "11 + NLTEMP." & ToFix & "12  where left(CC," & CoDigits & ")=? and NMAJORHEADCODE>6"
                cmd1.ExecuteNonQuery()
            End If

            cmd1.Parameters.Clear()

            ProgressBar1.Value = 7
        End Using

        ' Rebuilds the CC rows for this company from the remote category codes. CCTest is built
        ' here but is not used below.
        If SyncCC = True Then
            Dim CCTest As String
            If CoDigits = 1 Then
                CCTest = NCompany & "_____"
            ElseIf CoDigits = 2 Then
                CCTest = NCompany & "____"
            Else
                CCTest = NCompany & "___"
            End If


            ' The CC rebuild reads the remote tables over their own OLE DB connection, while
            ' writes go to the local database through strConnection.
            strConn = DimsConnectionString(Nmyserver, Nuserid, Npwd, Ndbase)

            Using c2 As New System.Data.OleDb.OleDbConnection(strConn)
                c2.Open()
                'add new CC's to quabeRix's CC file
                Using con2 As New System.Data.OleDb.OleDbConnection(strConnection)
                    con2.Open()
                    Dim cmdcc As OleDb.OleDbCommand = New OleDb.OleDbCommand()
                    cmdcc.Connection = con2

                    ' Removes this company's CC rows whose ADJ is 0, but keeps the row whose code
                    ' equals the pattern itself. For example, the literal "AB" plus four
                    ' underscores is kept, and "AB7000" goes.
                    cmdcc.CommandText = "DELETE FROM CC where CC like ? and CC <> ? and ADJ = 0;"
                    cmdcc.Parameters.Clear()
                    cmdcc.Parameters.AddWithValue("@CCLike", NCompany & "" & Strings.Left("_____", Int(6 - CoDigits)))
                    cmdcc.Parameters.AddWithValue("@CCMain", NCompany & "" & Strings.Left("_____", Int(6 - CoDigits)))
                    cmdcc.ExecuteNonQuery()
                    cmdcc.Parameters.Clear()

                    ' No CC rows are added for category 9, even though the deletion above has
                    ' already run.
                    If Ncategory <> 9 Then
                        SQL = "SELECT DISTINCT NCATEGORYCODE" & Ncategory & ",sum(NTURNOVER_C1) FROM NL_ACCOUNTS GROUP BY NCATEGORYCODE" & Ncategory & ";"
                        Dim cmddim2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, c2)
                        Dim drcc6 = cmddim2.ExecuteReader()
                        While drcc6.Read()
                            cmdcc.CommandText = "INSERT INTO CC (CC,Name,CLB) VALUES(?,'Please Amend',0);"
                            cmdcc.Parameters.Clear()
                            ' Each distinct remote category code becomes a CC code with the same
                            ' padding as the account CCs, for example "AB" + Left("700000", 4) =
                            ' "AB7000". It is added with a placeholder name.
                            cmdcc.Parameters.AddWithValue("@CC", NCompany & "" & Strings.Left((drcc6(0) & "00000"), Int(6 - CoDigits)))
                            cmdcc.ExecuteNonQuery()
                            cmdcc.Parameters.Clear()
                            ss.activesheet.cells(RowCnt, 0).Text = (NCompany & "" & Strings.Left((drcc6(0) & "00000"), Int(6 - CoDigits)))
                            ss.activesheet.cells(RowCnt, 1).Text = ("CC Added")
                            RowCnt += 1
                        End While
                    End If

                End Using
            End Using

        End If

        ProgressBar1.Value = 8

        ' Copies the names of categories 1 to 4 for each remote account into ACCTGP1 to ACCTGP4 on
        ' this company's NL rows, and then runs the follow-up checks.
        If SyncAccs = True Then
            Using con2 As New System.Data.OleDb.OleDbConnection(strConnection)
                con2.Open()
                Dim cmd3 As OleDb.OleDbCommand = New OleDb.OleDbCommand()
                cmd3.Connection = con2
                strConn = DimsConnectionString(Nmyserver, Nuserid, Npwd, Ndbase)
                Using con4 As New System.Data.OleDb.OleDbConnection(strConn)
                    con4.Open()

                    ' The alias numbers do not follow the code numbers. Column 3, NL_CATEGORY_2,
                    ' joins on code 2, and column 4, NL_CATEGORY_1, joins on code 3, so the four
                    ' name columns come out in code order 1 to 4.
                    SQL = "SELECT NL_ACCOUNTS.NCODE, NL_ACCOUNTS.NNAME, NL_CATEGORY.NL_CATEGORYNAME, NL_CATEGORY_2.NL_CATEGORYNAME, NL_CATEGORY_1.NL_CATEGORYNAME, NL_CATEGORY_3.NL_CATEGORYNAME FROM (((NL_ACCOUNTS LEFT JOIN NL_CATEGORY ON NL_ACCOUNTS.NCATEGORYCODE1 = NL_CATEGORY.NL_CAT_CODE1) LEFT JOIN NL_CATEGORY AS NL_CATEGORY_1 ON NL_ACCOUNTS.NCATEGORYCODE3 = NL_CATEGORY_1.NL_CAT_CODE3) LEFT JOIN NL_CATEGORY AS NL_CATEGORY_2 ON NL_ACCOUNTS.NCATEGORYCODE2 = NL_CATEGORY_2.NL_CAT_CODE2) LEFT JOIN NL_CATEGORY AS NL_CATEGORY_3 ON NL_ACCOUNTS.NCATEGORYCODE4 = NL_CATEGORY_3.NL_CAT_CODE4 ORDER BY NL_ACCOUNTS.NCODE;"
                    Dim cmddim4 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, con4)
                    ' Set up the data reader.
                    Dim drdim5 As OleDb.OleDbDataReader = cmddim4.ExecuteReader()
                    'Read the SQL Database data
                    Dim CatName1 As String
                    Dim CatName2 As String
                    Dim CatName3 As String
                    Dim CatName4 As String

                    Do While drdim5.Read()

                        ' A missing category name is stored as "0", and apostrophes are removed
                        ' from the names that exist.
                        If IsDBNull(drdim5(2)) Then
                            CatName1 = "0"
                        Else
                            CatName1 = Replace(drdim5(2), "'", "")
                        End If
                        If IsDBNull(drdim5(3)) Then
                            CatName2 = "0"
                        Else
                            CatName2 = Replace(drdim5(3), "'", "")
                        End If
                        If IsDBNull(drdim5(4)) Then
                            CatName3 = "0"
                        Else
                            CatName3 = Replace(drdim5(4), "'", "")
                        End If
                        If IsDBNull(drdim5(5)) Then
                            CatName4 = "0"
                        Else
                            CatName4 = Replace(drdim5(5), "'", "")
                        End If

                        cmd3.CommandText = "Update NL SET ACCTGP1 = ?,ACCTGP2 = ?,ACCTGP3 = ?,ACCTGP4 = ? WHERE ACCT = ? and left(CC," & CoDigits & ")=?;"
                        cmd3.Parameters.Clear()
                        cmd3.Parameters.AddWithValue("@ACCTGP1", CatName1)
                        cmd3.Parameters.AddWithValue("@ACCTGP2", CatName2)
                        cmd3.Parameters.AddWithValue("@ACCTGP3", CatName3)
                        cmd3.Parameters.AddWithValue("@ACCTGP4", CatName4)
                        cmd3.Parameters.AddWithValue("@ACCT", "" & drdim5(0))
                        cmd3.Parameters.AddWithValue("@CC", "" & NCompany)
                        cmd3.ExecuteNonQuery()

                    Loop
                    drdim5.Close()
                    con2.Close()
                    con4.Close()

                End Using
            End Using

            ' These follow-up steps run only after the account sync, in this order. UpdateSort
            ' comes last.
            CheckSystemAcc()
            CheckMainTypes()
            RemoveBlanks()
            CheckCONTROL()
            UpdateSort() ' Needed for new CC

        End If

        ProgressBar1.Value = 9

        ' NoOfPeriods in the message is the count of period columns written, for example 12 for
        ' Last Yr or Budget targets.
        MsgBox("The TB movements by period to period " & NoOfPeriods & " has been imported for the CCs")

        Exit Sub

' Reached from any error after On Error. ImportFailed tells Button1 to stop, and work already
' committed is left in place.
Err_Handler:
        ImportFailed = True
        MsgBox("Dimensions connection Failed - Please Check your Password and Connection Information and rerun")

    End Sub

    ''' <summary>
    ''' Shows the chosen remote table in ss for inspection: column names become headers and non-NULL
    ''' values fill the cells. Nothing is written to the local database.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click

        On Error GoTo Err_NoConnection

        Dim cmddim As OleDb.OleDbCommand
        Dim drdim As OleDb.OleDbDataReader
        Dim strConn As String
        Dim SQL As String

        If TextBox1.Text = "" Then
            MsgBox("Please Enter Password")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        ' The sheet starts at 10000 rows by 255 columns so that any table fits, and it is cut down
        ' to the real size after reading.
        ss.Reset()
        ss.ActiveSheet.Rows.Count = 10000
        ss.ActiveSheet.Columns.Count = 255


        Dim Nmyserver As String
        Dim Ndbase As String
        Dim Nuserid As String
        Dim Npwd As String
        Dim NCompany As String

        Nmyserver = TextBox4.Text
        Ndbase = TextBox5.Text
        Nuserid = TextBox6.Text
        Npwd = TextBox1.Text

        If CoDigits = 1 Then
            NCompany = Strings.Left(TextBox2.Text, 1)
        ElseIf CoDigits = 2 Then
            NCompany = Strings.Left(TextBox2.Text, 2)
        Else
            NCompany = Strings.Left(TextBox2.Text, 3)
        End If

        ' Connects straight to the remote database with the details in the boxes. The company
        ' prefix worked out above is not used by the queries here.
        strConn = DimsConnectionString(Nmyserver, Nuserid, Npwd, Ndbase)
        Using conn As New System.Data.OleDb.OleDbConnection(strConn)
            conn.Open()

            ' NL_ACCOUNTS hides rows with N_DO_NOT_USE set unless CheckBox5 is ticked. NLCatCodes
            ' maps to NL_CATEGORY, and any other text is used as the table name.
            If ComboBox8.Text = "NL_ACCOUNTS" Then
                If CheckBox5.Checked = True Then
                    SQL = "SELECT * from " & ComboBox8.Text & ";"
                Else
                    SQL = "SELECT * from " & ComboBox8.Text & " where N_DO_NOT_USE = 0 order by ncode;"
                End If
            ElseIf ComboBox8.Text = "NLCatCodes" Then
                SQL = "SELECT * from NL_CATEGORY;"
            ElseIf ComboBox8.Text = "Emp" Then
                ' "Emp" reads the first worksheet by its [Sheet1$] name.
                SQL = "SELECT * from [Sheet1$] ;"
            Else
                SQL = "SELECT * from " & ComboBox8.Text & ";"
            End If


            cmddim = New OleDb.OleDbCommand(SQL, conn)
            drdim = cmddim.ExecuteReader()
            'Read the SQL Database data
            RowCnt = 0
            ' Header names are written before reading rows, while RowCnt is still 0, so they go
            ' into row 0 of the column header.
            For i = 0 To drdim.FieldCount - 1
                ss.activesheet.columnheader.cells(RowCnt, i).Text = drdim.GetName(i)
            Next

            If drdim.HasRows Then
                Do While drdim.Read()
                    For i = 0 To drdim.FieldCount - 1
                        If Not (IsDBNull(drdim(i))) Then
                            ss.activesheet.cells(RowCnt, i).Text = (drdim(i))
                        End If
                    Next
                    RowCnt += 1
                Loop
            End If
            ' The sheet shrinks to the rows and columns actually read. An empty table leaves 0
            ' rows but keeps its header columns.
            ss.ActiveSheet.Rows.Count = RowCnt
            ss.ActiveSheet.Columns.Count = drdim.FieldCount

        End Using
        ToolStripProgressBar1.Value = 0
        Cursor.Current = Cursors.Default
        Exit Sub

' Any error, including a failed connection or an unknown table name, lands here and resets the
' cursor and the progress bar.
Err_NoConnection:
        ToolStripProgressBar1.Value = 0
        Cursor.Current = Cursors.Default
        MsgBox("Please Check connection info")
    End Sub

    ''' <summary>
    ''' Builds an OLE DB connection string for the remote database. The builder quotes values that
    ''' contain separators, such as a password with a semicolon.
    ''' </summary>
    Private Function DimsConnectionString(ByVal server As String, ByVal user As String, ByVal pwd As String, ByVal dbase As String) As String
        Dim csb As New System.Data.OleDb.OleDbConnectionStringBuilder()
        csb.Provider = "MSOLEDBSQL"
        csb("DATA SOURCE") = server
        csb("UID") = user
        csb("PWD") = pwd
        csb("DATABASE") = dbase
        Return csb.ConnectionString
    End Function

    ''' <summary>
    ''' Lists SQL Server instances visible on the network. Column 0 is the server name and column 1
    ''' the instance name, joined as server\instance.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton4.Click
        Cursor.Current = Cursors.WaitCursor
        Dim dtEmployees As DataTable = SqlDataSourceEnumerator.Instance.GetDataSources()

        ToolStripComboBox1.Items.Clear()
        ' Index 0 is a placeholder prompt, which the selection handler ignores.
        ToolStripComboBox1.Items.Add("Select Server:")

        For Each drEmployee As DataRow In dtEmployees.Rows
            ToolStripComboBox1.Items().Add(drEmployee(0) & "\" & drEmployee(1))
        Next

        ToolStripComboBox1.SelectedIndex = 0

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Copies a chosen server into TextBox4, which Button1 and Button6 read as the server name.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If ToolStripComboBox1.SelectedIndex > 0 Then TextBox4.Text = ToolStripComboBox1.Text
    End Sub
End Class
