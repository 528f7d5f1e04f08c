' Stand-in for the fiskaltrust.ifPOS interface (v0) and the signing service behind it (the
' middleware that signs receipts for the Austrian and German cash-register rules; not to be had
' here). The service listens on this machine only, `mono fiskaltrust.ifPOS.exe
' http://127.0.0.1:8731/fiskaltrust`, and the signature program reaches it through Fiskal.Ipadresse.
' It signs each receipt with a key of its own (HMAC-SHA256; the callers only take the signature
' over) and counts the receipts of each cash box, both kept in fiskaltrust-Kasse.txt beside it.
' Only the members the callers use.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.Text

Namespace fiskaltrust.ifPOS.v0

    <ServiceContract>
    Public Interface IPOS
        <OperationContract> Function Sign(ByVal data As ReceiptRequest) As ReceiptResponse
        <OperationContract> Function Echo(ByVal message As String) As String
    End Interface

    <DataContract>
    Public Class ReceiptRequest
        <DataMember> Public Property ftCashBoxID As String
        <DataMember> Public Property cbTerminalID As String
        <DataMember> Public Property cbReceiptReference As String
        <DataMember> Public Property cbReceiptMoment As DateTime
        <DataMember> Public Property ftReceiptCase As Long
        <DataMember> Public Property cbChargeItems As ChargeItem()
        <DataMember> Public Property cbPayItems As PayItem()
        <DataMember> Public Property cbReceiptAmount As Decimal
        <DataMember> Public Property cbUser As String
        <DataMember> Public Property cbPreviousReceiptReference As String
    End Class

    <DataContract>
    Public Class ChargeItem
        <DataMember> Public Property Quantity As Decimal
        <DataMember> Public Property Description As String
        <DataMember> Public Property Amount As Decimal
        <DataMember> Public Property VATRate As Decimal
        <DataMember> Public Property ftChargeItemCase As Long
        <DataMember> Public Property ProductGroup As String
        <DataMember> Public Property ProductNumber As String
        <DataMember> Public Property Moment As DateTime
    End Class

    <DataContract>
    Public Class PayItem
        <DataMember> Public Property Quantity As Decimal
        <DataMember> Public Property Amount As Decimal
        <DataMember> Public Property ftPayItemCase As Long
        <DataMember> Public Property MoneyGroup As String
        <DataMember> Public Property Description As String
    End Class

    <DataContract>
    Public Class ReceiptResponse
        <DataMember> Public Property ftState As Long
        <DataMember> Public Property ftSignatures As SignaturItem()
    End Class

    <DataContract>
    Public Class SignaturItem
        <DataMember> Public Property ftSignatureType As Long
        <DataMember> Public Property ftSignatureFormat As Long
        <DataMember> Public Property Caption As String
        <DataMember> Public Property Data As String
    End Class

    ''' <summary>
    ''' The service. A receipt gets the state of its country (the upper 16 bits of its receipt case)
    ''' and one signature of type 1 in QR-code format (3): the receipt's data and its signature.
    ''' </summary>
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Single)>
    Public Class Kasse
        Implements IPOS

        Private Const LandMaske As Long = &HFFFF000000000000
        Private Const SignaturFormatQR As Long = 3
        Private Const SignaturTypBeleg As Long = 1
        Private ReadOnly mDatei As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fiskaltrust-Kasse.txt")

        Public Function Echo(ByVal message As String) As String Implements IPOS.Echo
            VerbindungSchliessen()
            Return message
        End Function

        Public Function Sign(ByVal data As ReceiptRequest) As ReceiptResponse Implements IPOS.Sign
            VerbindungSchliessen()
            Dim zustand As New Dictionary(Of String, String)
            If File.Exists(mDatei) Then
                For Each zeile As String In File.ReadAllLines(mDatei)
                    Dim i As Integer = zeile.IndexOf("="c)
                    If i > 0 Then zustand(zeile.Substring(0, i)) = zeile.Substring(i + 1)
                Next
            End If
            If Not zustand.ContainsKey("Schluessel") Then
                Dim neu(31) As Byte
                Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                    rng.GetBytes(neu)
                End Using
                zustand("Schluessel") = Convert.ToBase64String(neu)
            End If
            Dim zaehler As Long = If(zustand.ContainsKey("Beleg." & data.ftCashBoxID), CLng(zustand("Beleg." & data.ftCashBoxID)), 0) + 1
            zustand("Beleg." & data.ftCashBoxID) = zaehler.ToString()
            File.WriteAllLines(mDatei, zustand.Select(Function(kv) kv.Key & "=" & kv.Value))

            Dim land As Long = data.ftReceiptCase And LandMaske
            Dim beleg As String = String.Join("_", "", "R1-AT0", data.ftCashBoxID, zaehler, data.cbReceiptReference,
                                              data.cbReceiptMoment.ToString("yyyy-MM-ddTHH:mm:ss"), data.cbReceiptAmount.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
            Dim signatur As String
            Using hmac As New HMACSHA256(Convert.FromBase64String(zustand("Schluessel")))
                signatur = Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(beleg)))
            End Using
            Return New ReceiptResponse With {
                .ftState = land,
                .ftSignatures = {New SignaturItem With {.ftSignatureType = land Or SignaturTypBeleg, .ftSignatureFormat = SignaturFormatQR,
                                                        .Caption = "Beleg " & zaehler, .Data = beleg & "_" & signatur}}}
        End Function

        ''' <summary>
        ''' Each answer closes its connection (Connection: close), so every request comes on a new
        ''' one: Mono's HTTP listener under the service at times stops reading the next request on
        ''' a kept-alive connection, and the caller then waits for its answer.
        ''' </summary>
        Private Shared Sub VerbindungSchliessen()
            Dim antwort As New Channels.HttpResponseMessageProperty
            antwort.Headers.Add("Connection", "close")
            OperationContext.Current.OutgoingMessageProperties(Channels.HttpResponseMessageProperty.Name) = antwort
        End Sub
    End Class

    Module Dienst
        Sub Main(ByVal args As String())
            If args.Length = 0 Then
                Console.WriteLine("fiskaltrust.ifPOS.exe http://127.0.0.1:<Port>/<Pfad>")
                Return
            End If
            ' Only this machine: the host of the address given is always 127.0.0.1, and Exact keeps
            ' the listener from taking every interface.
            Dim adresse As Uri = New UriBuilder(args(0)) With {.Host = "127.0.0.1"}.Uri
            Dim host As New ServiceHost(New Kasse(), adresse)
            host.AddServiceEndpoint(GetType(IPOS), New BasicHttpBinding(BasicHttpSecurityMode.None) With {.HostNameComparisonMode = HostNameComparisonMode.Exact}, "")
            host.Open()
            Console.WriteLine("Signaturdienst an " & adresse.ToString)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Sub
    End Module

End Namespace
