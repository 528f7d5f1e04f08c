' Stand-in for the Registrierkasse library's RKWrapper (not to be had here): the signature creation
' unit of the Austrian cash-register rules, a signature card behind the maker's signing program.
' The card is the file RKSV-Karte.txt beside this library: an EC key (P-256) and its certificate,
' made on the first GetInfo as a new card comes. Sign makes ES256 signatures with it (SHA-256,
' ECDSA, r and s as 64 bytes), through BouncyCastle; without a readable card GetInfo and Sign return
' an error code and LastError tells why. Only the members the callers use.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Asn1.X9
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Math
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security

Namespace Registrierkasse

    Public Class RKWrapper

        Private Const KeinFehler As Integer = 0
        Private Const KarteNichtLesbar As Integer = 1
        Private Const SignaturFehler As Integer = 2
        ''' <summary>The issuer (ZDA) that the card names: AT0, a card of no trust service.</summary>
        Private Const ZdaKennung As String = "AT0"

        Private Shared ReadOnly KartenDatei As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RKSV-Karte.txt")

        ''' <summary>Text of the last failure, empty when the last call went well.</summary>
        Public LastError As String = ""

        ''' <summary>Issuer, signing certificate and encryption certificate of the card (one key serves both).</summary>
        Public Function GetInfo(ByRef zdaId As String, ByRef sigCert As X509Certificate, ByRef encCert As X509Certificate) As Integer
            LastError = ""
            Try
                If Not File.Exists(KartenDatei) Then NeueKarte()
                Dim zertifikat As New X509Certificate(Convert.FromBase64String(File.ReadAllLines(KartenDatei)(1)))
                zdaId = ZdaKennung
                sigCert = zertifikat
                encCert = zertifikat
                Return KeinFehler
            Catch ex As Exception
                LastError = "Signaturkarte nicht lesbar: " & ex.Message
                Return KarteNichtLesbar
            End Try
        End Function

        ''' <summary>Signs the JWS signing input (header.payload) as ES256.</summary>
        Public Function Sign(ByVal daten As Byte(), ByRef signatur As Byte()) As Integer
            LastError = ""
            Dim schluessel As AsymmetricKeyParameter
            Try
                schluessel = PrivateKeyFactory.CreateKey(Convert.FromBase64String(File.ReadAllLines(KartenDatei)(0)))
            Catch ex As Exception
                LastError = "Signaturkarte nicht lesbar: " & ex.Message
                Return KarteNichtLesbar
            End Try
            Try
                Dim signer As ISigner = SignerUtilities.GetSigner("SHA-256withPLAIN-ECDSA")
                signer.Init(True, schluessel)
                signer.BlockUpdate(daten, 0, daten.Length)
                signatur = signer.GenerateSignature()
                Return KeinFehler
            Catch ex As Exception
                LastError = ex.Message
                Return SignaturFehler
            End Try
        End Function

        ''' <summary>Lets the card go; the next call reads it again.</summary>
        Public Shared Sub UnloadCryptoLibrary()
        End Sub

        ''' <summary>A new card: key pair and a certificate for it with a random serial number.</summary>
        Private Shared Sub NeueKarte()
            Dim zufall As New SecureRandom()
            Dim erzeuger As New ECKeyPairGenerator("EC")
            erzeuger.Init(New ECKeyGenerationParameters(X9ObjectIdentifiers.Prime256v1, zufall))
            Dim paar As AsymmetricCipherKeyPair = erzeuger.GenerateKeyPair()
            Dim name As New X509Name("CN=Signaturkarte " & ZdaKennung)
            Dim zg As New Org.BouncyCastle.X509.X509V3CertificateGenerator()
            zg.SetSerialNumber(New BigInteger(64, zufall).Add(BigInteger.One))
            zg.SetIssuerDN(name)
            zg.SetSubjectDN(name)
            zg.SetNotBefore(DateTime.UtcNow.AddDays(-1))
            zg.SetNotAfter(DateTime.UtcNow.AddYears(5))
            zg.SetPublicKey(paar.Public)
            Dim zertifikat As Org.BouncyCastle.X509.X509Certificate = zg.Generate(New Asn1SignatureFactory("SHA256WITHECDSA", paar.Private))
            File.WriteAllLines(KartenDatei, {Convert.ToBase64String(PrivateKeyInfoFactory.CreatePrivateKeyInfo(paar.Private).GetDerEncoded()),
                                             Convert.ToBase64String(zertifikat.GetEncoded())})
        End Sub

    End Class

End Namespace
