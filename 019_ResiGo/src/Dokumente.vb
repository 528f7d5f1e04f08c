' Pairs a display name with a full name for a document entry.
Imports System.Data.OleDb

Friend Structure Dokumente

    Dim DisplayName As String
    Dim FullName As String

End Structure
