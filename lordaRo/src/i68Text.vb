Public Class i68Text
    Inherits TextBox

    Private _DisabledLook As String = "Coloured"

    'Inizializzato con valori default
    Public Sub New()
        MyBase.New()
        Me.Enabled = True
        Me.DisabledLook = "Coloured"
    End Sub

#Region "DesignTime"

    'http://www.vbforums.com/showthread.php?260956-Controls-And-Design-Time-Properties
    'http://msdn.microsoft.com/en-us/library/0xh0sh2d%28v=vs.80%29.aspx
    'http://www.codeproject.com/Articles/11901/Indispensable-Properties-When-Writing-Custom-VBNE?msg=3191401
    Public Property DisabledLook As String
        Get
            Return _DisabledLook
        End Get
        Set(ByVal value As String)
            _DisabledLook = value
            ' Repaint so the new look shows at once.
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Methods"

    Protected Sub KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.Control = True Then
            ' Only Ctrl+C, Ctrl+V, Ctrl+X and Ctrl+Z act here. Under Mono KeyValue carries the
            ' modifier bits too, KeyCode does not.
            ' These act on key down in place of the box's own handling, which each case suppresses.
            Select Case e.KeyCode
                Case Keys.C
                    e.SuppressKeyPress = True
                    If SelectionLength > 0 Then Copy()
                Case Keys.V
                    e.SuppressKeyPress = True
                    ' Paste only when the clipboard holds text.
                    If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then Paste()
                Case Keys.X
                    e.SuppressKeyPress = True
                    If (SelectedText <> "") Then Cut()
                Case Keys.Z
                    e.SuppressKeyPress = True
                    If CanUndo Then
                        Undo()
                        ' Clearing the buffer after undoing means a second Ctrl+Z cannot reverse
                        ' the undo.
                        ClearUndo()
                    End If
            End Select
        End If
    End Sub

    'Ignores message 10 (WM_ENABLE)
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = 10 Then
            ' The TextBox base never sees this message; all others pass through.
            Return
        End If
        MyBase.WndProc(m)
    End Sub

#End Region

End Class
