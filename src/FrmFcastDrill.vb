Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class FrmFcastDrill
    Shared ReadOnly btn As New ButtonCellType
    Shared ReadOnly dbct As New NumberCellType

    Private Sub FrmFcastDrill_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If CC = Nothing Then CC = "______"
        ' Agn is a condition on NL (TYPE = 'STA' from the menu). Type1 is not read: the editors set
        ' it to the last account's TYPE before Save & back reopens this list.
        ListAccts(ss, If(Agn = Nothing, "CC like ?", "(" & Agn & ") and CC like ?"), CC & "")
    End Sub

    ''' <summary>
    ''' Lists NL accounts matching Where (values in Vals, in "?" order). Columns: 0 drill button,
    ''' 1 ACCT, 2 ACCTName, 3 CC, 4 TYPE, 5 Meth1, 6 CCName (hidden), 7 on the forecast months.
    ''' </summary>
    Friend Shared Sub ListAccts(ss As FpSpread, Where As String, ParamArray Vals() As String)
        Dim r, i As Integer
        dbct.ShowSeparator = True
        dbct.DecimalPlaces = 0
        btn.Text = "Drill"
        ss.ActiveSheet.Reset()
        ss.ActiveSheet.RowHeaderVisible = False
        ss.ActiveSheet.Columns.Count = Mnthsfwd + 7
        ss.ActiveSheet.Rows.Count = 20000
        ss.ActiveSheet.Columns.Default.Width = 70
        ss.ActiveSheet.Columns(0).Width = 45
        ss.ActiveSheet.Columns(2).Width = 200
        ss.ActiveSheet.SetColumnVisible(6, False)
        Using cn As New OleDbConnection(strConnection)
            cn.Open()
            Dim cmd As New OleDbCommand("Select ACCT,ACCTName,CC,TYPE,Meth1,CCName," & nTSBYPER & " from NL" & VER & " where " & Where & " order by ACCT,CC", cn)
            For Each v As String In Vals
                cmd.Parameters.AddWithValue("?", v)
            Next
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            For i = 0 To 5
                ss.ActiveSheet.ColumnHeader.Cells(0, i + 1).Text = rdr.GetName(i)
            Next
            For i = 1 To Mnthsfwd
                ss.ActiveSheet.ColumnHeader.Cells(0, i + 6).Text = Periods(i)
            Next
            While rdr.Read
                ss.ActiveSheet.Cells(r, 0).CellType = btn
                ss.ActiveSheet.Cells(r, 0).Text = "Drill"
                For i = 0 To rdr.FieldCount - 1
                    If Not IsDBNull(rdr(i)) Then ss.ActiveSheet.Cells(r, i + 1).Text = rdr(i)
                Next
                r += 1
            End While
        End Using
        ss.ActiveSheet.Rows.Count = r
        If r > 0 Then ss.ActiveSheet.Cells(0, 7, r - 1, Mnthsfwd + 6).CellType = dbct
    End Sub

    ''' <summary>
    ''' Sets the globals the account editors read from the active row, as FrmStatRpt's drill does.
    ''' </summary>
    Friend Shared Sub SetAcct(ss As FpSpread)
        Dim r As Integer = ss.ActiveSheet.ActiveRow.Index
        Acc = ss.ActiveSheet.Cells(r, 1).Text
        AcctDesc = ss.ActiveSheet.Cells(r, 2).Text
        CCTemp = ss.ActiveSheet.Cells(r, 3).Text
        Type1 = ss.ActiveSheet.Cells(r, 4).Text
        Meth = ss.ActiveSheet.Cells(r, 5).Text
        Accbs = ss.ActiveSheet.Cells(r, 6).Text
        If Accbs = "0" Then Accbs = ""
    End Sub

    Private Sub ss_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles ss.ButtonClicked
        SetAcct(ss)
        Action1 = ""
        FrmCloseMgt()
        If Strings.Left(Type1, 3) = "BFA" Then
            FrmOpenMgt(FrmFAAcct)
        Else
            FrmOpenMgt(FrmNLAcct)
        End If
    End Sub

    ''' <summary>Sage Drill (button 1) and Dims Drill (button 2) for the chosen account.</summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click, ToolStripButton2.Click
        If ss.ActiveSheet.Rows.Count = 0 Then Exit Sub
        Acc = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 1).Text
        CCTemp = ss.ActiveSheet.Cells(ss.ActiveSheet.ActiveRow.Index, 3).Text
        FrmCloseMgt()
        FrmOpenMgt(If(sender Is ToolStripButton1, CType(FrmSageDrill, Form), FrmDimDrill))
    End Sub
End Class
