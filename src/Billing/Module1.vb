' Holds shared billing state and helpers. The module-level tables and list hold customer and
' transaction data for the rest of the program. The ID helpers produce sequential IDs made of two
' letters and a number, and the calculation functions turn quantities and rates into bill amounts
' and remaining counts. ComputeTotals rolls transaction rows up into each customer row, so it has
' to run again after transactions change. TransferTransactionCustomer moves a transaction to
' another customer and gives it that customer's next sequence number.
Imports System.IO
Namespace Billing
Module Module1

    Public CustomerTable As New DataTable
    Public TransactionsTable As New DataTable
    Public CustomerList As New List(Of Customer)
    ''' <summary>
    ''' Nothing assigned to a Boolean is False, so this starts as False.
    ''' </summary>
    Public Databound As Boolean = Nothing

    Public Function Generate_UniqueId(Optional PreviousID As String = "") As String
        Dim result As Integer
        Dim parsed As Boolean = Integer.TryParse(PreviousID, result)
        ' An empty or purely numeric previous ID, such as "5", restarts the sequence at "AA01".
        If PreviousID = "" Or parsed = True Then
            Return "AA01"
        Else
            Dim StrPart = PreviousID.Substring(0, 2)
            ' The text after the two letters is converted to an Integer, so "AB07" gives 7.
            Dim NumPart As Integer = PreviousID.Substring(2)
            ' The sequence ends after "ZZ100", and this sentinel string is returned in place of an
            ' ID.
            If StrPart = "ZZ" And NumPart = 100 Then
                MsgBox("Maximum ID Count Reached")
                Return "Max Reached"
            ElseIf NumPart < 100 Then
                NumPart += 1
            Else
                NumPart = 1
                ' When the second letter is Z, the first letter advances and the second resets, so
                ' "AZ100" becomes "BA01".
                If StrPart(1) = "Z" Then
                    StrPart = Chr(Asc(StrPart(0)) + 1) & "A"
                Else
                    StrPart = StrPart(0) & Chr(Asc(StrPart(1)) + 1)
                End If
            End If
            ' "00" pads to two digits, but 100 keeps all three.
            Return StrPart & Format(NumPart, "00")
        End If
    End Function

    Public Function Last_UniqueId(ByRef TT As DataTable) As String
        ' An empty table returns "", which Generate_UniqueId turns into "AA01". IDs are ordered by
        ' their letters, then by length, so "AA100" comes after "AA99".
        If TT.Rows.Count > 0 Then
            Return TT.AsEnumerable.OrderBy(Function(inp) Left(inp.Field(Of String)("UniqueID"), 2)).ThenBy(Function(inp) Len(inp.Field(Of String)("UniqueID"))).ThenBy(Function(inp) inp.Field(Of String)("UniqueID")).Last.Item("UniqueID")
        Else
            Return ""
        End If
    End Function

    Public Sub CreateBlankDatabase()
        ' Uses a relative path, so the file is looked up in the current working directory. A
        ' missing or zero-length file is replaced with the XML of an empty, named table.
        If Not File.Exists("CustomerData.xml") OrElse File.ReadAllBytes("CustomerData.xml").Length = 0 Then
            Dim dt As New DataTable
            dt.TableName = "CustomerData"
            dt.WriteXml("CustomerData.xml")
            dt.Dispose()
        End If

        If Not File.Exists("TransactionsData.xml") OrElse File.ReadAllBytes("TransactionsData.xml").Length = 0 Then
            Dim dt As New DataTable
            dt.TableName = "TransactionsData"
            dt.WriteXml("TransactionsData.xml")
            dt.Dispose()
        End If

        If Not File.Exists("FanTransactionsData.xml") OrElse File.ReadAllBytes("FanTransactionsData.xml").Length = 0 Then
            Dim dt As New DataTable
            dt.TableName = "FanTransactionsData"
            dt.WriteXml("FanTransactionsData.xml")
            dt.Dispose()
        End If
    End Sub

    'Bill Calculation

    Public Function CalculateArmatureBill(ByVal RegQty As Int32, ByVal KDQty As Int32, ByVal RepRegQty As Int32, ByVal RepKDQty As Int32, ByVal OddQty As Int32,
                                          ByVal RegRate As Single, ByVal KDRate As Single, ByVal OddRate As Single) As Single
        ' Replaced items are subtracted before pricing, while odd items have no deduction. For
        ' example, RegQty 10, RepRegQty 2 and RegRate 5 give 40 for the regular part.
        Dim ArmatureTotal = ((RegQty - RepRegQty) * RegRate) + ((KDQty - RepKDQty) * KDRate) + (OddQty * OddRate)
        Return ArmatureTotal
    End Function

    Public Function CalculateFanBill(ByVal FanRate As Single, ByVal SmallQty As Int32, ByVal LargeQty As Int32, ByVal AltoQty As Int32, ByVal BajajQty As Int32, ByVal RepSmallQty As Int32,
                                     ByVal RepLargeQty As Int32, ByVal RepAltoQty As Int32, ByVal RepBajajQty As Single) As Single
        ' All four fan types share one rate. For example, 3 small with 1 replaced at rate 20 gives
        ' 40.
        Dim FanTotal = (((SmallQty - RepSmallQty) + (LargeQty - RepLargeQty) + (AltoQty - RepAltoQty)) + (BajajQty - RepBajajQty)) * FanRate
        Return FanTotal
    End Function

    Public Function CalculateJalke(ByVal RegQty As Int32, ByVal KDQty As Int32, ByVal RepRegQty As Int32, ByVal RepKDQty As Int32, ByVal JalkeInQty As Int32) As Single
        ' Net armature count minus the count already received. For example, 10 regular with 2
        ' replaced, plus 5 KD with none replaced, minus 6 received gives 7.
        Dim jalkeRemaining = (RegQty - RepRegQty + (KDQty - RepKDQty)) - JalkeInQty
        Return jalkeRemaining
    End Function

    Public Function CalculateFanJalke(ByVal SmallQty As Int32, ByVal LargeQty As Int32, ByVal AltoQty As Int32, ByVal BajajQty As Int32, ByVal RepSmallQty As Int32,
                                      ByVal RepLargeQty As Int32, ByVal RepAltoQty As Int32, ByVal RepBajajQty As Int32, ByVal JalkeFanInQty As Int32) As Single
        Dim FanJalkeRemaining = (((SmallQty - RepSmallQty) + (LargeQty - RepLargeQty) + (AltoQty - RepAltoQty) + (BajajQty - RepBajajQty)) - JalkeFanInQty)
        Return FanJalkeRemaining
    End Function

    'Calculate Totals after any events.
    Public Sub ComputeTotals(ByRef TT As DataTable, ByRef CT As DataTable)
        For Each CTR As DataRow In CT.Rows
            ' Transactions are linked to a customer by their CustomerID matching the customer
            ' row's ID.
            Dim CustomerTransactionRows As DataRow() = TT.AsEnumerable.Where(Function(inp) inp.Field(Of UInteger)("CustomerID") = CTR("ID")).ToArray
            Dim TB = 0.0F : Dim TR = 0.0F : Dim ArmatureBalance = 0.0F : Dim FanBalance = 0.0F
            For Each row As DataRow In CustomerTransactionRows
                TB += row("TotalBill") : TR += row("TotalReceit") : ArmatureBalance += row("JalkeArmatureRemaining") : FanBalance += row("JalkeFanRemaining")
            Next
            CTR("TotalBill") = TB
            CTR("TotalReceit") = TR
            ' Balance is taken from the totals just stored, so a customer with no transactions
            ' ends with 0.
            CTR("Balance") = CTR("TotalBill") - CTR("TotalReceit")
            CTR("Transactions") = CustomerTransactionRows.Count
            CTR("JalkeArmatureBalance") = ArmatureBalance
            CTR("JalkeFanBalance") = FanBalance
        Next
    End Sub


    'Set Textboxes To Zero 
    Public Sub ResetToZero(ByVal TBA As List(Of TextBox))
        For Each TB In TBA
            ' The number 0 is converted to the text "0".
            TB.Text = 0
        Next
    End Sub
    Public Sub TransferTransactionCustomer(ByVal UnqID As String, ByVal CustNum As Integer)
        ' Takes the first transaction with this UniqueID, and throws if there is none.
        Dim Tr As DataRow = (From row As DataRow In TransactionsTable Where row.Field(Of String)("UniqueID") = UnqID).ToList.Item(0)
        Dim ValueAfterHighest As Integer
        Try
            ' Max throws InvalidOperationException when the customer has no transactions, and the
            ' catch then starts numbering at 1. For example, an existing highest number of 4 gives
            ' 5.
            ValueAfterHighest = (From row As DataRow In TransactionsTable Where row.Field(Of UInteger)("CustomerID") = CustNum).Max(Function(inp) inp.Field(Of UInteger)("CustTransNum")) + 1
        Catch ex As Exception
            If TypeOf ex Is InvalidOperationException Then
                ValueAfterHighest = 1
            End If
        End Try
        ' Customer totals are not updated here; ComputeTotals has to be called to refresh them.
        Tr.Item("CustomerID") = CustNum
        Tr.Item("CustTransNum") = ValueAfterHighest

    End Sub
End Module
End Namespace
