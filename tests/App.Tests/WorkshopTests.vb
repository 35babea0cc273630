''' <summary>
''' Tests the workshop program's shared customer and transaction tables, its bill and ID helpers,
''' and its forms. The constructor gives each test its own temporary working folder, creates the
''' blank data files there and loads them into CustomerTable and TransactionsTable; Dispose only
''' switches the working directory back. Tests add rows through AddCustomer and AddJob, call the
''' module functions directly, or save the tables and open FillupForm through StartFillupForm.
''' Private event handlers are run through reflection. Modal password and message boxes are answered
''' by a forms Timer whose Tick runs on the UI thread while the dialog's loop is waiting.
''' </summary>
Public Class WorkshopTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body changes the directory, so this holds the
    ''' folder the test runner started in.
    ''' </summary>
    Private ReadOnly OldDir As String = Environment.CurrentDirectory

    ' Each test starts in an empty folder with the program's blank files loaded.
    Public Sub New()
        ' The "N" format gives 32 hex digits with no hyphens, so every test gets a fresh folder,
        ' and the relative names such as CustomerData.xml resolve inside it.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' The files must exist before the two reads below, which load from them.
        CreateBlankDatabase()
        ReadCustomerData(CustomerTable)
        ReadTransactionsData(TransactionsTable)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = OldDir
    End Sub

    ' Rates: regular 50, KD 80, fan 30.
    Private Shared Sub AddCustomer(ID As UInteger, Name As String, City As String)
        ' The contact is passed as a Long, which is the value Master_SavedCustomersLoadBack
        ' expects back from the Contact column.
        CustomerTable.Rows.Add(ID, Name, City, 9876543210L, 50, 80, 30, 0, 0, 0, 0, 0, 0)
    End Sub

    ' Columns in the order that FillupForm adds them; the computed columns take their expressions.
    Private Shared Sub AddJob(UnqID As String, CustID As UInteger, Num As UInteger, Stamp As Date, RegularQty As Integer, Receit As Integer)
        ' With RegularQty 4 and the regular rate 50, the row's TotalBill works out to 200, and
        ' Receit fills TotalReceit, as Save_TransactionsLoadBackWithComputedColumns checks.
        TransactionsTable.Rows.Add(UnqID, CustID, Num, Stamp, 50, 80, 0, RegularQty, 0, 0, 0, 0, 0, 0, Nothing, 30, 0, 0, 0, 0, 0, 0, 0, 0, 0, Nothing, 0, Nothing, Receit, "")
    End Sub

    ' Saves the tables and shows the main window on them, as the program's start does.
    Private Shared Function StartFillupForm() As FillupForm
        ' Writing first makes the files on disk hold the same rows as the in-memory tables when
        ' the form starts.
        WriteCustomerData(CustomerTable) : WriteTransactionsData(TransactionsTable)
        Dim F As New FillupForm
        ' Shown is posted to the message queue, so DoEvents is what lets the form's Shown handler
        ' run before the test reads the grids.
        F.Show() : Application.DoEvents()
        Return F
    End Function

    ' Runs a form's private event handler, as its event would.
    Private Shared Sub Raise(Target As Object, Handler As String, ParamArray Args() As Object)
        ' Only private instance methods are searched; a wrong name yields Nothing and the call
        ' fails, and any exception thrown by the handler arrives wrapped in a
        ' TargetInvocationException.
        Target.GetType().GetMethod(Handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, Args)
    End Sub

    <Fact>
    Public Sub Start_CreatesMissingFilesAndKeepsExistingOnes()
        Assert.True(File.Exists("CustomerData.xml") And File.Exists("TransactionsData.xml") And File.Exists("FanTransactionsData.xml"))
        AddCustomer(1, "Ravi", "Pune")
        WriteCustomerData(CustomerTable)
        ' A file with a row and a zero-length file test both outcomes: Ravi survives the second
        ' CreateBlankDatabase, and the transactions read back as none.
        File.WriteAllText("TransactionsData.xml", "")
        CreateBlankDatabase()
        ReadCustomerData(CustomerTable)
        ReadTransactionsData(TransactionsTable)
        Assert.Equal("Ravi", CustomerTable.Rows(0)("Name"))
        Assert.Equal(0, TransactionsTable.Rows.Count)
    End Sub

    <Fact>
    Public Sub Master_SavedCustomersLoadBack()
        AddCustomer(1, "Ravi", "Pune")
        AddCustomer(5, "Anil", "Nasik")
        WriteCustomerData(CustomerTable)
        ReadCustomerData(CustomerTable)
        Assert.Equal(2, CustomerTable.Rows.Count)
        ' Find searches the primary key, here customer ID 5 given as a UInteger.
        Assert.Equal(9876543210L, CustomerTable.Rows.Find(5UI)("Contact"))
    End Sub

    <Fact>
    Public Sub Transaction_BillRemainingTotalsAndNextID()
        ' Single results are compared exactly, so any change in rounding inside these calculations
        ' fails here.
        Assert.Equal(400.0F, CalculateArmatureBill(10, 0, 2, 0, 0, 50, 80, 0))
        Assert.Equal(90.0F, CalculateFanBill(30, 2, 1, 0, 1, 0, 0, 0, 1))
        Assert.Equal(4.0F, CalculateJalke(10, 5, 2, 1, 8))
        Assert.Equal(1.0F, CalculateFanJalke(2, 1, 0, 1, 0, 0, 0, 1, 2))
        AddCustomer(1, "Ravi", "Pune")
        ' On an empty table this job gets the ID AA01.
        AddJob(Generate_UniqueId(Last_UniqueId(TransactionsTable)), 1, 1, Now, 4, 150)
        ComputeTotals(TransactionsTable, CustomerTable)
        Dim C As DataRow = CustomerTable.Rows(0)
        ' Four regular jobs at 50 make a bill of 200; with a receipt of 150 the balance is 200 −
        ' 150 = 50, from one transaction with 4 left in JalkeArmatureBalance.
        Assert.Equal(New Object() {200, 150, 50, 1, 4}, New Object() {C("TotalBill"), C("TotalReceit"), C("Balance"), C("Transactions"), C("JalkeArmatureBalance")})
        ' The next ID follows the AA01 just added.
        Assert.Equal("AA02", Generate_UniqueId(Last_UniqueId(TransactionsTable)))
    End Sub

    <Fact>
    Public Sub Save_TransactionsLoadBackWithComputedColumns()
        AddJob("AA01", 1, 1, Now, 4, 150)
        WriteTransactionsData(TransactionsTable)
        ReadTransactionsData(TransactionsTable)
        Dim R As DataRow = TransactionsTable.Rows.Find("AA01")
        ' The computed columns are rebuilt after the round trip: 4 × 50 = 200.
        Assert.Equal(New Object() {200, 4, 150}, New Object() {R("TotalBill"), R("JalkeArmatureRemaining"), R("TotalReceit")})
    End Sub

    <Fact>
    Public Sub Search_ByUniqueIDFiltersBothGrids()
        AddJob("AA01", 1, 1, Now, 1, 0)
        AddJob("AB01", 1, 2, Now, 1, 0)
        Using F As New FillupForm
            ' As FillupForm_Shown binds them.
            F.DataGridView1.DataSource = New DataView(TransactionsTable)
            F.DataGridView2.DataSource = New DataView(TransactionsTable)
            ' Setting Text raises TextChanged, so the filter is applied without any key press;
            ' only AB01 matches "AB".
            F.SearchUniqueIDTextBox.Text = "AB"
            Assert.Equal("AB01", CType(F.DataGridView1.DataSource, DataView)(0)("UniqueID"))
            Assert.Equal(1, CType(F.DataGridView2.DataSource, DataView).Count)
        End Using
    End Sub

    <Fact>
    Public Sub Search_ShowsTheFoundJobsCustomerAndOnlyTheFoundJobs()
        AddCustomer(1, "Ravi", "Pune") : AddCustomer(2, "Anil", "Nasik")
        AddJob("AA01", 1, 1, Now, 1, 0) : AddJob("AA02", 2, 1, Now, 1, 0) : AddJob("AB01", 2, 2, Now, 1, 0)
        Using F As FillupForm = StartFillupForm()
            ' The UniqueID search mode has to be chosen before typing.
            F.UniqueIDRadioButton.Checked = True
            F.SearchUniqueIDTextBox.Text = "AB"
            ' AB01 belongs to customer 2, so the search fills in that customer.
            Assert.Equal("2", F.CustIDTextBox.Text)
            ' Customer 2 has two jobs, AA02 and AB01, but only the matching job is listed.
            Assert.Equal(1, CType(F.DataGridView1.DataSource, DataView).Count)
            ' With no jobs at all, a search clears the combos.
            TransactionsTable.Clear()
            F.SearchUniqueIDTextBox.Text = "A"
            Assert.Equal("", F.NameCombo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Unlock_NeedsTheLoginPassword()
        AddCustomer(1, "Ravi", "Pune") : AddJob("AA01", 1, 1, Now, 1, 0)
        Dim Answers As New Queue(Of String)
        ' A timer types the next answer into the password box and closes each message box.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' The last open form is taken to be the dialog on top; when it is a
                               ' main window, no dialog is open yet and the tick does nothing.
                               Dim D As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                               If TypeOf D Is FillupForm OrElse TypeOf D Is Master Then Return
                               If D.Text.StartsWith("Login ") Then
                                   D.Controls.OfType(Of TextBox)().First().Text = Answers.Dequeue()
                                   D.AcceptButton.PerformClick()
                               Else
                                   D.Close()
                               End If
                           End Sub
        Try
            Using F As FillupForm = StartFillupForm()
                ' Both grids start read-only until the login password is given.
                Assert.True(F.DataGridView1.ReadOnly And F.DataGridView2.ReadOnly)
                T.Start()
                Answers.Enqueue("wrong") : F.CheckBox2.Checked = True
                ' A wrong password leaves the box unchecked.
                Assert.False(F.CheckBox2.Checked)
                Answers.Enqueue(My.Settings.LoginPassword) : F.CheckBox2.Checked = True
                ' The right password unlocks the grids for editing.
                Assert.False(F.DataGridView1.ReadOnly)
                ' A right-click on the UniqueID column header, which is no job.
                Raise(F, "DataGridView1_MouseClick", F.DataGridView1, New MouseEventArgs(MouseButtons.Right, 1, F.DataGridView1.RowHeadersWidth + 5, 5, 0))
            End Using
        Finally
            ' Disposing stops the timer, so it cannot close forms that later tests open.
            T.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Job_FieldThatIsNoNumberBecomesZero()
        AddCustomer(1, "Ravi", "Pune")
        Using F As FillupForm = StartFillupForm()
            ' "1.2.3" is not a number. The shared Leave handler is run directly because a real
            ' Leave needs a change of focus.
            F.AdditionalBillTextBox.Text = "1.2.3"
            Raise(F, "Multiple_TextBox_Leave", F.AdditionalBillTextBox, EventArgs.Empty)
            Assert.Equal("0", F.AdditionalBillTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Transfer_NumbersTheJobAfterTheNewCustomersHighest()
        AddJob("AA01", 1, 1, Now, 1, 0)
        AddJob("AA02", 2, 3, Now, 1, 0)
        ' Customer 2's highest CustTransNum is 3 (AA02), so AA01 moves over as number 4.
        TransferTransactionCustomer("AA01", 2)
        Dim R As DataRow = TransactionsTable.Rows.Find("AA01")
        Assert.Equal(New Object() {2UI, 4UI}, New Object() {R("CustomerID"), R("CustTransNum")})
    End Sub

    <Fact>
    Public Sub Stats_MonthRowsThenEarlierYears()
        ' Customer 1 has 2 + 3 = 5 regular jobs this month, billed 5 × 50 = 250, and one job two
        ' years back; AA04 belongs to customer 2 and must not be counted.
        AddJob("AA01", 1, 1, Now, 2, 0)
        AddJob("AA02", 1, 2, Now, 3, 0)
        AddJob("AA03", 1, 3, Now.AddYears(-2), 1, 0)
        AddJob("AA04", 2, 1, Now, 9, 0)
        ' With the new-row line turned off, Rows.Count counts only the rows SalesStats adds; the
        ' twelve columns are filled by index.
        Using S As New Stats, G As New DataGridView With {.AllowUserToAddRows = False}
            For Each Name In {"Month", "Arm", "Odd", "Fan", "Rep", "JAI", "JAR", "JFI", "JFR", "Bill", "Rec", "Bal"}
                G.Columns.Add(Name, Name)
            Next
            S.CustIDTextBox.Text = "1"
            S.SalesStats(G, TransactionsTable, 1)
            Assert.Equal(2, G.Rows.Count)
            ' The month row is labelled with the abbreviated month name and the year.
            Assert.Equal(New Object() {MonthName(Now.Month, True) & " " & Now.Year, 5, 250}, New Object() {G.Rows(0).Cells(0).Value, G.Rows(0).Cells(1).Value, G.Rows(0).Cells(9).Value})
            Assert.Equal(New Object() {"Year " & (Now.Year - 2), 1}, New Object() {G.Rows(1).Cells(0).Value, G.Rows(1).Cells(1).Value})
        End Using
    End Sub

    <Fact>
    Public Sub Stats_AllCustomersStayWhenTheYearsChange()
        AddCustomer(1, "Ravi", "Pune") : AddCustomer(2, "Anil", "Nasik")
        AddJob("AA01", 1, 1, Now, 2, 0) : AddJob("AA02", 2, 1, Now, 9, 0)
        Using S As New Stats
            S.Show() : Application.DoEvents()
            S.AllTransCheckBox.Checked = True
            ' With all customers selected, the first row should keep 2 + 9 = 11 jobs after the
            ' years box changes and its Leave handler runs.
            S.TextBox1.Text = "2"
            Raise(S, "TextBox1_Leave", S.TextBox1, EventArgs.Empty)
            Assert.Equal(11, S.DataGridView1.Rows(0).Cells(1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub Reset_SetsTheBoxesToZero()
        Dim Boxes As New List(Of TextBox) From {New TextBox With {.Text = "7"}, New TextBox With {.Text = ""}}
        ' An empty box becomes "0" as well.
        ResetToZero(Boxes)
        Assert.All(Boxes, Sub(B) Assert.Equal("0", B.Text))
    End Sub

    <Fact>
    Public Sub UniqueID_Edges()
        Assert.Equal("AA01", Generate_UniqueId(Last_UniqueId(TransactionsTable)))
        ' An ID with no letter prefix restarts at AA01.
        Assert.Equal("AA01", Generate_UniqueId("123"))
        ' Past the number 99 the letters roll over, and Z carries into the first letter: AZ
        ' becomes BA.
        Assert.Equal("BA01", Generate_UniqueId("AZ100"))
        AddJob("AA99", 1, 1, Now, 1, 0) : AddJob("AA100", 1, 2, Now, 1, 0)
        ' The last ID here is AA100, so the letters roll to AB.
        Assert.Equal("AB01", Generate_UniqueId(Last_UniqueId(TransactionsTable)))
        ' ZZ100 shows a message box; a timer closes it.
        Dim T As New Timer With {.Interval = 300}
        ' No other form is open in this test, so the topmost form is the message box.
        AddHandler T.Tick, Sub() If Application.OpenForms.Count > 0 Then Application.OpenForms(Application.OpenForms.Count - 1).Close()
        T.Start()
        ' ZZ has no next letter pair.
        Assert.Equal("Max Reached", Generate_UniqueId("ZZ100"))
        T.Dispose()
    End Sub

    <Fact>
    Public Sub Passwords_ChangeOnlyWithTheCurrentOne()
        ' Save writes the settings outside the temporary folder, so both passwords are restored in
        ' Finally.
        Dim OldMaster As String = My.Settings.MasterPassword, OldLogin As String = My.Settings.LoginPassword
        Dim Answers As New Queue(Of String)
        ' The dialogs are modal: a timer types the next answer into the open password box and
        ' clicks OK, and closes each message box.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                               If TypeOf F Is Master Then Return
                               If F.Text.StartsWith("Change ") Then
                                   ' Nothing stands for Cancel; a box already answered waits to close.
                                   If Answers.Count = 0 Then Return
                                   Dim A As String = Answers.Dequeue()
                                   ' Nothing presses the dialog's Cancel button instead of typing
                                   ' an answer.
                                   If A Is Nothing Then F.CancelButton.PerformClick() : Return
                                   F.Controls.OfType(Of TextBox)().First().Text = A
                                   F.AcceptButton.PerformClick()
                               Else
                                   F.Close()
                               End If
                           End Sub
        Try
            Using M As New Master
                M.Show()
                T.Start()
                Answers.Enqueue("wrong")
                ' Button3 asks for the current master password first; a wrong one leaves the
                ' setting as it was.
                M.Button3.PerformClick()
                Assert.Equal(OldMaster, My.Settings.MasterPassword)
                ' Button4 takes two answers: the current login password, then the new one.
                Answers.Enqueue(OldLogin)
                Answers.Enqueue("clerk")
                M.Button4.PerformClick()
                Assert.Equal("clerk", My.Settings.LoginPassword)
                ' Cancel at the new password keeps the old one.
                Answers.Enqueue(OldMaster)
                Answers.Enqueue(Nothing)
                M.Button3.PerformClick()
                Assert.Equal(OldMaster, My.Settings.MasterPassword)
            End Using
        Finally
            T.Dispose()
            ' Restoring and saving here undoes the changes even when an assertion fails.
            My.Settings.MasterPassword = OldMaster
            My.Settings.LoginPassword = OldLogin
            My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub Customer_WithNoTransactions()
        AddCustomer(1, "Ravi", "Pune")
        AddCustomer(2, "Anil", "Nasik")
        AddJob("AA01", 1, 1, Now, 4, 0)
        ComputeTotals(TransactionsTable, CustomerTable)
        ' A customer with no jobs gets zeros rather than being left out.
        Assert.Equal(New Object() {0, 0, 0}, New Object() {CustomerTable.Rows.Find(2UI)("Transactions"), CustomerTable.Rows.Find(2UI)("TotalBill"), CustomerTable.Rows.Find(2UI)("JalkeArmatureBalance")})
        TransferTransactionCustomer("AA01", 2)
        ' Moving a job to a customer with no jobs numbers it 1.
        Assert.Equal(1UI, TransactionsTable.Rows.Find("AA01")("CustTransNum"))
    End Sub
End Class
