Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Chooses the company file in ProPath\dbase and opens it: the settings, the period calendar and
''' the main window. Opened at the start, by File › Change Company and after a Restore.
''' </summary>
Public Class FrmCoSelector

    Private Sub FrmCoSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        ListBox1.Items.Clear()
        For Each f As FileInfo In New DirectoryInfo(ProPath & "\dbase").GetFiles()
            If LCase(f.Extension) = ".mdb" Or LCase(f.Extension) = ".accdb" Then ListBox1.Items.Add(f.Name)
        Next
        If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = Math.Max(0, ListBox1.Items.IndexOf(If(Dbsource, "")))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, ListBox1.DoubleClick
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dbsource = ListBox1.SelectedItem
        OpenCompany()
    End Sub

    ''' <summary>
    ''' Loads the company settings from Ass (ref=1) and the user's rights, upgrades the database
    ''' if it is older than the program, reads PER and shows the main window for the company.
    ''' </summary>
    Public Sub OpenCompany()
        strConnection = "PROVIDER=" & Provider & ";DATA SOURCE=" & ProPath & "\dbase\" & Dbsource & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        cn = New OleDbConnection(strConnection)
        Dim a As DataRow, Users As New DataTable
        Using da As New OleDbDataAdapter("Select * from Ass where Ref=1", strConnection)
            Dim dt As New DataTable
            da.Fill(dt)
            a = dt.Rows(0)
        End Using
        Using da As New OleDbDataAdapter("Select * from Users where Userid=?", strConnection)
            da.SelectCommand.Parameters.AddWithValue("@Userid", strUserid)
            da.Fill(Users)
        End Using
        Use10 = a("BSN")
        Yrsfwd = If(Use10, 10, 6)
        Invx = Yrsfwd
        Mnthsfwd = Invx * 12
        nTSBYPER = If(Use10, TSBYPER10, TSBYPER)
        nTSSUMBYPER = If(Use10, TSSUMBYPER10, TSSUMBYPER)
        ZeroStr = String.Join(",", Enumerable.Repeat("0", Mnthsfwd))
        FXActive = a("FXActive") : IMPSYNCActive = a("IMPSYNCActive") : DashActive = a("DashActive")
        EmpActive = a("EmpActive") : VolActive = a("VolActive") : CustActive = a("CustActive")
        CCs = a("CCs") : PlanMode = a("PlanMode") : UseQty = a("UseQty") : UseCP = a("UseCP") : UseCTPyt = a("UseCTPyt")
        EnterDep = a("EnterDep") : VAT60 = a("VAT60") : MnthlyVAT = a("MnthlyVAT") : ENTERVATACT = a("ENTERVATACT")
        DEPNINMNTH1 = a("DEPNINMNTH1") : Mnth1days = a("Mnth1days") : DepBelowLine = a("DepBelowLine")
        ShowOHActive = a("ShowOHActive") : ShowPCActive = a("ShowPCActive") : ShowINCActive = a("ShowINCActive")
        VATPC = a("VATPC") : nicper = a("nicper") : nicST1 = a("nicST1") : ernicpc1 = a("ernicpc1")
        nicST2 = a("nicST2") : ernicpc2 = a("ernicpc2") : DepMeth = a("DepMeth") & "" : DEPN = a("DEPN") & "" : Colw = a("Colw")
        CCSQLStr = "Select CC, CC & ' - ' & Name & '~' & ADJ from CC order by CC"
        DistinctStr = "DISTINCTROW"
        ' A user with no row of restrictions has every right.
        Access = True : Payroll = True : ChangeData = True : UserDept = ""
        If Users.Rows.Count > 0 Then
            Access = Users.Rows(0)("Access") : Payroll = Users.Rows(0)("Payroll")
            ChangeData = Users.Rows(0)("ChangeData") : UserDept = Users.Rows(0)("UserDept") & ""
        End If
        User = strUserid
        VER = ""
        TS = "CYFCT"
        CC = "______"
        CheckdbVersion(a("Version") & "")
        LoadPeriod()
        CalcPeriods()
        YTD()

        Close()
        If Application.OpenForms.OfType(Of MDIParent1).Any() Then
            Changeco = True
            MDIParent1.Close()
        End If
        MDIParent1.Show()
        Changeco = False
        Dept = If(Register = "RegL", "ACCTGP1", a("Dept") & "")   ' a Light licence has department group 1 only (FrmProcess)
        MDIParent1.ListVersions()
        MDIParent1.ToolStripDropDownButton2.Text = "Main"
        MDIParent1.ToolStripDropDownButton1.Text = Period
        PeriodLabel()
        RefreshStatusBar()
        Setmenus()
    End Sub

End Class
