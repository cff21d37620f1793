Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Public Class FrmForecast
    Dim i As Integer
    Dim Rpt As String
    Dim Loading As Boolean

    ''' <summary>
    ''' Action1 "BS" shows the balance sheet, anything else the P&amp;L. It is kept in Rpt because
    ''' other screens reuse Action1.
    ''' </summary>
    Private Sub FrmForecast_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Rpt = Action1
        Loading = True
        If CC = Nothing Then CC = "______"
        FrmCOA.CCList(ToolStripComboBox1)
        Loading = False
        List()
    End Sub

    ''' <summary>
    ''' One column per forecast month (nTSSUMBYPER) after the drill button and the ACCTGP0 name.
    ''' Months up to Period are marked "A" (actual).
    ''' </summary>
    Sub List()
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.ColumnHeader.RowCount = 3
        ss.ActiveSheet.ColumnHeader.AutoText = HeaderAutoText.Blank
        ss.ActiveSheet.Columns.Count = Mnthsfwd + 2
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(0).Width = 45
        ss.ActiveSheet.Columns(1).Width = 250
        ss.ActiveSheet.ColumnHeader.Cells(0, 1).Text = Company
        ss.ActiveSheet.ColumnHeader.Cells(1, 1).Text = CCentName
        For i = 1 To Mnthsfwd
            ss.ActiveSheet.ColumnHeader.Cells(2, i + 1).Text = Periods(i) & If(i <= Val(Period), "A", "")
        Next
        If Rpt = "BS" Then
            BS(ss, nTSSUMBYPER, "-", "ACCTGP,ACCTGP0", True)
        Else
            PL(ss, nTSSUMBYPER, "-", "ACCTGP,ACCTGP0", True, 0, 0)
        End If
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Loading Then Exit Sub
        CC = ToolStripComboBox1.ComboBox.SelectedValue
        CCentName = Mid(ToolStripComboBox1.ComboBox.Text, InStr(1, ToolStripComboBox1.ComboBox.Text, "-") + 1, 20)
        List()
    End Sub

    ''' <summary>
    ''' The row's ACCTGP0 (column 1) and, on P&amp;L rows, the layout section carried in the note
    ''' become Agn, the filter FrmFcastDrill lists.
    ''' </summary>
    Private Sub ss_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles ss.ButtonClicked
        Dim r As Integer = ss.ActiveSheet.ActiveRow.Index
        Dim Grp As String = ss.ActiveSheet.Cells(r, 1).Text
        If Grp = "Unidentified" Then
            Agn = "ACCTGP0 is null"
        Else
            Agn = "ACCTGP0 = '" & Replace(Grp, "'", "''") & "'"
        End If
        If ss.ActiveSheet.Cells(r, 0).Note <> "" Then Agn = Agn & " and Sect = '" & Replace(ss.ActiveSheet.Cells(r, 0).Note, "'", "''") & "'"
        Type1 = ""
        FrmCloseMgt()
        FrmOpenMgt(FrmFcastDrill)
    End Sub
End Class
