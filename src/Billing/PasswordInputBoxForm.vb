Namespace Billing
Module PasswordInputBoxForm

    ''' <summary>
    ''' These module fields are replaced on every call, so only one dialog should be open at a time.
    ''' </summary>
    Dim PasswordInputForm As Form
    Dim InputTextBox As TextBox
    Dim LabelDescription As Label
    Dim OKButton As Button
    Dim CancelButton As Button
    Dim ButtonPanel As Panel
    Dim stAlertIfEmpty As Boolean
    Dim PassTry As Boolean
    ''' <summary>
    ''' Returns the typed text, or "" on Cancel or Escape. With AlertIfEmpty False, an empty OK also
    ''' returns "", so callers cannot tell it from a cancel.
    ''' </summary>
    Public Function PasswordInputBox(Description As String, ByVal Title As String, Optional ByVal AlertIfEmpty As Boolean = True) As String

        stAlertIfEmpty = AlertIfEmpty
        PassTry = False

        PasswordInputForm = New Form
        InputTextBox = New TextBox
        LabelDescription = New Label
        OKButton = New Button
        CancelButton = New Button
        ButtonPanel = New Panel

        ' Add panel to put buttons in
        ButtonPanel.Parent = PasswordInputForm
        ButtonPanel.Dock = DockStyle.Right
        ButtonPanel.Width = 80
        ButtonPanel.TabIndex = 0 ' Set TabIndex to default, to override Form's TabStop = False

        ' Add a button to the panel
        OKButton.Parent = ButtonPanel
        OKButton.Text = "OK"
        OKButton.Top = 10
        OKButton.Visible = True

        InputTextBox.TabIndex = 0
        AddHandler OKButton.Click, AddressOf OK_Click

        ' Add a button to the panel
        CancelButton.Parent = ButtonPanel
        CancelButton.Text = "Cancel"
        ' Places Cancel 5 pixels below OK.
        CancelButton.Top = OKButton.Bottom + 5
        CancelButton.Visible = True
        CancelButton.TabIndex = 1
        AddHandler CancelButton.Click, AddressOf Cancel_Click

        ' === Label Description  
        ' Set the dimensions of Label
        LabelDescription.AutoSize = True
        LabelDescription.Top = 5
        LabelDescription.Left = 5
        LabelDescription.Parent = PasswordInputForm
        LabelDescription.Text = Description
        LabelDescription.Visible = True
        ' === Set Border Style To Fixed3D
        LabelDescription.BorderStyle = BorderStyle.Fixed3D
        LabelDescription.BackColor = Color.LightGray

        ' Setup the InputTextBox
        InputTextBox.Width = 450
        InputTextBox.Top = 40
        InputTextBox.Left = 5
        InputTextBox.Parent = PasswordInputForm
        InputTextBox.PasswordChar = "*"
        InputTextBox.Visible = True
        InputTextBox.TabIndex = 0

        PasswordInputForm.Text = Title
        ' Choose position of the form on the screen
        PasswordInputForm.StartPosition = FormStartPosition.CenterParent
        ' Add button to Form
        PasswordInputForm.CancelButton = CancelButton
        ' Enter runs OK_Click too, so the blank check also covers the keyboard.
        PasswordInputForm.AcceptButton = OKButton
        PasswordInputForm.ControlBox = False
        PasswordInputForm.Width = 550
        PasswordInputForm.Height = 150
        PasswordInputForm.ActiveControl = InputTextBox

        AddHandler PasswordInputForm.FormClosing, AddressOf PasswordInputForm_Closing

        ' Blocks until Close is called. The text box is read only after that, so Cancel must clear
        ' it before closing.
        PasswordInputForm.ShowDialog()
        ' Will return value from the InputTextBox. A form shown with ShowDialog is not disposed by
        ' Close, so it is disposed here once the text is read.
        Dim Pass As String = InputTextBox.Text
        PasswordInputForm.Dispose()
        Return Pass

    End Function

    Sub OK_Click(sender As Object, e As EventArgs)

        If InputTextBox.Text = "" And stAlertIfEmpty = True Then
            MsgBox("Do not try if you dont know the password!!", MsgBoxStyle.Information, "Blank Password")
            PassTry = True
            ' Leaving without Close keeps the dialog open for another try.
            Exit Sub
        End If

        PasswordInputForm.Close()
    End Sub

    Sub Cancel_Click(sender As Object, e As EventArgs)

        ' Tag the value of No button when click
        ' Then return value
        InputTextBox.Text = ""
        ' Shows only if a blank OK was tried first.
        If PassTry = True Then MsgBox("Smart Move 😎")
        PasswordInputForm.Close()

    End Sub

    Sub PasswordInputForm_Closing(sender As Object, e As EventArgs)
    End Sub

End Module
End Namespace
