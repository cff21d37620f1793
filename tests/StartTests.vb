Imports _peldeRen.My

''' <summary>The start and the period drop-down, through FrmLogin, FrmCoSelector and MDIParent1.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsPeriodVersionsAndLocksReportsWhenUnregistered()
        Dim dir = NewData("UnReg", "")
        Exec(Company(dir), "INSERT INTO TBL (TBL, Tblname) VALUES (1, 'Budget')")
        Ui.Run(Sub()
                   Start(dir)
                   Dim w = Window()
                   Assert.True(w.Visible)
                   Assert.Equal("Forecast Mode", w.ToolStripLabel1.Text)
                   Assert.Equal({"Main", "1: Budget"}, w.ToolStripDropDownButton2.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
                   Assert.False(w.ReportsToolStripMenuItem.Enabled)
                   Assert.Equal("UnReg", _peldeRen.Main.Register)
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_RegisteredUnlocksReports()
        Dim dir = NewData("RegN", "Z")
        Ui.Run(Sub()
                   Start(dir)
                   Assert.True(Window().ReportsToolStripMenuItem.Enabled)
                   Assert.Equal(72, _peldeRen.Main.Mnthsfwd)
               End Sub)
    End Sub

    <Fact>
    Public Sub PeriodDropDown_WritesPerAndRelabels()
        Dim dir = NewData()
        Ui.Run(Sub()
                   Start(dir)
                   Dim w = Window()
                   w.ToolStripDropDownButton1.DropDownItems(3).PerformClick()
                   Assert.Equal("Mar,2026", w.ToolStripLabel1.Text)
                   Assert.Equal("3", w.ToolStripDropDownButton1.Text)
               End Sub)
        Assert.Equal(3L, CLng(Scalar(Company(dir), "SELECT Period FROM PER")))
    End Sub

    <Fact>
    Public Sub PeriodDropDown_GoingBackIsRefusedWhenTheUserSaysNo()
        Dim dir = NewData()
        Exec(Company(dir), "UPDATE PER SET Period = 5")
        Ui.Run(Sub()
                   Start(dir)
                   Ui.Answers.Enqueue(DialogResult.No)
                   Window().ToolStripDropDownButton1.DropDownItems(2).PerformClick()
               End Sub)
        Assert.Equal(5L, CLng(Scalar(Company(dir), "SELECT Period FROM PER")))
    End Sub

    <Fact>
    Public Sub LightLicence_DepartmentsOpenOnGroupOne()
        Dim dir = NewData("RegL", "Z")
        Ui.Run(Sub()
                   Start(dir)
                   Window().DepartmentsToolStripMenuItem.PerformClick()
                   Assert.Equal("ACCTGP1", MyProject.Forms.FrmProcess.ToolStripComboBox1.Text)
               End Sub)
    End Sub
End Class
