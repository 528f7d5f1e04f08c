' Supports XML output by building an empty company table schema, escaping text into quoted XML
' attribute values, and formatting dates as ISO-style timestamps.
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Spire.Barcode
Imports System.Xml.Serialization

Partial Module modResiStart

    Private Function PlusCompany() As DataTable

        ' Only the schema is returned: eleven text columns plus three DateTime columns, with no
        ' rows, so callers must add the rows themselves.
        Dim Company As New DataTable("company")
        With Company.Columns
            .Add("Name1", System.Type.GetType("System.String"))
            .Add("Nane2", System.Type.GetType("System.String"))
            .Add("StrasseNr", System.Type.GetType("System.String"))
            .Add("Nation", System.Type.GetType("System.String"))
            .Add("Plz", System.Type.GetType("System.String"))
            .Add("Ort", System.Type.GetType("System.String"))
            .Add("Telefon", System.Type.GetType("System.String"))
            .Add("Telefax", System.Type.GetType("System.String"))
            .Add("Handy", System.Type.GetType("System.String"))
            .Add("Email", System.Type.GetType("System.String"))
            .Add("Url", System.Type.GetType("System.String"))
            .Add("ArbeitsDatum", System.Type.GetType("System.DateTime"))
            .Add("Von", System.Type.GetType("System.DateTime"))
            .Add("Bis", System.Type.GetType("System.DateTime"))
        End With

        Return Company

    End Function

    Friend Function MachXMLToken(ByVal T As String) As String

        Dim TE As String = T
        ' The ampersand is replaced first; replacing it later would turn the "&" of entities added
        ' by later steps into "&amp;" and double-escape them.
        TE = TE.Replace("&", "&amp;")
        TE = TE.Replace("'", "&apos;")
        TE = TE.Replace("<", "&lt;")
        TE = TE.Replace(">", "&gt;")
        TE = TE.Replace("""", "&quot;")

        ' Umlauts and ß become numeric character references, so they do not appear as raw
        ' characters in the output.
        TE = TE.Replace("Ä", "&#196;")
        TE = TE.Replace("Ö", "&#214;")
        TE = TE.Replace("Ü", "&#220;")
        TE = TE.Replace("ä", "&#228;")
        TE = TE.Replace("ö", "&#246;")
        TE = TE.Replace("ü", "&#252;")
        TE = TE.Replace("ß", "&#223;")

        ' The result is wrapped in double quotes with a trailing space, ready to append as an
        ' attribute value; for example a<b yields "a&lt;b" followed by a space.
        Return """" & TE & """ "

    End Function

    Friend Function XMLDatum(ByVal datum As Date) As String

        ' Dates not later than MinDatum yield an empty string instead of a timestamp.
        If datum > MinDatum Then

            Dim T As New System.Text.StringBuilder()
            T.Append(datum.Year.ToString)
            T.Append("-")
            With T
                ' Right("0" & n, 2) pads to two digits: hour 7 gives "07", while 12 stays "12".
                ' The year is appended without padding.
                .Append(Right("0" & datum.Month.ToString, 2))
                .Append("-")
                .Append(Right("0" & datum.Day.ToString, 2))
                .Append("T")
                .Append(Right("0" & datum.Hour.ToString, 2))
                .Append(":")
                .Append(Right("0" & datum.Minute.ToString, 2))
                .Append(":")
                .Append(Right("0" & datum.Second.ToString, 2))
            End With

            Return T.ToString

        Else

            Return ""

        End If

    End Function

End Module
