Partial Class i68BevelListBox
	Inherits System.Windows.Forms.Form

	Friend WithEvents Title As i68Label
	Friend WithEvents ItemList As System.Windows.Forms.ListBox

#Region "DISPOSE EVENT"

    Protected Overrides Sub Dispose(disposing As Boolean)
        ItemList.Dispose()
        Title.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
