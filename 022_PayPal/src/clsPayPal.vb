' Builds invoice requests as JSON text with Newtonsoft's JsonWriter. CreateJsonInvoice opens one
' root object, fills the header from a company row read by LadeCompany, writes an items array from
' the account's booking rows read by LadeItems, and closes with fixed payment terms. The helper
' subs write straight into the caller's open writer, so they must run in that order and inside the
' root object. Item and clsCompany are plain holders that carry database values to the writer.
' JSONInvoice returns a fixed sample invoice without touching the database.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports Newtonsoft.Json

Public Class clsCreateJson

    ''' <summary>
    ''' Returns the finished JSON for account KontoNr. Property order in the output follows the
    ''' order of the calls below: merchantEmail, merchantInfo, currencyCode, items, paymentTerms.
    ''' </summary>
    Friend Function CreateJsonInvoice(ByVal KontoNr As Integer) As String

        Dim StringWriter As New StringWriter()
        Dim jsonWriter As JsonWriter = New JsonTextWriter(StringWriter)
        Dim Company As clsCompany
        Dim Artikel As List(Of Item)


        ' Everything between WriteStartObject and WriteEndObject lands inside the single root
        ' object, so the helpers must be called only within this block.
        Using jsonWriter
            jsonWriter.WriteStartObject()

            ' The company is loaded while the writer is already open; if the database read throws,
            ' the exception leaves the Using block and the writer is disposed without a string
            ' being returned.
            Company = LadeCompany()

            GenerateKopf(jsonWriter, Company)

            Artikel = LadeItems(KontoNr)

            ' GenerateKopf has closed its nested objects by now, so the items array is added at
            ' root level.
            GenerateItemBlock(jsonWriter, Artikel)

            jsonWriter.WritePropertyName("paymentTerms")
            jsonWriter.WriteValue("DueOnReceipt")

            jsonWriter.WriteEndObject()

        End Using

        ' The text is read only after the Using block, once WriteEndObject has closed the root
        ' object, so the string is complete JSON.
        Return StringWriter.ToString

    End Function


    ''' <summary>
    ''' Writes merchantEmail, the nested merchantInfo and address objects and currencyCode into the
    ''' object the caller opened. Each WriteStartObject is matched by a WriteEndObject, leaving the
    ''' writer back at root level. The e-mail comes from Config, not from the company row.
    ''' </summary>
    Private Sub GenerateKopf(ByRef Writer As JsonWriter, ByVal Company As clsCompany)

        Writer.WritePropertyName("merchantEmail")
        Writer.WriteValue(Config.MerchantMail)
        Writer.WritePropertyName("merchantInfo")
        Writer.WriteStartObject()
        Writer.WritePropertyName("businessName")
        Writer.WriteValue(Company.BusinessName)
        Writer.WritePropertyName("address")
        Writer.WriteStartObject()
        Writer.WritePropertyName("line1")
        Writer.WriteValue(Company.Line1)
        Writer.WritePropertyName("city")
        Writer.WriteValue(Company.City)
        Writer.WritePropertyName("postalCode")
        Writer.WriteValue(Company.PostalCode)
        Writer.WritePropertyName("country")
        Writer.WriteValue(Company.Country)
        Writer.WriteEndObject()
        Writer.WritePropertyName("phoneNumber")
        Writer.WriteValue(Company.PhoneNumber)
        Writer.WriteEndObject()
        Writer.WritePropertyName("currencyCode")
        ' The currency comes from the region settings of the running machine, e.g. a machine set
        ' to Germany writes EUR, so the same data can produce different codes on different
        ' machines.
        Writer.WriteValue(RegionInfo.CurrentRegion.ISOCurrencySymbol)

    End Sub

    ''' <summary>
    ''' Writes one object per Item in list order; an empty list still gives a valid empty array,
    ''' "items": [].
    ''' </summary>
    Private Sub GenerateItemBlock(ByRef Writer As JsonWriter, ByVal Artikel As List(Of Item))

        Writer.WritePropertyName("items")
        Writer.WriteStartArray()

        Dim Found As Boolean = False
        For Each Element As Item In Artikel

            Writer.WriteStartObject()
            Writer.WritePropertyName("name")
            Writer.WriteValue(Element.Name)
            Writer.WritePropertyName("quantity")
            Writer.WriteValue(Element.Quantity)
            Writer.WritePropertyName("unitPrice")
            Writer.WriteValue(Element.UnitPrice)
            Writer.WriteEndObject()

        Next

        Writer.WriteEndArray()


    End Sub

    ''' <summary>
    ''' Builds a fixed sample invoice from literals only. Unlike CreateJsonInvoice it also writes
    ''' state, gratuityAmount and invoiceDate, and it reads neither Config nor the database.
    ''' </summary>
    Public Function JSONInvoice() As String

        Dim StringWriter As New StringWriter()
        Dim jsonWriter As JsonWriter = New JsonTextWriter(StringWriter)
        Using jsonWriter
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("merchantEmail")
            jsonWriter.WriteValue("merchant-facilitator@mail.example")
            jsonWriter.WritePropertyName("merchantInfo")
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("businessName")
            jsonWriter.WriteValue("Sample Shop AG")
            jsonWriter.WritePropertyName("address")
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("line1")
            jsonWriter.WriteValue("Musterstraße 1")
            jsonWriter.WritePropertyName("city")
            jsonWriter.WriteValue("Musterstadt")
            jsonWriter.WritePropertyName("state")
            jsonWriter.WriteValue("RP")
            jsonWriter.WritePropertyName("postalCode")
            jsonWriter.WriteValue("12345")
            jsonWriter.WritePropertyName("country")
            jsonWriter.WriteValue("DE")
            jsonWriter.WriteEndObject()
            jsonWriter.WritePropertyName("phoneNumber")
            jsonWriter.WriteValue("(650) 123-4567")
            jsonWriter.WriteEndObject()
            jsonWriter.WritePropertyName("currencyCode")
            jsonWriter.WriteValue("USD")
            jsonWriter.WritePropertyName("items")
            jsonWriter.WriteStartArray()
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("name")
            jsonWriter.WriteValue("TacoGrande")
            jsonWriter.WritePropertyName("quantity")
            jsonWriter.WriteValue(1)
            jsonWriter.WritePropertyName("unitPrice")
            jsonWriter.WriteValue(4.99)
            jsonWriter.WriteEndObject()
            jsonWriter.WriteEndArray()
            jsonWriter.WritePropertyName("gratuityAmount")
            jsonWriter.WriteValue(0.75)
            jsonWriter.WritePropertyName("invoiceDate")
            jsonWriter.WriteValue("2012-07-20T12:00:00-07:00")
            jsonWriter.WritePropertyName("paymentTerms")
            jsonWriter.WriteValue("DueOnReceipt")

            jsonWriter.WriteEndObject()

        End Using

        Return StringWriter.ToString

    End Function

    ''' <summary>
    ''' Reads the account's bookings where Storno is False, sorted by Bezeichnung, so items appear
    ''' alphabetically by name in the JSON. An account with no matching rows returns an empty list.
    ''' </summary>
    Private Function LadeItems(ByVal KontoNr As Integer) As List(Of Item)

        Dim Sql As String 'String mit dem SQL-Statement
        Dim Reader As OleDb.OleDbDataReader 'Reader der die Daten ausliest
        Dim Updater As String 'Updater, der das SQL-Statement ausfüllt
        Dim Artikel As Item


        Dim Liste As New List(Of Item)

        ' The column indexes used by the Get calls below (0 name, 1 quantity, 2 unit price) follow
        ' the order in this string, so both must change together.
        Sql = "Bezeichnung, Anzahl, EPreis"
        Updater = pp.ConDB.ImplantSQL("SELECT " & Sql & " FROM Buchungen WHERE KontenID = {#} AND Storno = {!} ORDER BY Bezeichnung;", KontoNr, False)
        Reader = pp.ConDB.ReaderRead(Updater)

        While Reader.Read()

            ' A new Item per row is needed because the list stores references; reusing one object
            ' would leave every entry showing the last row.
            Artikel = New Item

            Artikel.Name = pp.ConDB.GetString(0, Reader)
            ' Quantity is read as Single and widened to Decimal, e.g. a stored 3 becomes 3D before
            ' it is written as a JSON number.
            Artikel.Quantity = CDec(pp.ConDB.GetSng(1, Reader))
            Artikel.UnitPrice = pp.ConDB.GetDec(2, Reader)
            Liste.Add(Artikel)

        End While
        ' The reader is closed only after the loop has consumed every row.
        Call pp.ConDB.ReaderClos(Reader)

        Return Liste

    End Function

    ''' <summary>
    ''' Only the first row of Companys is used. With no rows the returned object keeps its
    ''' empty-string defaults, so the JSON header gets empty strings rather than nulls.
    ''' </summary>
    Private Function LadeCompany() As clsCompany

        Dim Sql As String 'String mit dem SQL-Statement
        Dim Reader As OleDb.OleDbDataReader 'Reader der die Daten ausliest
        Dim Updater As String 'Updater, der das SQL-Statement ausfüllt
        Dim Company As New clsCompany


        Sql = "Name1, StrasseNr, Ort, PLZ, NationKurz, Telefon"
        ' Unlike LadeItems, the statement has no placeholders, so only the SQL text is passed.
        Updater = pp.ConDB.ImplantSQL("SELECT " & Sql & " FROM Companys")
        Reader = pp.ConDB.ReaderRead(Updater)

        If Reader.Read() Then

            Company.BusinessName = pp.ConDB.GetString(0, Reader)
            Company.Line1 = pp.ConDB.GetString(1, Reader)
            Company.City = pp.ConDB.GetString(2, Reader)
            Company.PostalCode = pp.ConDB.GetString(3, Reader)
            Company.Country = pp.ConDB.GetString(4, Reader)
            Company.PhoneNumber = pp.ConDB.GetString(5, Reader)

        End If

        Call pp.ConDB.ReaderClos(Reader)

        Return Company

    End Function

End Class

''We need a Class so build ne one out of Item
Friend Class Item

    ''' <summary>
    ''' Defaults mean an Item with nothing set still writes an empty name and zero quantity and
    ''' price.
    ''' </summary>
    Private mName As String = ""
    Private mQuantity As Decimal = 0
    Private mUnitPrice As Decimal = 0

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Quantity As Decimal
        Get
            Return mQuantity
        End Get
        Set(ByVal value As Decimal)
            mQuantity = value
        End Set
    End Property

    Public Property UnitPrice As Decimal
        Get
            Return mUnitPrice
        End Get
        Set(ByVal value As Decimal)
            mUnitPrice = value
        End Set
    End Property

End Class

'Braucht eine eigene Class
Friend Class clsCompany

    ''' <summary>
    ''' Every field starts as an empty string, so a property that was never set never writes null.
    ''' </summary>
    Private mMerchantEmail As String = ""
    Private mBusinessName As String = ""
    Private mLine1 As String = ""
    Private mCity As String = ""
    Private mPostalCode As String = ""
    Private mCountry As String = ""
    Private mPhoneNumber As String = ""

    Public Property MerchantEmail As String
        Get
            Return mMerchantEmail
        End Get
        Set(ByVal value As String)
            mMerchantEmail = value
        End Set
    End Property

    Public Property BusinessName As String
        Get
            Return mBusinessName
        End Get
        Set(ByVal value As String)
            mBusinessName = value
        End Set
    End Property

    Public Property Line1 As String
        Get
            Return mLine1
        End Get
        Set(ByVal value As String)
            mLine1 = value
        End Set
    End Property

    Public Property City As String
        Get
            Return mCity
        End Get
        Set(ByVal value As String)
            mCity = value
        End Set
    End Property

    Public Property PostalCode As String
        Get
            Return mPostalCode
        End Get
        Set(ByVal value As String)
            mPostalCode = value
        End Set
    End Property

    Public Property Country As String
        Get
            Return mCountry
        End Get
        Set(ByVal value As String)
            mCountry = value
        End Set
    End Property

    Public Property PhoneNumber As String
        Get
            Return mPhoneNumber
        End Get
        Set(ByVal value As String)
            mPhoneNumber = value
        End Set
    End Property

End Class
