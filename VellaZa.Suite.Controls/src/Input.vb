''' <summary>
''' A modal input box with an image, a prompt and a text field.
''' </summary>
Public NotInheritable Class Input

    <Flags()>
    Public Enum InputBoxOptions
        ''' <summary>
        ''' None is the zero value, so it is what an InputBoxOptions variable holds when nothing is
        ''' set.
        ''' </summary>
        None = 0
    End Enum

    ''' <summary>
    ''' The private constructor stops instances from being created, so the dialog is only reached
    ''' through the shared ShowDialog.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Asks for a text; returns the entered text on OK and Nothing on Cancel or close.
    ''' </summary>
    Public Shared Function ShowDialog(title As String, prompt As String, defaultValue As String,
                                      image As Image, options As InputBoxOptions) As String
        ' The Using block disposes the form and its five controls on every way out, including
        ' Cancel and closing the window.
        Using form As New Form With {
                .Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False,
                .MaximizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent,
                .ClientSize = New Size(380, 130), .Font = SystemFonts.MessageBoxFont},
              picture As New PictureBox With {.Image = image, .Location = New Point(12, 12), .Size = New Size(48, 48),
                                              .SizeMode = PictureBoxSizeMode.Zoom},
              label As New Label With {.Text = prompt, .Location = New Point(70, 12), .Size = New Size(298, 44)},
              textBox As New TextBox With {.Text = defaultValue, .Location = New Point(70, 60), .Width = 298, .Name = "txtInput"},
              okButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(212, 95), .Size = New Size(75, 23)},
              cancelButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(293, 95), .Size = New Size(75, 23)}

            form.Controls.AddRange(New Control() {picture, label, textBox, okButton, cancelButton})
            ' Enter presses OK. Because OK carries DialogResult.OK, pressing it closes the form
            ' without any click handler.
            form.AcceptButton = okButton
            ' Esc presses Cancel. Closing the window also ends ShowDialog with
            ' DialogResult.Cancel.
            form.CancelButton = cancelButton
            ' Selects the default text so that typing replaces it.
            textBox.SelectAll()

            ' An empty entry returns an empty string rather than Nothing, so a caller can tell an
            ' empty answer from a cancel.
            If form.ShowDialog() = DialogResult.OK Then Return textBox.Text
            Return Nothing
        End Using
    End Function

End Class
