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
            ' Key codes 67, 86, 88 and 90 are Keys.C, V, X and Z, so only Ctrl+C, Ctrl+V, Ctrl+X
            ' and Ctrl+Z act here. Under Mono KeyValue carries the modifier bits too, KeyCode does not.
            ' These act on key down in place of the box's own handling, which each case suppresses.
            Select Case e.KeyCode
                Case 67
                    e.SuppressKeyPress = True
                    If sender.SelectionLength > 0 Then CType(sender, i68Text).Copy()
                Case 86
                    e.SuppressKeyPress = True
                    ' Paste only when the clipboard holds text.
                    If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then CType(sender, i68Text).Paste()
                Case 88
                    e.SuppressKeyPress = True
                    If (CType(sender, i68Text).SelectedText <> "") Then CType(sender, i68Text).Cut()
                Case 90
                    e.SuppressKeyPress = True
                    If CType(sender, i68Text).CanUndo Then
                        CType(sender, i68Text).Undo()
                        ' Clearing the buffer after undoing means a second Ctrl+Z cannot reverse
                        ' the undo.
                        CType(sender, i68Text).ClearUndo()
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
