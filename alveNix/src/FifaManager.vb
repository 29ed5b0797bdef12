Imports System.IO

''' <summary>
''' Holds what is known of the game: the version looked for, the version found, the system it
''' runs on and its folders.
''' </summary>
Public Class FifaManager

    Public Enum GameVersions
        Fifa11Demo = 1
        Fifa11 = 11
    End Enum

    Public Property GameVersionFor As GameVersions
    ''' <summary>
    ''' 0 means no installation was found.
    ''' </summary>
    Public Property GameVersionOn As GameVersions
    Public Property OS As String
    Public Property Architecture As String
    Public Property GamePath As String
    Public Property ServicePath As String
    Public Property LastBigFileID As Integer

    Public Sub New()
        'Looks for an installed game through its registry entry
        Dim installDir As Object = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EA Sports\FIFA 11", "Install Dir", Nothing)
        If installDir IsNot Nothing AndAlso File.Exists(Path.Combine(installDir.ToString, "Game", "fifa.exe")) Then
            GameVersionOn = GameVersions.Fifa11
            GamePath = installDir.ToString
            LastBigFileID = FindLastBigFile()
        End If
    End Sub

    ''' <summary>
    ''' The highest N for which Game\dataN.big exists; numbers may have gaps. -1 when there is none.
    ''' </summary>
    Public Function FindLastBigFile() As Integer
        Dim last As Integer = -1
        Dim gameFolder As String = Path.Combine(GamePath, "Game")
        If Directory.Exists(gameFolder) Then
            For Each bigFile As String In Directory.GetFiles(gameFolder, "data*.big")
                Dim id As Integer
                If Integer.TryParse(Path.GetFileNameWithoutExtension(bigFile).Substring(4), id) AndAlso id > last Then last = id
            Next
        End If
        Return last
    End Function

End Class
