Imports System.Data.OleDb

Partial Public Class FrmNLAcct
    Inherits System.Windows.Forms.Form

    Dim Vartext As String
    Dim nPL(), nBS() As Integer
    Dim M3 As String

    ''' <summary>
    ''' Fills the editor from account Acc of CCTemp in NL{VER}. Grid rows (month n in column n+2,
    ''' B/f in column 2): 0-1 base or quantity and rate (%, QTYPRICE, FACTOR), 4 debtor or creditor
    ''' days, 5 stock days, 6 P&amp;L in profit sign, 7 invoiced or paid (Inv lists, B/f BFPP),
    ''' 8 balance sheet. Rows 10 on: debtor/creditor effect, factoring or PAYE/NIC breakdown.
    ''' </summary>
    Sub List()
        Dim wasLoading As Boolean = Loading
        Loading = True
        ReDim nPL(Mnthsfwd), nBS(Mnthsfwd)
        Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim cmd As New OleDbCommand("Select * from NL" & VER & " where ACCT=? and CC=?", conn)
            cmd.Parameters.AddWithValue("?", If(Acc, ""))
            cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
            Using r As OleDbDataReader = cmd.ExecuteReader()
                If r.Read() Then
                    For i = 0 To r.FieldCount - 1
                        d(r.GetName(i)) = r(i)
                    Next
                End If
            End Using
        End Using
        Dim T = Function(f As String) If(d.ContainsKey(f), CStr(d(f) & ""), "")
        Dim N = Function(f As String) If(d.ContainsKey(f) AndAlso IsNumeric(d(f)), CDbl(d(f)), 0)

        Meth = T("Meth1")
        Type1 = T("TYPE")
        M3 = T("Meth3")
        zVAT = N("ASS1")
        Dim link As String = T("CCName")
        RelatedAcc = link
        Me.Text = Acc & " " & T("ACCTName") & " (" & CCTemp & ")"
        ToolStripTextBox1.Text = Acc
        ToolStripLabel5.Text = Meth
        ToolStripTextBox2.Text = T("Meth2")
        ToolStripTextBox4.Text = link
        ToolStripTextBox6.Text = T("Notes")
        Label1.Text = T("LinkFile")
        CheckBox3.Checked = N("MAPACCT") = 1
        SetCheck(CheckBox4, link = "ENTERRATE", AddressOf CheckBox4_CheckedChanged)
        SetCheck(CheckBox5, N("PCENT") <> 0, AddressOf CheckBox5_CheckedChanged)
        SetCheck(CheckBox6, N("SalesWIP") <> 0, AddressOf CheckBox6_CheckedChanged)
        If Meth = "FACTOR" Then
            If N("ASS1") < ComboBox2.Items.Count Then ComboBox2.SelectedIndex = CInt(N("ASS1"))
            TextBox5.Text = N("ASS2")
            CheckBox1.Checked = N("Cdays") <> 0
        End If
        ' Income and cost accounts can be paired (product margins) through CCName.
        Dim other As String = If(Strings.Left(Type1, 3) = "INC", "COS", If(Strings.Left(Type1, 3) = "COS", "INC", ""))
        ToolStripComboBox1.Visible = other <> ""
        If other <> "" Then
            Dim tb As New DataTable
            tb.Columns.Add("ACCT")
            tb.Columns.Add("Name")
            tb.Rows.Add("0", "None")
            Using conn As New OleDbConnection(strConnection)
                conn.Open()
                Dim cmd As New OleDbCommand("Select ACCT, ACCTName from NL" & VER & " where left(TYPE,3)=? and CC=? order by ACCT", conn)
                cmd.Parameters.AddWithValue("?", other)
                cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
                Using r As OleDbDataReader = cmd.ExecuteReader()
                    While r.Read()
                        tb.Rows.Add(r(0), r(0) & " " & r(1))
                    End While
                End Using
            End Using
            With ToolStripComboBox1.ComboBox
                .DisplayMember = "Name"
                .ValueMember = "ACCT"
                .DataSource = tb
                .SelectedValue = If(tb.Select("ACCT='" & Replace(link, "'", "''") & "'").Length > 0, link, "0")
            End With
        End If

        Dim sh = SS.ActiveSheet
        For r = 0 To sh.Rows.Count - 1
            For c = 0 To sh.Columns.Count - 1
                sh.Cells(r, c).Formula = ""
                sh.Cells(r, c).Text = ""
            Next
        Next
        sh.Rows.Count = 9
        Dim labels() As String = {"Base / Quantity", "Rate % / Price", "", "", "Days", "Stock Days", "P&L", "Invoiced / Paid", "Balance"}
        For r = 0 To 8
            sh.Cells(r, 1).Text = labels(r)
        Next
        Dim isB As Boolean = Strings.Left(Type1, 1) = "B" Or Strings.Left(Type1, 1) = "E"
        Dim own() As Double = Vals("ACCT=?", Acc)
        Dim PLD As Boolean = Not isB And InStr(",INC,COS,OVH,XCT,", "," & Strings.Left(Type1, 3) & ",") > 0
        If isB Then sh.Cells(8, 2).Value = own(0)
        For i = 1 To Mnthsfwd
            sh.Cells(If(isB, 8, 6), i + 2).Value = If(isB, own(i), -own(i))
            If PLD Then sh.Cells(7, i + 2).Value = own(i)
        Next
        ' Days are 3-character fields per month (a payment profile starts "PRO"); a short string means Ass2 days.
        If PLD Or Meth = "PREPAY" Or Strings.Left(Meth, 5) = "STOCK" Then
            Dim dd As String = T(If(Meth = "PREPAY" Or Strings.Left(Type1, 3) = "INC", "Ddays", "Cdays"))
            ComboBox1.SelectedIndex = If(Strings.Left(dd, 3) = "PRO", 1, 0)
            For i = 1 To Mnthsfwd
                sh.Cells(4, i + 2).Value = If(Len(dd) >= 3 * Mnthsfwd Or ComboBox1.SelectedIndex = 1, Val(Mid(dd, 3 * i - 2, 3)), N("ASS2"))
                If Meth = "PREPAY" Or Strings.Left(Meth, 5) = "STOCK" Then sh.Cells(5, i + 2).Value = Val(Mid(T("Sdays"), 3 * i - 2, 3))
            Next
        End If
        ' Invoiced / paid amounts are 12 comma-separated values per year in INV1 to INV10.
        If Meth = "ACCRUE" Or Meth = "PREPAY" Or Meth = "LOAN" Or Strings.Left(Meth, 5) = "STOCK" Or (Meth = "PYT/CHG" And Type1 = "BLO") Or Meth = "FACTOR" Then
            Dim row As Integer = If(Meth = "FACTOR", 11, 7)
            If row = 11 Then sh.Rows.Count = 13
            If Meth <> "LOAN" Then sh.Cells(row, 2).Value = N("BFPP")
            For y = 1 To Mnthsfwd \ 12
                Dim v() As String = Split(T("INV" & y), ",")
                For k = 0 To 11
                    Dim x As Double = If(v.Length = 12, Val(v(k)), 0)
                    sh.Cells(row, 12 * (y - 1) + k + 3).Value = x
                    If Meth = "LOAN" Then sh.Cells(6, 12 * (y - 1) + k + 3).Value = -x
                Next
            Next
        End If

        Dim showPct As Boolean = InStr(Meth, "%") > 0 Or Meth = "FACTOR" Or Meth = "QTYPRICE" Or CheckBox5.Checked
        If Meth = "FACTOR" Then
            Fill_Line7and9()
            For i = CInt(Period) + 1 To Mnthsfwd
                sh.Cells(12, i + 2).Value = own(i)
            Next
        End If
        If Meth = "QTYPRICE" Then
            Fill_Line1and2()
        ElseIf showPct Then
            Fill_LinePCent1and2()
        End If
        For r = 0 To 3
            SS.Sheets(0).SetRowVisible(r, showPct)
        Next
        ToolStripTextBox2.Visible = showPct
        ToolStripLabel8.Visible = showPct
        ToolStripButton2.Visible = showPct

        Dim linked As Boolean = False
        If link <> "0" And link <> "" And link <> "ENTERRATE" Then
            Accbs = link
            linked = Line6and7()
        End If
        If Strings.Left(Type1, 3) = "BPT" Then
            Fill_PAYENICBreakdown()
        ElseIf PLD And Not linked Then
            sh.Rows.Count = 13
            SLBLEffect()
        End If
        If CInt(Period) > 0 Then sh.Cells(0, 3, 8, CInt(Period) + 2).Locked = True
        Loading = wasLoading
    End Sub

    ''' <summary>Rows 0 and 1 of a % account: the base it is a percentage of (by Meth1/Meth2, or the accounts listed in Meth2) and the rates in Meth3.</summary>
    Public Sub Fill_LinePCent1and2()
        Dim m2 As String = ToolStripTextBox2.Text
        Dim b() As Double, neg As Boolean = Meth = "%SALES" Or m2 = "%SALES" Or Meth = "%PBT"
        If neg And Meth <> "%PBT" Then
            b = Vals("left(TYPE,3)='INC'")
        ElseIf Meth = "%EMP" Or m2 = "%EMP" Then
            b = Vals("left(TYPE,3)='OVE' or Meth1='EMPLOY'")
        ElseIf Meth = "%PBT" Then
            b = Vals("left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,2)='OV' or left(TYPE,3)='DEP' or left(TYPE,3)='INT' or left(TYPE,3)='XCT' or ACCT='PBTADJ'")
        Else
            ' Income accounts in the list count with their sign reversed, as in RecalcPC.
            Dim a() As String = Split(m2, ",")
            Dim c As String = "(" & String.Join(" or ", Enumerable.Repeat("ACCT=?", a.Length)) & ")"
            b = Vals(c & " and left(TYPE,1)<>'I'", a)
            Dim inc() As Double = Vals(c & " and left(TYPE,1)='I'", a)
            For i = 0 To Mnthsfwd
                b(i) -= inc(i)
            Next
        End If
        For i = 0 To Mnthsfwd
            If neg Then b(i) = -b(i)
        Next
        FillRates(b, "/100")
    End Sub

    ''' <summary>Rows 0 and 1 of a QTYPRICE account: quantities (from the STA account in Meth2 when ENTERRATE is ticked, else the Meth2 list) and the prices in Meth3.</summary>
    Public Sub Fill_Line1and2()
        Dim q(Mnthsfwd) As Double
        If CheckBox4.Checked Then
            q = Vals("ACCT=?", ToolStripTextBox2.Text)
        Else
            Dim v() As String = Split(ToolStripTextBox2.Text, ",")
            For i = 1 To Math.Min(Mnthsfwd, v.Length)
                q(i) = Val(v(i - 1))
            Next
        End If
        FillRates(q, "")
    End Sub

    ' Row 0 takes Base (months 1 on), row 1 the Meth3 rates; forecast months of row 6 become -row0*row1 & Scale.
    Private Sub FillRates(Base() As Double, Scale As String)
        Dim v() As String = Split(M3, ",")
        With SS.ActiveSheet
            For i = 1 To Mnthsfwd
                .Cells(0, i + 2).Value = Base(i)
                .Cells(1, i + 2).Value = If(i <= v.Length, Val(v(i - 1)), 0)
                If i > CInt(Period) And Meth <> "FACTOR" Then .Cells(6, i + 2).Formula = "-R[-6]C*R[-5]C" & Scale
            Next
        End With
    End Sub

    ''' <summary>
    ''' For an account linked to a balance sheet account (or the reverse), through Accbs: row 6 the P&amp;L
    ''' charge, row 8 the balance (forecast months as b/f + charge + payments) and row 7 the payments
    ''' that the stored balances imply. Returns False when the two are not such a pair.
    ''' </summary>
    Public Function Line6and7() As Boolean
        Dim lt As String = ""
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim cmd As New OleDbCommand("Select TYPE from NL" & VER & " where ACCT=? and CC=?", conn)
            cmd.Parameters.AddWithValue("?", If(Accbs, ""))
            cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
            lt = cmd.ExecuteScalar() & ""
        End Using
        Dim isB As Boolean = Strings.Left(Type1, 1) = "B"
        If lt = "" Or (Strings.Left(lt, 1) = "B") = isB Then Return False
        Dim pl() As Double = Vals("ACCT=?", If(isB, Accbs, Acc))
        Dim bs() As Double = Vals("ACCT=?", If(isB, Acc, Accbs))
        With SS.ActiveSheet
            .Cells(8, 2).Value = bs(0)
            For i = 1 To Mnthsfwd
                .Cells(6, i + 2).Value = -pl(i)
                .Cells(7, i + 2).Value = bs(i) - bs(i - 1) + pl(i)
                If i > CInt(Period) Then .Cells(8, i + 2).Formula = "RC[-1]+R[-2]C+R[-1]C" Else .Cells(8, i + 2).Value = bs(i)
            Next
        End With
        Return True
    End Function

    ' Sum of LYACT_12 (index 0) and of each month (1 to Mnthsfwd) over the CCTemp rows meeting Crit.
    Private Function Vals(Crit As String, ParamArray p() As String) As Double()
        Dim v(Mnthsfwd) As Double
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim cmd As New OleDbCommand("Select Sum(LYACT_12), " & nTSSUMBYPER & " from NL" & VER & " where (" & Crit & ") and CC=?", conn)
            For Each x In p
                cmd.Parameters.AddWithValue("?", If(x, ""))
            Next
            cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
            Using r As OleDbDataReader = cmd.ExecuteReader()
                If r.Read() Then
                    For i = 0 To Math.Min(Mnthsfwd, r.FieldCount - 1)
                        If Not IsDBNull(r(i)) Then v(i) = r(i)
                    Next
                End If
            End Using
        End Using
        Return v
    End Function

    ' The class code calls Left(text, n) unqualified; this keeps it from meaning Control.Left.
    Private Shadows Function Left(ByVal s As Object, ByVal n As Integer) As String
        Return Strings.Left(CStr(s & ""), n)
    End Function

    ' Sets a check box without running its CheckedChanged handler, which writes to NL.
    Private Sub SetCheck(c As CheckBox, v As Boolean, h As EventHandler)
        RemoveHandler c.CheckedChanged, h
        c.Checked = v
        AddHandler c.CheckedChanged, h
    End Sub
End Class
