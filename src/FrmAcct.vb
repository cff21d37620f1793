Imports FarPoint.Win.Spread

Public Class FrmAcct
    ''' <summary>
    ''' The P&amp;L accounts (types not starting B, E or S) of the current CC, listed as on
    ''' FrmFcastDrill.
    ''' </summary>
    Private Sub FrmAcct_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If CC = Nothing Then CC = "______"
        FrmFcastDrill.ListAccts(ss, "left(TYPE,1)<>'B' and left(TYPE,1)<>'E' and left(TYPE,1)<>'S' and CC like ?", CC & "")
    End Sub

    ''' <summary>
    ''' Action1 "PLACCTLEVEL" makes FrmNLAcct's Save &amp; Back return here.
    ''' </summary>
    Private Sub ss_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles ss.ButtonClicked
        FrmFcastDrill.SetAcct(ss)
        Action1 = "PLACCTLEVEL"
        FrmCloseMgt()
        FrmOpenMgt(FrmNLAcct)
    End Sub
End Class
