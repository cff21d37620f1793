''' <summary>
''' Restricted User (CONTROLLER only): the Users table, one row a user id with the rights
''' FrmCoSelector reads at the start into Access, Payroll, ChangeData and UserDept. A user with no
''' row has every right. Edited and saved like FrmCC.
''' </summary>
Public Class FrmUser
    Inherits FrmCC

    Public Sub New()
        Table = "Users" : KeyCol = "Userid" : Noun = "user" : Saved = "Users saved"
        Name = "FrmUser"
        Text = "Restricted User"
    End Sub
End Class
