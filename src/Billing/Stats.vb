' Fills a grid with per-period totals from TransactionsTable, either for one customer picked by
' city and name or for every customer. The most recent years get one row per month and older years
' get one row per year. Picking a customer through the two combo boxes writes its ID into
' CustIDTextBox, and that change event rebuilds the grid through SalesStats. TextBox1 holds how
' many recent years are broken down by month. Leaving TextBox1 or pressing Enter in it normalises
' the value and rebuilds whichever view AllTransCheckBox selects. FormLoaded keeps change events
' that fire before the form is shown from filling a grid that has no columns yet.
Namespace Billing
Public Class Stats
    ''' <summary>
    ''' Set once in the Shown handler and never cleared. Both CustIDTextBox_TextChanged and
    ''' TextBox1_Leave check it before touching the grid.
    ''' </summary>
    Dim FormLoaded As Boolean
    ''' <summary>
    ''' Filled through FetchCustomer's ByRef parameter. When the name and city match no customer, it
    ''' keeps whatever row it held before.
    ''' </summary>
    Dim CurCust As DataRow

    ''' <summary>
    ''' Columns are added in this order, and every DGV.Rows.Add call in SalesStats and AllSalesStats
    ''' passes its twelve values in the same order. FormLoaded is raised before
    ''' CityCombo.SelectedIndex is set, so the change events that assignment can start are allowed
    ''' to fill the grid.
    ''' </summary>
    Private Sub Stats_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        FormLoaded = True
        DataGridView1.Columns.Add("Month", "Month")
        DataGridView1.Columns.Add("ArmatureQty", "Armature Regular KD Qty")
        DataGridView1.Columns.Add("ArmOddeQty", "Armature Odd Qty")
        DataGridView1.Columns.Add("FanQty", "Fan All Qty")
        DataGridView1.Columns.Add("ReplaceQty", "All Replace Qty")
        DataGridView1.Columns.Add("JalkeArmInQty", "Armature Jalke Inward Qty")
        DataGridView1.Columns.Add("JalkeArmRemQty", "Armature Jalke Remaining Qty")
        DataGridView1.Columns.Add("JalkeFanInQty", "Fan Jalke Inward Qty")
        DataGridView1.Columns.Add("JalkeFanRemQty", "Fan Jalke Remaining Qty")
        DataGridView1.Columns.Add("TotalBill", "Total Month Bill")
        DataGridView1.Columns.Add("TotalReceit", "Total Month Receit")
        DataGridView1.Columns.Add("TotalBalance", "Total Month Balance")
        ' When this changes the index, CityCombo_SelectedIndexChanged runs and writes an ID into
        ' CustIDTextBox. The text change then builds the first grid, since the columns now exist.
        CityCombo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Also called directly with Nothing arguments when AllTransCheckBox is cleared. TextBox1 must
    ''' hold an integer string here, because CInt is applied to it unchecked.
    ''' </summary>
    Private Sub CustIDTextBox_TextChanged(sender As Object, e As EventArgs) Handles CustIDTextBox.TextChanged
        If FormLoaded Then
            FetchCustomer(CurCust)
            SalesStats(DataGridView1, TransactionsTable, CInt(TextBox1.Text))
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing on every path, so callers use it only for the rows it writes into DGV. Only
    ''' rows whose CustomerID equals CustIDTextBox.Text count, with VB converting that text for the
    ''' comparison against the UInt32 field. For example, MonthwiseYears = 2 gives month rows for
    ''' the current year and the year before, then one row per earlier year.
    ''' </summary>
    Public Function SalesStats(ByVal DGV As DataGridView, ByVal ArmTable As DataTable, Optional ByVal MonthwiseYears As Integer = 1) As DataRow
        DGV.Rows.Clear()
        ' y counts back from the current year. With the default of 1, only y = 0 runs, so only the
        ' current year is split into months.
        For y = 0 To MonthwiseYears - 1
            ' Used only to find which months of year Now.Year - y have rows. Months with no rows
            ' get no grid line at all, not a line of zeros.
            Dim YearRows = From inp As DataRow In ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of UInt32)("CustomerID") = CustIDTextBox.Text).Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y)
            Dim monthList As List(Of Integer) = YearRows.Select(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month).Distinct.ToList
            ' Distinct keeps the order of first appearance in the table, so month rows follow the
            ' table's row order rather than calendar order.
            For Each M As Integer In monthList.Distinct
                ' PeriodRows is a deferred query. Each Sum below runs the full customer, month and
                ' year filter over the table again.
                Dim PeriodRows = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of UInt32)("CustomerID") = CustIDTextBox.Text).Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y)
                ' Field(Of Integer) fails on DBNull, so every summed column needs a value in each
                ' matching row.
                Dim ArmatureQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RegularQty") + inp.Field(Of Integer)("KDQty"))
                Dim FanQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("SmallQty") + inp.Field(Of Integer)("LargeQty") + inp.Field(Of Integer)("AltoQty") + inp.Field(Of Integer)("BajajQty"))
                ' One replacement figure covering both the armature columns (RepRegularQty,
                ' RepKDQty) and the fan columns (RepSmallQty, RepLargeQty, RepAltoQty,
                ' RepBajajQty).
                Dim ReplaceQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepRegularQty") + inp.Field(Of Integer)("RepKDQty")) _
                     + PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepSmallQty") + inp.Field(Of Integer)("RepLargeQty") + inp.Field(Of Integer)("RepAltoQty") + inp.Field(Of Integer)("RepBajajQty"))
                Dim ArmOddeQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("OddQty"))
                Dim JalkeArmInQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureInward"))
                Dim JalkeArmRemQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureRemaining"))
                Dim JalkeFanInQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanInward"))
                Dim JalkeFanRemQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanRemaining"))
                Dim TotalBill = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalBill"))
                Dim TotalReceit = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalReceit"))
                ' For example, a bill of 5000 and receipts of 3200 give 1800. The result goes
                ' negative when receipts exceed bills.
                Dim TotalBalance = TotalBill - TotalReceit
                ' MonthName(M, True) gives the abbreviated month name, and the label adds the
                ' four-digit year after a space.
                DGV.Rows.Add(MonthName(M, True) + " " + (Now.Year - y).ToString, ArmatureQty, ArmOddeQty, FanQty, ReplaceQty, JalkeArmInQty, JalkeArmRemQty, JalkeFanInQty, JalkeFanRemQty, TotalBill, TotalReceit, TotalBalance)
            Next
        Next

        'Year wise billing
        Dim EarlierYearsRows = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of UInt32)("CustomerID") = CustIDTextBox.Text).Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year <= Now.Year - MonthwiseYears)
        ' The cutoff Now.Year - MonthwiseYears is exactly one year older than the last month-wise
        ' year (Now.Year - (MonthwiseYears - 1)). Each year is therefore counted either by month
        ' or as a whole year, never both. Years later than the current year match neither loop.
        Dim yearList As List(Of Integer) = EarlierYearsRows.Select(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year).Distinct.ToList
        ' Year rows come out in the table's first-appearance order, after all the month rows.
        For Each Y As Integer In yearList.Distinct
            ' Filters by year alone, so these totals cover all twelve months of Y for this
            ' customer.
            Dim PeriodRows = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of UInt32)("CustomerID") = CustIDTextBox.Text).Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y)
            Dim ArmatureQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RegularQty") + inp.Field(Of Integer)("KDQty"))
            Dim FanQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("SmallQty") + inp.Field(Of Integer)("LargeQty") + inp.Field(Of Integer)("AltoQty") + inp.Field(Of Integer)("BajajQty"))
            Dim ReplaceQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepRegularQty") + inp.Field(Of Integer)("RepKDQty")) _
                 + PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepSmallQty") + inp.Field(Of Integer)("RepLargeQty") + inp.Field(Of Integer)("RepAltoQty") + inp.Field(Of Integer)("RepBajajQty"))
            Dim ArmOddeQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("OddQty"))
            Dim JalkeArmInQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureInward"))
            Dim JalkeArmRemQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureRemaining"))
            Dim JalkeFanInQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanInward"))
            Dim JalkeFanRemQty = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanRemaining"))
            Dim TotalBill = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalBill"))
            Dim TotalReceit = PeriodRows.Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalReceit"))
            Dim TotalBalance = TotalBill - TotalReceit
            ' The label is "Year " plus the number, which tells these rows apart from the month
            ' rows above them in the same first column.
            DGV.Rows.Add("Year " + Y.ToString, ArmatureQty, ArmOddeQty, FanQty, ReplaceQty, JalkeArmInQty, JalkeArmRemQty, JalkeFanInQty, JalkeFanRemQty, TotalBill, TotalReceit, TotalBalance)
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Uses the same rows, columns and year cutoff as SalesStats, but with no CustomerID filter, so
    ''' every customer's transactions are pooled. Each total rebuilds its month and year filter
    ''' inline instead of sharing one PeriodRows query. It also returns Nothing.
    ''' </summary>
    Public Function AllSalesStats(ByVal DGV As DataGridView, ByVal ArmTable As DataTable, Optional ByVal MonthwiseYears As Integer = 1) As DataRow
        DGV.Rows.Clear()
        For y = 0 To MonthwiseYears - 1
            ' Finds the months of year Now.Year - y that have any row from any customer.
            Dim YearRows = From inp As DataRow In ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y)
            Dim monthList As List(Of Integer) = YearRows.Select(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month).Distinct.ToList
            For Each M As Integer In monthList.Distinct
                ' Each of these totals scans the whole table again with the same month and year
                ' test.
                Dim ArmatureQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RegularQty") + inp.Field(Of Integer)("KDQty"))
                Dim FanQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("SmallQty") + inp.Field(Of Integer)("LargeQty") + inp.Field(Of Integer)("AltoQty") + inp.Field(Of Integer)("BajajQty"))
                ' The same split as in SalesStats: the replaced-armature sum plus the replaced-fan
                ' sum.
                Dim ReplaceQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepRegularQty") + inp.Field(Of Integer)("RepKDQty")) _
                     + ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepSmallQty") + inp.Field(Of Integer)("RepLargeQty") + inp.Field(Of Integer)("RepAltoQty") + inp.Field(Of Integer)("RepBajajQty"))
                Dim ArmOddeQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("OddQty"))
                Dim JalkeArmInQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureInward"))
                Dim JalkeArmRemQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureRemaining"))
                Dim JalkeFanInQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanInward"))
                Dim JalkeFanRemQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanRemaining"))
                Dim TotalBill = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalBill"))
                Dim TotalReceit = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Month = M And inp.Field(Of DateTime)("Timestamp").Year = Now.Year - y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalReceit"))
                ' The bill total minus the receipt total for that month across all customers.
                Dim TotalBalance = TotalBill - TotalReceit
                ' Arguments follow the column order set up in the Shown handler.
                DGV.Rows.Add(MonthName(M, True) + " " + (Now.Year - y).ToString, ArmatureQty, ArmOddeQty, FanQty, ReplaceQty, JalkeArmInQty, JalkeArmRemQty, JalkeFanInQty, JalkeFanRemQty, TotalBill, TotalReceit, TotalBalance)
            Next
        Next

        'Year wise billing
        Dim yearList As List(Of Integer) = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year <= Now.Year - MonthwiseYears).Select(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year).Distinct.ToList
        ' yearList holds the years at or before Now.Year - MonthwiseYears, in order of first
        ' appearance. Each year becomes one row.
        For Each Y As Integer In yearList.Distinct
            ' Filters on year only, so all customers and all months of Y are summed together.
            Dim ArmatureQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RegularQty") + inp.Field(Of Integer)("KDQty"))
            Dim FanQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("SmallQty") + inp.Field(Of Integer)("LargeQty") + inp.Field(Of Integer)("AltoQty") + inp.Field(Of Integer)("BajajQty"))
            Dim ReplaceQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepRegularQty") + inp.Field(Of Integer)("RepKDQty")) _
                 + ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("RepSmallQty") + inp.Field(Of Integer)("RepLargeQty") + inp.Field(Of Integer)("RepAltoQty") + inp.Field(Of Integer)("RepBajajQty"))
            Dim ArmOddeQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("OddQty"))
            Dim JalkeArmInQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureInward"))
            Dim JalkeArmRemQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeArmatureRemaining"))
            Dim JalkeFanInQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanInward"))
            Dim JalkeFanRemQty = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("JalkeFanRemaining"))
            Dim TotalBill = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalBill"))
            Dim TotalReceit = ArmTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of DateTime)("Timestamp").Year = Y).Sum(Function(inp As DataRow) inp.Field(Of Integer)("TotalReceit"))
            Dim TotalBalance = TotalBill - TotalReceit
            ' Same "Year " label and column order as the year rows in SalesStats.
            DGV.Rows.Add("Year " + Y.ToString, ArmatureQty, ArmOddeQty, FanQty, ReplaceQty, JalkeArmInQty, JalkeArmRemQty, JalkeFanInQty, JalkeFanRemQty, TotalBill, TotalReceit, TotalBalance)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' City mode. Clearing NameRadioButton raises its handler, which does nothing because it only
    ''' acts when checked.
    ''' </summary>
    Private Sub CityRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CityRadioButton.CheckedChanged
        If CityRadioButton.Checked Then
            NameRadioButton.Checked = False
            ' Distinct is needed because many customers can share one city.
            Dim cityList As String() = CustomerTable.AsEnumerable.Select(Function(inp As DataRow) inp.Field(Of String)("City")).Distinct.ToArray
            CityCombo.Items.Clear()
            CityCombo.Items.AddRange(cityList)
        End If
    End Sub

    ''' <summary>
    ''' Name mode, the mirror of the city handler. A name used by customers in several cities
    ''' appears once here, and the city is settled later in NameCombo_SelectedIndexChanged.
    ''' </summary>
    Private Sub NameRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles NameRadioButton.CheckedChanged
        If NameRadioButton.Checked Then
            CityRadioButton.Checked = False
            ' Distinct merges duplicate names. NameCombo_SelectedIndexChanged later lists every
            ' city for the chosen name.
            Dim nameList As String() = CustomerTable.AsEnumerable.Select(Function(inp As DataRow) inp.Field(Of String)("Name")).Distinct.ToArray
            NameCombo.Items.Clear()
            NameCombo.Items.AddRange(nameList)
        End If
    End Sub

    ''' <summary>
    ''' Finds customers whose name and city equal the two combo selections and hands back the first
    ''' one through DR. With no match it shows a message and leaves DR as it was.
    ''' </summary>
    Sub FetchCustomer(ByRef DR As DataRow)
        Dim DR1 = CustomerTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray
        If DR1.Count = 0 Then
            MsgBox("Customer Name and City Doesn't match with the Records")
        Else
            DR = DR1(0)
        End If
    End Sub

    ''' <summary>
    ''' In city mode, NameCombo is refilled with every name in the chosen city, and the first one is
    ''' selected. That selection raises NameCombo_SelectedIndexChanged, which skips its reload
    ''' because name mode is off.
    ''' </summary>
    Private Sub CityCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CityCombo.SelectedIndexChanged
        If CityRadioButton.Checked Then
            NameCombo.Items.Clear()
            ' Matches on CityCombo.Text, while the ID lookup below uses SelectedItem. Names are
            ' not deduplicated here.
            Dim nameList As String() = CustomerTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of String)("City") = CityCombo.Text).Select(Function(inp As DataRow) inp.Field(Of String)("Name")).ToArray
            NameCombo.Items.AddRange(nameList)
            NameCombo.SelectedIndex = 0
        End If
        ' Needs at least one customer matching both selections, because dr(0) is read unchecked.
        ' Writing the ID raises CustIDTextBox_TextChanged, which refreshes the grid.
        Dim dr = CustomerTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray
        CustIDTextBox.Text = dr(0)("ID")
    End Sub

    ''' <summary>
    ''' In name mode, CityCombo is refilled with the city of every customer sharing the chosen name.
    ''' The first city is selected, and the user is prompted when there is more than one.
    ''' </summary>
    Private Sub NameCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NameCombo.SelectedIndexChanged
        If NameRadioButton.Checked Then
            Dim DR = CustomerTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of String)("Name") = NameCombo.SelectedItem).ToArray
            CityCombo.Items.Clear()
            CityCombo.Items.AddRange(DR.Select(Function(inp As DataRow) inp.Field(Of String)("City")).ToArray)
            ' Raises CityCombo_SelectedIndexChanged, which writes an ID for this first city before
            ' the prompt below appears.
            CityCombo.SelectedIndex = 0
            If CityCombo.Items.Count > 1 Then
                MsgBox("Multiple Customers with same Name found. Select City", , "Multiple Records Found")
                ' Opens the city list so the user can pick the right customer. That pick runs
                ' CityCombo_SelectedIndexChanged again and replaces the ID.
                CityCombo.DroppedDown = True
            End If
        End If
        ' Uses whatever the combo boxes hold after the updates above, so the final ID matches the
        ' selected name and city.
        Dim dr1 = CustomerTable.AsEnumerable.Where(Function(inp As DataRow) inp.Field(Of String)("Name") = NameCombo.SelectedItem And inp.Field(Of String)("City") = CityCombo.SelectedItem).ToArray
        CustIDTextBox.Text = dr1(0)("ID")
    End Sub

    ''' <summary>
    ''' Normalises the month-wise year count. For example, "abc" becomes 1, "0" or "-3" become 1,
    ''' "2.6" becomes 3 and "2.5" becomes 2, because CInt rounds halves to even.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If IsNumeric(TextBox1.Text) Then
            If CInt(TextBox1.Text) < 1 Then
                TextBox1.Text = 1
            Else
                TextBox1.Text = CInt(TextBox1.Text)
            End If
        Else
            TextBox1.Text = 1
        End If
        If FormLoaded Then
            ' The grid is rebuilt for the view shown: all customers, or the chosen one.
            If AllTransCheckBox.Checked Then AllSalesStats(DataGridView1, TransactionsTable, CInt(TextBox1.Text)) Else SalesStats(DataGridView1, TransactionsTable, CInt(TextBox1.Text))
        End If
    End Sub

    ''' <summary>
    ''' Checking pools all customers: it shows Label5, disables Panel1, hides Panel2 and runs
    ''' AllSalesStats. Clearing reverses those steps and rebuilds the single-customer view through
    ''' the CustIDTextBox handler, which only acts once FormLoaded is set.
    ''' </summary>
    Private Sub AllTransCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AllTransCheckBox.CheckedChanged
        If AllTransCheckBox.Checked Then
            Label5.Visible = True
            Panel1.Enabled = False
            Panel2.Visible = False
            AllSalesStats(DataGridView1, TransactionsTable, CInt(TextBox1.Text))
        Else
            Label5.Visible = False
            Panel1.Enabled = True
            Panel2.Visible = True
            CustIDTextBox_TextChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub Stats_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Enter gives the same normalise-and-rebuild step as leaving the box, without moving focus.
    ''' </summary>
    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            TextBox1_Leave(Nothing, Nothing)
        End If
    End Sub
End Class
End Namespace
