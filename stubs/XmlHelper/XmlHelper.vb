' Stand-in for the XmlHelper of an outside utility library (not to be had here), as the signature
' program's Epson TSE code (026 clsTSEUnitDE.GetXML_Element) reads the device's answers with it.
' Only the member the callers use.
Imports System.Xml

Namespace Bridatix.Services.Utils

    Public NotInheritable Class XmlHelper

        ''' <summary>The text of the child element of that name, "" when there is no such element.</summary>
        Public Shared Function ReadString(ByVal element As XmlElement, ByVal name As String) As String
            If element Is Nothing Then Return ""
            Dim kind As XmlElement = element(name)
            If kind Is Nothing Then Return ""
            Return kind.InnerText
        End Function

    End Class

End Namespace
