Imports System.Data.OleDb

''' <summary>
''' The start form. It reads the data folder and the licence state, takes the user, and leads to
''' FrmCoSelector for the company. It stays loaded, hidden, while the main window runs.
''' </summary>
Public Class FrmLogin

    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitialChecks()
    End Sub

    ''' <summary>
    ''' Reads the licence row of quabeRix.mdb: Test gives Register, Pwd the module letters, SN the
    ''' serial number and Installdate the last renewal. FrmRegister calls it again after a key.
    ''' </summary>
    Public Sub InitialChecks()
        ProPath = IO.Path.GetFullPath(My.Settings.ProPath)
        Provider = "Microsoft.ACE.OLEDB.12.0"
        strConn4Cast = "Provider=" & Provider & ";Data Source=" & ProPath & "\quabeRix.mdb;" & "Jet OLEDB:Database Password=" & "DB_PASSWORD_PLACEHOLDER" & ";"
        Using conn As New OleDbConnection(strConn4Cast)
            conn.Open()
            Dim cmd As New OleDbCommand("Select Test, Pwd, SN, Installdate from Ass", conn)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader()
            If rdr.Read() Then
                Register = rdr("Test") & ""
                Modules = rdr("Pwd") & ""
                Serialno = "SN-" & rdr("SN")
                Installdate = rdr("Installdate") & ""
            End If
            rdr.Close()
        End Using
        Label3.Text = If(Register = "UnReg", "Unregistered copy", "Registered, last renewed " & Installdate)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        strUserid = UCase(Trim(TextBox1.Text))
        strPassword = TextBox2.Text
        Hide()
        FrmCoSelector.Show()
    End Sub

End Class
