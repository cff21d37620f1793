' Holds the program's shared state as public module fields, along with the routines that fill that
' state and apply it to the main MDI window. LoadPeriod reads Period, cy and Startmnth from the
' PER table. CalcPeriods turns cy and Startmnth into the "Mmm,YYYY" labels in Periods, PeriodsLY
' and PeriodsPY. PeriodLabel and Setmenus then read Period, those labels and the licence and
' feature flags to set the window's label, menus and toolbar, while YTD and YTDV2 turn Period into
' SQL sum expressions over the twelve month columns, alongside the fixed column lists and the
' SYSACC filter text kept here. LoadPeriod therefore has to run before CalcPeriods, and both
' before PeriodLabel, Setmenus or either YTD routine, or those read stale or empty values. The
' remaining routines raise the database version, open and close MDI children, test for tables in
' the database or an Excel workbook, and copy the FX table in from Plan.mdb.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Data
Imports System.Data.OleDb

Module Main

    ''' <summary>
    ''' Arrays are declared by upper bound, so Periods holds indices 0 to 121 and the others 0 to
    ''' 13. CalcPeriods fills Periods from 1 up to 120 for a January start and up to 72 otherwise,
    ''' and fills PeriodsLY and PeriodsPY from 1 to 12. Index 0 is never written here, and Mnth is
    ''' not filled in this module.
    ''' </summary>
    Public Mnth(13) As String, Periods(121) As String, PeriodsLY(13) As String, PeriodsPY(13) As String
    Public FARecalcFlag As Object = True
    Public Agn As String, Meth As String, Acc As String, AcctDesc As String, AccumAcc As String, Accbs As String
    Public FXCCStr As String
    ''' <summary>
    ''' CCNodeTest is the text of an expression and is not evaluated here. Placed in a query, it is
    ''' true only for rows whose CC value contains no underscore, because InStr returns 0 when the
    ''' character is absent.
    ''' </summary>
    Public Accorig As String, CCSQLStr As String, CC As String, CCTemp As String, CCNodeTest As String = "InStr(CC, '_') = 0"
    Public Colw As Integer, DepRate As String, DepMeth As String
    Public VATPC As Decimal
    Public Yrsfwd As String, TS As String, VER As String, Dept As String, DeptName As String, DeptFilter As String, DEPN As String, UserDept As String
    Public File1 As String, fld As String, Fm1 As String, Action1 As String, Type1 As String
    Public ADJCC As Boolean, ShowOHActive As Boolean, ShowINCActive As Boolean, ShowPCActive As Boolean
    Public Curr As String, NoVersions As Integer, Company As String
    Public Register As String, Changeco As Boolean, CCentName As String
    Public Rptsect As String, DistinctStr As String, bfTS As String
    Public strUserid As String, strPassword As String, User As String, Controllerpwd As String
    Public ProgVersion As Double, Installdate As String, Serialno As String, Modules As String
    Public Checks As Boolean

    Public nicper As Double, nicST1 As Double, ernicpc1 As Double, nicST2 As Double, ernicpc2 As Double
    Public BRB As String, HRB As String, PAYENICcr As Boolean, dbVersion As String
    Public VATRpt As Boolean, Pyts As Boolean
    Public Mnthsfwd As Integer, Access As Boolean, Payroll As Boolean, ChangeData As Boolean
    Public Yrs As Integer, Div As String, EmpActive As Boolean, IMPSYNCActive As Boolean, CustActive As Integer
    Public DEPNINMNTH1 As Boolean, Mnth1days As Boolean, DepBelowLine As Boolean, GA7 As Boolean, FXActive As Boolean
    Public MnthlyVAT As Boolean, VolActive As Boolean
    Public EnterDep As Boolean, CCs As Boolean, VAT60 As Boolean, PlanMode As Boolean, DashActive As Boolean, UseQty As Boolean
    Public UseCP As Boolean, UseCTPyt As Boolean

    'Financial Period Settings
    Public Period As String, cy As Integer, Startmnth As String, ENTERVATACT As Boolean
    ''' <summary>
    ''' YTD or YTDV2 sets the YTD strings from Period, and the same routines set the TOT strings as
    ''' full twelve-month sums. All of them are SQL expression text over the month columns. The YTD
    ''' strings keep their last values when Period is outside 1 to 12.
    ''' </summary>
    Public CYFCTYTD As String, FYFCTYTD As String, CYBUDYTD As String, CYBUD1YTD As String, CYBUD2YTD As String, LYACTYTD As String
    Public V1CYFCTYTD As String, V2CYFCTYTD As String, V1CYFCTTOT As String, V2CYFCTTOT As String
    Public CYFCTTOT As String, CYBUDTOT As String, CYBUD2TOT As String, NYFCTTOT As String, FYFCTTOT As String, FCT4TOT As String
    Public FCT5TOT As String, FCT6TOT As String, FCT7TOT As String, FCT8TOT As String, FCT9TOT As String, FCT10TOT As String
    Public LYACTTOT As String, PYACTTOT As String
    ''' <summary>
    ''' Comma-separated list of six series (CYFCT, NYFCT, FYFCT and FCT4 to FCT6), each with twelve
    ''' month columns, giving 72 names. The names run series by series, in month order within each
    ''' series.
    ''' </summary>
    Public TSBYPER As String = "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12,NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12,FYFCT_1,FYFCT_2,FYFCT_3,FYFCT_4,FYFCT_5,FYFCT_6,FYFCT_7,FYFCT_8,FYFCT_9,FYFCT_10,FYFCT_11,FYFCT_12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12"
    ''' <summary>
    ''' The same list extended with FCT7 to FCT10, giving ten series and 120 names. 120 is also the
    ''' highest Periods index that CalcPeriods fills, which it does for a January start.
    ''' </summary>
    Public TSBYPER10 As String = "CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12,NYFCT_1,NYFCT_2,NYFCT_3,NYFCT_4,NYFCT_5,NYFCT_6,NYFCT_7,NYFCT_8,NYFCT_9,NYFCT_10,NYFCT_11,NYFCT_12,FYFCT_1,FYFCT_2,FYFCT_3,FYFCT_4,FYFCT_5,FYFCT_6,FYFCT_7,FYFCT_8,FYFCT_9,FYFCT_10,FYFCT_11,FYFCT_12,FCT4_1,FCT4_2,FCT4_3,FCT4_4,FCT4_5,FCT4_6,FCT4_7,FCT4_8,FCT4_9,FCT4_10,FCT4_11,FCT4_12,FCT5_1,FCT5_2,FCT5_3,FCT5_4,FCT5_5,FCT5_6,FCT5_7,FCT5_8,FCT5_9,FCT5_10,FCT5_11,FCT5_12,FCT6_1,FCT6_2,FCT6_3,FCT6_4,FCT6_5,FCT6_6,FCT6_7,FCT6_8,FCT6_9,FCT6_10,FCT6_11,FCT6_12,FCT7_1,FCT7_2,FCT7_3,FCT7_4,FCT7_5,FCT7_6,FCT7_7,FCT7_8,FCT7_9,FCT7_10,FCT7_11,FCT7_12,FCT8_1,FCT8_2,FCT8_3,FCT8_4,FCT8_5,FCT8_6,FCT8_7,FCT8_8,FCT8_9,FCT8_10,FCT8_11,FCT8_12,FCT9_1,FCT9_2,FCT9_3,FCT9_4,FCT9_5,FCT9_6,FCT9_7,FCT9_8,FCT9_9,FCT9_10,FCT9_11,FCT9_12,FCT10_1,FCT10_2,FCT10_3,FCT10_4,FCT10_5,FCT10_6,FCT10_7,FCT10_8,FCT10_9,FCT10_10,FCT10_11,FCT10_12"
    ''' <summary>
    ''' TSBYPER with each column wrapped in Sum(). Its 72 items keep the same order as that list, so
    ''' they line up with it item by item.
    ''' </summary>
    Public TSSUMBYPER As String = "Sum(CYFCT_1),Sum(CYFCT_2),Sum(CYFCT_3),Sum(CYFCT_4),Sum(CYFCT_5),Sum(CYFCT_6),Sum(CYFCT_7),Sum(CYFCT_8),Sum(CYFCT_9),Sum(CYFCT_10),Sum(CYFCT_11),Sum(CYFCT_12),Sum(NYFCT_1),Sum(NYFCT_2),Sum(NYFCT_3),Sum(NYFCT_4),Sum(NYFCT_5),Sum(NYFCT_6),Sum(NYFCT_7),Sum(NYFCT_8),Sum(NYFCT_9),Sum(NYFCT_10),Sum(NYFCT_11),Sum(NYFCT_12),Sum(FYFCT_1),Sum(FYFCT_2),Sum(FYFCT_3),Sum(FYFCT_4),Sum(FYFCT_5),Sum(FYFCT_6),Sum(FYFCT_7),Sum(FYFCT_8),Sum(FYFCT_9),Sum(FYFCT_10),Sum(FYFCT_11),Sum(FYFCT_12),Sum(FCT4_1),Sum(FCT4_2),Sum(FCT4_3),Sum(FCT4_4),Sum(FCT4_5),Sum(FCT4_6),Sum(FCT4_7),Sum(FCT4_8),Sum(FCT4_9),Sum(FCT4_10),Sum(FCT4_11),Sum(FCT4_12),Sum(FCT5_1),Sum(FCT5_2),Sum(FCT5_3),Sum(FCT5_4),Sum(FCT5_5),Sum(FCT5_6),Sum(FCT5_7),Sum(FCT5_8),Sum(FCT5_9),Sum(FCT5_10),Sum(FCT5_11),Sum(FCT5_12),Sum(FCT6_1),Sum(FCT6_2),Sum(FCT6_3),Sum(FCT6_4),Sum(FCT6_5),Sum(FCT6_6),Sum(FCT6_7),Sum(FCT6_8),Sum(FCT6_9),Sum(FCT6_10),Sum(FCT6_11),Sum(FCT6_12)"
    ''' <summary>
    ''' Sum() form of TSBYPER10, with 120 items in the same order.
    ''' </summary>
    Public TSSUMBYPER10 As String = "Sum(CYFCT_1),Sum(CYFCT_2),Sum(CYFCT_3),Sum(CYFCT_4),Sum(CYFCT_5),Sum(CYFCT_6),Sum(CYFCT_7),Sum(CYFCT_8),Sum(CYFCT_9),Sum(CYFCT_10),Sum(CYFCT_11),Sum(CYFCT_12),Sum(NYFCT_1),Sum(NYFCT_2),Sum(NYFCT_3),Sum(NYFCT_4),Sum(NYFCT_5),Sum(NYFCT_6),Sum(NYFCT_7),Sum(NYFCT_8),Sum(NYFCT_9),Sum(NYFCT_10),Sum(NYFCT_11),Sum(NYFCT_12),Sum(FYFCT_1),Sum(FYFCT_2),Sum(FYFCT_3),Sum(FYFCT_4),Sum(FYFCT_5),Sum(FYFCT_6),Sum(FYFCT_7),Sum(FYFCT_8),Sum(FYFCT_9),Sum(FYFCT_10),Sum(FYFCT_11),Sum(FYFCT_12),Sum(FCT4_1),Sum(FCT4_2),Sum(FCT4_3),Sum(FCT4_4),Sum(FCT4_5),Sum(FCT4_6),Sum(FCT4_7),Sum(FCT4_8),Sum(FCT4_9),Sum(FCT4_10),Sum(FCT4_11),Sum(FCT4_12),Sum(FCT5_1),Sum(FCT5_2),Sum(FCT5_3),Sum(FCT5_4),Sum(FCT5_5),Sum(FCT5_6),Sum(FCT5_7),Sum(FCT5_8),Sum(FCT5_9),Sum(FCT5_10),Sum(FCT5_11),Sum(FCT5_12),Sum(FCT6_1),Sum(FCT6_2),Sum(FCT6_3),Sum(FCT6_4),Sum(FCT6_5),Sum(FCT6_6),Sum(FCT6_7),Sum(FCT6_8),Sum(FCT6_9),Sum(FCT6_10),Sum(FCT6_11),Sum(FCT6_12),Sum(FCT7_1),Sum(FCT7_2),Sum(FCT7_3),Sum(FCT7_4),Sum(FCT7_5),Sum(FCT7_6),Sum(FCT7_7),Sum(FCT7_8),Sum(FCT7_9),Sum(FCT7_10),Sum(FCT7_11),Sum(FCT7_12),Sum(FCT8_1),Sum(FCT8_2),Sum(FCT8_3),Sum(FCT8_4),Sum(FCT8_5),Sum(FCT8_6),Sum(FCT8_7),Sum(FCT8_8),Sum(FCT8_9),Sum(FCT8_10),Sum(FCT8_11),Sum(FCT8_12),Sum(FCT9_1),Sum(FCT9_2),Sum(FCT9_3),Sum(FCT9_4),Sum(FCT9_5),Sum(FCT9_6),Sum(FCT9_7),Sum(FCT9_8),Sum(FCT9_9),Sum(FCT9_10),Sum(FCT9_11),Sum(FCT9_12),Sum(FCT10_1),Sum(FCT10_2),Sum(FCT10_3),Sum(FCT10_4),Sum(FCT10_5),Sum(FCT10_6),Sum(FCT10_7),Sum(FCT10_8),Sum(FCT10_9),Sum(FCT10_10),Sum(FCT10_11),Sum(FCT10_12)"
    ''' <summary>
    ''' Holds 36 names: twelve months each of PYACT, LYACT and CYFCT, in that order. The prior-year
    ''' block comes first and the current-year forecast last.
    ''' </summary>
    Public ACTTSBYPER As String = "PYACT_1,PYACT_2,PYACT_3,PYACT_4,PYACT_5,PYACT_6,PYACT_7,PYACT_8,PYACT_9,PYACT_10,PYACT_11,PYACT_12,LYACT_1,LYACT_2,LYACT_3,LYACT_4,LYACT_5,LYACT_6,LYACT_7,LYACT_8,LYACT_9,LYACT_10,LYACT_11,LYACT_12,CYFCT_1,CYFCT_2,CYFCT_3,CYFCT_4,CYFCT_5,CYFCT_6,CYFCT_7,CYFCT_8,CYFCT_9,CYFCT_10,CYFCT_11,CYFCT_12"

    'DB connection settings
    Public Dbsource As String, ProPath As String, Provider As String, cn As OleDbConnection, cnodbc As Odbc.OdbcConnection
    Public cn1 As OleDbConnection, strConnection As String
    ''' <summary>
    ''' strConnPlan is assigned inside UpdateFXTbl, which points it at Plan.mdb.
    ''' </summary>
    Public strConn4Cast As String, strConnPlan As String, Use10 As Boolean, ZeroStr As String

    'Flags
    Public SYSACC As String = "(NL.ACCT <> '1CASH' and left(NL.ACCT,5) <> '1ACCR' and left(NL.ACCT,5) <> '1PREP' and NL.ACCT <> '1DISP' and NL.ACCT <> 'VATCONTRA' and left(NL.ACCT,3) <> '1PL' and left(NL.ACCT,3) <> '1SL' and NL.ACCT <> '1INT' and left(NL.TYPE,1) <> 'S' and left(NL.ACCT,4) <> '1VAT' and left(NL.ACCT,1) <> 'Z')"
    Public CoDigits As Integer = 3, UseAutoUpdate As Boolean = True, Invx As Integer
    Public nTSBYPER As String, nTSSUMBYPER As String

    Public Function GetVersion(ByVal Version As String) As String
        Dim varr As String()
        varr = Split(Version, ".")
        Return String.Format("{0:00000}{1:00000}{2:00000}{3:00000}", Int(varr(0)), Int(varr(1)), Int(varr(2)), Int(varr(3)))
    End Function
    ''' <summary>
    ''' Upgrades the database when the number in the last four characters of CurVersion is below the
    ''' program's own version number. It runs each schema step whose threshold the database has not
    ''' reached, then stores the program version in Ass row ref=1 and tells the user. When the
    ''' database is already current nothing happens, not even a message.
    ''' </summary>
    Public Sub CheckdbVersion(CurVersion)
        Dim ProgVersion As Double = Left(My.Application.Info.Version.ToString, 3) + Mid(My.Application.Info.Version.ToString, 5, 1)
        ' Right(CurVersion, 4) is text compared with a Double, so it is converted to a number. A
        ' stored "7.04" against program 8.03 runs the upgrade; a stored "8.03" does not. The
        ' stored version must therefore end in a four-character number.
        If Right(CurVersion, 4) < ProgVersion Then
            ' dbVersion is set only on this path; when no upgrade is needed it keeps whatever
            ' value it had.
            dbVersion = ProgVersion
            Dim CurDbVersion As Double = Right(CurVersion, 4)

            ' Both steps test the stored version, not each other. A database at 7.04 gets
            ' V8Updatedb and then NewCheckTbl, one at 7.50 gets only V8Updatedb, and one at 8.00
            ' gets neither but still has its version raised.
            If Right(CurVersion, 4) < 8 Then
                Dbchecks.V8Updatedb()
            End If

            If Right(CurVersion, 4) < 7.05 Then
                Dbchecks.NewCheckTbl()
            End If

            ' The version row is written only after both steps return. If either throws, Ass keeps
            ' the old version and the check repeats on the next call.
            Using cn As New OleDbConnection(strConnection)
                cn.Open()
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand
                cmd.Connection = cn
                ' dbVersion holds the Double as text, so the row gets a value such as '8.03',
                ' which fits the four-character read above on later runs.
                cmd.CommandText = "UPDATE Ass Set Version = '" & dbVersion & "' where ref=1;"
                cmd.ExecuteNonQuery()
            End Using
            MsgBox("Database Updated from " & CurVersion & " to " & dbVersion)

        End If
    End Sub
    Public Sub RefreshStatusBar()
        ' Example: ProPath "D:\Plan", Dbsource "Co1.mdb" and VER "2" give "D:\Plan\dbase\Co1.mdb
        ' NL2; VOL2; EMP2".
        MDIParent1.ToolStripStatusLabel1.Text = ProPath + "\dbase\" + Dbsource + " NL" + VER + "; VOL" + VER + "; EMP" + VER
    End Sub

    ''' <summary>
    ''' Reads every row of PER and copies columns 0, 1 and 2 into Period, cy and Startmnth. With
    ''' several rows the last one read wins, and with none the three fields keep their previous
    ''' values. A NULL in any of these columns makes CStr or CInt throw.
    ''' </summary>
    Public Sub LoadPeriod()
        Dim sql As String

        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            sql = "Select * from PER;"
            Dim Cmdret As New OleDbCommand(sql, cn)
            Dim myReader As OleDbDataReader = Cmdret.ExecuteReader()
            While myReader.Read()
                ' Columns are read by position, so PER must list period, year and start month in
                ' that order.
                Period = CStr(myReader(0))
                cy = CInt(myReader(1))
                Startmnth = CStr(myReader(2))
            End While
        End Using

    End Sub

    ''' <summary>
    ''' Period is a String compared with numbers, so "0" and "00" both match 0 and show Forecast
    ''' Mode. Values 1 to 12 show the matching CalcPeriods label, so CalcPeriods must run first or
    ''' the label is blank. Any other number leaves the label as it was, and non-numeric text throws
    ''' on the first comparison.
    ''' </summary>
    Public Sub PeriodLabel()
        If Period = 0 Then
            MDIParent1.ToolStripLabel1.Text = "Forecast Mode"
        ElseIf Period = 1 Then
            MDIParent1.ToolStripLabel1.Text = Periods(1)
        ElseIf Period = 2 Then
            MDIParent1.ToolStripLabel1.Text = Periods(2)
        ElseIf Period = 3 Then
            MDIParent1.ToolStripLabel1.Text = Periods(3)
        ElseIf Period = 4 Then
            MDIParent1.ToolStripLabel1.Text = Periods(4)
        ElseIf Period = 5 Then
            MDIParent1.ToolStripLabel1.Text = Periods(5)
        ElseIf Period = 6 Then
            MDIParent1.ToolStripLabel1.Text = Periods(6)
        ElseIf Period = 7 Then
            MDIParent1.ToolStripLabel1.Text = Periods(7)
        ElseIf Period = 8 Then
            MDIParent1.ToolStripLabel1.Text = Periods(8)
        ElseIf Period = 9 Then
            MDIParent1.ToolStripLabel1.Text = Periods(9)
        ElseIf Period = 10 Then
            MDIParent1.ToolStripLabel1.Text = Periods(10)
        ElseIf Period = 11 Then
            MDIParent1.ToolStripLabel1.Text = Periods(11)
        ElseIf Period = 12 Then
            MDIParent1.ToolStripLabel1.Text = Periods(12)
        End If
    End Sub

    ''' <summary>
    ''' Builds labels of the form "Mmm,YYYY" starting at Startmnth in year cy. Periods(1) is the
    ''' start month, and each later index is the next calendar month, rolling into the next year
    ''' after December. A January start fills indices 1 to 120 (ten years); every other start fills
    ''' 1 to 72 (six years). Afterwards PeriodsLY and PeriodsPY repeat the first twelve labels one
    ''' and two years earlier.
    ''' </summary>
    Public Sub CalcPeriods()
        ' Month is a local 1-based array of English abbreviations with index 0 unused; every
        ' branch indexes it. It shadows the Month function inside this routine.
        Dim x As Integer, Month(13) As String

        Month(1) = "Jan"
        Month(2) = "Feb"
        Month(3) = "Mar"
        Month(4) = "Apr"
        Month(5) = "May"
        Month(6) = "Jun"
        Month(7) = "Jul"
        Month(8) = "Aug"
        Month(9) = "Sep"
        Month(10) = "Oct"
        Month(11) = "Nov"
        Month(12) = "Dec"
        ' Periods(1) copies Startmnth exactly as stored, while all later labels come from the
        ' Month table. A start written differently, such as "April", therefore shows as is here
        ' but falls into the final Else branch below.
        Periods(1) = Startmnth + "," + CStr(cy)

        ' Each branch first finishes the start year, then writes whole years of twelve with
        ' Month(x - offset) and cy + n, where offset is the index just before that year's January.
        ' Example for "Apr" and cy 2023: indices 2 to 9 give May to Dec 2023, 10 to 21 give Jan to
        ' Dec 2024, and 70 to 72 end at Mar,2029.
        If Startmnth = "Jan" Then
            x = 2
            Do While x <= 12
                Periods(x) = Month(x) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 13
            Do While x <= 24
                Periods(x) = Month(x - 12) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 25
            Do While x <= 36
                Periods(x) = Month(x - 24) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 37
            Do While x <= 48
                Periods(x) = Month(x - 36) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 49
            Do While x <= 60
                Periods(x) = Month(x - 48) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 61
            Do While x <= 72
                Periods(x) = Month(x - 60) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            x = 73
            Do While x <= 84
                Periods(x) = Month(x - 72) + "," + CStr(cy + 6)
                x = x + 1
            Loop
            x = 85
            Do While x <= 96
                Periods(x) = Month(x - 84) + "," + CStr(cy + 7)
                x = x + 1
            Loop
            x = 97
            Do While x <= 108
                Periods(x) = Month(x - 96) + "," + CStr(cy + 8)
                x = x + 1
            Loop
            x = 109
            Do While x <= 120
                Periods(x) = Month(x - 108) + "," + CStr(cy + 9)
                x = x + 1
            Loop
        ElseIf Startmnth = "Feb" Then
            ' For a Feb start, indices 2 to 11 are Mar to Dec of cy. The single line after the
            ' loops fills index 72 with Jan of cy + 6 to complete 72 months.
            x = 2
            Do While x <= 11
                Periods(x) = Month(x + 1) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 12
            Do While x <= 23
                Periods(x) = Month(x - 11) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 24
            Do While x <= 35
                Periods(x) = Month(x - 23) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 36
            Do While x <= 47
                Periods(x) = Month(x - 35) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 48
            Do While x <= 59
                Periods(x) = Month(x - 47) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 60
            Do While x <= 71
                Periods(x) = Month(x - 59) + "," + CStr(cy + 5)
                x = x + 1
            Loop

            Periods(72) = Month(1) + "," + CStr(cy + 6)
        ElseIf Startmnth = "Mar" Then
            ' For a Mar start, nine months run to Dec in cy, then whole years begin at index 11.
            ' The two single lines close the run at Jan and Feb of cy + 6.
            x = 2
            Do While x <= 10
                Periods(x) = Month(x + 2) + "," + CStr(cy)

                x = x + 1
            Loop
            x = 11
            Do While x <= 22
                Periods(x) = Month(x - 10) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 23
            Do While x <= 34
                Periods(x) = Month(x - 22) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 35
            Do While x <= 46
                Periods(x) = Month(x - 34) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 47
            Do While x <= 58
                Periods(x) = Month(x - 46) + "," + CStr(cy + 4)

                x = x + 1
            Loop
            x = 59
            Do While x <= 70
                Periods(x) = Month(x - 58) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            Periods(71) = Month(1) + "," + CStr(cy + 6)
            Periods(72) = Month(2) + "," + CStr(cy + 6)
        ElseIf Startmnth = "Apr" Then
            x = 2
            Do While x <= 9
                Periods(x) = Month(x + 3) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 10
            Do While x <= 21
                Periods(x) = Month(x - 9) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 22
            Do While x <= 33
                Periods(x) = Month(x - 21) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 34
            Do While x <= 45
                Periods(x) = Month(x - 33) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 46
            Do While x <= 57
                Periods(x) = Month(x - 45) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 58
            Do While x <= 69
                Periods(x) = Month(x - 57) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            Periods(70) = Month(1) + "," + CStr(cy + 6)
            Periods(71) = Month(2) + "," + CStr(cy + 6)
            Periods(72) = Month(3) + "," + CStr(cy + 6)
        ElseIf Startmnth = "May" Then
            x = 2
            Do While x <= 8
                Periods(x) = Month(x + 4) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 9
            Do While x <= 20
                Periods(x) = Month(x - 8) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 21
            Do While x <= 32
                Periods(x) = Month(x - 20) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 33
            Do While x <= 44
                Periods(x) = Month(x - 32) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 45
            Do While x <= 56
                Periods(x) = Month(x - 44) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 57
            Do While x <= 68
                Periods(x) = Month(x - 56) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            Periods(69) = Month(1) + "," + CStr(cy + 6)
            Periods(70) = Month(2) + "," + CStr(cy + 6)
            Periods(71) = Month(3) + "," + CStr(cy + 6)
            Periods(72) = Month(4) + "," + CStr(cy + 6)
        ElseIf Startmnth = "Jun" Then
            x = 2
            Do While x <= 7
                Periods(x) = Month(x + 5) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 8
            Do While x <= 19
                Periods(x) = Month(x - 7) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 20
            Do While x <= 31
                Periods(x) = Month(x - 19) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 32
            Do While x <= 43
                Periods(x) = Month(x - 31) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 44
            Do While x <= 55
                Periods(x) = Month(x - 43) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 56
            Do While x <= 67
                Periods(x) = Month(x - 55) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            Periods(68) = Month(1) + "," + CStr(cy + 6)
            Periods(69) = Month(2) + "," + CStr(cy + 6)
            Periods(70) = Month(3) + "," + CStr(cy + 6)
            Periods(71) = Month(4) + "," + CStr(cy + 6)
            Periods(72) = Month(5) + "," + CStr(cy + 6)
        ElseIf Startmnth = "Jul" Then
            ' From July on, the last partial year is written by a loop rather than single lines.
            ' In every non-January branch, index 72 is the month before the start month, six years
            ' on.
            x = 2
            Do While x <= 6
                Periods(x) = Month(x + 6) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 7
            Do While x <= 18
                Periods(x) = Month(x - 6) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 19
            Do While x <= 30
                Periods(x) = Month(x - 18) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 31
            Do While x <= 42
                Periods(x) = Month(x - 30) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 43
            Do While x <= 54
                Periods(x) = Month(x - 42) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 55
            Do While x <= 66
                Periods(x) = Month(x - 54) + "," + CStr(cy + 5)
                x = x + 1
            Loop

            x = 67
            Do While x <= 72
                Periods(x) = Month(x - 66) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        ElseIf Startmnth = "Aug" Then
            x = 2
            Do While x <= 5
                Periods(x) = Month(x + 7) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 6
            Do While x <= 17
                Periods(x) = Month(x - 5) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 18
            Do While x <= 29
                Periods(x) = Month(x - 17) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 30
            Do While x <= 41
                Periods(x) = Month(x - 29) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 42
            Do While x <= 53
                Periods(x) = Month(x - 41) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 54
            Do While x <= 65
                Periods(x) = Month(x - 53) + "," + CStr(cy + 5)
                x = x + 1
            Loop

            x = 66
            Do While x <= 72
                Periods(x) = Month(x - 65) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        ElseIf Startmnth = "Sep" Then
            x = 2
            Do While x <= 4
                Periods(x) = Month(x + 8) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 5
            Do While x <= 16
                Periods(x) = Month(x - 4) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 17
            Do While x <= 28
                Periods(x) = Month(x - 16) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 29
            Do While x <= 40
                Periods(x) = Month(x - 28) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 41
            Do While x <= 52
                Periods(x) = Month(x - 40) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 53
            Do While x <= 64
                Periods(x) = Month(x - 52) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            x = 65
            Do While x <= 72
                Periods(x) = Month(x - 64) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        ElseIf Startmnth = "Oct" Then
            x = 2
            Do While x <= 3
                Periods(x) = Month(x + 9) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 4
            Do While x <= 15
                Periods(x) = Month(x - 3) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 16
            Do While x <= 27
                Periods(x) = Month(x - 15) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 28
            Do While x <= 39
                Periods(x) = Month(x - 27) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 40
            Do While x <= 51
                Periods(x) = Month(x - 39) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 52
            Do While x <= 63
                Periods(x) = Month(x - 51) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            x = 64
            Do While x <= 72
                Periods(x) = Month(x - 63) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        ElseIf Startmnth = "Nov" Then
            ' The Nov loop runs once, writing only Dec of cy at index 2.
            x = 2
            Do While x <= 2
                Periods(x) = Month(x + 10) + "," + CStr(cy)
                x = x + 1
            Loop
            x = 3
            Do While x <= 14
                Periods(x) = Month(x - 2) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 15
            Do While x <= 26
                Periods(x) = Month(x - 14) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 27
            Do While x <= 38
                Periods(x) = Month(x - 26) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 39
            Do While x <= 50
                Periods(x) = Month(x - 38) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 51
            Do While x <= 62
                Periods(x) = Month(x - 50) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            x = 63
            Do While x <= 72
                Periods(x) = Month(x - 62) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        Else
            ' Else covers "Dec" and any value that matches none of the names above, and treats
            ' both as a December start: January goes at index 2 in cy + 1. Example: Startmnth
            ' "Dec" and cy 2023 give Dec,2023, then Jan,2024 at index 2, ending with Nov,2029 at
            ' 72.
            x = 2
            Do While x <= 13
                Periods(x) = Month(x - 1) + "," + CStr(cy + 1)
                x = x + 1
            Loop
            x = 14
            Do While x <= 25
                Periods(x) = Month(x - 13) + "," + CStr(cy + 2)
                x = x + 1
            Loop
            x = 26
            Do While x <= 37
                Periods(x) = Month(x - 25) + "," + CStr(cy + 3)
                x = x + 1
            Loop
            x = 38
            Do While x <= 49
                Periods(x) = Month(x - 37) + "," + CStr(cy + 4)
                x = x + 1
            Loop
            x = 50
            Do While x <= 61
                Periods(x) = Month(x - 49) + "," + CStr(cy + 5)
                x = x + 1
            Loop
            x = 62
            Do While x <= 72
                Periods(x) = Month(x - 61) + "," + CStr(cy + 6)
                x = x + 1
            Loop

        End If
        ' The year arithmetic relies on each label ending in a four-digit year. Right(…, 4) is
        ' converted to a number and reduced, so "Apr,2023" gives "Apr,2022" here and "Apr,2021" in
        ' PeriodsPY. Only the first twelve labels, the first financial year, are copied.
        x = 1
        Do While x <= 12
            PeriodsLY(x) = Left(Periods(x), 3) + "," + CStr((Right(Periods(x), 4)) - 1)
            x = x + 1
        Loop
        x = 1
        Do While x <= 12
            PeriodsPY(x) = Left(Periods(x), 3) + "," + CStr((Right(Periods(x), 4)) - 2)
            x = x + 1
        Loop

    End Sub

    ''' <summary>
    ''' Applies licence, feature and user rules to MDIParent1's menus and toolbar. Blocks run in
    ''' order and a later block can undo an earlier one, so the last block that touches an item
    ''' decides its state. Items handled only by hiding or disabling are not restored by a later
    ''' call; only the blocks with an Else branch set both states.
    ''' </summary>
    Public Sub Setmenus()
        ' Only the user id CONTROLLER keeps the restricted-user item, and even that user loses it
        ' below under RegL, UnReg or RegSN.
        If strUserid <> "CONTROLLER" Then
            MDIParent1.RestrictedUserToolStripMenuItem.Visible = False
        End If

        ' Only UnReg loses the reports menu; RegL keeps it.
        If Register = "UnReg" Then
            MDIParent1.ReportsToolStripMenuItem.Enabled = False
        End If
        ' RegL and UnReg hide the advanced items and rename ToolStripButton8 to TB. The FX and
        ' Dimensions import items stay hidden because their blocks below also exclude these
        ' registrations. The staff and sales items can be shown again, however, by the EmpActive
        ' and VolActive blocks, which do not test Register.
        If Register = "RegL" Or Register = "UnReg" Then
            MDIParent1.ToolStripLabel3.Visible = False
            MDIParent1.ToolStripDropDownButton2.Visible = False
            MDIParent1.VersioningToolStripMenuItem.Visible = False
            MDIParent1.RestrictedUserToolStripMenuItem.Visible = False
            MDIParent1.FXImportToolStripMenuItem.Visible = False
            MDIParent1.ImportFromDimensionsToolStripMenuItem.Visible = False
            MDIParent1.ToolStripSeparator4.Visible = False
            MDIParent1.SalesToolStripMenuItem.Visible = False
            MDIParent1.ToolStripButton4.Visible = False
            MDIParent1.StaffToolStripMenuItem.Visible = False
            MDIParent1.ToolStripButton6.Visible = False
            MDIParent1.VersioningToolStripMenuItem.Visible = False
            MDIParent1.ToolStripDropDownButton2.Visible = False
            MDIParent1.ToolStripLabel3.Visible = False
            MDIParent1.CompaniesToolStripMenuItem.Visible = False
            MDIParent1.RestrictedUserToolStripMenuItem.Visible = False
            MDIParent1.PLLayoutToolStripMenuItem.Visible = False
            MDIParent1.ToolStripButton8.Text = "TB"    'rename to lite TB
            MDIParent1.CustomPack1ToolStripMenuItem.Visible = False
        End If

        ' RegSN keeps the other features but not the restricted-user item.
        If Register = "RegSN" Then
            MDIParent1.RestrictedUserToolStripMenuItem.Visible = False
        End If

        ' This block sets the item in both directions, so it decides FX import visibility for
        ' every registration until the Access block below.
        If FXActive = True And Not (Register = "RegL" Or Register = "UnReg") Then
            MDIParent1.FXImportToolStripMenuItem.Visible = True
        Else
            MDIParent1.FXImportToolStripMenuItem.Visible = False
        End If

        ' Dimensions import follows the same rule as FX import, keyed on IMPSYNCActive, and no
        ' later block changes it.
        If IMPSYNCActive = True And Not (Register = "RegL" Or Register = "UnReg") Then
            MDIParent1.ImportFromDimensionsToolStripMenuItem.Visible = True
        Else
            MDIParent1.ImportFromDimensionsToolStripMenuItem.Visible = False
        End If

        ' ToolStripButton9 is shown only outside forecast mode (Period other than 0) and only for
        ' registrations other than RegL and UnReg.
        If DashActive = True And Register <> "RegL" And Register <> "UnReg" And Period <> 0 Then
            MDIParent1.ToolStripButton9.Visible = True
        Else
            MDIParent1.ToolStripButton9.Visible = False
        End If

        ' Modules acts as a set of letters: any value containing E enables staff, and the exact
        ' value "Z" enables every module tested here. Example: "EV" shows staff and sales, while
        ' "V" shows only sales.
        If (EmpActive = True And (InStr(Modules, "E") > 0 Or (Modules = "Z"))) Then 'Staff
            MDIParent1.StaffToolStripMenuItem.Visible = True
            MDIParent1.ToolStripButton6.Visible = True
        Else
            MDIParent1.StaffToolStripMenuItem.Visible = False
            MDIParent1.ToolStripButton6.Visible = False
        End If

        ' Sales follows the staff rule using V. A department-restricted user still has it disabled
        ' by the block below.
        If (VolActive = True And (InStr(Modules, "V") > 0 Or (Modules = "Z"))) Then 'Volumes
            MDIParent1.SalesToolStripMenuItem.Visible = True
            MDIParent1.ToolStripButton4.Visible = True
        Else
            MDIParent1.SalesToolStripMenuItem.Visible = False
            MDIParent1.ToolStripButton4.Visible = False
        End If

        ' CustActive is an Integer compared with True, which converts to -1. Only the value -1
        ' shows the menu; 1 or any other value hides it.
        If CustActive = True Then   'Cust excel reports
            MDIParent1.ExcelReportsToolStripMenuItem.Visible = True
        Else
            MDIParent1.ExcelReportsToolStripMenuItem.Visible = False
        End If

        ' A string compared with Nothing treats Nothing as empty, so both an unset and an empty
        ' UserDept mean no department restriction. Any non-empty value disables the file, admin,
        ' reports and several data menus.
        If UserDept <> Nothing Then   'Dept restrictions
            MDIParent1.FileMenu.Enabled = False
            MDIParent1.AdminMenu.Enabled = False
            MDIParent1.FileMenu.Enabled = False
            MDIParent1.ReportsToolStripMenuItem.Enabled = False
            ' Every toolbar item is disabled first. The Staff button alone is then enabled again
            ' when staff are active.
            For Each ctlItem As ToolStripItem In MDIParent1.ToolStrip.Items 'Disable all
                ctlItem.Enabled = False
            Next
            MDIParent1.BalanceSheetToolStripMenuItem.Enabled = False
            MDIParent1.SalesToolStripMenuItem.Enabled = False
            MDIParent1.YrPlanToolToolStripMenuItem.Enabled = False

            If EmpActive = True Then
                MDIParent1.ToolStripButton6.Enabled = True
            End If
        End If


        ' Without Access the admin items are hidden. This runs after the feature blocks, so it
        ' overrides FX import even when FXActive is set.
        If Access = False Then  'Disable restricted admin functions
            MDIParent1.AdminMenu.Visible = False
            MDIParent1.ToolStripButton5.Visible = False
            MDIParent1.ToolStripButton8.Visible = False
            MDIParent1.BackupToolStripMenuItem.Visible = False
            MDIParent1.RestoreToolStripMenuItem.Visible = False
            MDIParent1.ChangeCoToolStripMenuItem.Visible = False
            MDIParent1.FXImportToolStripMenuItem.Visible = False
            MDIParent1.CompactDatabaseToolStripMenuItem.Visible = False
        End If

        ' Payroll = False hides staff last, overriding the EmpActive and Modules result above.
        If Payroll = False Then
            MDIParent1.ToolStripButton6.Visible = False
            MDIParent1.StaffToolStripMenuItem.Visible = False
        End If

        ' This is the final setting for the TB button. It is shown when Period is not 0 for a user
        ' with Access, and it is hidden in forecast mode.
        If Period = 0 Then  'Disable TB button
            MDIParent1.ToolStripButton8.Visible = False
        ElseIf Access = True Then
            MDIParent1.ToolStripButton8.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the YTD strings to SQL sums of month columns 1 through Period for the current-year
    ''' forecast, FY forecast, the three budgets and last-year actuals. Period "3" gives "CYFCT_1 +
    ''' CYFCT_2 + CYFCT_3". Columns are unqualified, so they must be unambiguous in the query that
    ''' uses them. Period 0, or any value outside 1 to 12, matches no branch and leaves the YTD
    ''' strings from the last call, while the TOT strings are set on every call.
    ''' </summary>
    Public Sub YTD()
        If Period = 1 Then
            CYFCTYTD = "CYFCT_1"
            FYFCTYTD = "FYFCT_1"
            CYBUDYTD = "CYBUD_1"
            CYBUD1YTD = "CYBUD1_1"
            CYBUD2YTD = "CYBUD2_1"
            LYACTYTD = "LYACT_1"
        ElseIf Period = 2 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2"
            FYFCTYTD = "FYFCT_1 + FYFCT_2"
            CYBUDYTD = "CYBUD_1 + CYBUD_2"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2"
            LYACTYTD = "LYACT_1 + LYACT_2"
        ElseIf Period = 3 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3"
        ElseIf Period = 4 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4"
        ElseIf Period = 5 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5"
        ElseIf Period = 6 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6"
        ElseIf Period = 7 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7"
        ElseIf Period = 8 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7 + CYBUD1_8"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8"
        ElseIf Period = 9 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8 + FYFCT_9"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8 + CYBUD_9"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7 + CYBUD1_8 + CYBUD1_9"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8 + CYBUD2_9"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8 + LYACT_9"
        ElseIf Period = 10 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8 + FYFCT_9 + FYFCT_10"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8 + CYBUD_9 + CYBUD_10"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7 + CYBUD1_8 + CYBUD1_9 + CYBUD1_10"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8 + CYBUD2_9 + CYBUD2_10"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8 + LYACT_9 + LYACT_10"
        ElseIf Period = 11 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10 + CYFCT_11"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8 + FYFCT_9 + FYFCT_10 + FYFCT_11"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8 + CYBUD_9 + CYBUD_10 + CYBUD_11"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7 + CYBUD1_8 + CYBUD1_9 + CYBUD1_10 + CYBUD1_11"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8 + CYBUD2_9 + CYBUD2_10 + CYBUD2_11"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8 + LYACT_9 + LYACT_10 + LYACT_11"
        ElseIf Period = 12 Then
            CYFCTYTD = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10 + CYFCT_11 + CYFCT_12"
            FYFCTYTD = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8 + FYFCT_9 + FYFCT_10 + FYFCT_11 + FYFCT_12"
            CYBUDYTD = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8 + CYBUD_9 + CYBUD_10 + CYBUD_11 + CYBUD_12"
            CYBUD1YTD = "CYBUD1_1 + CYBUD1_2 + CYBUD1_3 + CYBUD1_4 + CYBUD1_5 + CYBUD1_6 + CYBUD1_7 + CYBUD1_8 + CYBUD1_9 + CYBUD1_10 + CYBUD1_11 + CYBUD1_12"
            CYBUD2YTD = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8 + CYBUD2_9 + CYBUD2_10 + CYBUD2_11 + CYBUD2_12"
            LYACTYTD = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8 + LYACT_9 + LYACT_10 + LYACT_11 + LYACT_12"
        End If

        ' Totals always span all twelve months, whatever Period is. YTDV2 does not touch the NY,
        ' FY, FCT4 to FCT10, LY, PY or CYBUD2 totals set here.
        CYFCTTOT = "CYFCT_1 + CYFCT_2 + CYFCT_3 + CYFCT_4 + CYFCT_5 + CYFCT_6 + CYFCT_7 + CYFCT_8 + CYFCT_9 + CYFCT_10 + CYFCT_11 + CYFCT_12"
        CYBUDTOT = "CYBUD_1 + CYBUD_2 + CYBUD_3 + CYBUD_4 + CYBUD_5 + CYBUD_6 + CYBUD_7 + CYBUD_8 + CYBUD_9 + CYBUD_10 + CYBUD_11 + CYBUD_12"
        CYBUD2TOT = "CYBUD2_1 + CYBUD2_2 + CYBUD2_3 + CYBUD2_4 + CYBUD2_5 + CYBUD2_6 + CYBUD2_7 + CYBUD2_8 + CYBUD2_9 + CYBUD2_10 + CYBUD2_11 + CYBUD2_12"
        NYFCTTOT = "NYFCT_1 + NYFCT_2 + NYFCT_3 + NYFCT_4 + NYFCT_5 + NYFCT_6 + NYFCT_7 + NYFCT_8 + NYFCT_9 + NYFCT_10 + NYFCT_11 + NYFCT_12"
        FYFCTTOT = "FYFCT_1 + FYFCT_2 + FYFCT_3 + FYFCT_4 + FYFCT_5 + FYFCT_6 + FYFCT_7 + FYFCT_8 + FYFCT_9 + FYFCT_10 + FYFCT_11 + FYFCT_12"
        FCT4TOT = "FCT4_1 + FCT4_2 + FCT4_3 + FCT4_4 + FCT4_5 + FCT4_6 + FCT4_7 + FCT4_8 + FCT4_9 + FCT4_10 + FCT4_11 + FCT4_12"
        FCT5TOT = "FCT5_1 + FCT5_2 + FCT5_3 + FCT5_4 + FCT5_5 + FCT5_6 + FCT5_7 + FCT5_8 + FCT5_9 + FCT5_10 + FCT5_11 + FCT5_12"
        FCT6TOT = "FCT6_1 + FCT6_2 + FCT6_3 + FCT6_4 + FCT6_5 + FCT6_6 + FCT6_7 + FCT6_8 + FCT6_9 + FCT6_10 + FCT6_11 + FCT6_12"
        FCT7TOT = "FCT7_1 + FCT7_2 + FCT7_3 + FCT7_4 + FCT7_5 + FCT7_6 + FCT7_7 + FCT7_8 + FCT7_9 + FCT7_10 + FCT7_11 + FCT7_12"
        FCT8TOT = "FCT8_1 + FCT8_2 + FCT8_3 + FCT8_4 + FCT8_5 + FCT8_6 + FCT8_7 + FCT8_8 + FCT8_9 + FCT8_10 + FCT8_11 + FCT8_12"
        FCT9TOT = "FCT9_1 + FCT9_2 + FCT9_3 + FCT9_4 + FCT9_5 + FCT9_6 + FCT9_7 + FCT9_8 + FCT9_9 + FCT9_10 + FCT9_11 + FCT9_12"
        FCT10TOT = "FCT10_1 + FCT10_2 + FCT10_3 + FCT10_4 + FCT10_5 + FCT10_6 + FCT10_7 + FCT10_8 + FCT10_9 + FCT10_10 + FCT10_11 + FCT10_12"
        LYACTTOT = "LYACT_1 + LYACT_2 + LYACT_3 + LYACT_4 + LYACT_5 + LYACT_6 + LYACT_7 + LYACT_8 + LYACT_9 + LYACT_10 + LYACT_11 + LYACT_12"
        PYACTTOT = "PYACT_1 + PYACT_2 + PYACT_3 + PYACT_4 + PYACT_5 + PYACT_6 + PYACT_7 + PYACT_8 + PYACT_9 + PYACT_10 + PYACT_11 + PYACT_12"

    End Sub
    ''' <summary>
    ''' Builds the same month-range sums as YTD, but prefixes each column with a table alias: NL for
    ''' the base, "NL" &amp; Vern for the first compared version, and the fixed alias NL2 for the
    ''' second. Example: Vern 3 and Period 2 give V1CYFCTYTD "NL3.CYFCT_1 + NL3.CYFCT_2". It also
    ''' writes CYFCTYTD, CYBUDYTD, CYFCTTOT and CYBUDTOT, so those carry the NL. prefix until YTD
    ''' runs again. An empty Vern makes the V1 strings identical to the base ones.
    ''' </summary>
    Public Sub YTDV2(ByVal Vern)

        If Period = 1 Then
            CYFCTYTD = "NL.CYFCT_1"
            CYBUDYTD = "NL.CYBUD_1"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1"
            V2CYFCTYTD = "NL2.CYFCT_1"
        ElseIf Period = 2 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2"
        ElseIf Period = 3 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3"
        ElseIf Period = 4 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4"
        ElseIf Period = 5 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5"
        ElseIf Period = 6 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6"
        ElseIf Period = 7 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7"
        ElseIf Period = 8 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8"
        ElseIf Period = 9 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8 + NL.CYFCT_9"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8 + NL.CYBUD_9"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8 + NL" & Vern & ".CYFCT_9"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8 + NL2.CYFCT_9"
        ElseIf Period = 10 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8 + NL.CYFCT_9 + NL.CYFCT_10"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8 + NL.CYBUD_9 + NL.CYBUD_10"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8 + NL" & Vern & ".CYFCT_9 + NL" & Vern & ".CYFCT_10"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8 + NL2.CYFCT_9 + NL2.CYFCT_10"
        ElseIf Period = 11 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8 + NL.CYFCT_9 + NL.CYFCT_10 + NL.CYFCT_11"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8 + NL.CYBUD_9 + NL.CYBUD_10 + NL.CYBUD_11"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8 + NL" & Vern & ".CYFCT_9 + NL" & Vern & ".CYFCT_10 + NL" & Vern & ".CYFCT_11"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8 + NL2.CYFCT_9 + NL2.CYFCT_10 + NL2.CYFCT_11"
        ElseIf Period = 12 Then
            CYFCTYTD = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8 + NL.CYFCT_9 + NL.CYFCT_10 + NL.CYFCT_11 + NL.CYFCT_12"
            CYBUDYTD = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8 + NL.CYBUD_9 + NL.CYBUD_10 + NL.CYBUD_11 + NL.CYBUD_12"
            V1CYFCTYTD = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8 + NL" & Vern & ".CYFCT_9 + NL" & Vern & ".CYFCT_10 + NL" & Vern & ".CYFCT_11 + NL" & Vern & ".CYFCT_12"
            V2CYFCTYTD = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8 + NL2.CYFCT_9 + NL2.CYFCT_10 + NL2.CYFCT_11 + NL2.CYFCT_12"
        End If
        ' These totals are set on every call regardless of Period, like the TOT strings in YTD.
        CYFCTTOT = "NL.CYFCT_1 + NL.CYFCT_2 + NL.CYFCT_3 + NL.CYFCT_4 + NL.CYFCT_5 + NL.CYFCT_6 + NL.CYFCT_7 + NL.CYFCT_8 + NL.CYFCT_9 + NL.CYFCT_10 + NL.CYFCT_11 + NL.CYFCT_12"
        CYBUDTOT = "NL.CYBUD_1 + NL.CYBUD_2 + NL.CYBUD_3 + NL.CYBUD_4 + NL.CYBUD_5 + NL.CYBUD_6 + NL.CYBUD_7 + NL.CYBUD_8 + NL.CYBUD_9 + NL.CYBUD_10 + NL.CYBUD_11 + NL.CYBUD_12"
        V1CYFCTTOT = "NL" & Vern & ".CYFCT_1 + NL" & Vern & ".CYFCT_2 + NL" & Vern & ".CYFCT_3 + NL" & Vern & ".CYFCT_4 + NL" & Vern & ".CYFCT_5 + NL" & Vern & ".CYFCT_6 + NL" & Vern & ".CYFCT_7 + NL" & Vern & ".CYFCT_8 + NL" & Vern & ".CYFCT_9 + NL" & Vern & ".CYFCT_10 + NL" & Vern & ".CYFCT_11 + NL" & Vern & ".CYFCT_12"
        V2CYFCTTOT = "NL2.CYFCT_1 + NL2.CYFCT_2 + NL2.CYFCT_3 + NL2.CYFCT_4 + NL2.CYFCT_5 + NL2.CYFCT_6 + NL2.CYFCT_7 + NL2.CYFCT_8 + NL2.CYFCT_9 + NL2.CYFCT_10 + NL2.CYFCT_11 + NL2.CYFCT_12"
    End Sub
    ''' <summary>
    ''' MdiChildren returns an array taken when it is read, so closing forms during the loop does
    ''' not disturb the iteration. Close raises each child's closing events, and a child that
    ''' cancels closing stays open.
    ''' </summary>
    Public Sub FrmCloseMgt()
        'close all child windows
        For Each ChildForm As Form In MDIParent1.MdiChildren
            ChildForm.Close()
        Next

    End Sub
    ''' <summary>
    ''' Frm is untyped, so its members are bound at run time and a non-form argument fails only when
    ''' these lines run. MdiParent is set before Show so the form opens inside MDIParent1 rather
    ''' than as a top-level window. It is maximised after it is shown.
    ''' </summary>
    Public Sub FrmOpenMgt(ByVal Frm)
        Frm.MdiParent = MDIParent1
        Frm.Show()
        Frm.WindowState = FormWindowState.Maximized

    End Sub
    ''' <summary>
    ''' Asks the OLE DB schema for tables whose name equals tblName. The four restrictions are
    ''' catalog, schema, table name and table type, and Nothing leaves a restriction open. With no
    ''' type restriction, any entry of that name counts, views and system tables included. A new
    ''' connection is opened for each call.
    ''' </summary>
    Public Function DoesTableExist(ByVal tblName As String) As Boolean
        Dim dt As DataTable
        Dim bT As Boolean
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            dt = cn.GetSchema("Tables", New String() {Nothing, Nothing, tblName, Nothing})
            If dt.Rows.Count = 0 Then
                bT = False
            Else
                bT = True
            End If
            dt.Dispose()
            cn.Close()
        End Using
        Return bT
    End Function
    ''' <summary>
    ''' Runs the same test as DoesTableExist, but against an Excel workbook rather than the company
    ''' database. File1 must be set before the call, and opening the connection throws if the
    ''' workbook cannot be opened.
    ''' </summary>
    Public Function DoesTableExistxls(ByVal tblName As String) As Boolean
        Dim dt As DataTable
        Dim bT As Boolean
        Dim strxlsconDB As String

        ' The workbook path is ProPath\Custom\, then the database file name without .mdb, then
        ' File1. Dbsource "Co1.mdb" and File1 "Rpt.xlsx" give ProPath\Custom\Co1\Rpt.xlsx. Replace
        ' is case-sensitive by default, so a name ending in ".MDB" keeps its extension in the
        ' folder name. HDR=YES reads the first row of each sheet as column names.
        strxlsconDB = "PROVIDER= Microsoft.ACE.OLEDB.12.0;DATA SOURCE=" + ProPath + "\Custom\" + Replace(Dbsource, ".mdb", "") + "\" + File1 + ";" & _
        "Extended Properties='Excel 12.0 Xml;HDR=YES';"

        Using cn As New OleDbConnection(strxlsconDB)
            cn.Open()
            ' The ACE provider lists worksheets with a trailing $, as in Sheet1$, so tblName must
            ' include the $ to match a sheet. Named ranges are listed without it.
            dt = cn.GetSchema("Tables", New String() {Nothing, Nothing, tblName, Nothing})
            If dt.Rows.Count = 0 Then
                bT = False
            Else
                bT = True
            End If
            dt.Dispose()
            cn.Close()
        End Using
        Return bT
    End Function
    ''' <summary>
    ''' Replaces the FX table in the company database with a copy of FX from Plan.mdb. The table is
    ''' dropped first because SELECT ... INTO creates its target and fails if that table already
    ''' exists. On Error Resume Next lets the drop fail when FX is absent and carry on. An error in
    ''' the copy is raised to the caller.
    ''' </summary>
    Public Sub UpdateFXTbl()
        'Save FX Table from Plan.mdb
        On Error Resume Next

        ' This drop runs on strConnection, while the copy below writes to ProPath\dbase\Dbsource.
        ' The two must name the same file for the old table to be replaced.
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand
            cmd.Connection = cn
            cmd.CommandText = "DROP TABLE FX;"
            cmd.ExecuteNonQuery()
        End Using

        On Error GoTo 0
        ' strConnPlan is a module field, so this assignment also leaves it pointing at Plan.mdb
        ' for any later code that reads it.
        strConnPlan = "PROVIDER=" + Provider + ";" + "DATA SOURCE=" + ProPath + "\Plan.mdb;" + ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Using cn As New OleDbConnection(strConnPlan)
            cn.Open()
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand
            cmd.Connection = cn
            ' The statement runs on the Plan.mdb connection, so FROM FX reads Plan's table. The IN
            ' clause, with an empty database type and a bracketed path;PWD target, sends the new
            ' FX table to the company database file.
            cmd.CommandText = "SELECT FX.* INTO FX IN ''[" + ProPath + "\dbase\" + Dbsource + ";PWD=YOUR_DB_PASSWORD]" + " FROM FX;"
            cmd.ExecuteNonQuery()
        End Using

    End Sub


End Module
