' Two plain data holders: one carries license-query fields plus the SaveEntry and FreePos flags,
' both starting False; the other carries only an error code of type eAbfrageLizenzAntwort.
Imports ResiGo.modResiStart

Public Class clsAbfrageLizenzBackup

    Public VersionsNr As String
    Public KundenNr As String
    Public ArbeitsplatzNr As String
    Public UniqID As String
    Public TSEAnbieter As String
    Public AdminPin As String
    Public AdminPuk As String
    Public TimeAdminPin As String
    Public TimeAdminPuk As String

    Public SaveEntry As Boolean = False
    Public FreePos As Boolean = False
End Class


Public Class clsAbfrageLizenzAntwort
    Public error_code As eAbfrageLizenzAntwort
End Class
