' Customer master form for a billing program: it loads customer rows from CustomerData.xml into
' CustomerTable, shows them in a grid, and adds new customers after checking the name, city and
' contact fields. The next customer ID and the city list are rebuilt from the table by
' Master_Shown, which runs when the form is shown, when its visibility changes, and after each add
' attempt. Data is written back to the same file on request, when the user closes the form (which
' only hides it), and on Closing. Two buttons change the master and login passwords stored in
' My.Settings.
Imports System.ComponentModel

Namespace Billing
Public Class Master

#Region "Button Clicks"
    ''' <summary>
    ''' Checks run in order: name, city, then contact, and the first failure stops with a message; a
    ''' contact of "98765 43210" loses its spaces and passes with 10 characters.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' "Input Text" is the placeholder that an emptied name box shows.
        If (NameTextBox.Text.Trim.Length = 0 Or NameTextBox.Text = "Input Text") Then
            MsgBox("Enter Customer Name")
        ElseIf (CityCombo.Text.Trim.Length = 0) Then
            MsgBox("Select or type City")
        ElseIf (ContactMaskedTextBox.Text.Replace(" ", "").Length <> 10) Then
            MsgBox("Input Contact number of 10 digits")
        Else
            Try

                ' Name and city together must be unique; single quotes are doubled for the
                ' DataTable filter syntax, so O'Neil is matched as 'O''Neil'.
                If CustomerTable.Select(String.Format("Name = '{0}' AND City = '{1}' ", NameTextBox.Text.Replace("'", "''"), CityCombo.Text.Replace("'", "''"))).Count <> 0 Then
                    MsgBox("A Customer with Same Name and City is already in the Database")
                Else
                    ' Values follow the table's column order: ID, name, city, spaceless contact,
                    ' three rates, then six zeros for the remaining columns.
                    CustomerTable.Rows.Add(CustomerIDTextBox.Text, NameTextBox.Text, CityCombo.Text, ContactMaskedTextBox.Text.Replace(" ", ""), RegularRateText.Text, KDRateText.Text, FanRateText.Text, 0, 0, 0, 0, 0, 0)
                    ' The ID box is bumped right away, although Master_Shown below recomputes it
                    ' from the table.
                    CustomerIDTextBox.Text = CInt(CustomerIDTextBox.Text) + 1
                    MsgBox(String.Format("Customer {0} of {1} added Successfully", NameTextBox.Text, CityCombo.Text))
                    ResetTextBoxes()
                End If

            Catch ex As InvalidCastException
                ' A value that cannot be converted ends the add here with no row changes reported.
                MsgBox("Input all values")
            End Try
            ' Runs whether or not a row was added, so the city list and next ID match the table.
            Master_Shown(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        WriteCustomerData(CustomerTable, "CustomerData.xml")
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim MasterPasswordInitial As String
        Dim MasterPasswordNew As String

        ' The current password must match the stored one exactly, by ordinal comparison, before a
        ' new one is asked for.
        MasterPasswordInitial = PasswordInputBoxForm.PasswordInputBox("Enter Current Password", "Change Master Password", True)

        If String.Equals(MasterPasswordInitial, My.Settings.MasterPassword) Then
            MasterPasswordNew = PasswordInputBoxForm.PasswordInputBox("Enter New Password", "Change Master Password", True)
            ' Cancel returns "", which leaves the password as it was.
            If MasterPasswordNew = "" Then Exit Sub
            My.Settings.MasterPassword = MasterPasswordNew
            ' Save persists the setting so the new password outlasts a restart; Button4 below does
            ' the same for the login password.
            My.Settings.Save()
            MsgBox("Password Changed Successfully")
        Else
            MsgBox("Incorrect Password")
        End If
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Dim LoginPasswordInitial As String
        Dim LoginPasswordNew As String

        LoginPasswordInitial = PasswordInputBoxForm.PasswordInputBox("Enter Current Password", "Change Login Password", True)

        If String.Equals(LoginPasswordInitial, My.Settings.LoginPassword) Then
            LoginPasswordNew = PasswordInputBoxForm.PasswordInputBox("Enter New Password", "Change Login Password", True)
            ' Cancel returns "", which leaves the password as it was.
            If LoginPasswordNew = "" Then Exit Sub
            My.Settings.LoginPassword = LoginPasswordNew
            My.Settings.Save()
            MsgBox("Password Changed Successfully")
        Else
            MsgBox("Incorrect Password")
        End If
    End Sub
#End Region

#Region "Miscellaneus code"

    ''' <summary>
    ''' Returns the entry fields to their defaults after a successful add; CustomerIDTextBox is left
    ''' for Master_Shown to set.
    ''' </summary>
    Private Sub ResetTextBoxes()
        NameTextBox.Text = ""
        RegularRateText.Text = 0
        KDRateText.Text = 0
        FanRateText.Text = 0
        ContactMaskedTextBox.Text = 9999999999
        CityCombo.Text = ""

    End Sub
    Private Sub Master_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CityCombo.Items.Clear()
        ' Distinct city names from the table, in first-seen order, become the combo items, and the
        ' first is preselected.
        Dim cities() As String = (From inp In CustomerTable Select inp.Field(Of String)("City")).Distinct.ToArray
        CityCombo.Items.AddRange(cities)
        If CityCombo.Items.Count <> 0 Then
            CityCombo.SelectedIndex = 0
        End If
        If CustomerTable.Rows.Count <> 0 Then
            ' Next ID is the highest existing ID plus one, so IDs 1, 2 and 5 give 6; gaps are not
            ' reused.
            CustomerIDTextBox.Text = (From inp In CustomerTable Select inp.Field(Of UInteger)("ID")).Max + 1
        Else
            CustomerIDTextBox.Text = 1
        End If
    End Sub

    ''' <summary>
    ''' Only a user close is cancelled: the form hides, the table is saved, and the same instance
    ''' can be shown again.
    ''' </summary>
    Private Sub Master_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
            WriteCustomerData(CustomerTable, "CustomerData.xml")
        End If
    End Sub

    Private Sub Master_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The table is filled before binding, so the grid's columns exist when they are marked
        ' read-only below.
        ReadCustomerData(CustomerTable, "CustomerData.xml")
        DataGridView1.DataSource = CustomerTable
        DataGridView1.Columns("ID").ReadOnly = True
        DataGridView1.Columns("Transactions").ReadOnly = True
        DataGridView1.Columns("JalkeArmatureBalance").ReadOnly = True
        DataGridView1.Columns("JalkeFanBalance").ReadOnly = True
        DataGridView1.Columns("TotalBill").ReadOnly = True
        DataGridView1.Columns("TotalReceit").ReadOnly = True
        DataGridView1.Columns("Balance").ReadOnly = True

    End Sub

    Private Sub RateText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RegularRateText.KeyPress, KDRateText.KeyPress, FanRateText.KeyPress
        ' Allows digits (codes 48 to 57), backspace (8), and a decimal point (46) only while the
        ' box has none; every other key is swallowed.
        If Not (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Or (Asc(e.KeyChar) = 46 And Not sender.Text.Contains(".")) Or Asc(e.KeyChar) = 8) Then
            e.Handled = True
        End If
    End Sub

    Private Sub NameText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CityCombo.KeyPress, NameTextBox.KeyPress
        ' Allows only ASCII letters, the period and backspace; spaces and digits are swallowed.
        If Not (Asc(e.KeyChar) > 64 And Asc(e.KeyChar) < 91) And Not (Asc(e.KeyChar) > 96 And Asc(e.KeyChar) < 123) And Not (Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8) Then
            e.Handled = True
        End If
    End Sub

    Private Sub Master_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saves, then calls FillupForm's handler for whichever radio button is checked, as if it
        ' had just changed.
        WriteCustomerData(CustomerTable, "CustomerData.xml")

        If FillupForm.CityRadioButton.Checked Then
            FillupForm.CityRadioButton_CheckedChanged(Nothing, Nothing)
        End If

        If FillupForm.NameRadioButton.Checked Then
            FillupForm.NameRadioButton_CheckedChanged(Nothing, Nothing)
        End If

    End Sub
    Private Sub Master_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
    End Sub

    Private Sub Master_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
    End Sub
    Private Sub ContactMaskedTextBox_Leave(sender As Object, e As EventArgs) Handles ContactMaskedTextBox.Leave
        ' Only warns; focus still leaves the box.
        If ContactMaskedTextBox.Text.Replace(" ", "").Length <> 10 Then
            MsgBox("Input Contact number of 10 digits")
        End If
    End Sub

    Private Sub Master_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Master_Shown(Nothing, Nothing)
    End Sub

    Private Sub TextBox_Enter(sender As Object, e As EventArgs) Handles RegularRateText.Enter, KDRateText.Enter, FanRateText.Enter, NameTextBox.Enter
        ' Entering clears the name placeholder, or a rate box holding blank or zero, so "0"
        ' becomes "" and typing starts fresh.
        If (sender.Name = "NameTextBox" And sender.Text = "Input Text") Then
            sender.Text = ""
        ElseIf sender.Text = "" OrElse (IsNumeric(sender.Text) AndAlso sender.Text = 0) Then
            sender.Text = ""
        End If
    End Sub

    Private Sub TextBox_Leave(sender As Object, e As EventArgs) Handles RegularRateText.Leave, KDRateText.Leave, FanRateText.Leave, NameTextBox.Leave
        ' Leaving a blank name restores the placeholder; a blank rate box becomes 0, so rate
        ' fields never stay empty.
        If (sender.Name = "NameTextBox" And sender.Text = "") Then
            sender.Text = "Input Text"
        ElseIf sender.Text.Trim = "" Then
            sender.Text = 0
        End If
    End Sub

#End Region

End Class

End Namespace
