<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIParent1))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompactDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportTBFromExcelFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromSage50ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromDimensionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FXImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChangeCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdminMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.COAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FAMatrixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompaniesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DepartmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyZeroTSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersioningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestrictedUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForecastingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLAccountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BalanceSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CashflowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StaffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YrPlanToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataEditToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoanCalculatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.StatisticalAccountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmploymentAccountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLAccountLevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatPLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatBalanceSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FundsFlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalesAccrualsPrepaymentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CostAccrualsPrepaymentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TradeDebtorsVATToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TradeCreditorsVATToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLWithVarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailedPLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeyAssumptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccountsSetAsACCTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedAssetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoansToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByPeriodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CumulativesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBudgetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PacksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MgtAccountsPackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanPackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomPack1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpForumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.XeroCloudImporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip.SuspendLayout
        Me.ToolStrip.SuspendLayout
        Me.StatusStrip.SuspendLayout
        Me.SuspendLayout
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.AdminMenu, Me.ForecastingToolStripMenuItem, Me.ExcelReportsToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.GraphsToolStripMenuItem, Me.PacksToolStripMenuItem, Me.HelpMenu, Me.ToolStripTextBox1})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 1, 0, 1)
        Me.MenuStrip.Size = New System.Drawing.Size(1283, 25)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackupToolStripMenuItem, Me.RestoreToolStripMenuItem, Me.CompactDatabaseToolStripMenuItem, Me.ToolStripSeparator3, Me.ImportTBFromExcelFileToolStripMenuItem, Me.ImportFromSage50ToolStripMenuItem, Me.ImportFromDimensionsToolStripMenuItem, Me.FXImportToolStripMenuItem, Me.XeroCloudImporterToolStripMenuItem, Me.ToolStripSeparator2, Me.ChangeCoToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(37, 23)
        Me.FileMenu.Text = "&File"
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Image = CType(resources.GetObject("BackupToolStripMenuItem.Image"),System.Drawing.Image)
        Me.BackupToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.BackupToolStripMenuItem.Text = "Backup"
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Image = CType(resources.GetObject("RestoreToolStripMenuItem.Image"),System.Drawing.Image)
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'CompactDatabaseToolStripMenuItem
        '
        Me.CompactDatabaseToolStripMenuItem.Image = CType(resources.GetObject("CompactDatabaseToolStripMenuItem.Image"),System.Drawing.Image)
        Me.CompactDatabaseToolStripMenuItem.Name = "CompactDatabaseToolStripMenuItem"
        Me.CompactDatabaseToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.CompactDatabaseToolStripMenuItem.Text = "Compact Database"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(211, 6)
        '
        'ImportTBFromExcelFileToolStripMenuItem
        '
        Me.ImportTBFromExcelFileToolStripMenuItem.Image = CType(resources.GetObject("ImportTBFromExcelFileToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ImportTBFromExcelFileToolStripMenuItem.Name = "ImportTBFromExcelFileToolStripMenuItem"
        Me.ImportTBFromExcelFileToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.ImportTBFromExcelFileToolStripMenuItem.Text = "Import TB from Excel File"
        '
        'ImportFromSage50ToolStripMenuItem
        '
        Me.ImportFromSage50ToolStripMenuItem.Image = CType(resources.GetObject("ImportFromSage50ToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ImportFromSage50ToolStripMenuItem.Name = "ImportFromSage50ToolStripMenuItem"
        Me.ImportFromSage50ToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.ImportFromSage50ToolStripMenuItem.Text = "Import from Sage"
        '
        'ImportFromDimensionsToolStripMenuItem
        '
        Me.ImportFromDimensionsToolStripMenuItem.Image = CType(resources.GetObject("ImportFromDimensionsToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ImportFromDimensionsToolStripMenuItem.Name = "ImportFromDimensionsToolStripMenuItem"
        Me.ImportFromDimensionsToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.ImportFromDimensionsToolStripMenuItem.Text = "Import from Dimensions"
        '
        'FXImportToolStripMenuItem
        '
        Me.FXImportToolStripMenuItem.Image = CType(resources.GetObject("FXImportToolStripMenuItem.Image"),System.Drawing.Image)
        Me.FXImportToolStripMenuItem.Name = "FXImportToolStripMenuItem"
        Me.FXImportToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.FXImportToolStripMenuItem.Text = "FX Import"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(211, 6)
        '
        'ChangeCoToolStripMenuItem
        '
        Me.ChangeCoToolStripMenuItem.Image = CType(resources.GetObject("ChangeCoToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ChangeCoToolStripMenuItem.Name = "ChangeCoToolStripMenuItem"
        Me.ChangeCoToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.ChangeCoToolStripMenuItem.Text = "Change Company"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'AdminMenu
        '
        Me.AdminMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetupToolStripMenuItem, Me.COAToolStripMenuItem, Me.PLLayoutToolStripMenuItem, Me.FAMatrixToolStripMenuItem, Me.CompaniesToolStripMenuItem, Me.DepartmentsToolStripMenuItem, Me.CopyZeroTSToolStripMenuItem, Me.VersioningToolStripMenuItem, Me.RestrictedUserToolStripMenuItem})
        Me.AdminMenu.Name = "AdminMenu"
        Me.AdminMenu.Size = New System.Drawing.Size(98, 23)
        Me.AdminMenu.Text = "Administration"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.Image = CType(resources.GetObject("SetupToolStripMenuItem.Image"),System.Drawing.Image)
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.SetupToolStripMenuItem.Text = "Setup"
        '
        'COAToolStripMenuItem
        '
        Me.COAToolStripMenuItem.Image = CType(resources.GetObject("COAToolStripMenuItem.Image"),System.Drawing.Image)
        Me.COAToolStripMenuItem.Name = "COAToolStripMenuItem"
        Me.COAToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.COAToolStripMenuItem.Text = "COA"
        '
        'PLLayoutToolStripMenuItem
        '
        Me.PLLayoutToolStripMenuItem.Image = CType(resources.GetObject("PLLayoutToolStripMenuItem.Image"),System.Drawing.Image)
        Me.PLLayoutToolStripMenuItem.Name = "PLLayoutToolStripMenuItem"
        Me.PLLayoutToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.PLLayoutToolStripMenuItem.Text = "P&L Layout"
        '
        'FAMatrixToolStripMenuItem
        '
        Me.FAMatrixToolStripMenuItem.Image = CType(resources.GetObject("FAMatrixToolStripMenuItem.Image"),System.Drawing.Image)
        Me.FAMatrixToolStripMenuItem.Name = "FAMatrixToolStripMenuItem"
        Me.FAMatrixToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.FAMatrixToolStripMenuItem.Text = "FA Matrix"
        '
        'CompaniesToolStripMenuItem
        '
        Me.CompaniesToolStripMenuItem.Image = CType(resources.GetObject("CompaniesToolStripMenuItem.Image"),System.Drawing.Image)
        Me.CompaniesToolStripMenuItem.Name = "CompaniesToolStripMenuItem"
        Me.CompaniesToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.CompaniesToolStripMenuItem.Text = "Companies"
        '
        'DepartmentsToolStripMenuItem
        '
        Me.DepartmentsToolStripMenuItem.Image = CType(resources.GetObject("DepartmentsToolStripMenuItem.Image"),System.Drawing.Image)
        Me.DepartmentsToolStripMenuItem.Name = "DepartmentsToolStripMenuItem"
        Me.DepartmentsToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.DepartmentsToolStripMenuItem.Text = "Departments"
        '
        'CopyZeroTSToolStripMenuItem
        '
        Me.CopyZeroTSToolStripMenuItem.Image = CType(resources.GetObject("CopyZeroTSToolStripMenuItem.Image"),System.Drawing.Image)
        Me.CopyZeroTSToolStripMenuItem.Name = "CopyZeroTSToolStripMenuItem"
        Me.CopyZeroTSToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.CopyZeroTSToolStripMenuItem.Text = "Copy/Zero TS"
        '
        'VersioningToolStripMenuItem
        '
        Me.VersioningToolStripMenuItem.Image = CType(resources.GetObject("VersioningToolStripMenuItem.Image"),System.Drawing.Image)
        Me.VersioningToolStripMenuItem.Name = "VersioningToolStripMenuItem"
        Me.VersioningToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.VersioningToolStripMenuItem.Text = "Versioning"
        '
        'RestrictedUserToolStripMenuItem
        '
        Me.RestrictedUserToolStripMenuItem.Image = CType(resources.GetObject("RestrictedUserToolStripMenuItem.Image"),System.Drawing.Image)
        Me.RestrictedUserToolStripMenuItem.Name = "RestrictedUserToolStripMenuItem"
        Me.RestrictedUserToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.RestrictedUserToolStripMenuItem.Text = "Restricted User"
        '
        'ForecastingToolStripMenuItem
        '
        Me.ForecastingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PLAccountToolStripMenuItem, Me.BalanceSheetToolStripMenuItem, Me.CashflowToolStripMenuItem, Me.SalesToolStripMenuItem, Me.StaffToolStripMenuItem, Me.YrPlanToolToolStripMenuItem, Me.DataEditToolStripMenuItem1, Me.LoanCalculatorToolStripMenuItem, Me.ToolStripSeparator10, Me.StatisticalAccountToolStripMenuItem, Me.EmploymentAccountsToolStripMenuItem, Me.PLAccountLevelToolStripMenuItem})
        Me.ForecastingToolStripMenuItem.Name = "ForecastingToolStripMenuItem"
        Me.ForecastingToolStripMenuItem.Size = New System.Drawing.Size(80, 23)
        Me.ForecastingToolStripMenuItem.Text = "Forecasting"
        '
        'PLAccountToolStripMenuItem
        '
        Me.PLAccountToolStripMenuItem.Image = CType(resources.GetObject("PLAccountToolStripMenuItem.Image"),System.Drawing.Image)
        Me.PLAccountToolStripMenuItem.Name = "PLAccountToolStripMenuItem"
        Me.PLAccountToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.PLAccountToolStripMenuItem.Text = "P&L Account"
        '
        'BalanceSheetToolStripMenuItem
        '
        Me.BalanceSheetToolStripMenuItem.Image = CType(resources.GetObject("BalanceSheetToolStripMenuItem.Image"),System.Drawing.Image)
        Me.BalanceSheetToolStripMenuItem.Name = "BalanceSheetToolStripMenuItem"
        Me.BalanceSheetToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.BalanceSheetToolStripMenuItem.Text = "Balance Sheet"
        '
        'CashflowToolStripMenuItem
        '
        Me.CashflowToolStripMenuItem.Image = CType(resources.GetObject("CashflowToolStripMenuItem.Image"),System.Drawing.Image)
        Me.CashflowToolStripMenuItem.Name = "CashflowToolStripMenuItem"
        Me.CashflowToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.CashflowToolStripMenuItem.Text = "Cashflow"
        '
        'SalesToolStripMenuItem
        '
        Me.SalesToolStripMenuItem.Image = CType(resources.GetObject("SalesToolStripMenuItem.Image"),System.Drawing.Image)
        Me.SalesToolStripMenuItem.Name = "SalesToolStripMenuItem"
        Me.SalesToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.SalesToolStripMenuItem.Text = "Sales"
        '
        'StaffToolStripMenuItem
        '
        Me.StaffToolStripMenuItem.Image = CType(resources.GetObject("StaffToolStripMenuItem.Image"),System.Drawing.Image)
        Me.StaffToolStripMenuItem.Name = "StaffToolStripMenuItem"
        Me.StaffToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.StaffToolStripMenuItem.Text = "Staff"
        '
        'YrPlanToolToolStripMenuItem
        '
        Me.YrPlanToolToolStripMenuItem.Image = CType(resources.GetObject("YrPlanToolToolStripMenuItem.Image"),System.Drawing.Image)
        Me.YrPlanToolToolStripMenuItem.Name = "YrPlanToolToolStripMenuItem"
        Me.YrPlanToolToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.YrPlanToolToolStripMenuItem.Text = "5Yr Plan Tool"
        '
        'DataEditToolStripMenuItem1
        '
        Me.DataEditToolStripMenuItem1.Image = CType(resources.GetObject("DataEditToolStripMenuItem1.Image"),System.Drawing.Image)
        Me.DataEditToolStripMenuItem1.Name = "DataEditToolStripMenuItem1"
        Me.DataEditToolStripMenuItem1.Size = New System.Drawing.Size(195, 22)
        Me.DataEditToolStripMenuItem1.Text = "Data Edit"
        '
        'LoanCalculatorToolStripMenuItem
        '
        Me.LoanCalculatorToolStripMenuItem.Image = CType(resources.GetObject("LoanCalculatorToolStripMenuItem.Image"),System.Drawing.Image)
        Me.LoanCalculatorToolStripMenuItem.Name = "LoanCalculatorToolStripMenuItem"
        Me.LoanCalculatorToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.LoanCalculatorToolStripMenuItem.Text = "Loan Calculator"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(192, 6)
        '
        'StatisticalAccountToolStripMenuItem
        '
        Me.StatisticalAccountToolStripMenuItem.Name = "StatisticalAccountToolStripMenuItem"
        Me.StatisticalAccountToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.StatisticalAccountToolStripMenuItem.Text = "Statistical Accounts"
        '
        'EmploymentAccountsToolStripMenuItem
        '
        Me.EmploymentAccountsToolStripMenuItem.Name = "EmploymentAccountsToolStripMenuItem"
        Me.EmploymentAccountsToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.EmploymentAccountsToolStripMenuItem.Text = "Employment Accounts"
        '
        'PLAccountLevelToolStripMenuItem
        '
        Me.PLAccountLevelToolStripMenuItem.Name = "PLAccountLevelToolStripMenuItem"
        Me.PLAccountLevelToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.PLAccountLevelToolStripMenuItem.Text = "PL Account Level"
        '
        'ExcelReportsToolStripMenuItem
        '
        Me.ExcelReportsToolStripMenuItem.Name = "ExcelReportsToolStripMenuItem"
        Me.ExcelReportsToolStripMenuItem.Size = New System.Drawing.Size(89, 23)
        Me.ExcelReportsToolStripMenuItem.Text = "Excel Reports"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatPLToolStripMenuItem, Me.StatBalanceSheetToolStripMenuItem, Me.FundsFlowToolStripMenuItem, Me.ToolStripSeparator7, Me.SalesAccrualsPrepaymentsToolStripMenuItem, Me.CostAccrualsPrepaymentsToolStripMenuItem, Me.ToolStripSeparator9, Me.TradeDebtorsVATToolStripMenuItem, Me.TradeCreditorsVATToolStripMenuItem, Me.PLWithVarToolStripMenuItem, Me.DetailedPLToolStripMenuItem, Me.KeyAssumptionsToolStripMenuItem, Me.AccountsSetAsACCTToolStripMenuItem, Me.FixedAssetsToolStripMenuItem, Me.LoansToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 23)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        '
        'StatPLToolStripMenuItem
        '
        Me.StatPLToolStripMenuItem.Name = "StatPLToolStripMenuItem"
        Me.StatPLToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.StatPLToolStripMenuItem.Text = "Stat P&L"
        '
        'StatBalanceSheetToolStripMenuItem
        '
        Me.StatBalanceSheetToolStripMenuItem.Name = "StatBalanceSheetToolStripMenuItem"
        Me.StatBalanceSheetToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.StatBalanceSheetToolStripMenuItem.Text = "Stat Balance Sheet"
        '
        'FundsFlowToolStripMenuItem
        '
        Me.FundsFlowToolStripMenuItem.Name = "FundsFlowToolStripMenuItem"
        Me.FundsFlowToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.FundsFlowToolStripMenuItem.Text = "FundsFlow"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(219, 6)
        '
        'SalesAccrualsPrepaymentsToolStripMenuItem
        '
        Me.SalesAccrualsPrepaymentsToolStripMenuItem.Name = "SalesAccrualsPrepaymentsToolStripMenuItem"
        Me.SalesAccrualsPrepaymentsToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.SalesAccrualsPrepaymentsToolStripMenuItem.Text = "Sales Accruals/Prepayments"
        '
        'CostAccrualsPrepaymentsToolStripMenuItem
        '
        Me.CostAccrualsPrepaymentsToolStripMenuItem.Name = "CostAccrualsPrepaymentsToolStripMenuItem"
        Me.CostAccrualsPrepaymentsToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.CostAccrualsPrepaymentsToolStripMenuItem.Text = "Cost Accruals/Prepayments"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(219, 6)
        '
        'TradeDebtorsVATToolStripMenuItem
        '
        Me.TradeDebtorsVATToolStripMenuItem.Name = "TradeDebtorsVATToolStripMenuItem"
        Me.TradeDebtorsVATToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.TradeDebtorsVATToolStripMenuItem.Text = "Trade Debtors/VAT"
        '
        'TradeCreditorsVATToolStripMenuItem
        '
        Me.TradeCreditorsVATToolStripMenuItem.Name = "TradeCreditorsVATToolStripMenuItem"
        Me.TradeCreditorsVATToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.TradeCreditorsVATToolStripMenuItem.Text = "Trade Creditors/VAT"
        '
        'PLWithVarToolStripMenuItem
        '
        Me.PLWithVarToolStripMenuItem.Name = "PLWithVarToolStripMenuItem"
        Me.PLWithVarToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.PLWithVarToolStripMenuItem.Text = "PL with Var"
        '
        'DetailedPLToolStripMenuItem
        '
        Me.DetailedPLToolStripMenuItem.Name = "DetailedPLToolStripMenuItem"
        Me.DetailedPLToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.DetailedPLToolStripMenuItem.Text = "PL-Detailed by Account"
        '
        'KeyAssumptionsToolStripMenuItem
        '
        Me.KeyAssumptionsToolStripMenuItem.Name = "KeyAssumptionsToolStripMenuItem"
        Me.KeyAssumptionsToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.KeyAssumptionsToolStripMenuItem.Text = "Key Assumptions"
        '
        'AccountsSetAsACCTToolStripMenuItem
        '
        Me.AccountsSetAsACCTToolStripMenuItem.Name = "AccountsSetAsACCTToolStripMenuItem"
        Me.AccountsSetAsACCTToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.AccountsSetAsACCTToolStripMenuItem.Text = "Accounts set as %ACCT"
        '
        'FixedAssetsToolStripMenuItem
        '
        Me.FixedAssetsToolStripMenuItem.Name = "FixedAssetsToolStripMenuItem"
        Me.FixedAssetsToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.FixedAssetsToolStripMenuItem.Text = "Fixed Assets"
        '
        'LoansToolStripMenuItem
        '
        Me.LoansToolStripMenuItem.Name = "LoansToolStripMenuItem"
        Me.LoansToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.LoansToolStripMenuItem.Text = "Loans"
        '
        'GraphsToolStripMenuItem
        '
        Me.GraphsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ByPeriodToolStripMenuItem, Me.CumulativesToolStripMenuItem, Me.VBudgetToolStripMenuItem})
        Me.GraphsToolStripMenuItem.Name = "GraphsToolStripMenuItem"
        Me.GraphsToolStripMenuItem.Size = New System.Drawing.Size(56, 23)
        Me.GraphsToolStripMenuItem.Text = "Graphs"
        '
        'ByPeriodToolStripMenuItem
        '
        Me.ByPeriodToolStripMenuItem.Image = My.Resources.Resources.statistics1_icon
        Me.ByPeriodToolStripMenuItem.Name = "ByPeriodToolStripMenuItem"
        Me.ByPeriodToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.ByPeriodToolStripMenuItem.Text = "By Period"
        '
        'CumulativesToolStripMenuItem
        '
        Me.CumulativesToolStripMenuItem.Image = My.Resources.Resources.Statistics_icon
        Me.CumulativesToolStripMenuItem.Name = "CumulativesToolStripMenuItem"
        Me.CumulativesToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.CumulativesToolStripMenuItem.Text = "Cumulatives"
        '
        'VBudgetToolStripMenuItem
        '
        Me.VBudgetToolStripMenuItem.Image = CType(resources.GetObject("VBudgetToolStripMenuItem.Image"),System.Drawing.Image)
        Me.VBudgetToolStripMenuItem.Name = "VBudgetToolStripMenuItem"
        Me.VBudgetToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.VBudgetToolStripMenuItem.Text = "v Budget"
        '
        'PacksToolStripMenuItem
        '
        Me.PacksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MgtAccountsPackToolStripMenuItem, Me.PlanPackToolStripMenuItem, Me.CustomPack1ToolStripMenuItem})
        Me.PacksToolStripMenuItem.Name = "PacksToolStripMenuItem"
        Me.PacksToolStripMenuItem.Size = New System.Drawing.Size(49, 23)
        Me.PacksToolStripMenuItem.Text = "Packs"
        '
        'MgtAccountsPackToolStripMenuItem
        '
        Me.MgtAccountsPackToolStripMenuItem.Name = "MgtAccountsPackToolStripMenuItem"
        Me.MgtAccountsPackToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.MgtAccountsPackToolStripMenuItem.Text = "Mgt Accounts Pack"
        '
        'PlanPackToolStripMenuItem
        '
        Me.PlanPackToolStripMenuItem.Name = "PlanPackToolStripMenuItem"
        Me.PlanPackToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.PlanPackToolStripMenuItem.Text = "Plan Pack"
        '
        'CustomPack1ToolStripMenuItem
        '
        Me.CustomPack1ToolStripMenuItem.Name = "CustomPack1ToolStripMenuItem"
        Me.CustomPack1ToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CustomPack1ToolStripMenuItem.Text = "CustomPack"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.HelpForumToolStripMenuItem, Me.ToolStripSeparator8, Me.RegisterToolStripMenuItem})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(44, 23)
        Me.HelpMenu.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1),System.Windows.Forms.Keys)
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Image = CType(resources.GetObject("IndexToolStripMenuItem.Image"),System.Drawing.Image)
        Me.IndexToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.IndexToolStripMenuItem.Text = "&Index"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Image = CType(resources.GetObject("SearchToolStripMenuItem.Image"),System.Drawing.Image)
        Me.SearchToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'HelpForumToolStripMenuItem
        '
        Me.HelpForumToolStripMenuItem.Image = CType(resources.GetObject("HelpForumToolStripMenuItem.Image"),System.Drawing.Image)
        Me.HelpForumToolStripMenuItem.Name = "HelpForumToolStripMenuItem"
        Me.HelpForumToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.HelpForumToolStripMenuItem.Text = "Help Forum"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(185, 6)
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.Image = CType(resources.GetObject("RegisterToolStripMenuItem.Image"),System.Drawing.Image)
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.RegisterToolStripMenuItem.Text = "Register"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Font = New System.Drawing.Font("Segoe UI", 9!)
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(150, 23)
        Me.ToolStripTextBox1.Control.MinimumSize = Me.ToolStripTextBox1.Size
        '
        'ToolStrip
        '
        Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton9, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripSeparator1, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton5, Me.ToolStripSeparator4, Me.ToolStripButton4, Me.ToolStripButton6, Me.ToolStripSeparator6, Me.ToolStripLabel2, Me.ToolStripDropDownButton1, Me.ToolStripLabel1, Me.ToolStripSeparator5, Me.ToolStripLabel3, Me.ToolStripDropDownButton2, Me.ToolStripButton10})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip.Size = New System.Drawing.Size(1283, 37)
        Me.ToolStrip.TabIndex = 6
        Me.ToolStrip.Text = "ToolStrip"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"),System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(98, 34)
        Me.ToolStripButton9.Text = "Dashboard"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"),System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(74, 34)
        Me.ToolStripButton1.Text = "PandL"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"),System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(114, 34)
        Me.ToolStripButton2.Text = "Balance Sheet"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"),System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(90, 34)
        Me.ToolStripButton3.Text = "Cashflow"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 37)
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"),System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(89, 34)
        Me.ToolStripButton7.Text = "Plan Tool"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"),System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(86, 34)
        Me.ToolStripButton8.Text = "TB/Adjts"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"),System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(66, 34)
        Me.ToolStripButton5.Text = "COA"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 37)
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"),System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(67, 34)
        Me.ToolStripButton4.Text = "Sales"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"),System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(65, 34)
        Me.ToolStripButton6.Text = "Staff"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 37)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(124, 34)
        Me.ToolStripLabel2.Text = "----------------Period:"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"),System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(40, 34)
        Me.ToolStripDropDownButton1.Text = "PER"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(49, 34)
        Me.ToolStripLabel1.Text = "PerDesc"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 37)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(48, 34)
        Me.ToolStripLabel3.Text = "Version:"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton2.Image = CType(resources.GetObject("ToolStripDropDownButton2.Image"),System.Drawing.Image)
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(36, 34)
        Me.ToolStripDropDownButton2.Text = "Ver"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.Image = CType(resources.GetObject("ToolStripButton10.Image"),System.Drawing.Image)
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(60, 34)
        Me.ToolStripButton10.Text = "Exit"
        '
        'StatusStrip
        '
        Me.StatusStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripProgressBar1})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 549)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1283, 23)
        Me.StatusStrip.TabIndex = 7
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(39, 18)
        Me.ToolStripStatusLabel.Text = "Status"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 18)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 18)
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 18)
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(0, 18)
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 17)
        '
        'XeroCloudImporterToolStripMenuItem
        '
        Me.XeroCloudImporterToolStripMenuItem.Name = "XeroCloudImporterToolStripMenuItem"
        Me.XeroCloudImporterToolStripMenuItem.Size = New System.Drawing.Size(214, 30)
        Me.XeroCloudImporterToolStripMenuItem.Text = "Xero Cloud Importer"
        '
        'MDIParent1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1283, 572)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.IsMdiContainer = true
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MDIParent1"
        Me.Text = "torriRen-Forecasting,Consolidation,Reporting"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(false)
        Me.MenuStrip.PerformLayout
        Me.ToolStrip.ResumeLayout(false)
        Me.ToolStrip.PerformLayout
        Me.StatusStrip.ResumeLayout(false)
        Me.StatusStrip.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip As ToolStrip
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangeCoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FileMenu As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents BackupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents AdminMenu As ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents COAToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CompaniesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DepartmentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyZeroTSToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FAMatrixToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ForecastingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PLAccountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BalanceSheetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CashflowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExcelReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PacksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As ToolStripStatusLabel
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents SalesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StaffToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents YrPlanToolToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DataEditToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents StatisticalAccountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EmploymentAccountsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PLLayoutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CompactDatabaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportTBFromExcelFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ImportFromSage50ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportFromDimensionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatPLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatBalanceSheetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FundsFlowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents ToolStripDropDownButton2 As ToolStripDropDownButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents ToolStripButton8 As ToolStripButton
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents SalesAccrualsPrepaymentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CostAccrualsPrepaymentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents TradeDebtorsVATToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TradeCreditorsVATToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PLWithVarToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VersioningToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FXImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RestrictedUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MgtAccountsPackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PlanPackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoanCalculatorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton10 As ToolStripButton
    Friend WithEvents HelpForumToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CustomPack1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AccountsSetAsACCTToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents KeyAssumptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FixedAssetsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoansToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GraphsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ByPeriodToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CumulativesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VBudgetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents PLAccountLevelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DetailedPLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents XeroCloudImporterToolStripMenuItem As ToolStripMenuItem
End Class
