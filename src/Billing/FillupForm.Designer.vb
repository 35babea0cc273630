Namespace Billing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillupForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FillupForm))
        Me.AddTransactionButton = New System.Windows.Forms.Button()
        Me.RegularText = New System.Windows.Forms.TextBox()
        Me.CityCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NameCombo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.KDText = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OddRateTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ReplaceRegularText = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ReplaceKDText = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.JalkeRemainingText = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.JalkeInwardText = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.AltoQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LargeQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SmallQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.BajajQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.RepBajajQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.RepAltoQtyFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.RepLargeFanQtyTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.RepSmallFanQtyTextBox = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.MasterOpenButton = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.JalkeRemainFanTextBox = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.JalkeInwardFanTextBox = New System.Windows.Forms.TextBox()
        Me.CustIDTextBox = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CityRadioButton = New System.Windows.Forms.RadioButton()
        Me.NameRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.UniqueIDRadioButton = New System.Windows.Forms.RadioButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.UniqueIDTextBox = New System.Windows.Forms.TextBox()
        Me.AllTransCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.CurrentReceitTextBox = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.CurrentBillTextBox = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TotalBalanceTextBox = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.OddQtyTextBox = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ReplaceOddQtyTextBox = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.JalkeBalanceTextBox = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.AdditionalBillTextBox = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.CommentsTextBox = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ArmatureTab = New System.Windows.Forms.TabPage()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.FanTab = New System.Windows.Forms.TabPage()
        Me.ResetFanButton = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.StatsOpenButton = New System.Windows.Forms.Button()
        Me.SearchUniqueIDTextBox = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.JalkeBalanceFanTextBox = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.ArmatureTab.SuspendLayout()
        Me.FanTab.SuspendLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddTransactionButton
        '
        Me.AddTransactionButton.Location = New System.Drawing.Point(621, 296)
        Me.AddTransactionButton.Name = "AddTransactionButton"
        Me.AddTransactionButton.Size = New System.Drawing.Size(75, 23)
        Me.AddTransactionButton.TabIndex = 19
        Me.AddTransactionButton.Text = "Add"
        Me.AddTransactionButton.UseVisualStyleBackColor = True
        '
        'RegularText
        '
        Me.RegularText.Location = New System.Drawing.Point(18, 39)
        Me.RegularText.Name = "RegularText"
        Me.RegularText.Size = New System.Drawing.Size(60, 20)
        Me.RegularText.TabIndex = 4
        Me.RegularText.Text = "0"
        Me.RegularText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CityCombo
        '
        Me.CityCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CityCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CityCombo.FormattingEnabled = True
        Me.CityCombo.ItemHeight = 13
        Me.CityCombo.Location = New System.Drawing.Point(65, 74)
        Me.CityCombo.Name = "CityCombo"
        Me.CityCombo.Size = New System.Drawing.Size(73, 21)
        Me.CityCombo.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(83, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "City"
        '
        'NameCombo
        '
        Me.NameCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.NameCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.NameCombo.FormattingEnabled = True
        Me.NameCombo.Location = New System.Drawing.Point(146, 74)
        Me.NameCombo.Name = "NameCombo"
        Me.NameCombo.Size = New System.Drawing.Size(103, 21)
        Me.NameCombo.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(143, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Customer Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Regular Qty"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(97, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Kenstar/DM Qty"
        '
        'KDText
        '
        Me.KDText.Location = New System.Drawing.Point(100, 39)
        Me.KDText.Name = "KDText"
        Me.KDText.Size = New System.Drawing.Size(80, 20)
        Me.KDText.TabIndex = 5
        Me.KDText.Text = "0"
        Me.KDText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(308, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Odd Rate"
        '
        'OddRateTextBox
        '
        Me.OddRateTextBox.Location = New System.Drawing.Point(311, 39)
        Me.OddRateTextBox.Name = "OddRateTextBox"
        Me.OddRateTextBox.Size = New System.Drawing.Size(60, 20)
        Me.OddRateTextBox.TabIndex = 7
        Me.OddRateTextBox.Text = "0"
        Me.OddRateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Regular Qty"
        '
        'ReplaceRegularText
        '
        Me.ReplaceRegularText.Location = New System.Drawing.Point(18, 117)
        Me.ReplaceRegularText.Name = "ReplaceRegularText"
        Me.ReplaceRegularText.Size = New System.Drawing.Size(60, 20)
        Me.ReplaceRegularText.TabIndex = 8
        Me.ReplaceRegularText.Text = "0"
        Me.ReplaceRegularText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Replace"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(96, 92)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Kenstar/DM"
        '
        'ReplaceKDText
        '
        Me.ReplaceKDText.Location = New System.Drawing.Point(99, 117)
        Me.ReplaceKDText.Name = "ReplaceKDText"
        Me.ReplaceKDText.Size = New System.Drawing.Size(81, 20)
        Me.ReplaceKDText.TabIndex = 9
        Me.ReplaceKDText.Text = "0"
        Me.ReplaceKDText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(490, 92)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(153, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Remaining Current Transaction"
        '
        'JalkeRemainingText
        '
        Me.JalkeRemainingText.Enabled = False
        Me.JalkeRemainingText.Location = New System.Drawing.Point(493, 117)
        Me.JalkeRemainingText.Name = "JalkeRemainingText"
        Me.JalkeRemainingText.Size = New System.Drawing.Size(66, 20)
        Me.JalkeRemainingText.TabIndex = 12
        Me.JalkeRemainingText.Text = "0"
        Me.JalkeRemainingText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(414, 67)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Jalke"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(414, 92)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Inward"
        '
        'JalkeInwardText
        '
        Me.JalkeInwardText.Location = New System.Drawing.Point(417, 117)
        Me.JalkeInwardText.Name = "JalkeInwardText"
        Me.JalkeInwardText.Size = New System.Drawing.Size(54, 20)
        Me.JalkeInwardText.TabIndex = 11
        Me.JalkeInwardText.Text = "0"
        Me.JalkeInwardText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(186, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Alto Qty"
        '
        'AltoQtyFanTextBox
        '
        Me.AltoQtyFanTextBox.Location = New System.Drawing.Point(189, 40)
        Me.AltoQtyFanTextBox.Name = "AltoQtyFanTextBox"
        Me.AltoQtyFanTextBox.Size = New System.Drawing.Size(56, 20)
        Me.AltoQtyFanTextBox.TabIndex = 6
        Me.AltoQtyFanTextBox.Text = "0"
        Me.AltoQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(104, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Large Qty"
        '
        'LargeQtyFanTextBox
        '
        Me.LargeQtyFanTextBox.Location = New System.Drawing.Point(107, 40)
        Me.LargeQtyFanTextBox.Name = "LargeQtyFanTextBox"
        Me.LargeQtyFanTextBox.Size = New System.Drawing.Size(59, 20)
        Me.LargeQtyFanTextBox.TabIndex = 5
        Me.LargeQtyFanTextBox.Text = "0"
        Me.LargeQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(20, 14)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(51, 13)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "Small Qty"
        '
        'SmallQtyFanTextBox
        '
        Me.SmallQtyFanTextBox.Location = New System.Drawing.Point(23, 40)
        Me.SmallQtyFanTextBox.Name = "SmallQtyFanTextBox"
        Me.SmallQtyFanTextBox.Size = New System.Drawing.Size(60, 20)
        Me.SmallQtyFanTextBox.TabIndex = 21
        Me.SmallQtyFanTextBox.Text = "0"
        Me.SmallQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(263, 14)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 13)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Bajaj Qty"
        '
        'BajajQtyFanTextBox
        '
        Me.BajajQtyFanTextBox.Location = New System.Drawing.Point(266, 40)
        Me.BajajQtyFanTextBox.Name = "BajajQtyFanTextBox"
        Me.BajajQtyFanTextBox.Size = New System.Drawing.Size(56, 20)
        Me.BajajQtyFanTextBox.TabIndex = 7
        Me.BajajQtyFanTextBox.Text = "0"
        Me.BajajQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(263, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 36
        Me.Label16.Text = "Bajaj Qty"
        '
        'RepBajajQtyFanTextBox
        '
        Me.RepBajajQtyFanTextBox.Location = New System.Drawing.Point(266, 128)
        Me.RepBajajQtyFanTextBox.Name = "RepBajajQtyFanTextBox"
        Me.RepBajajQtyFanTextBox.Size = New System.Drawing.Size(56, 20)
        Me.RepBajajQtyFanTextBox.TabIndex = 11
        Me.RepBajajQtyFanTextBox.Text = "0"
        Me.RepBajajQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(186, 103)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 13)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "Alto Qty"
        '
        'RepAltoQtyFanTextBox
        '
        Me.RepAltoQtyFanTextBox.Location = New System.Drawing.Point(189, 128)
        Me.RepAltoQtyFanTextBox.Name = "RepAltoQtyFanTextBox"
        Me.RepAltoQtyFanTextBox.Size = New System.Drawing.Size(56, 20)
        Me.RepAltoQtyFanTextBox.TabIndex = 10
        Me.RepAltoQtyFanTextBox.Text = "0"
        Me.RepAltoQtyFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(104, 103)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 13)
        Me.Label18.TabIndex = 32
        Me.Label18.Text = "Large Qty"
        '
        'RepLargeFanQtyTextBox
        '
        Me.RepLargeFanQtyTextBox.Location = New System.Drawing.Point(107, 128)
        Me.RepLargeFanQtyTextBox.Name = "RepLargeFanQtyTextBox"
        Me.RepLargeFanQtyTextBox.Size = New System.Drawing.Size(59, 20)
        Me.RepLargeFanQtyTextBox.TabIndex = 9
        Me.RepLargeFanQtyTextBox.Text = "0"
        Me.RepLargeFanQtyTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(20, 102)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(51, 13)
        Me.Label19.TabIndex = 30
        Me.Label19.Text = "Small Qty"
        '
        'RepSmallFanQtyTextBox
        '
        Me.RepSmallFanQtyTextBox.Location = New System.Drawing.Point(23, 128)
        Me.RepSmallFanQtyTextBox.Name = "RepSmallFanQtyTextBox"
        Me.RepSmallFanQtyTextBox.Size = New System.Drawing.Size(60, 20)
        Me.RepSmallFanQtyTextBox.TabIndex = 8
        Me.RepSmallFanQtyTextBox.Text = "0"
        Me.RepSmallFanQtyTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(20, 77)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(47, 13)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Replace"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(951, 299)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 23)
        Me.Button3.TabIndex = 20
        Me.Button3.Text = "Save Data"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'MasterOpenButton
        '
        Me.MasterOpenButton.Location = New System.Drawing.Point(951, 12)
        Me.MasterOpenButton.Name = "MasterOpenButton"
        Me.MasterOpenButton.Size = New System.Drawing.Size(96, 23)
        Me.MasterOpenButton.TabIndex = 41
        Me.MasterOpenButton.Text = "Open Master"
        Me.MasterOpenButton.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(473, 99)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(135, 13)
        Me.Label21.TabIndex = 46
        Me.Label21.Text = "Remaining Current Delivery"
        '
        'JalkeRemainFanTextBox
        '
        Me.JalkeRemainFanTextBox.Enabled = False
        Me.JalkeRemainFanTextBox.Location = New System.Drawing.Point(476, 128)
        Me.JalkeRemainFanTextBox.Name = "JalkeRemainFanTextBox"
        Me.JalkeRemainFanTextBox.Size = New System.Drawing.Size(67, 20)
        Me.JalkeRemainFanTextBox.TabIndex = 13
        Me.JalkeRemainFanTextBox.Text = "0"
        Me.JalkeRemainFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(379, 77)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(32, 13)
        Me.Label22.TabIndex = 44
        Me.Label22.Text = "Jalke"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(379, 99)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(39, 13)
        Me.Label23.TabIndex = 43
        Me.Label23.Text = "Inward"
        '
        'JalkeInwardFanTextBox
        '
        Me.JalkeInwardFanTextBox.Location = New System.Drawing.Point(382, 128)
        Me.JalkeInwardFanTextBox.Name = "JalkeInwardFanTextBox"
        Me.JalkeInwardFanTextBox.Size = New System.Drawing.Size(54, 20)
        Me.JalkeInwardFanTextBox.TabIndex = 12
        Me.JalkeInwardFanTextBox.Text = "0"
        Me.JalkeInwardFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CustIDTextBox
        '
        Me.CustIDTextBox.Enabled = False
        Me.CustIDTextBox.Location = New System.Drawing.Point(15, 75)
        Me.CustIDTextBox.Name = "CustIDTextBox"
        Me.CustIDTextBox.Size = New System.Drawing.Size(44, 20)
        Me.CustIDTextBox.TabIndex = 47
        Me.CustIDTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(9, 48)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(65, 13)
        Me.Label24.TabIndex = 48
        Me.Label24.Text = "Customer ID"
        '
        'CityRadioButton
        '
        Me.CityRadioButton.AutoSize = True
        Me.CityRadioButton.Checked = True
        Me.CityRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.CityRadioButton.Name = "CityRadioButton"
        Me.CityRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.CityRadioButton.TabIndex = 49
        Me.CityRadioButton.TabStop = True
        Me.CityRadioButton.Text = "Filter by City"
        Me.CityRadioButton.UseVisualStyleBackColor = True
        '
        'NameRadioButton
        '
        Me.NameRadioButton.AutoSize = True
        Me.NameRadioButton.Location = New System.Drawing.Point(93, 3)
        Me.NameRadioButton.Name = "NameRadioButton"
        Me.NameRadioButton.Size = New System.Drawing.Size(104, 17)
        Me.NameRadioButton.TabIndex = 50
        Me.NameRadioButton.Text = "Search by Name"
        Me.NameRadioButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.UniqueIDRadioButton)
        Me.Panel1.Controls.Add(Me.NameRadioButton)
        Me.Panel1.Controls.Add(Me.CityRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(399, 23)
        Me.Panel1.TabIndex = 1
        '
        'UniqueIDRadioButton
        '
        Me.UniqueIDRadioButton.AutoSize = True
        Me.UniqueIDRadioButton.Location = New System.Drawing.Point(203, 3)
        Me.UniqueIDRadioButton.Name = "UniqueIDRadioButton"
        Me.UniqueIDRadioButton.Size = New System.Drawing.Size(183, 17)
        Me.UniqueIDRadioButton.TabIndex = 51
        Me.UniqueIDRadioButton.Text = "Search by Unique Transaction ID"
        Me.UniqueIDRadioButton.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(15, 328)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1032, 222)
        Me.DataGridView1.TabIndex = 21
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(523, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(142, 13)
        Me.Label25.TabIndex = 54
        Me.Label25.Text = "New Unique Transaction  ID"
        '
        'UniqueIDTextBox
        '
        Me.UniqueIDTextBox.Enabled = False
        Me.UniqueIDTextBox.Location = New System.Drawing.Point(671, 15)
        Me.UniqueIDTextBox.Name = "UniqueIDTextBox"
        Me.UniqueIDTextBox.Size = New System.Drawing.Size(68, 20)
        Me.UniqueIDTextBox.TabIndex = 53
        '
        'AllTransCheckBox
        '
        Me.AllTransCheckBox.AutoSize = True
        Me.AllTransCheckBox.Location = New System.Drawing.Point(15, 305)
        Me.AllTransCheckBox.Name = "AllTransCheckBox"
        Me.AllTransCheckBox.Size = New System.Drawing.Size(141, 17)
        Me.AllTransCheckBox.TabIndex = 55
        Me.AllTransCheckBox.Text = "Display All Transactions "
        Me.AllTransCheckBox.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(491, 275)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(75, 13)
        Me.Label26.TabIndex = 59
        Me.Label26.Text = "Current Receit"
        '
        'CurrentReceitTextBox
        '
        Me.CurrentReceitTextBox.Location = New System.Drawing.Point(494, 300)
        Me.CurrentReceitTextBox.Name = "CurrentReceitTextBox"
        Me.CurrentReceitTextBox.Size = New System.Drawing.Size(72, 20)
        Me.CurrentReceitTextBox.TabIndex = 17
        Me.CurrentReceitTextBox.Text = "0"
        Me.CurrentReceitTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(274, 274)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(84, 13)
        Me.Label27.TabIndex = 57
        Me.Label27.Text = "Total Current Bill"
        '
        'CurrentBillTextBox
        '
        Me.CurrentBillTextBox.Enabled = False
        Me.CurrentBillTextBox.Location = New System.Drawing.Point(286, 299)
        Me.CurrentBillTextBox.Name = "CurrentBillTextBox"
        Me.CurrentBillTextBox.Size = New System.Drawing.Size(75, 20)
        Me.CurrentBillTextBox.TabIndex = 15
        Me.CurrentBillTextBox.Text = "0"
        Me.CurrentBillTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(12, 156)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(73, 13)
        Me.Label29.TabIndex = 61
        Me.Label29.Text = "Total Balance"
        '
        'TotalBalanceTextBox
        '
        Me.TotalBalanceTextBox.Enabled = False
        Me.TotalBalanceTextBox.Location = New System.Drawing.Point(156, 153)
        Me.TotalBalanceTextBox.Name = "TotalBalanceTextBox"
        Me.TotalBalanceTextBox.Size = New System.Drawing.Size(93, 20)
        Me.TotalBalanceTextBox.TabIndex = 60
        Me.TotalBalanceTextBox.Text = "0"
        Me.TotalBalanceTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(201, 14)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(46, 13)
        Me.Label30.TabIndex = 65
        Me.Label30.Text = "Odd Qty"
        '
        'OddQtyTextBox
        '
        Me.OddQtyTextBox.Location = New System.Drawing.Point(204, 39)
        Me.OddQtyTextBox.Name = "OddQtyTextBox"
        Me.OddQtyTextBox.Size = New System.Drawing.Size(61, 20)
        Me.OddQtyTextBox.TabIndex = 6
        Me.OddQtyTextBox.Text = "0"
        Me.OddQtyTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(201, 92)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(46, 13)
        Me.Label31.TabIndex = 67
        Me.Label31.Text = "Odd Qty"
        '
        'ReplaceOddQtyTextBox
        '
        Me.ReplaceOddQtyTextBox.Location = New System.Drawing.Point(204, 117)
        Me.ReplaceOddQtyTextBox.Name = "ReplaceOddQtyTextBox"
        Me.ReplaceOddQtyTextBox.Size = New System.Drawing.Size(61, 20)
        Me.ReplaceOddQtyTextBox.TabIndex = 10
        Me.ReplaceOddQtyTextBox.Text = "0"
        Me.ReplaceOddQtyTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(11, 188)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(149, 13)
        Me.Label32.TabIndex = 69
        Me.Label32.Text = "Jalke Armature yet to Receive"
        '
        'JalkeBalanceTextBox
        '
        Me.JalkeBalanceTextBox.Enabled = False
        Me.JalkeBalanceTextBox.Location = New System.Drawing.Point(185, 185)
        Me.JalkeBalanceTextBox.Name = "JalkeBalanceTextBox"
        Me.JalkeBalanceTextBox.Size = New System.Drawing.Size(64, 20)
        Me.JalkeBalanceTextBox.TabIndex = 68
        Me.JalkeBalanceTextBox.Text = "0"
        Me.JalkeBalanceTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(367, 274)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(69, 13)
        Me.Label33.TabIndex = 71
        Me.Label33.Text = "Additional Bill"
        '
        'AdditionalBillTextBox
        '
        Me.AdditionalBillTextBox.Location = New System.Drawing.Point(367, 299)
        Me.AdditionalBillTextBox.Name = "AdditionalBillTextBox"
        Me.AdditionalBillTextBox.Size = New System.Drawing.Size(69, 20)
        Me.AdditionalBillTextBox.TabIndex = 16
        Me.AdditionalBillTextBox.Text = "0"
        Me.AdditionalBillTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(832, 303)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(113, 17)
        Me.CheckBox2.TabIndex = 72
        Me.CheckBox2.Text = "Unlock All Options"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(640, 274)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(56, 13)
        Me.Label34.TabIndex = 74
        Me.Label34.Text = "Comments"
        '
        'CommentsTextBox
        '
        Me.CommentsTextBox.Location = New System.Drawing.Point(697, 271)
        Me.CommentsTextBox.Name = "CommentsTextBox"
        Me.CommentsTextBox.Size = New System.Drawing.Size(351, 20)
        Me.CommentsTextBox.TabIndex = 18
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.ArmatureTab)
        Me.TabControl1.Controls.Add(Me.FanTab)
        Me.TabControl1.Location = New System.Drawing.Point(286, 75)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(761, 190)
        Me.TabControl1.TabIndex = 14
        '
        'ArmatureTab
        '
        Me.ArmatureTab.BackColor = System.Drawing.SystemColors.Control
        Me.ArmatureTab.Controls.Add(Me.ResetButton)
        Me.ArmatureTab.Controls.Add(Me.Label3)
        Me.ArmatureTab.Controls.Add(Me.RegularText)
        Me.ArmatureTab.Controls.Add(Me.KDText)
        Me.ArmatureTab.Controls.Add(Me.Label4)
        Me.ArmatureTab.Controls.Add(Me.OddRateTextBox)
        Me.ArmatureTab.Controls.Add(Me.Label5)
        Me.ArmatureTab.Controls.Add(Me.ReplaceRegularText)
        Me.ArmatureTab.Controls.Add(Me.Label6)
        Me.ArmatureTab.Controls.Add(Me.Label31)
        Me.ArmatureTab.Controls.Add(Me.Label7)
        Me.ArmatureTab.Controls.Add(Me.ReplaceOddQtyTextBox)
        Me.ArmatureTab.Controls.Add(Me.ReplaceKDText)
        Me.ArmatureTab.Controls.Add(Me.Label30)
        Me.ArmatureTab.Controls.Add(Me.Label8)
        Me.ArmatureTab.Controls.Add(Me.OddQtyTextBox)
        Me.ArmatureTab.Controls.Add(Me.JalkeInwardText)
        Me.ArmatureTab.Controls.Add(Me.Label11)
        Me.ArmatureTab.Controls.Add(Me.Label10)
        Me.ArmatureTab.Controls.Add(Me.JalkeRemainingText)
        Me.ArmatureTab.Controls.Add(Me.Label9)
        Me.ArmatureTab.Location = New System.Drawing.Point(4, 22)
        Me.ArmatureTab.Name = "ArmatureTab"
        Me.ArmatureTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ArmatureTab.Size = New System.Drawing.Size(753, 193)
        Me.ArmatureTab.TabIndex = 0
        Me.ArmatureTab.Text = "Armature"
        '
        'ResetButton
        '
        Me.ResetButton.Location = New System.Drawing.Point(661, 117)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(75, 23)
        Me.ResetButton.TabIndex = 13
        Me.ResetButton.Text = "Reset"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'FanTab
        '
        Me.FanTab.BackColor = System.Drawing.SystemColors.Control
        Me.FanTab.Controls.Add(Me.ResetFanButton)
        Me.FanTab.Controls.Add(Me.JalkeInwardFanTextBox)
        Me.FanTab.Controls.Add(Me.SmallQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label14)
        Me.FanTab.Controls.Add(Me.LargeQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label13)
        Me.FanTab.Controls.Add(Me.AltoQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label12)
        Me.FanTab.Controls.Add(Me.BajajQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label15)
        Me.FanTab.Controls.Add(Me.RepSmallFanQtyTextBox)
        Me.FanTab.Controls.Add(Me.Label19)
        Me.FanTab.Controls.Add(Me.RepLargeFanQtyTextBox)
        Me.FanTab.Controls.Add(Me.Label18)
        Me.FanTab.Controls.Add(Me.RepAltoQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label17)
        Me.FanTab.Controls.Add(Me.RepBajajQtyFanTextBox)
        Me.FanTab.Controls.Add(Me.Label16)
        Me.FanTab.Controls.Add(Me.Label20)
        Me.FanTab.Controls.Add(Me.Label23)
        Me.FanTab.Controls.Add(Me.JalkeRemainFanTextBox)
        Me.FanTab.Controls.Add(Me.Label21)
        Me.FanTab.Controls.Add(Me.Label22)
        Me.FanTab.Location = New System.Drawing.Point(4, 22)
        Me.FanTab.Name = "FanTab"
        Me.FanTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FanTab.Size = New System.Drawing.Size(753, 164)
        Me.FanTab.TabIndex = 1
        Me.FanTab.Text = "Fan"
        '
        'ResetFanButton
        '
        Me.ResetFanButton.Location = New System.Drawing.Point(672, 125)
        Me.ResetFanButton.Name = "ResetFanButton"
        Me.ResetFanButton.Size = New System.Drawing.Size(75, 23)
        Me.ResetFanButton.TabIndex = 24
        Me.ResetFanButton.Text = "Reset"
        Me.ResetFanButton.UseVisualStyleBackColor = True
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(15, 328)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.Size = New System.Drawing.Size(1032, 222)
        Me.DataGridView2.TabIndex = 76
        '
        'StatsOpenButton
        '
        Me.StatsOpenButton.Location = New System.Drawing.Point(849, 12)
        Me.StatsOpenButton.Name = "StatsOpenButton"
        Me.StatsOpenButton.Size = New System.Drawing.Size(96, 23)
        Me.StatsOpenButton.TabIndex = 77
        Me.StatsOpenButton.Text = "Open Stats"
        Me.StatsOpenButton.UseVisualStyleBackColor = True
        '
        'SearchUniqueIDTextBox
        '
        Me.SearchUniqueIDTextBox.Location = New System.Drawing.Point(417, 14)
        Me.SearchUniqueIDTextBox.Name = "SearchUniqueIDTextBox"
        Me.SearchUniqueIDTextBox.Size = New System.Drawing.Size(73, 20)
        Me.SearchUniqueIDTextBox.TabIndex = 78
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(745, 18)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(63, 17)
        Me.CheckBox1.TabIndex = 79
        Me.CheckBox1.Text = "Change"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(9, 217)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(125, 13)
        Me.Label28.TabIndex = 81
        Me.Label28.Text = "Jalke Fan yet to Receive"
        '
        'JalkeBalanceFanTextBox
        '
        Me.JalkeBalanceFanTextBox.Enabled = False
        Me.JalkeBalanceFanTextBox.Location = New System.Drawing.Point(185, 214)
        Me.JalkeBalanceFanTextBox.Name = "JalkeBalanceFanTextBox"
        Me.JalkeBalanceFanTextBox.Size = New System.Drawing.Size(64, 20)
        Me.JalkeBalanceFanTextBox.TabIndex = 80
        Me.JalkeBalanceFanTextBox.Text = "0"
        Me.JalkeBalanceFanTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripComboBox1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(248, 53)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Enabled = False
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem1.Text = "Transfer Transaction to Customer"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(121, 23)
        Me.ToolStripComboBox1.ToolTipText = "Select Customer to Transfer Transaction to"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(490, 72)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(38, 17)
        Me.Label35.TabIndex = 82
        Me.Label35.Text = "Date"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(684, 72)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(63, 17)
        Me.CheckBox3.TabIndex = 83
        Me.CheckBox3.Text = "Change"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(532, 71)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(141, 20)
        Me.DateTimePicker1.TabIndex = 85
        '
        'FillupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1059, 582)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.JalkeBalanceFanTextBox)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.SearchUniqueIDTextBox)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.UniqueIDTextBox)
        Me.Controls.Add(Me.StatsOpenButton)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.CommentsTextBox)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.AdditionalBillTextBox)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.JalkeBalanceTextBox)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.TotalBalanceTextBox)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.CurrentReceitTextBox)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.CurrentBillTextBox)
        Me.Controls.Add(Me.AllTransCheckBox)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.CustIDTextBox)
        Me.Controls.Add(Me.MasterOpenButton)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NameCombo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CityCombo)
        Me.Controls.Add(Me.AddTransactionButton)
        Me.Controls.Add(Me.DataGridView2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FillupForm"
        Me.Text = "SELRABEX Billing Software"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ArmatureTab.ResumeLayout(False)
        Me.ArmatureTab.PerformLayout()
        Me.FanTab.ResumeLayout(False)
        Me.FanTab.PerformLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AddTransactionButton As System.Windows.Forms.Button
    Friend WithEvents RegularText As System.Windows.Forms.TextBox
    Friend WithEvents CityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents KDText As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OddRateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ReplaceRegularText As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ReplaceKDText As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents JalkeRemainingText As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents JalkeInwardText As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents AltoQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LargeQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents SmallQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents BajajQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents RepBajajQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents RepAltoQtyFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents RepLargeFanQtyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents RepSmallFanQtyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents MasterOpenButton As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents JalkeRemainFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents JalkeInwardFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CustIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CityRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NameRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents UniqueIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AllTransCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CurrentReceitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents CurrentBillTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents TotalBalanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents OddQtyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ReplaceOddQtyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents JalkeBalanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents AdditionalBillTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents CommentsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ArmatureTab As System.Windows.Forms.TabPage
    Friend WithEvents FanTab As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ResetFanButton As System.Windows.Forms.Button
    Friend WithEvents UniqueIDRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents StatsOpenButton As System.Windows.Forms.Button
    Friend WithEvents SearchUniqueIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents JalkeBalanceFanTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
End Class
End Namespace
