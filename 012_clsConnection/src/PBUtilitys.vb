Imports System.Security.Cryptography

' The maker's utility library PBUtilitys, with the members that the suite calls. It stands in
' 012's assembly under its own namespace, so a part that references clsConnection writes
' PBUtilitys.X or Imports PBUtilitys as the code does.
Namespace Global.PBUtilitys

    ''' <summary>
    ''' Encrypted files and texts. A file is the one of clsVDaten: 32 characters of a random
    ''' password, then Base64 of the IV and the Rijndael text with the MD5 of that password as
    ''' key. A text is encrypted the same way with the key given, without the password in front.
    ''' </summary>
    Public Class cEncryptDecrypt

        Public Shared Function DateiLadenUndEntschluesseln(ByVal PfadUndDateiname As String) As String
            Return Global.clsVDaten.clsVDaten.DateiLadenUndEntschluesseln(PfadUndDateiname)
        End Function

        Public Shared Sub DateiVerschluesseltSpeichern(ByVal KlarText As String, ByVal PfadUndDateiname As String)
            Global.clsVDaten.clsVDaten.DateiVerschluesseltSpeichern(KlarText, PfadUndDateiname)
        End Sub

        Public Shared Function StringVerschluesseln(ByVal KlarText As String, ByVal Passwort As String) As String
            Using Rijndael As New RijndaelManaged
                Rijndael.Key = Schluessel(Passwort)
                Rijndael.GenerateIV()
                Dim _KlartextBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(KlarText)
                Dim _Verschl() As Byte = Rijndael.CreateEncryptor.TransformFinalBlock(_KlartextBytes, 0, _KlartextBytes.Length)
                Dim _Alles(Rijndael.IV.Length + _Verschl.Length - 1) As Byte
                Rijndael.IV.CopyTo(_Alles, 0)
                _Verschl.CopyTo(_Alles, Rijndael.IV.Length)
                Return Convert.ToBase64String(_Alles)
            End Using
        End Function

        Public Shared Function StringEntschluesseln(ByVal KryptoText As String, ByVal Passwort As String) As String
            Dim _Alles() As Byte = Convert.FromBase64String(KryptoText)
            Using Rijndael As New RijndaelManaged
                Dim _IV(15) As Byte
                Array.Copy(_Alles, _IV, 16)
                Rijndael.Key = Schluessel(Passwort)
                Rijndael.IV = _IV
                Dim _Klartext() As Byte = Rijndael.CreateDecryptor.TransformFinalBlock(_Alles, 16, _Alles.Length - 16)
                Return System.Text.Encoding.UTF8.GetString(_Klartext)
            End Using
        End Function

        Private Shared Function Schluessel(ByVal Passwort As String) As Byte()
            Using MD5 As New MD5CryptoServiceProvider
                Return MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Passwort))
            End Using
        End Function
    End Class

    ''' <summary>
    ''' CRC-32 (polynomial EDB88320, as in ZIP) of the UTF-8 bytes of a text.
    ''' </summary>
    Public Class CRC32
        Private Shared ReadOnly Tabelle As UInteger() = TabelleBauen()

        Private Shared Function TabelleBauen() As UInteger()
            Dim t(255) As UInteger
            For n As UInteger = 0 To 255
                Dim c As UInteger = n
                For k As Integer = 1 To 8
                    c = If((c And 1UI) <> 0, &HEDB88320UI Xor (c >> 1), c >> 1)
                Next
                t(CInt(n)) = c
            Next
            Return t
        End Function

        ''' <summary>
        ''' With FinalXor the register is inverted at the end, which gives the usual CRC-32
        ''' ("123456789" gives CBF43926); without it the raw register. The 32 bits are returned
        ''' as an Integer, so a value from 80000000 on is negative.
        ''' </summary>
        Public Shared Function CRC32OfString(ByVal Text As String, ByVal FinalXor As Boolean) As Integer
            Dim crc As UInteger = &HFFFFFFFFUI
            For Each b As Byte In System.Text.Encoding.UTF8.GetBytes(Text)
                crc = Tabelle(CInt((crc Xor b) And &HFFUI)) Xor (crc >> 8)
            Next
            If FinalXor Then crc = crc Xor &HFFFFFFFFUI
            Return BitConverter.ToInt32(BitConverter.GetBytes(crc), 0)
        End Function
    End Class

End Namespace
