' Drives a billing entry screen over two shared DataTables, TransactionsTable and CustomerTable,
' which Load fills from XML files and Closing or Button3 writes back. Shown binds two grids to
' separate DataViews of the transactions table, hiding the fan columns in one and the armature
' columns in the other. It also sets FormLoaded, which the radio-button and customer-ID handlers
' wait for. Choosing a customer by name, city or transaction ID search ends in a write to
' CustIDTextBox, whose handler filters both grids and refreshes CurCust and the balance boxes,
' guarded by IDChangeEvent. Leaving any quantity box recomputes the bill preview, and
' AddTransactionButton_Click repeats that computation before appending a row.
Namespace Billing
Public Class FillupForm

    ''' <summary>
    ''' Set only in Shown, after the grids get their DataView sources; until then the radio-button
    ''' and customer-ID handlers do nothing, because they work on those sources.
    ''' </summary>
    Private FormLoaded As Boolean
    ''' <summary>
    ''' Cleared by SearchUniqueID so its write to CustIDTextBox does not refilter the grids by
    ''' customer; set again in Load and whenever either combo is clicked.
    ''' </summary>
    Private IDChangeEvent As Boolean
    ''' <summary>
    ''' The customer row matching the current name and city, refreshed through FetchCustomer before
    ''' every bill computation; it keeps its previous row when no customer matches.
    ''' </summary>
    Private CurCust As DataRow
    ''' <summary>
    ''' The three lists are filled in Load and drive both the nonzero-input check and ResetToZero:
    ''' armature fields here, fan fields next, then the additional bill and receipt.
    ''' </summary>
    Private TextboxList As New List(Of TextBox)
    Private TextboxFanList As New List(Of TextBox)
    Private TextboxBillList As New List(Of TextBox)

    ''' <summary>
    ''' Written by the right-click handler on the grids and read when a transfer target is chosen
    ''' from ToolStripComboBox1.
    ''' </summary>
    Private RightClickRowIndex As Integer
    Private RightClickColIndex As Integer
    Private TransferUnqID As String

    ''' <summary>
    ''' Validates the inputs, prices them, appends one transaction row, then clears the entry fields
    ''' and advances the unique ID. The clearing after the outer Try runs whether or not the add
    ''' succeeded.
    ''' </summary>
    Private Sub AddTransactionButton_Click(sender As Object, e As EventArgs) Handles AddTransactionButton.Click
        FetchCustomer(CurCust)

        ' Starts False by default, and any single nonzero field in the three groups turns it True.
        ' So a bill of only an additional amount or a receipt is still accepted.
        Dim Input_Values_Correct As Boolean
        Dim NowTimestamp As String = Now.ToString()
        Dim City As String = CityCombo.Text
        Dim Name As String = NameCombo.Text

        Dim Regular As Integer = CInt(RegularText.Text)
        Dim KD As Integer = CInt(KDText.Text)
        Dim OddRate As Integer = CInt(OddRateTextBox.Text)

        Dim RepRegular As Integer = CInt(ReplaceRegularText.Text)
        Dim RepKD As Integer = CInt(ReplaceKDText.Text)

        Dim JalkeInward As Integer = CInt(JalkeInwardText.Text)
        Dim JalkeRemaining As Integer = CInt(JalkeRemainingText.Text)

        Try
            For Each ItemTextBox As TextBox In TextboxList
                ' A non-numeric text makes CDbl throw, which the outer Catch reports with the
                ' exception message.
                If CDbl(ItemTextBox.Text) <> 0 Then Input_Values_Correct = True
            Next

            For Each ItemTextBox As TextBox In TextboxFanList
                If CDbl(ItemTextBox.Text) <> 0 Then Input_Values_Correct = True
            Next

            For Each ItemTextBox As TextBox In TextboxBillList
                If CDbl(ItemTextBox.Text) <> 0 Then Input_Values_Correct = True
            Next

            If Input_Values_Correct = False Then
                MsgBox("Enter atleast one Nonzero value in the Input Fields")
                Exit Sub
            End If

            Dim CurBill As Integer = 0
            ' The bill is the armature amount, plus the fan amount from the customer's fan rate,
            ' plus the additional bill. This is the same sum the Leave handler shows while typing.
            CurBill = CalculateArmatureBill(CInt(RegularText.Text), CInt(KDText.Text), CInt(ReplaceRegularText.Text), CInt(ReplaceKDText.Text), CInt(OddQtyTextBox.Text), CSng(CurCust("RegularRate")), CSng(CurCust("KDRate")), CSng(OddRateTextBox.Text))
            CurBill = CurBill + CalculateFanBill(CSng(CurCust("FanRate")), CInt(SmallQtyFanTextBox.Text), CInt(LargeQtyFanTextBox.Text), CInt(AltoQtyFanTextBox.Text), CInt(BajajQtyFanTextBox.Text), CInt(RepSmallFanQtyTextBox.Text), CInt(RepLargeFanQtyTextBox.Text), CInt(RepAltoQtyFanTextBox.Text), CSng(RepBajajQtyFanTextBox.Text))
            CurBill = CurBill + CDbl(AdditionalBillTextBox.Text)

            CurrentBillTextBox.Text = CurBill

            JalkeRemainingText.Text = CalculateJalke(CInt(RegularText.Text), CInt(KDText.Text), CInt(ReplaceRegularText.Text), CInt(ReplaceKDText.Text), CInt(JalkeInwardText.Text))
            JalkeRemainFanTextBox.Text = CalculateFanJalke(CInt(SmallQtyFanTextBox.Text), CInt(LargeQtyFanTextBox.Text), CInt(AltoQtyFanTextBox.Text), CInt(BajajQtyFanTextBox.Text), CInt(RepSmallFanQtyTextBox.Text), CInt(RepLargeFanQtyTextBox.Text), CInt(RepAltoQtyFanTextBox.Text), CInt(RepBajajQtyFanTextBox.Text), CInt(JalkeInwardFanTextBox.Text))

            ' The values written here were read before the Try, so JalkeRemaining is the box's
            ' value before the recomputation just above. The CSV line is written before the row is
            ' added, so it is written even if the add below fails.
            XML_DataTable.WriteFillupCSV(NowTimestamp, City, Name, CStr(Regular), CStr(KD), CStr(OddRate), CStr(RepRegular), CStr(RepKD), CStr(JalkeInward), CStr(JalkeRemaining))

            Dim CTS As Integer
            Try
                ' The per-customer transaction number is that customer's highest CustTransNum plus
                ' one. For example, existing numbers 1, 2 and 5 give 6. A customer with no
                ' transactions makes Max throw InvalidOperationException ("Sequence contains no
                ' elements"), which starts the count at 1.
                CTS = (From inp In TransactionsTable Where inp.Field(Of UInt32)("CustomerID") = CurCust("ID") Select inp.Field(Of UInt32)("CustTransNum")).Max() + 1
            Catch ex As Exception
                ' Any other exception leaves CTS at its default of 0.
                If TypeOf ex Is InvalidOperationException Then CTS = 1
            End Try

            ' DataTable.Rows.Add assigns values in column order: unique ID, customer ID,
            ' per-customer number, picker date, then the rates, the armature quantities, the fan
            ' rate and quantities, the bill, the receipt and the comments. If the ID column is
            ' constrained unique, a repeated ID raises an exception whose message contains
            ' "already present".
            Dim DR As DataRow = TransactionsTable.Rows.Add(UniqueIDTextBox.Text, CustIDTextBox.Text, CTS, DateTimePicker1.Value, CurCust("RegularRate"), CurCust("KDRate"), OddRateTextBox.Text, RegularText.Text, KDText.Text, OddQtyTextBox.Text, ReplaceRegularText.Text, ReplaceKDText.Text, ReplaceOddQtyTextBox.Text, JalkeInwardText.Text, JalkeRemainingText.Text, CurCust.Item("FanRate"), SmallQtyFanTextBox.Text, LargeQtyFanTextBox.Text, AltoQtyFanTextBox.Text, BajajQtyFanTextBox.Text, RepSmallFanQtyTextBox.Text, RepLargeFanQtyTextBox.Text, RepAltoQtyFanTextBox.Text, RepBajajQtyFanTextBox.Text, JalkeInwardFanTextBox.Text, JalkeRemainFanTextBox.Text, AdditionalBillTextBox.Text, CurrentBillTextBox.Text, CurrentReceitTextBox.Text, CommentsTextBox.Text)
            MsgBox(String.Format("Current Transaction -> Total Bill = {0} and Paid Current Receit = {1}", CSng(CurrentBillTextBox.Text), CurrentReceitTextBox.Text))
            ' Only the armature and fan fields are cleared here; the bill fields are cleared after
            ' the Try, so they are emptied even when the add fails.
            Call ResetToZero(TextboxList)
            Call ResetToZero(TextboxFanList)

            ' CurCust is a row of CustomerTable, so the balances shown next are whatever
            ' ComputeTotals left in that row.
            ComputeTotals(TransactionsTable, CustomerTable)
            TotalBalanceTextBox.Text = CStr(CurCust("Balance"))
            JalkeBalanceTextBox.Text = CStr(CurCust("JalkeArmatureBalance"))
            JalkeBalanceFanTextBox.Text = CStr(CurCust("JalkeFanBalance"))
        Catch ex As Exception
            If ex.Message.Contains("already present") Then
                MsgBox("Duplicate Transaction Unique ID, Transaction not added")
            Else
                MsgBox(ex.Message)
            End If
        End Try

        ' Runs on success and on every caught failure alike, and the unique ID advances either
        ' way.
        Call ResetToZero(TextboxBillList)
        CurrentBillTextBox.Text = CStr(0)
        CommentsTextBox.Text = ""

        ' The next ID is derived from the one just used, and unchecking CheckBox1 locks the ID box
        ' again for the next entry.
        UniqueIDTextBox.Text = Generate_UniqueId(UniqueIDTextBox.Text)
        CheckBox1.Checked = False

    End Sub



    ''' <summary>
    ''' Saves both tables to the same files that Load reads and Closing writes.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        XML_DataTable.WriteTransactionsData(TransactionsTable, "TransactionsData.xml")
        XML_DataTable.WriteCustomerData(CustomerTable, "CustomerData.xml")
    End Sub

    Private Sub MasterOpenButton_Click(sender As Object, e As EventArgs) Handles MasterOpenButton.Click
        Dim pass As String
        ' String.Equals is an ordinal, case-sensitive comparison against the stored setting, and
        ' any mismatch leaves Master hidden.
        pass = PasswordInputBoxForm.PasswordInputBox("Enter Password to Open Master Database", "Master Password ", True)
        If String.Equals(pass, My.Settings.MasterPassword) Then
            Master.Show()
        Else
            MsgBox("Incorrect Password")
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Runs after Load, so both tables are already filled when the grids are bound here.
    ''' </summary>
    Private Sub FillupForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        FormLoaded = True
        ' Each grid gets its own DataView, so the filter and sort set later through each grid's
        ' DataSource act on that grid alone.
        DataGridView1.DataSource = New DataView(TransactionsTable)
        DataGridView2.DataSource = New DataView(TransactionsTable)

        ' By the order values are added in AddTransactionButton_Click, indices 15 to 25 are the
        ' fan rate through the fan remaining count, so grid 1 shows the armature data. Grid 2
        ' hides 4 to 14, the rates and armature quantities.
        For StartIndex As Integer = 15 To 25 Step 1
            DataGridView1.Columns(StartIndex).Visible = False
        Next

        For StartIndex As Integer = 4 To 14 Step 1
            DataGridView2.Columns(StartIndex).Visible = False
        Next

        ' Columns 0 to 3 (unique ID, customer ID, per-customer number and date) stay read-only
        ' even when the grids are unlocked.
        For StartIndex As Integer = 0 To 3 Step 1
            DataGridView1.Columns(StartIndex).ReadOnly = True
            DataGridView2.Columns(StartIndex).ReadOnly = True
        Next
        Call TransCriticalColumnVisiblity(False)
        ' Applies CheckBox2's current state directly: unchecked makes both grids read-only, and
        ' checked would ask for the password.
        CheckBox2_CheckedChanged(Nothing, Nothing)

        TabControl1.SelectedIndex = 0
        UniqueIDTextBox.Text = Generate_UniqueId(Last_UniqueId(TransactionsTable))
        ' FormLoaded is already True, so the radio-button handler fills NameCombo with the
        ' distinct names. Selecting the first name then fills CityCombo and sets the customer ID,
        ' which filters the grids.
        NameRadioButton.Checked = True
        ' Items.Count converts to a Boolean, so any nonzero count selects the first name.
        If NameCombo.Items.Count Then NameCombo.SelectedIndex = 0
        CheckBox1.Checked = False
        DateTimePicker1.Enabled = False
        ' Showing and then hiding Master runs its Load handler now, before it is ever opened with
        ' the password.
        Master.Show()
        Master.Hide()

    End Sub

    Private Sub FillupForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Load runs before Shown, so the tables are filled and the text box groups built before
        ' any handler uses them.
        CreateBlankDatabase()
        XML_DataTable.ReadCustomerData(CustomerTable, "CustomerData.xml")
        XML_DataTable.ReadTransactionsData(TransactionsTable, "TransactionsData.xml")

        TextboxList.AddRange({RegularText, KDText, OddRateTextBox, OddQtyTextBox, ReplaceRegularText, ReplaceKDText, ReplaceOddQtyTextBox, JalkeInwardText, JalkeRemainingText})
        TextboxFanList.AddRange({SmallQtyFanTextBox, LargeQtyFanTextBox, AltoQtyFanTextBox, BajajQtyFanTextBox, RepSmallFanQtyTextBox, RepLargeFanQtyTextBox, RepAltoQtyFanTextBox, RepBajajQtyFanTextBox, JalkeInwardFanTextBox, JalkeRemainFanTextBox})
        TextboxBillList.AddRange({AdditionalBillTextBox, CurrentReceitTextBox})

        IDChangeEvent = True

        ComputeTotals(TransactionsTable, CustomerTable)

    End Sub

    ''' <summary>
    ''' Shows or hides the total columns and allows or blocks row deletion in both grids together.
    ''' It is called with False when locked and with True after the login password.
    ''' </summary>
    Private Sub TransCriticalColumnVisiblity(ByVal Visibility As Boolean)
        DataGridView1.Columns("TotalBill").Visible = Visibility
        DataGridView1.Columns("TotalReceit").Visible = Visibility
        DataGridView1.AllowUserToDeleteRows = Visibility

        DataGridView2.Columns("TotalBill").Visible = Visibility
        DataGridView2.Columns("TotalReceit").Visible = Visibility
        DataGridView2.AllowUserToDeleteRows = Visibility
    End Sub

    ''' <summary>
    ''' In city mode the name list is narrowed to that city's customers. For example, a city with
    ''' customers A and B gives NameCombo A and B with A selected. The ID lookup always uses both
    ''' combos, since a name alone may match several customers.
    ''' </summary>
    Private Sub CityCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CityCombo.SelectedIndexChanged

        If CityRadioButton.Checked = True Then
            NameCombo.Items.Clear()
            Dim RowCollection = From inp In CustomerTable Where inp.Field(Of String)("City") = CityCombo.Text Select inp.Field(Of String)("Name")
            Dim CustomerNames() As String = RowCollection.ToArray()
            NameCombo.Items.AddRange(CustomerNames)
            ' Selecting a name fires NameCombo_SelectedIndexChanged, which in city mode only sets
            ' the customer ID.
            NameCombo.SelectedIndex = 0
        End If

        Dim FoundRows() As DataRow = (From inp In CustomerTable Where inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray
        CustIDTextBox.Text = FoundRows(0)("ID")

    End Sub

    ''' <summary>
    ''' In name mode the city list is narrowed to the cities of customers with that name. For
    ''' example, two customers named A in cities P and Q give CityCombo P and Q, with P selected, a
    ''' prompt and an open drop-down. The ID is then looked up from both combos.
    ''' </summary>
    Private Sub NameCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NameCombo.SelectedIndexChanged

        If NameRadioButton.Checked = True Then
            Dim RowCollection() As DataRow = (From inp In CustomerTable Where inp.Field(Of String)("Name") = NameCombo.SelectedItem).ToArray
            CityCombo.Items.Clear()
            CityCombo.Items.AddRange((From inp In RowCollection Select inp.Field(Of String)("City")).ToArray)
            CityCombo.SelectedIndex = 0
            If CityCombo.Items.Count > 1 Then
                MsgBox("Multiple Customers with same Name found. Select City", MsgBoxStyle.OkOnly, "Multiple Records Found")
                CityCombo.DroppedDown = True
            End If
        End If

        Dim FoundRows() As DataRow = (From inp In CustomerTable Where inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray
        CustIDTextBox.Text = FoundRows(0)("ID")

    End Sub

    ''' <summary>
    ''' Search mode turns off manual entry and customer selection. Leaving it re-enables only the
    ''' tabs and combos; the buttons and check boxes come back when the name or city radio button is
    ''' checked.
    ''' </summary>
    Private Sub UniqueIDRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles UniqueIDRadioButton.CheckedChanged
        If UniqueIDRadioButton.Checked = True Then
            NameRadioButton.Checked = False
            CityRadioButton.Checked = False
            UniqueIDTextBox.Enabled = False
            SearchUniqueIDTextBox.Enabled = True
            AddTransactionButton.Enabled = False
            AllTransCheckBox.Enabled = False
            CheckBox1.Checked = False
            CheckBox1.Enabled = False
            CityCombo.Enabled = False
            NameCombo.Enabled = False
            TabControl1.TabPages(0).Enabled = False
            TabControl1.TabPages(1).Enabled = False
        Else
            TabControl1.TabPages(0).Enabled = True
            TabControl1.TabPages(1).Enabled = True
            CityCombo.Enabled = True
            NameCombo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checking city mode unchecks the other two modes and lists each distinct city once. It
    ''' selects the first city when none is typed, and otherwise reselects the current text.
    ''' </summary>
    Friend Sub CityRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CityRadioButton.CheckedChanged
        If FormLoaded = True Then
            If CityRadioButton.Checked = True Then
                UniqueIDRadioButton.Checked = False
                NameRadioButton.Checked = False
                SearchUniqueIDTextBox.Enabled = False
                AddTransactionButton.Enabled = True
                AllTransCheckBox.Enabled = True
                CheckBox1.Enabled = True
                Dim CTRows() As String = (From inp In CustomerTable Select inp.Field(Of String)("City")).Distinct.ToArray
                CityCombo.Items.Clear()
                CityCombo.Items.AddRange(CTRows)
                If (CityCombo.Text = "") And CityCombo.Items.Count Then
                    CityCombo.SelectedIndex = 0
                Else
                    CityCombo.SelectedItem = CityCombo.Text
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the city handler for names: it unchecks the other modes, lists the distinct names
    ''' and keeps or defaults the selection.
    ''' </summary>
    Friend Sub NameRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles NameRadioButton.CheckedChanged
        If FormLoaded = True Then
            If NameRadioButton.Checked = True Then
                CityRadioButton.Checked = False
                UniqueIDRadioButton.Checked = False
                SearchUniqueIDTextBox.Enabled = False
                AddTransactionButton.Enabled = True
                AllTransCheckBox.Enabled = True
                CheckBox1.Enabled = True
                Dim NRows() As String = (From inp In CustomerTable Select inp.Field(Of String)("Name")).Distinct.ToArray
                NameCombo.Items.Clear()
                NameCombo.Items.AddRange(NRows)
                If (NameCombo.Text = "") And NameCombo.Items.Count Then
                    NameCombo.SelectedIndex = 0
                Else
                    NameCombo.SelectedItem = NameCombo.Text
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Every customer change goes through here: both grids are filtered to that customer, CurCust
    ''' and the balance boxes are refreshed, and only the ten newest rows stay visible.
    ''' </summary>
    Private Sub CustIDTextBox_TextChanged(sender As Object, e As EventArgs) Handles CustIDTextBox.TextChanged

        If FormLoaded = True Then
            If IDChangeEvent = True Then
                ' The UInt32 CustomerID is compared as a Double parsed from the text box. Rows are
                ' sorted newest first, which HideExtraRows relies on.
                ' Mono's AsDataView throws on a LINQ query, and Mono's grid rebuilds its columns
                ' (showing the hidden ones again) on a new DataSource, so each grid's own view is
                ' filtered and sorted by expression.
                Dim RowFilter As String = "CustomerID = " & CType(CustIDTextBox.Text, Double)

                DataGridView1.DataSource.RowFilter = RowFilter : DataGridView1.DataSource.Sort = "Timestamp DESC"

                DataGridView2.DataSource.RowFilter = RowFilter : DataGridView2.DataSource.Sort = "Timestamp DESC"

                FetchCustomer(CurCust)
                TotalBalanceTextBox.Text = CStr(CurCust("Balance"))
                JalkeBalanceTextBox.Text = CStr(CurCust("JalkeArmatureBalance"))
                JalkeBalanceFanTextBox.Text = CStr(CurCust("JalkeFanBalance"))
                HideExtraRows(DataGridView1, 10)
                HideExtraRows(DataGridView2, 10)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Hides rows from the last one back to index KeepRows, so only the first KeepRows rows in
    ''' display order stay visible. For example, 14 rows with KeepRows 10 hide rows 13, 12, 11 and
    ''' 10.
    ''' </summary>
    Private Sub HideExtraRows(ByRef DGV As DataGridView, ByVal KeepRows As Integer)
        Dim ExtraRows As Integer = DGV.RowCount - KeepRows
        If ExtraRows > 0 Then
            For X1 As Integer = (DGV.RowCount - 1) To KeepRows Step -1
                DGV.Rows(X1).Visible = False
            Next
        End If
    End Sub


    ''' <summary>
    ''' Showing all transactions clears both filters and blanks the balance boxes, since those
    ''' belong to one customer. Unchecking reapplies the customer filter by calling the ID handler
    ''' directly.
    ''' </summary>
    Private Sub AllTransCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AllTransCheckBox.CheckedChanged
        If AllTransCheckBox.Checked = True Then
            DataGridView1.DataSource.RowFilter = "" : DataGridView1.DataSource.Sort = "Timestamp DESC"

            DataGridView2.DataSource.RowFilter = "" : DataGridView2.DataSource.Sort = "Timestamp DESC"
            TotalBalanceTextBox.Text = ""
            JalkeBalanceTextBox.Text = ""
            JalkeBalanceFanTextBox.Text = ""
            HideExtraRows(DataGridView1, 10)
            HideExtraRows(DataGridView2, 10)
        Else
            CustIDTextBox_TextChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Writes both tables back to the files that Load reads, each time the form closes.
    ''' </summary>
    Private Sub FillupForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        XML_DataTable.WriteTransactionsData(TransactionsTable, "TransactionsData.xml")
        XML_DataTable.WriteCustomerData(CustomerTable, "CustomerData.xml")
    End Sub

    Private Sub FillupForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' While Master is open, activating this form beeps and hands focus back to Master.
        If Master.Visible = True Then
            Beep()
            Master.Activate()
        End If
        ' With no customers in either combo there is nobody to bill, so entry and the add button
        ' are disabled.
        If NameCombo.Items.Count = 0 Or CityCombo.Items.Count = 0 Then
            CurrentBillTextBox.Enabled = False
            CurrentReceitTextBox.Enabled = False
            AdditionalBillTextBox.Enabled = False
            TabControl1.Enabled = False
            AddTransactionButton.Enabled = False
        Else
            CurrentBillTextBox.Enabled = True
            CurrentReceitTextBox.Enabled = True
            AdditionalBillTextBox.Enabled = True
            TabControl1.Enabled = True
            AddTransactionButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Takes the first customer whose name and city match both combos and writes it into the
    ''' caller's variable through ByRef. With no match it shows a message and leaves the variable as
    ''' it was.
    ''' </summary>
    Public Sub FetchCustomer(ByRef DR As DataRow)
        Dim DRS() As DataRow = (From inp In CustomerTable Where inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray()
        If DRS.Count = 0 Then
            MsgBox("Customer Name and City Doesn't match with the Records")
        Else
            DR = DRS(0)
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the bill preview and both remaining counts whenever focus leaves any listed
    ''' field, with the same formulas as the add button, but saves nothing. Leaving
    ''' CurrentBillTextBox also recomputes, so a value typed there is replaced by the computed bill.
    ''' </summary>
    Private Sub Multiple_TextBox_Leave(sender As Object, e As EventArgs) Handles RegularText.Leave, KDText.Leave, OddRateTextBox.Leave, ReplaceRegularText.Leave, ReplaceKDText.Leave, JalkeInwardText.Leave, JalkeRemainingText.Leave, SmallQtyFanTextBox.Leave, LargeQtyFanTextBox.Leave, AltoQtyFanTextBox.Leave, BajajQtyFanTextBox.Leave, RepSmallFanQtyTextBox.Leave, RepLargeFanQtyTextBox.Leave, RepAltoQtyFanTextBox.Leave, RepBajajQtyFanTextBox.Leave, JalkeInwardFanTextBox.Leave, JalkeRemainFanTextBox.Leave, AdditionalBillTextBox.Leave, CurrentReceitTextBox.Leave, CurrentBillTextBox.Leave, OddQtyTextBox.Leave, ReplaceOddQtyTextBox.Leave
        Dim TemTB As TextBox = sender

        ' An emptied box, or one whose text is not a number (such as "1.2.3"), becomes "0" so that
        ' the CInt and CSng conversions below can parse every field.
        If TemTB.Text.Trim.Length = 0 OrElse Not IsNumeric(TemTB.Text) Then TemTB.Text = CStr(0)

        FetchCustomer(CurCust)

        Dim CurBill As Integer = 0
        CurBill = CalculateArmatureBill(CInt(RegularText.Text), CInt(KDText.Text), CInt(ReplaceRegularText.Text), CInt(ReplaceKDText.Text), CInt(OddQtyTextBox.Text), CSng(CurCust("RegularRate")), CSng(CurCust("KDRate")), CSng(OddRateTextBox.Text))
        CurBill = CurBill + CalculateFanBill(CSng(CurCust("FanRate")), CInt(SmallQtyFanTextBox.Text), CInt(LargeQtyFanTextBox.Text), CInt(AltoQtyFanTextBox.Text), CInt(BajajQtyFanTextBox.Text), CInt(RepSmallFanQtyTextBox.Text), CInt(RepLargeFanQtyTextBox.Text), CInt(RepAltoQtyFanTextBox.Text), CSng(RepBajajQtyFanTextBox.Text))
        CurBill = CurBill + CDbl(AdditionalBillTextBox.Text)

        CurrentBillTextBox.Text = CurBill

        JalkeRemainingText.Text = CalculateJalke(CInt(RegularText.Text), CInt(KDText.Text), CInt(ReplaceRegularText.Text), CInt(ReplaceKDText.Text), CInt(JalkeInwardText.Text))
        JalkeRemainFanTextBox.Text = CalculateFanJalke(CInt(SmallQtyFanTextBox.Text), CInt(LargeQtyFanTextBox.Text), CInt(AltoQtyFanTextBox.Text), CInt(BajajQtyFanTextBox.Text), CInt(RepSmallFanQtyTextBox.Text), CInt(RepLargeFanQtyTextBox.Text), CInt(RepAltoQtyFanTextBox.Text), CInt(RepBajajQtyFanTextBox.Text), CInt(JalkeInwardFanTextBox.Text))

    End Sub


    ''' <summary>
    ''' Keeps only the digits 0 to 9 (codes 48 to 57) and Backspace (code 8). Pasted text is not
    ''' filtered here, which is why the Leave handler resets non-numeric text to 0.
    ''' </summary>
    Private Sub Integer_Input_TextBox(sender As Object, e As KeyPressEventArgs) Handles RegularText.KeyPress, KDText.KeyPress, ReplaceRegularText.KeyPress, ReplaceKDText.KeyPress, JalkeInwardText.KeyPress, JalkeRemainingText.KeyPress, SmallQtyFanTextBox.KeyPress, LargeQtyFanTextBox.KeyPress, AltoQtyFanTextBox.KeyPress, BajajQtyFanTextBox.KeyPress, RepSmallFanQtyTextBox.KeyPress, RepLargeFanQtyTextBox.KeyPress, RepAltoQtyFanTextBox.KeyPress, RepBajajQtyFanTextBox.KeyPress, JalkeInwardFanTextBox.KeyPress, JalkeRemainFanTextBox.KeyPress, OddQtyTextBox.KeyPress, ReplaceOddQtyTextBox.KeyPress
        If (Asc(e.KeyChar) <= 47) Or (Asc(e.KeyChar) >= 58) Then
            If (Asc(e.KeyChar) <> 8) Then e.Handled = True
        End If
    End Sub
    Private Sub Single_Input_TextBox(sender As Object, e As KeyPressEventArgs) Handles AdditionalBillTextBox.KeyPress, CurrentReceitTextBox.KeyPress, OddRateTextBox.KeyPress, CurrentBillTextBox.KeyPress
        ' Digits, Backspace and "." (code 46) are accepted, so these fields take decimal amounts. The
        ' additional bill also takes "-" (code 45), for a negative adjustment.
        If (sender.name = "AdditionalBillTextBox") Then
            If (Asc(e.KeyChar) <= 47 Or Asc(e.KeyChar) >= 58) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 46 And Asc(e.KeyChar) <> 45 Then e.Handled = True
        ElseIf (Asc(e.KeyChar) <= 47 Or Asc(e.KeyChar) >= 58) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 46 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Checking the box asks for the login password. A match shows the total columns, allows row
    ''' deletion and makes the grids editable except columns 0 to 3. Unchecking relocks everything
    ''' without a prompt.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            Dim pass As String
            pass = PasswordInputBoxForm.PasswordInputBox("Enter Password to Unlock other options Database", "Login Password ", True)
            If String.Equals(pass, My.Settings.LoginPassword) Then
                Call TransCriticalColumnVisiblity(True)
                DataGridView1.ReadOnly = False
                DataGridView2.ReadOnly = False
                ' Columns 0 to 3 are set read-only again after the grid-level change, so they stay
                ' locked.
                For StartIndex As Integer = 0 To 3 Step 1
                    DataGridView1.Columns(StartIndex).ReadOnly = True
                    DataGridView2.Columns(StartIndex).ReadOnly = True
                Next
            Else
                MsgBox("Incorrect Password")
                ' A wrong password leaves the box unchecked, so the transfer menu stays locked too.
                CheckBox2.Checked = False
                Exit Sub
            End If

        Else
            Call TransCriticalColumnVisiblity(False)
            DataGridView1.ReadOnly = True
            DataGridView2.ReadOnly = True
            For StartIndex As Integer = 0 To 3 Step 1
                DataGridView1.Columns(StartIndex).ReadOnly = True
                DataGridView2.Columns(StartIndex).ReadOnly = True
            Next

        End If
    End Sub

    ''' <summary>
    ''' Gives the Lock state as read-only to every row whose date has a day of month other than
    ''' today's. The same index is used in both grids, which matches only while both views list
    ''' their rows in the same order.
    ''' </summary>
    Private Sub LockTransEdit(ByVal Lock As Boolean)
        Dim DI As Integer = DataGridView1.Rows.Count - 1
        For X As Integer = 0 To DI Step 1
            Dim DVR As DataGridViewRow = DataGridView1.Rows(X)
            If CDate(DVR.Cells("Timestamp").Value).Day <> Today.Day Then
                DataGridView1.Rows(X).ReadOnly = Lock
                DataGridView2.Rows(X).ReadOnly = Lock
            End If
        Next
    End Sub
    ''' <summary>
    ''' In search mode a tab change reruns the search. Otherwise the grid for the chosen tab is
    ''' brought to the front: grid 1 with the armature columns for tab 0, grid 2 with the fan
    ''' columns otherwise.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If UniqueIDRadioButton.Checked Then
            SearchUniqueID()
        Else
            If TabControl1.SelectedIndex = 0 Then DataGridView1.BringToFront() Else DataGridView2.BringToFront()
        End If

    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click, ResetFanButton.Click
        ' Both reset buttons share this handler; the sender's name picks the fan or the armature
        ' group, and the bill fields are cleared in both cases.
        If sender.Name.Contains("Fan") Then
            ResetToZero(TextboxFanList)
        Else
            ResetToZero(TextboxList)
        End If
        ResetToZero(TextboxBillList)
        CurrentBillTextBox.Text = CStr(0)
        CommentsTextBox.Text = ""

    End Sub

    ''' <summary>
    ''' Opens Stats behind the same master password check as Master.
    ''' </summary>
    Private Sub StatsOpenButton_Click(sender As Object, e As EventArgs) Handles StatsOpenButton.Click
        Dim pass As String
        pass = PasswordInputBoxForm.PasswordInputBox("Enter Password to Open Master Database", "Master Password ", True)
        If String.Equals(pass, My.Settings.MasterPassword) Then
            Stats.Show()
        Else
            MsgBox("Incorrect Password")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The search reruns on every change to the text, so the grids narrow as each character is
    ''' typed.
    ''' </summary>
    Private Sub SearchUniqueIDTextBox_TextChanged(sender As Object, e As EventArgs) Handles SearchUniqueIDTextBox.TextChanged
        SearchUniqueID()
    End Sub


    ''' <summary>
    ''' The unique ID box is editable only while this is checked; adding a transaction unchecks it
    ''' again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            UniqueIDTextBox.Enabled = True
        Else
            UniqueIDTextBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For example, typing a'b gives the filter UniqueID LIKE '*a''b*', and typing 5* gives
    ''' UniqueID LIKE '*5[*]*'. The sort is cleared, so matches show in the view's default order.
    ''' </summary>
    Public Sub SearchUniqueID()

        ' This is a substring match, so an empty search text matches every transaction.
        ' Quotes are doubled and the LIKE wildcards bracketed, so the typed text matches as it is.
        Dim FoundTransaction As String = String.Format("UniqueID LIKE '*{0}*'", System.Text.RegularExpressions.Regex.Replace(SearchUniqueIDTextBox.Text.Replace("'", "''"), "[\[\]*%]", "[$0]"))

        DataGridView1.DataSource.RowFilter = FoundTransaction : DataGridView1.DataSource.Sort = ""
        DataGridView2.DataSource.RowFilter = FoundTransaction : DataGridView2.DataSource.Sort = ""
        ' The customer ID comes from the first transaction found. IDChangeEvent is cleared first so
        ' that the ID change does not refilter the grids, and no match throws into the Catch below.
        IDChangeEvent = False
        Try
            ' With IDChangeEvent False the ID handler returns at once, so the grids keep the
            ' search filter instead of a customer filter.
            CustIDTextBox.Text = CType(DataGridView1.DataSource, DataView)(0)("CustomerID")
            If TabControl1.SelectedIndex = 0 Then DataGridView1.BringToFront() Else DataGridView2.BringToFront()

            If CType(DataGridView1.DataSource, DataView).Count = 0 Then
                NameCombo.Text = ""
                CityCombo.Text = ""
            End If
        Catch ex As IndexOutOfRangeException
            ' No match leaves no customer selected, so both combos are blanked.
            NameCombo.Text = ""
            CityCombo.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Clicking either combo re-arms IDChangeEvent, so a customer picked after a search filters the
    ''' grids again.
    ''' </summary>
    Private Sub CityCombo_Click(sender As Object, e As EventArgs) Handles CityCombo.Click
        IDChangeEvent = True
    End Sub

    Private Sub NameCombo_Click(sender As Object, e As EventArgs) Handles NameCombo.Click
        IDChangeEvent = True
    End Sub

    ''' <summary>
    ''' Commits the edit to the bound row and tells the user that a stored transaction was changed
    ''' by hand.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As DataGridView, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        sender.EndEdit()
        MsgBox("Transaction Data Edited manually")
    End Sub

    Private Sub ToolStripComboBox1_Click(sender As Object, e As EventArgs) Handles ToolStripComboBox1.Click


    End Sub

    ''' <summary>
    ''' While unchecked, the picker is disabled, and its current value is still stored as the date
    ''' of each transaction added.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged

        If CheckBox3.Checked = True Then
            DateTimePicker1.Enabled = True
        Else
            DateTimePicker1.Enabled = False

        End If
    End Sub

    Private Sub DataGridView1_MouseClick(DGV As DataGridView, e As MouseEventArgs) _
        Handles DataGridView1.MouseClick, DataGridView2.MouseClick

        ' Transfer is offered only for a right-click on a column 0 (UniqueID) cell, not its header
        ' (row -1), and only while "Unlock All Options" is checked.
        If ((e.Button = MouseButtons.Right) And (DGV.HitTest(e.X, e.Y).ColumnIndex = 0) And (DGV.HitTest(e.X, e.Y).RowIndex >= 0) And (CheckBox2.Checked = True)) Then
            ' The clicked cell's position is kept for the transfer step and that cell alone is
            ' selected, so the user sees which transaction will move.
            RightClickRowIndex = DGV.HitTest(e.X, e.Y).RowIndex
            RightClickColIndex = DGV.HitTest(e.X, e.Y).ColumnIndex

            DGV.ClearSelection()
            DGV.Rows(RightClickRowIndex).Cells(RightClickColIndex).Selected = True

            ' The transfer targets are every customer ID as text, minus the row's own customer in
            ' column 1. Both sides are strings, so Remove finds that entry.
            Dim CustomerCollection = (From inp In CustomerTable Select ID = inp.Field(Of UInt32)("ID").ToString()).ToArray
            ToolStripComboBox1.Items.Clear()
            ToolStripComboBox1.Items.AddRange(CustomerCollection)
            ToolStripComboBox1.Items.Remove(DGV.Rows(RightClickRowIndex).Cells(1).Value.ToString)
            TransferUnqID = DGV.Rows(RightClickRowIndex).Cells(RightClickColIndex).Value
            ToolStripComboBox1.ToolTipText = String.Format("Select Customer to Transfer Transaction '{0}' to", TransferUnqID)
            ContextMenuStrip1.Show(DGV, New Point(e.X, e.Y))

        End If

    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Asks for confirmation, then moves the stored transaction to the chosen customer number.
        Dim result As DialogResult = MessageBox.Show(String.Format("Are you Sure you want to Transer Unique Transaction with ID='{0}' to Customer Number='{1}'", TransferUnqID, ToolStripComboBox1.SelectedItem), "Transfer Transaction", MessageBoxButtons.YesNo)

        If result = Windows.Forms.DialogResult.Yes Then TransferTransactionCustomer(TransferUnqID, CInt(ToolStripComboBox1.SelectedItem))
        ContextMenuStrip1.Close()
        ' Unchecking CheckBox2 runs its unlocked-to-locked branch without a prompt, so each
        ' transfer relocks the grids and needs the password again.
        CheckBox2.Checked = False
    End Sub

End Class
End Namespace
