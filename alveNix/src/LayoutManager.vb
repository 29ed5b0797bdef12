''' <summary>
''' Places forms on the working area the way the library's dialogs place themselves.
''' </summary>
Public Class LayoutManager

    ''' <summary>
    ''' Dividing by 2.5 rather than 2 puts the form above the vertical centre.
    ''' </summary>
    Public Function PlaceControlNearTheTop(ByVal height As Integer) As Integer
        Return (SystemInformation.WorkingArea.Height - height) / 2.5
    End Function

    Public Function CenterFormHorizontal(ByVal width As Integer) As Integer
        Return (SystemInformation.WorkingArea.Width - width) / 2
    End Function

End Class
