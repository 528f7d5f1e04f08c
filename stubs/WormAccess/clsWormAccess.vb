' Stand-in for the Swissbit TSE wrapper clsWormAccess (a signature device on an SD card, not to be
' had here). The card is a drive (a folder) that holds the card's exchange file TSE-IO.bin. Error
' numbers are the WORM library's (0 no error, 2 no WORM card). Only the members the callers use.
Imports System.IO

Public Class clsWormAccess

    Private Const WormNoError As Integer = &H0
    Private Const WormNoWormCard As Integer = &H2

    ''' <summary>Text of the last failure, empty when the last call went well.</summary>
    Public Exception_ As String = ""
    ''' <summary>Error number of the last call.</summary>
    Public WormError As Integer = WormNoError

    ''' <summary>Whether the drive holds a WORM card.</summary>
    Public Function CheckDriveLetter(ByVal laufwerk As String) As Integer
        Exception_ = ""
        WormError = WormNoError
        If String.IsNullOrEmpty(laufwerk) OrElse Not File.Exists(Path.Combine(laufwerk, "TSE-IO.bin")) Then
            WormError = WormNoWormCard
            Exception_ = "Keine TSE im Laufwerk " & laufwerk
        End If
        Return WormError
    End Function

End Class
