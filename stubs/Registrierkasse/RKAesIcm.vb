' Stand-in for the Registrierkasse library's RKAesIcm (not to be had here): the encrypted turnover
' counter of the Austrian cash-register rules, AES-256 in ICM (counter) mode with the first 16
' bytes of SHA-256(cash box ID & receipt number) as the counter block, the turnover counter as
' 8 bytes big-endian. Only the members the callers use.
Imports System.Security.Cryptography
Imports System.Text

Namespace Registrierkasse

    Public NotInheritable Class RKAesIcm

        Private Const ZaehlerLaenge As Integer = 8

        ''' <summary>A new random AES-256 key.</summary>
        Public Shared Function GenerateKey() As Byte()
            Using aes As Aes = Aes.Create()
                aes.KeySize = 256
                aes.GenerateKey()
                Return aes.Key
            End Using
        End Function

        ''' <summary>Encrypts (and, applied again, decrypts) the turnover counter in cents.</summary>
        Public Shared Function Encrypt(umsatzZaehler As Long, kassenId As String, belegNr As String, schluessel As Byte()) As Byte()
            Dim iv(15) As Byte
            Using sha As SHA256 = SHA256.Create()
                Array.Copy(sha.ComputeHash(Encoding.UTF8.GetBytes(kassenId & belegNr)), iv, 16)
            End Using

            Dim klar(15) As Byte
            Dim wert As Byte() = BitConverter.GetBytes(umsatzZaehler)
            If BitConverter.IsLittleEndian Then Array.Reverse(wert)
            Array.Copy(wert, klar, ZaehlerLaenge)

            Dim strom(15) As Byte
            Using aes As Aes = Aes.Create()
                aes.Mode = CipherMode.ECB
                aes.Padding = PaddingMode.None
                aes.Key = schluessel
                Using enc As ICryptoTransform = aes.CreateEncryptor()
                    enc.TransformBlock(iv, 0, 16, strom, 0)
                End Using
            End Using

            Dim ergebnis(ZaehlerLaenge - 1) As Byte
            For i As Integer = 0 To ZaehlerLaenge - 1
                ergebnis(i) = klar(i) Xor strom(i)
            Next
            Return ergebnis
        End Function

    End Class

End Namespace
