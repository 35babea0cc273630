namespace Billing
{
    partial class BillingManagerForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.importToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.remittanceAdviceX12ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.remittanceAdvicePDFToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.eligibilityX12271ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.monthlyStatisticsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.monthlyStatisticsReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showBillableVisitsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showVisitsCountToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.servicesSummaryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetRemittanceCacheToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetLastWeekClaimsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetServicesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetRemittanceErrorsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetPAListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetRatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetLockInsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetEligibilityToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tasksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeAllTasksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showPasswordsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.codesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cASCodesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.remarkCodesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlTop = new System.Windows.Forms.FlowLayoutPanel();
            this.lblFrom = new System.Windows.Forms.Label();
            this.dtpFrom = new System.Windows.Forms.DateTimePicker();
            this.lblTo = new System.Windows.Forms.Label();
            this.dtpTo = new System.Windows.Forms.DateTimePicker();
            this.lblMedicaidFilter = new System.Windows.Forms.Label();
            this.teMedicaidFilter = new System.Windows.Forms.TextBox();
            this.btnCopyMedicaids = new System.Windows.Forms.Button();
            this.lblMedicaid = new System.Windows.Forms.Label();
            this.teMedicaid = new System.Windows.Forms.TextBox();
            this.button40 = new System.Windows.Forms.Button();
            this.button41 = new System.Windows.Forms.Button();
            this.button42 = new System.Windows.Forms.Button();
            this.chkSelectDown = new System.Windows.Forms.CheckBox();
            this.chkSelectUp = new System.Windows.Forms.CheckBox();
            this.lblRobots = new System.Windows.Forms.Label();
            this.cobRobotsCount = new System.Windows.Forms.ComboBox();
            this.gvServices = new System.Windows.Forms.DataGridView();
            this.cCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.cName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cMedicaid = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cProvider = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cProc = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cUnits = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cToBill = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cPaid = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cPA = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cICD10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cErrors = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.txtErrors = new System.Windows.Forms.TextBox();
            this.openFile = new System.Windows.Forms.OpenFileDialog();
            this.menuStrip1.SuspendLayout();
            this.pnlTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvServices)).BeginInit();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.importToolStripMenuItem,
            this.monthlyStatisticsToolStripMenuItem,
            this.resetToolStripMenuItem,
            this.tasksToolStripMenuItem,
            this.codesToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(1100, 24);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // importToolStripMenuItem
            // 
            this.importToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.remittanceAdviceX12ToolStripMenuItem,
            this.remittanceAdvicePDFToolStripMenuItem,
            this.eligibilityX12271ToolStripMenuItem});
            this.importToolStripMenuItem.Name = "importToolStripMenuItem";
            this.importToolStripMenuItem.Size = new System.Drawing.Size(68, 20);
            this.importToolStripMenuItem.Text = "Import";
            // 
            // remittanceAdviceX12ToolStripMenuItem
            // 
            this.remittanceAdviceX12ToolStripMenuItem.Name = "remittanceAdviceX12ToolStripMenuItem";
            this.remittanceAdviceX12ToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.remittanceAdviceX12ToolStripMenuItem.Text = "Remittance Advice X12";
            this.remittanceAdviceX12ToolStripMenuItem.Click += new System.EventHandler(this.remittanceAdviceX12ToolStripMenuItem_Click);
            // 
            // remittanceAdvicePDFToolStripMenuItem
            // 
            this.remittanceAdvicePDFToolStripMenuItem.Name = "remittanceAdvicePDFToolStripMenuItem";
            this.remittanceAdvicePDFToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.remittanceAdvicePDFToolStripMenuItem.Text = "Remittance Advice PDF";
            this.remittanceAdvicePDFToolStripMenuItem.Click += new System.EventHandler(this.remittanceAdvicePDFToolStripMenuItem_Click);
            // 
            // eligibilityX12271ToolStripMenuItem
            // 
            this.eligibilityX12271ToolStripMenuItem.Name = "eligibilityX12271ToolStripMenuItem";
            this.eligibilityX12271ToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.eligibilityX12271ToolStripMenuItem.Text = "Eligibility X12 271";
            this.eligibilityX12271ToolStripMenuItem.Click += new System.EventHandler(this.eligibilityX12271ToolStripMenuItem_Click);
            // 
            // monthlyStatisticsToolStripMenuItem
            // 
            this.monthlyStatisticsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.monthlyStatisticsReportToolStripMenuItem,
            this.showBillableVisitsToolStripMenuItem,
            this.showVisitsCountToolStripMenuItem,
            this.servicesSummaryToolStripMenuItem});
            this.monthlyStatisticsToolStripMenuItem.Name = "monthlyStatisticsToolStripMenuItem";
            this.monthlyStatisticsToolStripMenuItem.Size = new System.Drawing.Size(76, 20);
            this.monthlyStatisticsToolStripMenuItem.Text = "Reports";
            this.monthlyStatisticsToolStripMenuItem.Click += new System.EventHandler(this.monthlyStatisticsToolStripMenuItem_Click);
            // 
            // monthlyStatisticsReportToolStripMenuItem
            // 
            this.monthlyStatisticsReportToolStripMenuItem.Name = "monthlyStatisticsReportToolStripMenuItem";
            this.monthlyStatisticsReportToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.monthlyStatisticsReportToolStripMenuItem.Text = "Monthly Statistics Report";
            this.monthlyStatisticsReportToolStripMenuItem.Click += new System.EventHandler(this.monthlyStatisticsReportToolStripMenuItem_Click);
            // 
            // showBillableVisitsToolStripMenuItem
            // 
            this.showBillableVisitsToolStripMenuItem.CheckOnClick = true;
            this.showBillableVisitsToolStripMenuItem.Name = "showBillableVisitsToolStripMenuItem";
            this.showBillableVisitsToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.showBillableVisitsToolStripMenuItem.Text = "Show Billable Visits";
            // 
            // showVisitsCountToolStripMenuItem
            // 
            this.showVisitsCountToolStripMenuItem.CheckOnClick = true;
            this.showVisitsCountToolStripMenuItem.Name = "showVisitsCountToolStripMenuItem";
            this.showVisitsCountToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.showVisitsCountToolStripMenuItem.Text = "Show Visits Count";
            // 
            // servicesSummaryToolStripMenuItem
            // 
            this.servicesSummaryToolStripMenuItem.Name = "servicesSummaryToolStripMenuItem";
            this.servicesSummaryToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.servicesSummaryToolStripMenuItem.Text = "Services Summary";
            this.servicesSummaryToolStripMenuItem.Click += new System.EventHandler(this.servicesSummaryToolStripMenuItem_Click);
            // 
            // resetToolStripMenuItem
            // 
            this.resetToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.resetRemittanceCacheToolStripMenuItem,
            this.resetLastWeekClaimsToolStripMenuItem,
            this.resetServicesToolStripMenuItem,
            this.resetRemittanceErrorsToolStripMenuItem,
            this.resetPAListToolStripMenuItem,
            this.resetRatesToolStripMenuItem,
            this.resetLockInsToolStripMenuItem,
            this.resetEligibilityToolStripMenuItem,
            this.resetAllToolStripMenuItem});
            this.resetToolStripMenuItem.Name = "resetToolStripMenuItem";
            this.resetToolStripMenuItem.Size = new System.Drawing.Size(60, 20);
            this.resetToolStripMenuItem.Text = "Reset";
            // 
            // resetRemittanceCacheToolStripMenuItem
            // 
            this.resetRemittanceCacheToolStripMenuItem.Name = "resetRemittanceCacheToolStripMenuItem";
            this.resetRemittanceCacheToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetRemittanceCacheToolStripMenuItem.Text = "Remittance Cache";
            this.resetRemittanceCacheToolStripMenuItem.Click += new System.EventHandler(this.resetRemittanceCacheToolStripMenuItem_Click);
            // 
            // resetLastWeekClaimsToolStripMenuItem
            // 
            this.resetLastWeekClaimsToolStripMenuItem.Name = "resetLastWeekClaimsToolStripMenuItem";
            this.resetLastWeekClaimsToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetLastWeekClaimsToolStripMenuItem.Text = "Last Week Claims";
            this.resetLastWeekClaimsToolStripMenuItem.Click += new System.EventHandler(this.resetLastWeekClaimsToolStripMenuItem_Click);
            // 
            // resetServicesToolStripMenuItem
            // 
            this.resetServicesToolStripMenuItem.Name = "resetServicesToolStripMenuItem";
            this.resetServicesToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetServicesToolStripMenuItem.Text = "Services";
            this.resetServicesToolStripMenuItem.Click += new System.EventHandler(this.resetServicesToolStripMenuItem_Click);
            // 
            // resetRemittanceErrorsToolStripMenuItem
            // 
            this.resetRemittanceErrorsToolStripMenuItem.Name = "resetRemittanceErrorsToolStripMenuItem";
            this.resetRemittanceErrorsToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetRemittanceErrorsToolStripMenuItem.Text = "Remittance Errors";
            this.resetRemittanceErrorsToolStripMenuItem.Click += new System.EventHandler(this.resetRemittanceErrorsToolStripMenuItem_Click);
            // 
            // resetPAListToolStripMenuItem
            // 
            this.resetPAListToolStripMenuItem.Name = "resetPAListToolStripMenuItem";
            this.resetPAListToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetPAListToolStripMenuItem.Text = "PA List";
            this.resetPAListToolStripMenuItem.Click += new System.EventHandler(this.resetPAListToolStripMenuItem_Click);
            // 
            // resetRatesToolStripMenuItem
            // 
            this.resetRatesToolStripMenuItem.Name = "resetRatesToolStripMenuItem";
            this.resetRatesToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetRatesToolStripMenuItem.Text = "Rates";
            this.resetRatesToolStripMenuItem.Click += new System.EventHandler(this.resetRatesToolStripMenuItem_Click);
            // 
            // resetLockInsToolStripMenuItem
            // 
            this.resetLockInsToolStripMenuItem.Name = "resetLockInsToolStripMenuItem";
            this.resetLockInsToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetLockInsToolStripMenuItem.Text = "Lock-Ins";
            this.resetLockInsToolStripMenuItem.Click += new System.EventHandler(this.resetLockInsToolStripMenuItem_Click);
            // 
            // resetEligibilityToolStripMenuItem
            // 
            this.resetEligibilityToolStripMenuItem.Name = "resetEligibilityToolStripMenuItem";
            this.resetEligibilityToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetEligibilityToolStripMenuItem.Text = "Eligibility";
            this.resetEligibilityToolStripMenuItem.Click += new System.EventHandler(this.resetEligibilityToolStripMenuItem_Click);
            // 
            // resetAllToolStripMenuItem
            // 
            this.resetAllToolStripMenuItem.Name = "resetAllToolStripMenuItem";
            this.resetAllToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.resetAllToolStripMenuItem.Text = "Reset All";
            this.resetAllToolStripMenuItem.Click += new System.EventHandler(this.resetAllToolStripMenuItem_Click);
            // 
            // tasksToolStripMenuItem
            // 
            this.tasksToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.removeAllTasksToolStripMenuItem,
            this.showPasswordsToolStripMenuItem});
            this.tasksToolStripMenuItem.Name = "tasksToolStripMenuItem";
            this.tasksToolStripMenuItem.Size = new System.Drawing.Size(60, 20);
            this.tasksToolStripMenuItem.Text = "Tasks";
            // 
            // removeAllTasksToolStripMenuItem
            // 
            this.removeAllTasksToolStripMenuItem.Name = "removeAllTasksToolStripMenuItem";
            this.removeAllTasksToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.removeAllTasksToolStripMenuItem.Text = "Remove All Tasks";
            this.removeAllTasksToolStripMenuItem.Click += new System.EventHandler(this.removeAllTasksToolStripMenuItem_Click);
            // 
            // showPasswordsToolStripMenuItem
            // 
            this.showPasswordsToolStripMenuItem.Name = "showPasswordsToolStripMenuItem";
            this.showPasswordsToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.showPasswordsToolStripMenuItem.Text = "Show Passwords";
            this.showPasswordsToolStripMenuItem.Click += new System.EventHandler(this.showPasswordsToolStripMenuItem_Click);
            // 
            // codesToolStripMenuItem
            // 
            this.codesToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cASCodesToolStripMenuItem,
            this.remarkCodesToolStripMenuItem});
            this.codesToolStripMenuItem.Name = "codesToolStripMenuItem";
            this.codesToolStripMenuItem.Size = new System.Drawing.Size(60, 20);
            this.codesToolStripMenuItem.Text = "Codes";
            // 
            // cASCodesToolStripMenuItem
            // 
            this.cASCodesToolStripMenuItem.Name = "cASCodesToolStripMenuItem";
            this.cASCodesToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.cASCodesToolStripMenuItem.Text = "CAS Codes";
            this.cASCodesToolStripMenuItem.Click += new System.EventHandler(this.cASCodesToolStripMenuItem_Click);
            // 
            // remarkCodesToolStripMenuItem
            // 
            this.remarkCodesToolStripMenuItem.Name = "remarkCodesToolStripMenuItem";
            this.remarkCodesToolStripMenuItem.Size = new System.Drawing.Size(220, 22);
            this.remarkCodesToolStripMenuItem.Text = "Remark Codes";
            this.remarkCodesToolStripMenuItem.Click += new System.EventHandler(this.remarkCodesToolStripMenuItem_Click);
            // 
            // pnlTop
            // 
            this.pnlTop.AutoSize = true;
            this.pnlTop.Controls.Add(this.lblFrom);
            this.pnlTop.Controls.Add(this.dtpFrom);
            this.pnlTop.Controls.Add(this.lblTo);
            this.pnlTop.Controls.Add(this.dtpTo);
            this.pnlTop.Controls.Add(this.lblMedicaidFilter);
            this.pnlTop.Controls.Add(this.teMedicaidFilter);
            this.pnlTop.Controls.Add(this.btnCopyMedicaids);
            this.pnlTop.Controls.Add(this.lblMedicaid);
            this.pnlTop.Controls.Add(this.teMedicaid);
            this.pnlTop.Controls.Add(this.button40);
            this.pnlTop.Controls.Add(this.button41);
            this.pnlTop.Controls.Add(this.button42);
            this.pnlTop.Controls.Add(this.chkSelectDown);
            this.pnlTop.Controls.Add(this.chkSelectUp);
            this.pnlTop.Controls.Add(this.lblRobots);
            this.pnlTop.Controls.Add(this.cobRobotsCount);
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTop.SetFlowBreak(this.teMedicaid, true);
            this.pnlTop.Location = new System.Drawing.Point(0, 24);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Padding = new System.Windows.Forms.Padding(3);
            this.pnlTop.Size = new System.Drawing.Size(1100, 68);
            this.pnlTop.TabIndex = 1;
            // 
            // lblFrom
            // 
            this.lblFrom.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblFrom.AutoSize = true;
            this.lblFrom.Name = "lblFrom";
            this.lblFrom.TabIndex = 0;
            this.lblFrom.Text = "From";
            // 
            // dtpFrom
            // 
            this.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpFrom.Name = "dtpFrom";
            this.dtpFrom.Size = new System.Drawing.Size(100, 20);
            this.dtpFrom.TabIndex = 1;
            // 
            // lblTo
            // 
            this.lblTo.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblTo.AutoSize = true;
            this.lblTo.Name = "lblTo";
            this.lblTo.TabIndex = 2;
            this.lblTo.Text = "To";
            // 
            // dtpTo
            // 
            this.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpTo.Name = "dtpTo";
            this.dtpTo.Size = new System.Drawing.Size(100, 20);
            this.dtpTo.TabIndex = 3;
            // 
            // lblMedicaidFilter
            // 
            this.lblMedicaidFilter.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblMedicaidFilter.AutoSize = true;
            this.lblMedicaidFilter.Name = "lblMedicaidFilter";
            this.lblMedicaidFilter.TabIndex = 4;
            this.lblMedicaidFilter.Text = "Medicaid filter";
            // 
            // teMedicaidFilter
            // 
            this.teMedicaidFilter.Name = "teMedicaidFilter";
            this.teMedicaidFilter.Size = new System.Drawing.Size(200, 20);
            this.teMedicaidFilter.TabIndex = 5;
            // 
            // btnCopyMedicaids
            // 
            this.btnCopyMedicaids.AutoSize = true;
            this.btnCopyMedicaids.Name = "btnCopyMedicaids";
            this.btnCopyMedicaids.Size = new System.Drawing.Size(100, 23);
            this.btnCopyMedicaids.TabIndex = 6;
            this.btnCopyMedicaids.Text = "Copy Medicaids";
            this.btnCopyMedicaids.UseVisualStyleBackColor = true;
            this.btnCopyMedicaids.Click += new System.EventHandler(this.btnCopyMedicaids_Click);
            // 
            // lblMedicaid
            // 
            this.lblMedicaid.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblMedicaid.AutoSize = true;
            this.lblMedicaid.Name = "lblMedicaid";
            this.lblMedicaid.TabIndex = 7;
            this.lblMedicaid.Text = "Report Medicaid";
            // 
            // teMedicaid
            // 
            this.teMedicaid.Name = "teMedicaid";
            this.teMedicaid.Size = new System.Drawing.Size(110, 20);
            this.teMedicaid.TabIndex = 8;
            // 
            // button40
            // 
            this.button40.AutoSize = true;
            this.button40.Name = "button40";
            this.button40.Size = new System.Drawing.Size(100, 23);
            this.button40.TabIndex = 9;
            this.button40.Text = "Excel";
            this.button40.UseVisualStyleBackColor = true;
            this.button40.Click += new System.EventHandler(this.button40_Click);
            // 
            // button41
            // 
            this.button41.AutoSize = true;
            this.button41.Name = "button41";
            this.button41.Size = new System.Drawing.Size(100, 23);
            this.button41.TabIndex = 10;
            this.button41.Text = "ICD10 Non-Billable";
            this.button41.UseVisualStyleBackColor = true;
            this.button41.Click += new System.EventHandler(this.button41_Click);
            // 
            // button42
            // 
            this.button42.AutoSize = true;
            this.button42.Name = "button42";
            this.button42.Size = new System.Drawing.Size(100, 23);
            this.button42.TabIndex = 11;
            this.button42.Text = "Clear Errors";
            this.button42.UseVisualStyleBackColor = true;
            this.button42.Click += new System.EventHandler(this.button42_Click);
            // 
            // chkSelectDown
            // 
            this.chkSelectDown.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.chkSelectDown.AutoSize = true;
            this.chkSelectDown.Name = "chkSelectDown";
            this.chkSelectDown.TabIndex = 12;
            this.chkSelectDown.Text = "Select Down";
            this.chkSelectDown.UseVisualStyleBackColor = true;
            this.chkSelectDown.CheckedChanged += new System.EventHandler(this.chkSelectDown_CheckedChanged);
            // 
            // chkSelectUp
            // 
            this.chkSelectUp.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.chkSelectUp.AutoSize = true;
            this.chkSelectUp.Name = "chkSelectUp";
            this.chkSelectUp.TabIndex = 13;
            this.chkSelectUp.Text = "Select Up";
            this.chkSelectUp.UseVisualStyleBackColor = true;
            this.chkSelectUp.CheckedChanged += new System.EventHandler(this.chkSelectUp_CheckedChanged);
            // 
            // lblRobots
            // 
            this.lblRobots.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblRobots.AutoSize = true;
            this.lblRobots.Name = "lblRobots";
            this.lblRobots.TabIndex = 14;
            this.lblRobots.Text = "Robots";
            // 
            // cobRobotsCount
            // 
            this.cobRobotsCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cobRobotsCount.FormattingEnabled = true;
            this.cobRobotsCount.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4"});
            this.cobRobotsCount.Name = "cobRobotsCount";
            this.cobRobotsCount.Size = new System.Drawing.Size(50, 21);
            this.cobRobotsCount.TabIndex = 15;
            this.cobRobotsCount.SelectedIndexChanged += new System.EventHandler(this.cobRobotsCount_SelectedIndexChanged);
            // 
            // gvServices
            // 
            this.gvServices.AllowUserToAddRows = false;
            this.gvServices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.gvServices.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.cCheck,
            this.cName,
            this.cMedicaid,
            this.cDate,
            this.cProvider,
            this.cProc,
            this.cUnits,
            this.cToBill,
            this.cPaid,
            this.cStatus,
            this.cPA,
            this.cICD10,
            this.cErrors});
            this.gvServices.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gvServices.Location = new System.Drawing.Point(0, 92);
            this.gvServices.Name = "gvServices";
            this.gvServices.Size = new System.Drawing.Size(1100, 478);
            this.gvServices.TabIndex = 2;
            // 
            // cCheck
            // 
            this.cCheck.HeaderText = "";
            this.cCheck.Name = "cCheck";
            this.cCheck.Width = 30;
            // 
            // cName
            // 
            this.cName.HeaderText = "Client";
            this.cName.Name = "cName";
            this.cName.ReadOnly = true;
            this.cName.Width = 140;
            // 
            // cMedicaid
            // 
            this.cMedicaid.HeaderText = "Medicaid";
            this.cMedicaid.Name = "cMedicaid";
            this.cMedicaid.ReadOnly = true;
            this.cMedicaid.Width = 90;
            // 
            // cDate
            // 
            this.cDate.HeaderText = "Date";
            this.cDate.Name = "cDate";
            this.cDate.ReadOnly = true;
            this.cDate.Width = 75;
            // 
            // cProvider
            // 
            this.cProvider.HeaderText = "Provider";
            this.cProvider.Name = "cProvider";
            this.cProvider.ReadOnly = true;
            this.cProvider.Width = 80;
            // 
            // cProc
            // 
            this.cProc.HeaderText = "Procedure";
            this.cProc.Name = "cProc";
            this.cProc.ReadOnly = true;
            this.cProc.Width = 70;
            // 
            // cUnits
            // 
            this.cUnits.HeaderText = "Units";
            this.cUnits.Name = "cUnits";
            this.cUnits.ReadOnly = true;
            this.cUnits.Width = 45;
            // 
            // cToBill
            // 
            this.cToBill.HeaderText = "To Bill";
            this.cToBill.Name = "cToBill";
            this.cToBill.ReadOnly = true;
            this.cToBill.Width = 65;
            // 
            // cPaid
            // 
            this.cPaid.HeaderText = "Paid";
            this.cPaid.Name = "cPaid";
            this.cPaid.ReadOnly = true;
            this.cPaid.Width = 65;
            // 
            // cStatus
            // 
            this.cStatus.HeaderText = "Status";
            this.cStatus.Name = "cStatus";
            this.cStatus.ReadOnly = true;
            this.cStatus.Width = 80;
            // 
            // cPA
            // 
            this.cPA.HeaderText = "PA";
            this.cPA.Name = "cPA";
            this.cPA.ReadOnly = true;
            this.cPA.Width = 80;
            // 
            // cICD10
            // 
            this.cICD10.HeaderText = "ICD10";
            this.cICD10.Name = "cICD10";
            this.cICD10.ReadOnly = true;
            this.cICD10.Width = 70;
            // 
            // cErrors
            // 
            this.cErrors.HeaderText = "Errors";
            this.cErrors.Name = "cErrors";
            this.cErrors.ReadOnly = true;
            this.cErrors.Width = 160;
            // 
            // txtErrors
            // 
            this.txtErrors.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.txtErrors.Location = new System.Drawing.Point(0, 570);
            this.txtErrors.Multiline = true;
            this.txtErrors.Name = "txtErrors";
            this.txtErrors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtErrors.Size = new System.Drawing.Size(1100, 80);
            this.txtErrors.TabIndex = 3;
            // 
            // openFile
            // 
            this.openFile.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*";
            // 
            // BillingManagerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1100, 650);
            this.Controls.Add(this.gvServices);
            this.Controls.Add(this.txtErrors);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.menuStrip1);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "BillingManagerForm";
            this.Text = "Billing Manager";
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvServices)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem importToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem remittanceAdviceX12ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem remittanceAdvicePDFToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem eligibilityX12271ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem monthlyStatisticsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem monthlyStatisticsReportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showBillableVisitsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showVisitsCountToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem servicesSummaryToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetRemittanceCacheToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetLastWeekClaimsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetServicesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetRemittanceErrorsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetPAListToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetRatesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetLockInsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetEligibilityToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem tasksToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeAllTasksToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showPasswordsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem codesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem cASCodesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem remarkCodesToolStripMenuItem;
        private System.Windows.Forms.FlowLayoutPanel pnlTop;
        private System.Windows.Forms.Label lblFrom;
        private System.Windows.Forms.DateTimePicker dtpFrom;
        private System.Windows.Forms.Label lblTo;
        private System.Windows.Forms.DateTimePicker dtpTo;
        private System.Windows.Forms.Label lblMedicaidFilter;
        private System.Windows.Forms.TextBox teMedicaidFilter;
        private System.Windows.Forms.Button btnCopyMedicaids;
        private System.Windows.Forms.Label lblMedicaid;
        private System.Windows.Forms.TextBox teMedicaid;
        private System.Windows.Forms.Button button40;
        private System.Windows.Forms.Button button41;
        private System.Windows.Forms.Button button42;
        private System.Windows.Forms.CheckBox chkSelectDown;
        private System.Windows.Forms.CheckBox chkSelectUp;
        private System.Windows.Forms.Label lblRobots;
        private System.Windows.Forms.ComboBox cobRobotsCount;
        private System.Windows.Forms.DataGridView gvServices;
        private System.Windows.Forms.DataGridViewCheckBoxColumn cCheck;
        private System.Windows.Forms.DataGridViewTextBoxColumn cName;
        private System.Windows.Forms.DataGridViewTextBoxColumn cMedicaid;
        private System.Windows.Forms.DataGridViewTextBoxColumn cDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn cProvider;
        private System.Windows.Forms.DataGridViewTextBoxColumn cProc;
        private System.Windows.Forms.DataGridViewTextBoxColumn cUnits;
        private System.Windows.Forms.DataGridViewTextBoxColumn cToBill;
        private System.Windows.Forms.DataGridViewTextBoxColumn cPaid;
        private System.Windows.Forms.DataGridViewTextBoxColumn cStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn cPA;
        private System.Windows.Forms.DataGridViewTextBoxColumn cICD10;
        private System.Windows.Forms.DataGridViewTextBoxColumn cErrors;
        private System.Windows.Forms.TextBox txtErrors;
        private System.Windows.Forms.OpenFileDialog openFile;
    }
}
