' Shows a spreadsheet dashboard for the CC code and refreshes it when either toolbar combo
' changes. On load, GetCC fills ToolStripComboBox3 with CC choices. The NL query then fills
' ToolStripComboBox1 with Dept values, and List opens the workbook, sizes the sheet and calls
' RefreshRpt2. Loading stays True until List ends, so combo events raised during setup skip the
' refresh.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Data.OleDb
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Printing
Imports FarPoint.CalcEngine
Imports FarPoint.Win.Spread.UndoRedo

Public Class FrmDashboard
    Dim Vartext, SQL As String
    Dim Loading As Boolean

    Private Sub FrmDashboard_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Loading = True
        ' An empty CC becomes the placeholder, and only then is CCentName set to Company.
        If CC = "" Or CC = "______" Then CC = "______" : CCentName = Company
        GetCC()
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            ToolStripComboBox1.Items.Add("Select..")
            ' With LIKE, each underscore in the placeholder matches one character. TYPE values
            ' starting with SYS, B or E, and exactly STA, are excluded.
            SQL = "Select " & DistinctStr & " " & Dept & " from NL" & VER & " WHERE CC like ? and left(TYPE,3) <> 'SYS' and left(TYPE,1) <> 'B' and left(TYPE,1) <> 'E' and TYPE <> 'STA' GROUP BY " & Dept & ""
            Dim CMD As OleDbCommand = New OleDbCommand(SQL, Conn)
            CMD.Parameters.AddWithValue("?", CC)
            Dim Dr As OleDbDataReader = CMD.ExecuteReader
            ' "Select.." is always at index 0, but it is selected only when the query returned
            ' rows.
            If Dr.HasRows Then
                While Dr.Read
                    ToolStripComboBox1.Items.Add(Dr(0))
                End While
                ToolStripComboBox1.SelectedIndex = 0
            End If
        End Using
        List()
    End Sub

    Sub List()
        ' The workbook path uses the database file name without ".mdb".
        ss.OpenExcel(ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\Dashboard.xlsx", FarPoint.Excel.ExcelOpenFlags.NoFlagsSet)
        ss.TabStripPolicy = TabStripPolicy.Always
        ss.ActiveSheet.Cells(2, 4).Text = CC
        Dim aa As New SheetSkin("TestSkin", Color.LightYellow, Color.LightYellow, Color.Black, Color.Gray, GridLines.None, Color.Red, Color.LightYellow, Color.Orange, Color.LightYellow, Color.Empty, Color.Empty, True, True, True, False, False)
        aa.Apply(ss)
        ' Optional sizes are read from the sheet and truncated by Int, so 12.7 gives 12 columns.
        If ss.ActiveSheet.Cells(3, 1).Value <> Nothing Then ss.ActiveSheet.ColumnCount = Int(ss.ActiveSheet.Cells(3, 1).Value)
        If ss.ActiveSheet.Cells(4, 1).Value <> Nothing Then ss.ActiveSheet.Rows.Count = Int(ss.ActiveSheet.Cells(4, 1).Value)
        RefreshRpt2(ss)
        ' Columns 0 to 6, which include the sizing cells and the CC cell, are hidden after the
        ' refresh.
        For x = 0 To 6
            ss.ActiveSheet.SetColumnVisible(x, False)
        Next
        Loading = False
        ' Loading is already False here, so a selection change refreshes the report again.
        ToolStripComboBox3.ComboBox.SelectedValue = CC
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Not Loading Then
            RefreshRpt2(ss)
        End If
    End Sub

    Sub GetCC()
        Using Conn As New OleDbConnection(strConnection)
            Conn.Open()
            Dim dt As New Dictionary(Of String, String)
            SQL = CCSQLStr
            Dim CMD As OleDbCommand = New OleDbCommand(SQL, Conn)
            Dim Dr As OleDbDataReader = CMD.ExecuteReader
            While Dr.Read
                ' "~-1" becomes "~A" and "~0" is removed. Dictionary.Add throws if two rows yield
                ' the same text.
                Vartext = Replace(Dr(1), "~-1", "~A")
                Vartext = Replace(Vartext, "~0", "")
                dt.Add(Vartext, Dr(0))
            End While
            Dr.Close()
            ToolStripComboBox3.ComboBox.DataSource = New BindingSource(dt, Nothing)
            ToolStripComboBox3.ComboBox.DisplayMember = "Key"
            ToolStripComboBox3.ComboBox.ValueMember = "Value"
        End Using
    End Sub
    
    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Not Loading Then
            CC = CStr(ToolStripComboBox3.ComboBox.SelectedValue)
            ' Takes up to 20 characters after the first hyphen, so "01-Sales" gives "Sales". With
            ' no hyphen, InStr returns 0 and the text starts at position 1.
            CCentName = Mid(ToolStripComboBox3.Text, InStr(1, ToolStripComboBox3.Text, "-") + 1, 20)
            If InStr(1, ToolStripComboBox3.Text, "~") > 0 Then
                ADJCC = "True"
            Else
                ADJCC = "False"
            End If
            ss.ActiveSheet.Cells(2, 4).Text = CC
            RefreshRpt2(ss)
        End If
    End Sub

End Class
