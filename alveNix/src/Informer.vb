Imports lordaRo

''' <summary>
''' The Info window: the program's name and version, closed by a click or by Esc.
''' </summary>
Public Class Informer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The bevel box fills the form and holds the label. Both are declared WithEvents so that the
    ''' click handler below can also be bound to their Click events.
    ''' </summary>
    Private WithEvents boxInfo As New i68BevelBox
    Private WithEvents lblInfo As New i68Label

    Public Sub New()
        MyBase.New()
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        BackColor = Color.SlateGray
        ClientSize = New Size(300, 100)
        ' KeyPreview lets the form's KeyDown see Esc even when a child control has the focus.
        KeyPreview = True
        TopMost = True

        boxInfo.Dock = DockStyle.Fill
        boxInfo.Padding = New Padding(6)
        boxInfo.BorderColor = Color.SlateGray
        boxInfo.BorderSize = 5
        boxInfo.BorderStyle = ButtonBorderStyle.Outset

        lblInfo.Dock = DockStyle.Fill
        lblInfo.Font = New Font("Verdana", 12.0!, FontStyle.Bold)
        lblInfo.ForeColor = Color.DarkOrange
        lblInfo.BackColor = Color.Transparent
        lblInfo.ShadowColor = Color.Black
        ' With mouse reaction off, hovering leaves the label in its DarkOrange colour.
        lblInfo.IsMouseActive = False
        lblInfo.TextAlign = ContentAlignment.MiddleCenter
        lblInfo.Text = My.Application.Info.ProductName & vbCrLf & "version " & My.Application.Info.Version.ToString
        boxInfo.Controls.Add(lblInfo)
        Controls.Add(boxInfo)
    End Sub

    ''' <summary>
    ''' The label covers the box and the box covers the form, so a click on the form's own surface
    ''' is rare. Binding all three Click events makes a click anywhere close the window.
    ''' </summary>
    Private Sub Informer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click, boxInfo.Click, lblInfo.Click
        Close()
    End Sub

    Private Sub Informer_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

End Class
