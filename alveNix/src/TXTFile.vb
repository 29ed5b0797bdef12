Imports System.IO

''' <summary>
''' A text file searched line by line.
''' </summary>
Public Class TXTFile

    Public Property FullName As String

    ''' <summary>
    ''' True when a line of the file equals text, case ignored.
    ''' </summary>
    Public Function SearchString(ByVal text As String) As Boolean
        For Each line As String In File.ReadLines(FullName)
            If String.Equals(line, text, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Class
