' Saves and loads the billing data kept as local files. Fill-up records are appended as CSV lines.
' Transaction and customer tables are written as XML and read back into tables whose columns are
' rebuilt in code first. Each write must produce XML that matches the columns built by the
' matching read.
Namespace Billing
Module XML_DataTable
    'This Method writes CSV for Fillup transactions
    Public Sub WriteFillupCSV(ByVal Timestamp As String, ByVal City As String, ByVal Name As String, ByVal RegularQty As String, ByVal KDQty As String, _
                                    ByVal OddRate As String, ByVal RepRegularQty As String, ByVal RepKDQty As String, ByVal JalkeInward As String, ByVal JalkeRemaining As String)
        ' The path is relative, so the file is created in the process's current working directory.
        Dim FILE_NAME As String = "FillupTransactions.csv"
        ' The True argument makes the writer append, so each call adds one line and keeps earlier
        ' ones.
        Using objWriter As New System.IO.StreamWriter(FILE_NAME, True)
            ' Empty fields sit between most values, so the ten arguments fill sixteen
            ' comma-separated fields, with the last one left empty. The values are written as
            ' given, with no quoting.
            objWriter.WriteLine(String.Format("{0},{1},{2},{3},,{4},,{5},,{6},,{7},,{8},{9},", Timestamp, City, Name, RegularQty, KDQty, OddRate, RepRegularQty, RepKDQty, JalkeInward, JalkeRemaining))
        End Using
    End Sub
    ''' <summary>
    ''' WriteXml is called without a schema, so ReadTransactionsData must define the columns before
    ''' loading. The result is always True, and any I/O failure comes out as an exception.
    ''' </summary>
    Public Function WriteTransactionsData(ByVal TransactionsTable As DataTable, Optional ByVal FileName As String = "TransactionsData.xml") As Boolean
        TransactionsTable.WriteXml(FileName)
        Return True
    End Function
    Public Function ReadTransactionsData(ByRef TransactionsTable As DataTable, Optional ByVal FileName As String = "TransactionsData.xml") As Boolean
        ' Reset drops all existing rows, columns and constraints, so the table can be rebuilt from
        ' nothing even if it held data already.
        TransactionsTable.Reset()

        TransactionsTable.TableName = "TransactionsData"
        TransactionsTable.Columns.Add("UniqueID", GetType(String))
        TransactionsTable.Columns.Add("CustomerID", GetType(UInt32))
        TransactionsTable.Columns.Add("CustTransNum", GetType(UInt32))
        TransactionsTable.Columns.Add("Timestamp", GetType(DateTime))
        TransactionsTable.Columns.Add("RegularRate", GetType(Integer))
        TransactionsTable.Columns.Add("KDRate", GetType(Integer))
        TransactionsTable.Columns.Add("OddRate", GetType(Integer))
        TransactionsTable.Columns.Add("RegularQty", GetType(Integer))
        TransactionsTable.Columns.Add("KDQty", GetType(Integer))
        TransactionsTable.Columns.Add("OddQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepRegularQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepKDQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepOddQty", GetType(Integer))
        TransactionsTable.Columns.Add("JalkeArmatureInward", GetType(Integer))
        TransactionsTable.Columns.Add("JalkeArmatureRemaining", GetType(Integer))
        TransactionsTable.Columns.Add("FanRate", GetType(Integer))
        TransactionsTable.Columns.Add("SmallQty", GetType(Integer))
        TransactionsTable.Columns.Add("LargeQty", GetType(Integer))
        TransactionsTable.Columns.Add("AltoQty", GetType(Integer))
        TransactionsTable.Columns.Add("BajajQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepSmallQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepLargeQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepAltoQty", GetType(Integer))
        TransactionsTable.Columns.Add("RepBajajQty", GetType(Integer))
        TransactionsTable.Columns.Add("JalkeFanInward", GetType(Integer))
        TransactionsTable.Columns.Add("JalkeFanRemaining", GetType(Integer))
        TransactionsTable.Columns.Add("AdditionalBill", GetType(Integer))
        TransactionsTable.Columns.Add("TotalBill", GetType(Integer))
        TransactionsTable.Columns.Add("TotalReceit", GetType(Integer))
        TransactionsTable.Columns.Add("Comments", GetType(String))
        ' TotalBill is computed, not stored. It charges each rate for the net quantity, meaning
        ' quantity minus the Rep quantity, and then adds AdditionalBill. For example, RegularRate
        ' 50, RegularQty 10, RepRegularQty 2, AdditionalBill 30 and all other values zero give
        ' 50*8+30 = 430.
        TransactionsTable.Columns("TotalBill").Expression = "RegularRate*(RegularQty-RepRegularQty) + KDRate*(KDQty-RepKDQty) + OddRate*(OddQty-RepOddQty)
                         + FanRate*(SmallQty-RepSmallQty + LargeQty-RepLargeQty + AltoQty-RepAltoQty + BajajQty - RepBajajQty) + AdditionalBill"
        ' For example, RegularQty 10, RepRegularQty 2, KDQty 5, RepKDQty 0 and JalkeArmatureInward
        ' 6 give 8+5-6 = 7.
        TransactionsTable.Columns("JalkeArmatureRemaining").Expression = "(RegularQty-RepRegularQty) + (KDQty-RepKDQty) - JalkeArmatureInward"
        TransactionsTable.Columns("JalkeFanRemaining").Expression = "(SmallQty-RepSmallQty) + (LargeQty-RepLargeQty) + (AltoQty-RepAltoQty) + (BajajQty-RepBajajQty) - JalkeFanInward"
        ' The first column, UniqueID, becomes the key, so rows can be looked up by it.
        TransactionsTable.PrimaryKey = New DataColumn() {TransactionsTable.Columns(0)}
        ' Rows load only after the columns and expressions exist, so each value is read into the
        ' typed column with the same name.
        TransactionsTable.ReadXml(FileName)
        Return True
    End Function
    Public Function WriteCustomerData(ByVal CustomerTable As DataTable, Optional ByVal FileName As String = "CustomerData.xml") As Boolean
        CustomerTable.WriteXml(FileName)
        Return True
    End Function
    ''' <summary>
    ''' This follows the same rebuild-then-load order as ReadTransactionsData. The rate columns here
    ''' are Single, while the transactions table stores its rates as Integer.
    ''' </summary>
    Public Function ReadCustomerData(ByRef CustomerTable As DataTable, Optional ByVal FileName As String = "CustomerData.xml") As Boolean
        CustomerTable.Reset()

        CustomerTable.TableName = "CustomerData"
        CustomerTable.Columns.Add("ID", GetType(UInt32))
        CustomerTable.Columns.Add("Name", GetType(String))
        CustomerTable.Columns.Add("City", GetType(String))
        CustomerTable.Columns.Add("Contact", GetType(Int64))
        CustomerTable.Columns.Add("RegularRate", GetType(Single))
        CustomerTable.Columns.Add("KDRate", GetType(Single))
        CustomerTable.Columns.Add("FanRate", GetType(Single))
        CustomerTable.Columns.Add("Transactions", GetType(Integer))
        CustomerTable.Columns.Add("JalkeArmatureBalance", GetType(Integer))
        CustomerTable.Columns.Add("JalkeFanBalance", GetType(Integer))
        CustomerTable.Columns.Add("TotalBill", GetType(Integer))
        CustomerTable.Columns.Add("TotalReceit", GetType(Integer))
        CustomerTable.Columns.Add("Balance", GetType(Integer))
        ' ID, the first column, is the key for customer lookups.
        CustomerTable.PrimaryKey = New DataColumn() {CustomerTable.Columns(0)}
        CustomerTable.ReadXml(FileName)
        Return True
    End Function

End Module
End Namespace
