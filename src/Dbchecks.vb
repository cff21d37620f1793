Imports System.Data.OleDb

''' <summary>
''' Database upgrades and checks run after imports and from Utilities, plus the xlsx export and open
''' used by the grids.
''' </summary>
Module Dbchecks

    ' ACCT|TYPE|Name of the accounts the recalculation writes to.
    Const SysAccs As String = "1CASH|BCA|Cash,1PLCY|EPC|P&L Current Year,1ACCR|BWC|Accruals,1PREP|BWD|Prepayments," &
        "1ACCRS|BWC|Sales Accruals,1PREPS|BWD|Sales Prepayments,1VATI|BVP|VAT Input,1VATO|BVP|VAT Output,1VATC|BVP|VAT on Capital," &
        "VATCONTRA|BVP|VAT Control,1SLF|BSL|Sales Ledger,1PLCAP|BPL|Capital Creditors,1INT|INT|Interest,1DISP|XCT|Profit/Loss on Disposal," &
        "1INVF|SYS|Invoice Flow,1DISCOST|SYS|Disposals Cost,1DISDEPN|SYS|Disposals Depreciation,1DISSP|SYS|Disposals Proceeds," &
        "1DRAWDOWNS|SYS|Loan Drawdowns,1PAYEACC|SYS|PAYE/NIC Accrued,1DRF|SYS|Factoring Drawdowns"

    ''' <summary>Adds to NL, its versions and the FA table the columns the version 8 code reads.</summary>
    Public Sub V8Updatedb()
        Dim c As String = "ACCTGP1 TEXT(255),ACCTGP2 TEXT(255),ACCTGP3 TEXT(255),ACCTGP4 TEXT(255),SalesWIP BIT DEFAULT 0,PCENT BIT DEFAULT 0," &
            "MAPACCT INTEGER DEFAULT 0,WHOLD DOUBLE DEFAULT 0,BFPP DOUBLE DEFAULT 0,Notes TEXT(255),LinkFile TEXT(255),LinkUpdated TEXT(255)," &
            "CYIMP_1 DOUBLE DEFAULT 0,CYADJ_1 DOUBLE DEFAULT 0"
        For Each t In VerTables("NL")
            AddCols(t, c)
        Next
        ExtendtoTenYrs()
        If Not DoesTableExist("FA") Then CheckFATbl()
    End Sub

    ''' <summary>Creates the tables the imports and checks rely on when an old database lacks them.</summary>
    Public Sub NewCheckTbl()
        Dim t As String = " TEXT(255),"
        If Not DoesTableExist("TBL") Then Exec("CREATE TABLE TBL (TBL INTEGER, Tblname TEXT(255))")
        If Not DoesTableExist("NLTEMP") Then Exec("CREATE TABLE NLTEMP (ACCT" & t & "CC" & t & "TYPE" & t & "ACCTName" & t & "Sect" & t &
            "ACCTGP0" & t & "ACCTGP1" & t & "ACCTGP2" & t & "ACCTGP3" & t & "ACCTGP4 TEXT(255))")
        If Not DoesTableExist("LAYOUT") Then Exec("CREATE TABLE LAYOUT (Ref INTEGER DEFAULT 999, TYPE" & t & "ACCTGP" & t & "nTOTAL" & t &
            "ShowSectTot BIT DEFAULT 0, ID COUNTER PRIMARY KEY)")
        If Not DoesTableExist("FA") Then CheckFATbl()
        If Not DoesTableExist("ACCTGP") Then
            Exec("CREATE TABLE ACCTGP (Ref COUNTER PRIMARY KEY, TYPE" & t & "ACCTGP TEXT(255))")
            CheckMainTypes()
        End If
    End Sub

    ''' <summary>Creates the fixed asset register FA: one row per asset with monthly additions and finance terms.</summary>
    Public Sub CheckFATbl()
        Exec("CREATE TABLE FA (Ref COUNTER PRIMARY KEY, ACCT TEXT(255), CC TEXT(255), Description TEXT(255), BF DOUBLE DEFAULT 0, " &
            TSBYPER.Replace(",", " DOUBLE DEFAULT 0,") & " DOUBLE DEFAULT 0, Cost DOUBLE DEFAULT 0, Rate DOUBLE DEFAULT 0, Term INTEGER DEFAULT 0, " &
            "Deposit DOUBLE DEFAULT 0, Repayment DOUBLE DEFAULT 0, IntFreeMnths INTEGER DEFAULT 0, Balloon DOUBLE DEFAULT 0, LOANACCT TEXT(255), BALBF DOUBLE DEFAULT 0)")
    End Sub

    ''' <summary>Adds forecast years 7 to 10 (and INV7-INV10) to the NL and VOL tables that lack them.</summary>
    Public Sub ExtendtoTenYrs()
        For Each t In VerTables("NL")
            AddCols(t, Yrs7to10("") & ",INV7 TEXT(255),INV8 TEXT(255),INV9 TEXT(255),INV10 TEXT(255)")
        Next
        For Each t In VerTables("VOL")
            AddCols(t, Yrs7to10("") & "," & Yrs7to10("Q_"))
        Next
    End Sub

    ''' <summary>Clears forecast years 7 to 10 in NL and its versions when going back to six years.</summary>
    Public Sub BacktoSixYrs()
        For Each t In VerTables("NL")
            Exec("UPDATE " & t & " SET " & Yrs7to10("").Replace(" DOUBLE DEFAULT 0", "=0") & ",INV7=Null,INV8=Null,INV9=Null,INV10=Null")
        Next
    End Sub

    ' "FCT7_1 DOUBLE DEFAULT 0,..." to FCT10_12; Q = "Q_" gives the VOL quantity columns.
    Private Function Yrs7to10(Q As String) As String
        Dim s As New List(Of String)
        For y = 7 To 10
            For m = 1 To 12
                s.Add("FCT" & y & "_" & Q & m & " DOUBLE DEFAULT 0")
            Next
        Next
        Return String.Join(",", s)
    End Function

    ''' <summary>Rebuilds the account group table ACCTGP from the groups (ACCTGP0) in NL.</summary>
    Public Sub SetACCTGP()
        Exec("DELETE FROM ACCTGP")
        CheckMainTypes()
    End Sub

    ''' <summary>Adds to ACCTGP each NL group (ACCTGP0) missing there, with its main TYPE, so UpdateSort can number it.</summary>
    Public Sub CheckMainTypes()
        Exec("INSERT INTO ACCTGP (TYPE, ACCTGP) SELECT Min(NL.TYPE), NL.ACCTGP0 FROM NL LEFT JOIN ACCTGP ON NL.ACCTGP0 = ACCTGP.ACCTGP " &
            "WHERE ACCTGP.ACCTGP Is Null and NL.ACCTGP0 Is Not Null GROUP BY NL.ACCTGP0 ORDER BY Min(NL.TYPE), NL.ACCTGP0")
    End Sub

    ''' <summary>Adds the system accounts the recalculation writes to every single company that lacks them.</summary>
    Public Sub CheckSystemAcc()
        For Each a In SysAccs.Split(","c)
            Dim f() As String = a.Split("|"c)
            Exec("INSERT INTO NL (ACCT,CC,TYPE,ACCTName,ACCTGP0,Sect) SELECT ?,CC,?,?,?,'0' FROM CC WHERE " & CCNodeTest &
                " and CC<>'MAIN' and CC NOT IN (SELECT CC FROM NL WHERE ACCT=?)", f(0), f(1), f(2), f(2), f(0))
        Next
    End Sub

    ''' <summary>Deletes NL rows without an account and fills Null fields: text with '0' (Meth1 'ENTER', ACCTName the ACCT), numbers with 0.</summary>
    Public Sub RemoveBlanks()
        Exec("DELETE FROM NL WHERE ACCT Is Null or ACCT=''")
        Exec("UPDATE NL SET Meth1='ENTER' WHERE Meth1 Is Null")
        Exec("UPDATE NL SET ACCTName=ACCT WHERE ACCTName Is Null")
        FillNulls("NL", "CCName,Sect,ACCTGP0,ACCTGP1,ACCTGP2,ACCTGP3,ACCTGP4,Meth2,Meth3,Ddays,Cdays,Sdays,INV1,INV2,INV3,INV4,INV5,INV6,INV7,INV8,INV9,INV10",
            "0", "ACCT,CC,TYPE,ACCTName,ACCTGP5,ACCTGP6,ACCTGP7,ACCTGP8,Meth1,CFLINE,Notes,LinkFile,LinkUpdated")
    End Sub

    ''' <summary>Fills the Null fields of the sales volume table: Probability 1, text '-', numbers 0.</summary>
    Public Sub RemoveBlanksVol()
        Exec("UPDATE VOL" & VER & " SET Probability=1 WHERE Probability Is Null")
        FillNulls("VOL" & VER, "Product,SMAN,Spare1,Curr", "-", "CC,Customercode")
    End Sub

    ''' <summary>
    ''' Control check after an import: the balances (B and E types) and the year-to-date P&amp;L of each
    ''' company must net to nil at the imported period; the companies that do not are listed.
    ''' </summary>
    Public Sub CheckCONTROL()
        Dim ser As String = If(Period = 0, "LYACT", "CYFCT")
        Dim p As Integer = If(Period = 0, 12, CInt(Period))
        Dim ytd As New List(Of String)
        For m = 1 To p
            ytd.Add(ser & "_" & m)
        Next
        Dim msg As String = ""
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("SELECT CC, Sum(IIf(left(TYPE,1)='B' or left(TYPE,1)='E'," & ser & "_" & p & "," & String.Join("+", ytd) & ")) FROM NL " &
                "WHERE left(TYPE,1)<>'S' and ACCT<>'1CASH' and ACCT<>'1PLCY' GROUP BY CC", cn)
            Using r As OleDbDataReader = cmd.ExecuteReader()
                While r.Read()
                    If Not IsDBNull(r(1)) AndAlso Math.Abs(CDbl(r(1))) >= 1 Then msg &= vbCrLf & r(0) & ": " & Format(r(1), "#,##0.00")
                End While
            End Using
        End Using
        If msg <> "" Then MsgBox("These companies do not balance at " & ser & "_" & p & " (difference taken to 1CASH):" & msg)
    End Sub

    ''' <summary>Reports whether Excel automation is installed, with its version where the registry has it.</summary>
    Public Sub CheckOfficeInstalled()
        Try
            Dim xl As Object = CreateObject("Excel.Application")
            xl.Quit()
            Dim k = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application\CurVer")
            MsgBox("MS Office Excel is installed" & If(k Is Nothing, "", " (" & CStr(k.GetValue("")) & ")"))
        Catch ex As Exception
            MsgBox("MS Office Excel is not installed: Excel reports and add-ins will not run")
        End Try
    End Sub

    ''' <summary>Asks for a file name and saves the grid there as an xlsx workbook.</summary>
    Public Sub Savexlsx(ByVal dlg As SaveFileDialog, ByVal ss As FarPoint.Win.Spread.FpSpread)
        dlg.Filter = "xlsx file(*.xlsx)|*.xlsx"
        dlg.DefaultExt = "xlsx"
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim rs = ss.ActiveSheet.ReferenceStyle
        ss.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Try
            ss.SaveExcel(dlg.FileName, FarPoint.Excel.ExcelSaveFlags.UseOOXMLFormat Or FarPoint.Excel.ExcelSaveFlags.SaveAsViewed)
            MsgBox("Exported to " & dlg.FileName)
        Catch ex As Exception
            MsgBox("Check if file already open")
        End Try
        ss.ActiveSheet.ReferenceStyle = rs
    End Sub

    ''' <summary>Opens a workbook in Excel for the user.</summary>
    Public Sub Openxlsx(ByVal File As String)
        If IO.Path.DirectorySeparatorChar = "/"c Then File = File.Replace("\", "/")
        Try
            Process.Start("EXCEL.EXE", """" & File & """")
        Catch ex As Exception
            MsgBox("Excel could not be started to open " & File)
        End Try
    End Sub

    ' Tbl and its version copies Tbl<n> listed in TBL.
    Private Function VerTables(Tbl As String) As List(Of String)
        Dim l As New List(Of String) From {Tbl}
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Using r As OleDbDataReader = New OleDbCommand("SELECT TBL FROM TBL", cn).ExecuteReader()
                While r.Read()
                    If Not IsDBNull(r(0)) AndAlso DoesTableExist(Tbl & r(0)) Then l.Add(Tbl & r(0))
                End While
            End Using
        End Using
        Return l
    End Function

    ' Adds each "name type" of Defs (comma separated) that Tbl lacks.
    Private Sub AddCols(Tbl As String, Defs As String)
        Dim have As String = "," & String.Join(",", Fields(Tbl)).ToUpper() & ","
        For Each d In Defs.Split(","c)
            If InStr(have, "," & d.Split(" "c)(0).ToUpper() & ",") = 0 Then Exec("ALTER TABLE " & Tbl & " ADD COLUMN " & d)
        Next
    End Sub

    ' Sets Null fields of Tbl: those in TextCols to TextVal, the rest (bar Ref and those in Keep) to 0.
    Private Sub FillNulls(Tbl As String, TextCols As String, TextVal As String, Keep As String)
        For Each f In Fields(Tbl)
            Dim n As String = "," & f.ToUpper() & ","
            If InStr("," & Keep.ToUpper() & ",REF,", n) > 0 Then Continue For
            Exec("UPDATE " & Tbl & " SET [" & f & "]=? WHERE [" & f & "] Is Null", If(InStr("," & TextCols.ToUpper() & ",", n) > 0, CObj(TextVal), CObj(0)))
        Next
    End Sub

    Private Function Fields(Tbl As String) As List(Of String)
        Dim l As New List(Of String)
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Using r As OleDbDataReader = New OleDbCommand("SELECT * FROM " & Tbl & " WHERE 1=0", cn).ExecuteReader()
                For i = 0 To r.FieldCount - 1
                    l.Add(r.GetName(i))
                Next
            End Using
        End Using
        Return l
    End Function

    Private Sub Exec(Sql As String, ParamArray Values() As Object)
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand(Sql, cn)
            For Each v In Values
                cmd.Parameters.AddWithValue("?", v)
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
