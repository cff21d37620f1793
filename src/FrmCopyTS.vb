Imports System.Data.OleDb

''' <summary>
''' Copy/Zero TS: copies the twelve months of one time series (CYFCT, NYFCT, ... in NL of the
''' current version) onto another, or zeroes the To series, for every account whose CC matches
''' the chosen CC (a code with "_" covers a group of cost centres).
''' </summary>
Public Class FrmCopyTS
    Dim SQL As String
    Dim i As Integer

    Private Sub FrmCopyTS_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Dict As New Dictionary(Of String, String)
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim Reader As OleDbDataReader = New OleDbCommand(CCSQLStr, Conn).ExecuteReader
            While Reader.Read()
                Dict.Add(Replace(Replace(Reader(1), "~-1", "~A"), "~0", ""), CStr(Reader(0)))
            End While
            Reader.Close()
        End Using
        ToolStripComboBox1.ComboBox.DataSource = New BindingSource(Dict, Nothing)
        ToolStripComboBox1.ComboBox.DisplayMember = "Key"
        ToolStripComboBox1.ComboBox.ValueMember = "Value"
        ToolStripComboBox1.ComboBox.SelectedValue = If(CC, "______")
        ' The series FrmDE offers: the forecast years up to Yrsfwd, actuals and budgets.
        Dim Series As New List(Of String) From {"CYFCT", "NYFCT", "FYFCT"}
        For i = 4 To Val(Yrsfwd)
            Series.Add("FCT" & i)
        Next
        Series.AddRange({"LYACT", "PYACT", "CYBUD", "CYBUD2"})
        ToolStripComboBox2.Items.AddRange(Series.ToArray)
        ToolStripComboBox3.Items.AddRange(Series.ToArray)
        ToolStripComboBox2.SelectedIndex = 0
        ToolStripComboBox3.SelectedIndex = Series.Count - 2
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        If ToolStripComboBox2.Text = ToolStripComboBox3.Text Then Exit Sub
        SQL = ""
        For i = 1 To 12
            SQL &= "," & ToolStripComboBox3.Text & "_" & i & "=" & ToolStripComboBox2.Text & "_" & i
        Next
        UpdateTS("Copy " & ToolStripComboBox2.Text & " to " & ToolStripComboBox3.Text)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        SQL = ""
        For i = 1 To 12
            SQL &= "," & ToolStripComboBox3.Text & "_" & i & "=0"
        Next
        UpdateTS("Zero " & ToolStripComboBox3.Text)
    End Sub

    ''' <summary>
    ''' Runs the SET list built in SQL on NL of the current version for the chosen CC.
    ''' </summary>
    Private Sub UpdateTS(What As String)
        If MsgBox(What & " for CC " & ToolStripComboBox1.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim cmd As New OleDbCommand("UPDATE NL" & VER & " SET " & Mid(SQL, 2) & " WHERE CC like ?;", Conn)
            cmd.Parameters.AddWithValue("@CC", CStr(ToolStripComboBox1.ComboBox.SelectedValue))
            MsgBox(What & ": " & cmd.ExecuteNonQuery() & " accounts updated")
        End Using
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.Close()
    End Sub
End Class
