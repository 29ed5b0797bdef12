Imports System.IO

''' <summary>
''' Questions put to the operating system: its version, its files and its browser.
''' </summary>
Public Class SystemManager

    Public Function GetOSVersion() As String
        Dim os As OperatingSystem = Environment.OSVersion
        If os.Platform = PlatformID.Win32NT Then
            Select Case os.Version.Major & "." & os.Version.Minor
                Case "5.1" : Return "Windows XP"
                Case "6.0" : Return "Windows Vista"
                Case "6.1" : Return "Windows 7"
            End Select
        End If
        Return os.VersionString
    End Function

    Public Function GetOSArchitectureLegacy() As String
        If Environment.Is64BitOperatingSystem Then Return "64 bit"
        Return "32 bit"
    End Function

    Public Function IsReadOnly(ByVal path As String) As Boolean
        If File.Exists(path) Then Return (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
        If Directory.Exists(path) Then Return (New DirectoryInfo(path).Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
        Return False
    End Function

    ''' <summary>
    ''' Clears read-only from the folder and every file under it; False when that failed.
    ''' </summary>
    Public Function ChangeAttributes(ByVal path As String) As Boolean
        Try
            Dim folder As New DirectoryInfo(path)
            folder.Attributes = folder.Attributes And Not FileAttributes.ReadOnly
            Dim arrFiles As New List(Of String)()
            SearchPathFiles(path, arrFiles)
            For Each filePath As String In arrFiles
                File.SetAttributes(filePath, File.GetAttributes(filePath) And Not FileAttributes.ReadOnly)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the full path of every file under path, subfolders included.
    ''' </summary>
    Public Sub SearchPathFiles(ByVal path As String, ByVal list As List(Of String))
        list.AddRange(Directory.GetFiles(path, "*", SearchOption.AllDirectories))
    End Sub

    ''' <summary>
    ''' Mono cannot start an address by itself, so on Unix xdg-open is handed the address.
    ''' </summary>
    Public Sub ShowWebPage(ByVal url As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", url)
        Else
            Process.Start(url)
        End If
    End Sub

End Class
