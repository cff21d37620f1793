' Recalculates stored figures for one cost centre, or for every cost centre matching a pattern,
' and shows progress on the main window's status bar. BSrecalc and TSBSRecalc each run their query
' twice. The first pass counts the rows for the progress bar maximum. The second pass walks the
' rows, setting CCTemp to each cost centre before calling the per-year routines. The loop subs
' work through the forecast years in order, pairing each year with the one before it, starting
' from LYACT. Yrsfwd decides how many years are processed.
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellTypes
Imports FarPoint.Win.Spread.Model
Imports System
Imports System.Data.OleDb

Partial Module Recalc


    Dim CumDepBalbf As Double
    Dim CumDepBalbfcy As Double

    Dim SQL As String
    Dim SQL1 As String
    Dim vartext, vartext1 As String
    Dim Cnt As Integer
    Dim nPer As Integer

    Private ReadOnly Pur(13) As Double

    Public Sub BSrecalc()
        ' An underscore in CC makes the query a LIKE match, where "_" matches any single
        ' character, further limited by CCNodeTest. Without an underscore, only the exact cost
        ' centre is read.
        If InStr(CC, "_") > 0 Then
            SQL = "Select CC,Name,FXCC from CC where CC LIKE ? and " + CCNodeTest + " Order by CC;"
        Else
            SQL = "Select CC,Name,FXCC from CC where CC=?"
        End If

        Using conn1 As New OleDbConnection(strConnection)
            conn1.Open()
            Dim command As OleDbCommand = New OleDbCommand(SQL, conn1)
            ' OleDb binds parameters by position to the "?" marker, so the "@CC" name is not used.
            ' A Nothing CC is sent as an empty string.
            command.Parameters.AddWithValue("@CC", If(CC, ""))
            Dim myReader As OleDbDataReader
            myReader = command.ExecuteReader()
            ' A data reader is forward-only and reports no row count, so this first pass only
            ' counts rows to size the progress bar.
            Cnt = 0
            While myReader.Read()
                Cnt += 1
            End While

            myReader.Close()
            Cursor.Current = Cursors.WaitCursor
            MDIparent1.ToolStripProgressBar1.Minimum = 0
            MDIparent1.ToolStripProgressBar1.Maximum = Cnt
            MDIparent1.ToolStripProgressBar1.Value = 0

            ' The first reader is closed before the same command is run again, because the
            ' connection holds one open reader at a time.
            myReader = command.ExecuteReader

            While myReader.Read()
                MDIparent1.ToolStripProgressBar1.Value += 1
                MDIparent1.ToolStripStatusLabel4.Text = "Recalculating - " & myReader(0) & ";" & myReader(1)

                CCTemp = myReader(0)
                ' Only cost centres whose FXCC value is zero get the payment, fixed-asset, PC and
                ' TSWC steps. For example, a row with FXCC = 1 runs TSCalcLoop alone.
                If myReader(2) = 0 Then
                    If UseCTPyt Then CTPyts()
                    If FARecalcFlag = True Then
                        FACalc()
                        FADisposals()
                    End If
                    RecalcPCLoop()
                    TSWCCalcLoop()

                End If
                TSCalcLoop()
            End While
            myReader.Close()

            ' The flag is cleared after the whole pass, so FACalc and FADisposals run again only
            ' once something sets it to True.
            FARecalcFlag = False
            MDIparent1.ToolStripStatusLabel4.Text = ""
            Cursor.Current = Cursors.Default

            MDIparent1.ToolStripProgressBar1.Value = 0
        End Using
    End Sub
    ''' <summary>
    ''' Each call recalculates a year from the year before it. With Yrsfwd = 5 the chain stops at
    ''' FCT5, with Yrsfwd = 6 it adds FCT6, and with anything above 6 it runs through FCT10.
    ''' </summary>
    Sub RecalcPCLoop()
        RecalcPC("CYFCT", "LYACT")
        If Yrsfwd > 1 Then RecalcPC("NYFCT", "CYFCT")
        If Yrsfwd > 2 Then RecalcPC("FYFCT", "NYFCT")
        If Yrsfwd > 3 Then RecalcPC("FCT4", "FYFCT")
        If Yrsfwd > 4 Then RecalcPC("FCT5", "FCT4")
        If Yrsfwd = 6 Then
            RecalcPC("FCT6", "FCT5")
        End If
        If Yrsfwd > 6 Then
            RecalcPC("FCT6", "FCT5")
            RecalcPC("FCT7", "FCT6")
            RecalcPC("FCT8", "FCT7")
            RecalcPC("FCT9", "FCT8")
            RecalcPC("FCT10", "FCT9")
        End If
    End Sub
    ''' <summary>
    ''' Each call passes the current, prior and following year, plus an offset that grows by 36 per
    ''' year (1, 37, 73, …) and a year index. The final year passes itself as its own following
    ''' year.
    ''' </summary>
    Sub TSWCCalcLoop()
        TSWCCalc("CYFCT", "LYACT", "NYFCT", 1, 1)
        If Yrsfwd > 1 Then TSWCCalc("NYFCT", "CYFCT", "FYFCT", 37, 2)
        If Yrsfwd > 2 Then TSWCCalc("FYFCT", "NYFCT", "FCT4", 73, 3)
        If Yrsfwd > 3 Then TSWCCalc("FCT4", "FYFCT", "FCT5", 109, 4)
        If Yrsfwd > 4 Then TSWCCalc("FCT5", "FCT4", "FCT6", 145, 5)
        If Yrsfwd = 6 Then
            TSWCCalc("FCT6", "FCT5", "FCT6", 181, 6)
        End If
        If Yrsfwd > 6 Then
            TSWCCalc("FCT6", "FCT5", "FCT7", 181, 6)
            TSWCCalc("FCT7", "FCT6", "FCT8", 217, 7)
            TSWCCalc("FCT8", "FCT7", "FCT9", 253, 7)
            TSWCCalc("FCT9", "FCT8", "FCT10", 289, 7)
            TSWCCalc("FCT10", "FCT9", "FCT10", 325, 7)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other loops, FCT6 is reached by Yrsfwd &gt; 5. For an integer Yrsfwd, this covers
    ''' the same cases as the = 6 and &gt; 6 branches together.
    ''' </summary>
    Sub TSCalcLoop()
        TSCalc("CYFCT", "LYACT")
        If Yrsfwd > 1 Then TSCalc("NYFCT", "CYFCT")
        If Yrsfwd > 2 Then TSCalc("FYFCT", "NYFCT")
        If Yrsfwd > 3 Then TSCalc("FCT4", "FYFCT")
        If Yrsfwd > 4 Then TSCalc("FCT5", "FCT4")
        If Yrsfwd > 5 Then TSCalc("FCT6", "FCT5")
        If Yrsfwd > 6 Then
            TSCalc("FCT7", "FCT6")
            TSCalc("FCT8", "FCT7")
            TSCalc("FCT9", "FCT8")
            TSCalc("FCT10", "FCT9")
        End If
    End Sub

    ''' <summary>
    ''' Runs only the TSCalc step per cost centre, with no FXCC filter. RecalcPC is added when OTH
    ''' equals "PC". The forecast branch stops at FCT6.
    ''' </summary>
    Public Sub TSBSRecalc(OTH As Object)
        If InStr(CC, "_") > 0 Then
            SQL = "Select CC,Name from CC where CC LIKE ? and " + CCNodeTest + ";"
        Else
            SQL = "Select CC,Name from CC where CC=?"
        End If

        Using conn1 As New OleDbConnection(strConnection)
            conn1.Open()
            Dim command As OleDbCommand = New OleDbCommand(SQL, conn1)
            command.Parameters.AddWithValue("@CC", If(CC, ""))
            Dim myReader As OleDbDataReader
            myReader = command.ExecuteReader()
            Cnt = 0
            While myReader.Read()
                Cnt += 1
            End While

            myReader.Close()
            Cursor.Current = Cursors.WaitCursor
            MDIparent1.ToolStripProgressBar1.Minimum = 0
            MDIparent1.ToolStripProgressBar1.Maximum = Cnt
            MDIparent1.ToolStripProgressBar1.Value = 0

            myReader = command.ExecuteReader

            While myReader.Read()
                MDIparent1.ToolStripProgressBar1.Value += 1
                MDIparent1.ToolStripStatusLabel4.Text = "Recalculating - " & myReader(0) & ";" & myReader(1)
                ' Refresh repaints the status bar while this loop keeps the UI thread busy.
                MDIparent1.Refresh()

                CCTemp = myReader(0)
                ' Budget sets and LYACT are built from the actual year before them. PYACT is
                ' recalculated from itself.
                If TS = "CYBUD" Or TS = "CYBUD2" Then
                    TSCalc(TS, "LYACT")

                ElseIf TS = "LYACT" Then
                    TSCalc(TS, "PYACT")

                ElseIf TS = "PYACT" Then
                    TSCalc(TS, "PYACT")

                Else
                    TSCalc("CYFCT", "LYACT")
                    If OTH = "PC" Then RecalcPC("CYFCT", "LYACT")
                    If Yrsfwd > 1 Then
                        TSCalc("NYFCT", "CYFCT")
                        If OTH = "PC" Then RecalcPC("NYFCT", "CYFCT")
                    End If
                    If Yrsfwd > 2 Then
                        TSCalc("FYFCT", "NYFCT")
                        If OTH = "PC" Then RecalcPC("FYFCT", "NYFCT")
                    End If
                    If Yrsfwd > 3 Then
                        TSCalc("FCT4", "FYFCT")
                        If OTH = "PC" Then RecalcPC("FCT4", "FYFCT")
                    End If
                    If Yrsfwd > 4 Then
                        TSCalc("FCT5", "FCT4")
                        If OTH = "PC" Then RecalcPC("FCT5", "FCT4")
                    End If
                    If Yrsfwd > 5 Then
                        TSCalc("FCT6", "FCT5")
                        If OTH = "PC" Then RecalcPC("FCT6", "FCT5")
                    End If
                End If
            End While
            myReader.Close()
            MDIparent1.ToolStripStatusLabel4.Text = ""
            Cursor.Current = Cursors.Default

            MDIparent1.ToolStripProgressBar1.Value = 0

            conn1.Close()
        End Using
    End Sub
End Module
