Imports lordaRo

''' <summary>
''' A short caller of the library: a list picker, then message boxes that tell what was chosen.
''' </summary>
Module Example

    Sub Main()
        Dim colours As New List(Of String) From {"Red", "Green", "Blue", "Yellow"}
        Dim picker As New i68BevelListBox("Pick a colour", colours)
        picker.ShowDialog()

        ' Double-click picks an item; Esc or End leaves -1.
        Dim choice As String = "The choice was cancelled."
        If picker.SelectedIndex > -1 Then choice = colours(picker.SelectedIndex) & " was chosen."
        Call New i68MsgBox(i68MsgBox.DialogStyle.Information, "List picker", choice).ShowDialog()

        Dim input As New i68MsgBox(i68MsgBox.DialogStyle.GenericInput, "Input", "Type a value, then press a button.")
        input.ShowDialog()
        ' The result is read through the i68MsgBox reference, which holds it.
        Call New i68MsgBox(i68MsgBox.DialogStyle.Information, "Input", input.DialogResult.ToString & " closed the input box.").ShowDialog()
    End Sub

End Module
