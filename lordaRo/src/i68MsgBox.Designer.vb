Partial Class i68MsgBox
    Inherits System.Windows.Forms.Form

    Private lblTitle As lordaRo.i68Label
    Private lblMessage As lordaRo.i68Label
    Private txtInput As lordaRo.i68Text
    Private txtRange As lordaRo.i68Text
    Friend WithEvents OkButton As lordaRo.i68BevelButton
    Friend WithEvents NoButton As lordaRo.i68BevelButton
    Friend WithEvents NullButton As lordaRo.i68BevelButton
    Friend WithEvents YesButton As lordaRo.i68BevelButton

End Class
