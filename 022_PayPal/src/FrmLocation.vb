' This form lets the user view, create, change and delete merchant locations on the PayPal
' locations endpoint, and keeps a local cache of them. LadeAlleLocation fetches all locations with
' a GET. It fills iListOfLocation and cbxLocation with "Name | ID" entries in the same order, and
' choosing an entry copies the cached values into the text boxes. Speichern checks the fields,
' builds the body with JSONLocation and sends it, then writes the returned id back into the cache
' and the combo box; Loeschen sends a DELETE and removes the entry from both. Each request helper
' returns either the response body or "***ERROR***|" followed by a message, which the callers
' split on "|" and show. Config.Live selects the live or sandbox host, Config.AccessToken supplies
' the bearer token, and Config.LocationID holds the location that CheckBox1 marks. GeocodeAdress
' fills the coordinate fields from an XML geocoding response.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web


Public Class FrmLocation

    ''' <summary>
    ''' GeocodeAdress builds its request by appending the escaped address and then gcadrAdd to this
    ''' base.
    ''' </summary>
    Public GeocodeXMLAddress As String = "http://maps.google.com/maps/api/geocode/xml?address="
    Public gcadrAdd As String = "&sensor=true"
    Private Texte(8) As String
    ''' <summary>
    ''' Built in StarteLocation and given to the file dialog in Button1_Click; until StarteLocation
    ''' runs it is Nothing.
    ''' </summary>
    Private FilterString As String
    ''' <summary>
    ''' Cache of the server's locations, filled in the same order as cbxLocation.Items. Laden
    ''' depends on that order when it reads element 0 for the first combo entry.
    ''' </summary>
    Private iListOfLocation As New List(Of clsLocation)

    ''' <summary>
    ''' Entry point for showing the form. TabControl1 starts disabled and is enabled by Laden once
    ''' at least one location exists, or by Button5 for a new one. The Load event runs Laden inside
    ''' ShowDialog, so the list is fetched before the user can act.
    ''' </summary>
    Friend Sub StarteLocation()

        Texte(2) = Mu.TransText("Bilddateien")
        Texte(3) = Mu.TransText("Alle Dateien")
        ' A dialog filter is a list of "description|patterns" pairs joined by "|", so this string
        ' gives two choices: image types and all files.
        FilterString = Texte(2) &
                       " (*.BMP;*.JPG;*.GIF;*.ICO;*.PNG)|*.BMP;*.JPG;*.GIF;*.ICO;*.PNG|" &
                       Texte(3) & "(*.*)|*.*"

        TabControl1.Enabled = False
        Mu.TrasWindow(Me)
        Me.ShowDialog()

    End Sub

    ''' <summary>
    ''' The preview box is shown only while a logo path is set. LadeBild and btnBildLoechen are the
    ''' code paths that change this text.
    ''' </summary>
    Private Sub tbxLogo_TextChanged(sender As Object, e As EventArgs) Handles tbxLogo.TextChanged
        If tbxLogo.Text = "" Then
            PictureBox1.Visible = False
        Else
            PictureBox1.Visible = True
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles btnSpeichern.Click
        Speichern()

    End Sub

    ''' <summary>
    ''' Saves the form's location on the server. Nothing is sent unless all six required fields have
    ''' text. Afterwards the cache, the combo box and Config.LocationID are brought in line with the
    ''' id the server returns.
    ''' </summary>
    Private Sub Speichern()
        ' Because Or evaluates every comparison, any one empty field shows message 217 and ends
        ' the save before any request.
        If tbxName.Text = "" Or
           tbxStrasse1.Text = "" Or
           tbxPlz.Text = "" Or
           tbxOrt.Text = "" Or
           tbxLatitude.Text = "" Or
           tbxLongitude.Text = "" Then
            Mel.Message(217)
            Exit Sub
        End If

        'Koordinaten setzen
        tbxLatitude.Text = tbxLatitude.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' The replace works only from point to separator. A comma typed by the user stays as it is
        ' and is only valid where the culture uses a comma.
        tbxLongitude.Text = tbxLongitude.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' Points were turned into the current culture's decimal separator above because IsNumeric
        ' and the CType to Double in JSONLocation both parse with the current culture. With a
        ' comma as decimal separator, "48.137" becomes "48,137" and reads as 48.137. Text that
        ' still fails IsNumeric is saved as 0.
        If IsNumeric(tbxLatitude.Text) = False Then
            tbxLatitude.Text = "0"
        End If
        If IsNumeric(tbxLongitude.Text) = False Then
            tbxLongitude.Text = "0"
        End If

        ' And binds tighter than Or, so the prompt appears unless a stored location id exists and
        ' equals this form's id. For example, stored "" asks, stored "A" with id "A" does not ask,
        ' and stored "A" with id "B" asks. A reply of 1 checks CheckBox1, which later makes the
        ' saved id the stored one.
        If Not CheckBox1.Checked = True Then
            If Not Config.LocationID = tbxID.Text And Not Config.LocationID = "" _
                Or Config.LocationID = "" Then
                If Mel.Message(218) = 1 Then
                    CheckBox1.Checked = True
                End If
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Snapshot of the form, taken before the save, that keeps the old id. An empty id marks a
        ' new location, and the cache is searched by this old id after the response arrives.
        Dim LocationObj As New clsLocation
        LocationObj.ID = tbxID.Text
        LocationObj.LocationName = tbxName.Text
        LocationObj.Mobil = cbxMobil.SelectedIndex
        LocationObj.Strasse1 = tbxStrasse1.Text
        LocationObj.PLZ = tbxPlz.Text
        LocationObj.Ort = tbxOrt.Text
        LocationObj.Land = tbxLand.Text
        LocationObj.Latitude = tbxLatitude.Text
        LocationObj.Longitude = tbxLongitude.Text
        LocationObj.Infotext = tbxInfotext.Text
        LocationObj.Logo = tbxLogo.Text
        LocationObj.Telefon = tbxTelefon.Text

        'jetzt bauen wir das JSON-Paket
        Dim LocationString As String = JSONLocation()
        ' Encoding.UTF8 keeps every character, such as an umlaut in a street name, as its UTF-8
        ' bytes. ContentLength in SendRequest is taken from this byte array.
        Dim jsonDataBytes As Byte() = Encoding.UTF8.GetBytes(LocationString)

        'wir senden die Daten    
        Dim uri As Uri
        ' An empty id posts to the collection, which creates a location. An existing id posts to
        ' that location's own address. Both cases use POST.
        If Config.Live Then
            If tbxID.Text = "" Then
                uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations")
            Else
                uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations/" & tbxID.Text)
            End If
        Else
            If tbxID.Text = "" Then
                uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations")
            Else
                uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations/" & tbxID.Text)
            End If
        End If

        Dim resp As String = SendRequest(uri, jsonDataBytes, "application/json", "POST")

        ' antw(1) is the text between the first and second "|". An error body that itself contains
        ' "|" is therefore shown only up to that character, e.g. "***ERROR***|bad|x" shows "bad".
        If resp.IndexOf("***ERROR***") > -1 Then
            Dim antw() As String = resp.Split(CType("|", Char()))
            Mel.Message(antw(1))
            Exit Sub
        End If

        ' Scans tokens for the first "id" property. A token with a value is stored as the pending
        ' property name, and the next valued token is its value; valueless tokens such as
        ' StartObject reset the pairing. For {"name":"x","id":"A1"}, "name" is paired with "x" and
        ' reset, then "id" takes "A1" and the loop ends. An id inside a nested object is taken if
        ' it comes first.
        Dim textReader As New JsonTextReader(New StringReader(resp))

        Dim Value As String = ""
        Dim [Property] As String = ""
        Do While textReader.Read
            If Not IsNothing(textReader.Value) Then
                If [Property] = "" Then
                    [Property] = textReader.Value.ToString
                Else
                    Select Case [Property].ToUpper
                        Case "ID"
                            Value = textReader.Value.ToString
                            Exit Do
                        Case Else
                            [Property] = ""
                    End Select
                End If
            Else
                [Property] = ""
            End If
        Loop

        ' When the response has no id, Value stays "" and the id field is cleared.
        tbxID.Text = Value

        ' Only the first cached entry with the pre-save id is refreshed, and its id becomes the
        ' one the server returned.
        For Each Location As clsLocation In iListOfLocation
            If Location.ID = LocationObj.ID Then
                Location.ID = Value
                Location.LocationName = tbxName.Text
                Location.Mobil = cbxMobil.SelectedIndex
                Location.Strasse1 = tbxStrasse1.Text
                Location.PLZ = tbxPlz.Text
                Location.Ort = tbxOrt.Text
                Location.Land = tbxLand.Text
                Location.Latitude = tbxLatitude.Text
                Location.Longitude = tbxLongitude.Text
                Location.Infotext = tbxInfotext.Text
                Location.Logo = tbxLogo.Text
                Location.Telefon = tbxTelefon.Text
                Exit For
            End If
        Next

        Mel.Message(219)

        ' A checked box makes this location the stored one. An unchecked box removes it from
        ' Config only if it was the stored one, and Config.Speichern persists the change each
        ' time.
        If CheckBox1.Checked Then
            Config.LocationID = Value
            Config.Speichern()
        Else
            If tbxID.Text = Config.LocationID Then
                Config.LocationID = ""
                Config.Speichern()
            End If
        End If

        ' An existing entry is removed and added again under its new name, so it moves to the end
        ' of the list. The combo order then differs from the cache order until the next
        ' LadeAlleLocation. Exit For follows right after the collection changes, so the loop does
        ' not go on over the changed items.
        If cbxLocation.Text.IndexOf(tbxID.Text) > -1 Then
            For Each Adress As String In cbxLocation.Items
                Dim adr() As String = Adress.Split(CType("|", Char()))
                If adr(1).Trim = tbxID.Text Then
                    cbxLocation.Items.Remove(Adress)
                    cbxLocation.Items.Add(tbxName.Text & " | " & tbxID.Text)
                    cbxLocation.Text = tbxName.Text & " | " & tbxID.Text
                    Exit For
                End If
            Next
        ElseIf LocationObj.ID = "" AndAlso tbxID.Text <> "" Then
            LocationObj.ID = tbxID.Text
            iListOfLocation.Add(LocationObj)
            cbxLocation.Items.Add(tbxName.Text & " | " & tbxID.Text)
            cbxLocation.Text = tbxName.Text & " | " & tbxID.Text
        End If

        Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' Sends jsonDataBytes with the given method and bearer token and returns the response body as
    ''' text. Only a WebException is turned into an "***ERROR***|" string; any other exception goes
    ''' to the caller.
    ''' </summary>
    Private Function SendRequest(ByVal uri As Uri,
                                 ByVal jsonDataBytes As Byte(),
                                 ByVal contentType As String,
                                 ByVal method As String) As String

        Dim responseData As String = ""


        Try
            Dim hwrequest As WebRequest = WebRequest.Create(uri)
            hwrequest.ContentType = contentType
            hwrequest.Method = method
            ' No proxy, so the request goes straight to the host and ignores the system proxy
            ' settings.
            hwrequest.Proxy = Nothing
            ' ContentLength has to be set before GetRequestStream, and exactly this many bytes
            ' must then be written.
            hwrequest.ContentLength = jsonDataBytes.Length

            Dim netcoreMethodObject = hwrequest.GetType()
            Dim met As Reflection.BindingFlags =
                 Reflection.BindingFlags.Instance Or
                 Reflection.BindingFlags.NonPublic
            Dim MethodYouWant As System.Reflection.MethodInfo = netcoreMethodObject.GetMethod("AddWithoutValidate", met)

            'Header setzen

            hwrequest.Headers("Authorization") = "Bearer " & Config.AccessToken

            Dim stream As System.IO.Stream = hwrequest.GetRequestStream()

            stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)

            stream.Close()

            ' For an HTTP error status, GetResponse throws a WebException whose Response carries
            ' the server's error body, which the Catch below reads.
            Dim hwrequestresponse As WebResponse = hwrequest.GetResponse()
            stream = hwrequestresponse.GetResponseStream()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)

            responseData = sr.ReadToEnd()

            sr.Close()
            stream.Close()

        Catch ex As System.Net.WebException

            If ex.Response IsNot Nothing Then
                ' A length of -1, meaning unknown, also counts as a body here. Only an explicit 0
                ' falls back to the exception message.
                If ex.Response.ContentLength <> 0 Then
                    Using errorResponse As System.IO.Stream = ex.Response.GetResponseStream()
                        Using reader As System.IO.StreamReader = New System.IO.StreamReader(errorResponse)
                            responseData = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    responseData = "***ERROR***|" & ex.Message
                End If
            Else
                responseData = "***ERROR***|" & ex.Message
            End If
        End Try

        Return responseData

    End Function

    ''' <summary>
    ''' Same flow as SendRequest but without a body: no request stream is opened and no
    ''' ContentLength is set, which fits the DELETE that Loeschen passes.
    ''' </summary>
    Private Function SendRequestDeleteLocation(ByVal uri As Uri,
                                               ByVal contentType As String,
                                               ByVal method As String) As String

        Dim responseData As String = ""


        Try
            Dim hwrequest As WebRequest = WebRequest.Create(uri)
            hwrequest.ContentType = contentType
            hwrequest.Method = method
            hwrequest.Proxy = Nothing

            Dim netcoreMethodObject = hwrequest.GetType()
            Dim met As Reflection.BindingFlags =
                 Reflection.BindingFlags.Instance Or
                 Reflection.BindingFlags.NonPublic
            Dim MethodYouWant As System.Reflection.MethodInfo = netcoreMethodObject.GetMethod("AddWithoutValidate", met)
            'Header setzen
            hwrequest.Headers("Authorization") = "Bearer " & Config.AccessToken

            Dim hwrequestresponse As WebResponse = hwrequest.GetResponse()
            Dim stream As System.IO.Stream = hwrequestresponse.GetResponseStream()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)

            responseData = sr.ReadToEnd()

            sr.Close()
            stream.Close()

        Catch ex As System.Net.WebException

            If ex.Response IsNot Nothing Then
                If ex.Response.ContentLength <> 0 Then
                    Using errorResponse As System.IO.Stream = ex.Response.GetResponseStream()
                        Using reader As System.IO.StreamReader = New System.IO.StreamReader(errorResponse)
                            responseData = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    responseData = "***ERROR***|" & ex.Message
                End If
            Else
                responseData = "***ERROR***|" & ex.Message
            End If
        End Try

        Return responseData

    End Function

    ''' <summary>
    ''' Sends the logo for the given location id to that location's logo address and shows any error
    ''' message.
    ''' </summary>
    Private Sub SetLogo(MerchantID As String)

        Dim resp As String

        'wir senden die Daten
        Dim uri As Uri
        If Config.Live Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations/" & MerchantID & "/logo")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations/" & MerchantID & "/logo")
        End If

        Dim Gen As New clsGenerate
        ' The byte argument is Nothing. SendRequestLogo builds the body from the file named in
        ' tbxLogo.
        resp = SendRequestLogo(uri, Nothing, "multipart/form-data; boundary=---------a24d743fe", "POST")

        If resp.IndexOf("***ERROR***") > -1 Then
            Dim antw() As String = resp.Split(CType("|", Char()))
            Mel.Message(antw(1))
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The body is the logo file decoded and encoded again in its own format, written as raw bytes
    ''' with the given content type. If the file cannot be loaded, the method returns the error
    ''' string and sets pp.ErrorBehandelt before it makes any request.
    ''' </summary>
    Private Function SendRequestLogo(ByVal uri As Uri,
                                     ByVal jsonDataBytes As Byte(),
                                     ByVal contentType As String,
                                     ByVal method As String) As String

        Dim thumbnail1Bytes As Byte()

        Dim SaveImage As Image = PictureBox1.Image

        Try
            'Logo in Base64 umwandeln
            If File.Exists(tbxLogo.Text) Then
                Dim CurrentImage As Image = Image.FromFile(tbxLogo.Text)

                Using Ms As New MemoryStream
                    ' Saving with RawFormat keeps the file's encoding, so a PNG is sent as PNG
                    ' bytes.
                    CurrentImage.Save(Ms, CurrentImage.RawFormat)
                    thumbnail1Bytes = Ms.ToArray()
                End Using
            End If


        Catch ex As Exception
            pp.ErrorBehandelt = True
            Return "***ERROR***|" & Mu.TransText("Logo konnte nicht geladen werden")
        End Try

        Dim responseData As String = ""

        Try
            Dim hwrequest As WebRequest = WebRequest.Create(uri)
            hwrequest.ContentType = contentType
            hwrequest.Method = method
            hwrequest.Proxy = Nothing
            hwrequest.ContentLength = thumbnail1Bytes.Length

            Dim netcoreMethodObject = hwrequest.GetType()
            Dim met As Reflection.BindingFlags =
                 Reflection.BindingFlags.Instance Or
                 Reflection.BindingFlags.NonPublic
            Dim MethodYouWant As System.Reflection.MethodInfo = netcoreMethodObject.GetMethod("AddWithoutValidate", met)

            hwrequest.Headers("Authorization") = "Bearer " & Config.AccessToken

            Dim stream As System.IO.Stream = hwrequest.GetRequestStream()

            stream.Write(thumbnail1Bytes, 0, thumbnail1Bytes.Length)

            stream.Close()

            Dim hwrequestresponse As WebResponse = hwrequest.GetResponse()
            stream = hwrequestresponse.GetResponseStream()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)

            responseData = sr.ReadToEnd()

            sr.Close()
            stream.Close()

        Catch ex As System.Net.WebException

            If ex.Response IsNot Nothing Then
                If ex.Response.ContentLength <> 0 Then
                    Using errorResponse As System.IO.Stream = ex.Response.GetResponseStream()
                        Using reader As System.IO.StreamReader = New System.IO.StreamReader(errorResponse)
                            responseData = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    responseData = "***ERROR***|" & ex.Message
                End If
            Else
                responseData = "***ERROR***|" & ex.Message
            End If
        End Try

        Return responseData

    End Function

    Private Sub btnBildLoechen_Click(sender As Object, e As EventArgs) Handles btnBildLoechen.Click
        tbxLogo.Text = ""

    End Sub

    ''' <summary>
    ''' Stops a second file dialog from opening while the first one is still shown.
    ''' </summary>
    Dim Busy As Boolean

    ''' <summary>
    ''' A cancelled dialog passes "" to LadeBild, which clears tbxLogo. Cancelling therefore also
    ''' removes the current logo.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BtnZuordnung.Click

        If Busy Then Exit Sub
        Busy = True

        Dim BildName As String = ""

        OpenFileDialog1.InitialDirectory = pp.Path
        OpenFileDialog1.Filter = FilterString
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            BildName = OpenFileDialog1.FileName
        Else
            BildName = ""
        End If

        LadeBild(BildName)
        Busy = False

    End Sub

    ''' <summary>
    ''' Shows the chosen image and stores its path in tbxLogo. A load failure clears the path, shows
    ''' message 46 and sets pp.ErrorBehandelt.
    ''' </summary>
    Private Sub LadeBild(Pic As String)

        Try

            Dim LogoPfad As String = ""

            PictureBox1.Image = Nothing

            If Pic.Trim.Length > 0 Then
                LogoPfad = Pic
                ' For a path that does not exist, the preview is already cleared above but tbxLogo
                ' keeps its old text.
                If IO.File.Exists(LogoPfad) Then
                    Dim vImage As Image
                    Dim vMyFile As New IO.StreamReader(LogoPfad)
                    Try
                        ' A stream-loaded Image needs its stream for as long as it lives. Copying
                        ' it into a new Bitmap lets the reader close at once and leaves the file
                        ' unlocked.
                        Using vSource As Image = Image.FromStream(vMyFile.BaseStream)
                            vImage = New Bitmap(vSource)
                        End Using
                    Finally
                        vMyFile.Close()
                    End Try
                    vMyFile = Nothing
                    PictureBox1.Image = vImage

                    tbxLogo.Text = Pic
                End If
            Else
                tbxLogo.Text = ""
            End If

        Catch ex As Exception
            tbxLogo.Text = ""
            Mel.Message(46)
            pp.ErrorBehandelt = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request body, for example
    ''' {"id":"A1","name":"Shop","internalName":"Shop","mobility":"fixed","address":{...},"latitude":48.1,...}.
    ''' The id is written only for an existing location, and the name goes into both name fields.
    ''' Text in the coordinate fields that cannot be converted makes CType throw.
    ''' </summary>
    Public Function JSONLocation() As String

        Dim stringwriter As New StringWriter

        Using jsonWriter As JsonWriter = New JsonTextWriter(stringwriter)

            jsonWriter.WriteStartObject()

            'ID
            If Not tbxID.Text = "" Then
                jsonWriter.WritePropertyName("id")
                jsonWriter.WriteValue(tbxID.Text)
            End If

            jsonWriter.WritePropertyName("name")
            jsonWriter.WriteValue(tbxName.Text)

            jsonWriter.WritePropertyName("internalName")
            jsonWriter.WriteValue(tbxName.Text)

            jsonWriter.WritePropertyName("mobility")
            ' Index 0 means "fixed" and any other index means "mobile". LadeAlleLocation maps back
            ' the same way ("mobile" becomes 1, anything else 0), so the value survives a save and
            ' a reload.
            If cbxMobil.SelectedIndex = 0 Then
                jsonWriter.WriteValue("fixed")
            Else
                jsonWriter.WriteValue("mobile")
            End If

            'Adresse
            jsonWriter.WritePropertyName("address")
            jsonWriter.WriteStartObject()

            jsonWriter.WritePropertyName("line1")
            jsonWriter.WriteValue(tbxStrasse1.Text)

            jsonWriter.WritePropertyName("city")
            jsonWriter.WriteValue(tbxOrt.Text)

            jsonWriter.WritePropertyName("postalCode")
            jsonWriter.WriteValue(tbxPlz.Text)

            jsonWriter.WritePropertyName("country")
            jsonWriter.WriteValue(tbxLand.Text)

            jsonWriter.WriteEndObject()

            jsonWriter.WritePropertyName("phoneNumber")
            jsonWriter.WriteValue(tbxTelefon.Text)

            jsonWriter.WritePropertyName("latitude")
            ' Speichern has already made both coordinate fields numeric, so these casts get
            ' parseable text. The writer emits the Double with a point whatever the culture. A
            ' Double keeps about fifteen significant digits, so 11,5753822 is sent as
            ' 11.5753822.
            jsonWriter.WriteValue(CType(tbxLatitude.Text, Double))

            jsonWriter.WritePropertyName("longitude")
            ' Same conversion as for latitude; Speichern has made this field numeric too.
            jsonWriter.WriteValue(CType(tbxLongitude.Text, Double))

            jsonWriter.WritePropertyName("displayMessage")
            jsonWriter.WriteValue(tbxInfotext.Text)

            'tabType
            jsonWriter.WritePropertyName("tabType")
            ' tabType and availability are always sent as these fixed values, whatever the server
            ' returned on load.
            jsonWriter.WriteValue("standard")

            'availability
            jsonWriter.WritePropertyName("availability")
            jsonWriter.WriteValue("open")

            jsonWriter.WriteEndObject()

        End Using

        Return stringwriter.ToString

    End Function

    ''' <summary>
    ''' Prepares the form for a new location. An empty id makes Speichern create a location. The box
    ''' starts checked when no location is stored, so the first one saved becomes the stored
    ''' location.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        cbxLocation.Text = ""
        TabControl1.Enabled = True
        tbxID.Text = ""
        tbxName.Text = ""
        cbxMobil.SelectedIndex = 0
        tbxStrasse1.Text = ""
        tbxPlz.Text = ""
        tbxOrt.Text = ""
        tbxLand.Text = ""
        tbxLatitude.Text = ""
        tbxLongitude.Text = ""
        tbxInfotext.Text = ""
        tbxLogo.Text = ""
        tbxTelefon.Text = ""

        If Config.LocationID = "" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Clears the cache and the combo box first, so an error response leaves both empty.
    ''' JavaScriptSerializer turns JSON objects into Dictionary(Of String, Object) and arrays into
    ''' ArrayList, which the casts below rely on. Keys are compared in upper case, and only the
    ''' "locations" array is read.
    ''' </summary>
    Friend Sub LadeAlleLocation()
        iListOfLocation.Clear()
        cbxLocation.Items.Clear()
        Dim uri As Uri
        If Config.Live Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations")
        End If
        'Location vom PayPal-Server laden

        Dim Gen As New clsGenerate
        Dim resp As String = SendRequestLocations(uri, "application/json", "GET")

        If resp.IndexOf("***ERROR***") > -1 Then
            Dim antw() As String = resp.Split(CType("|", Char()))
            Mel.Message(antw(1))
            Exit Sub
        End If

        ' Parse JSON into .NET data types
        Dim serializer As New Script.Serialization.JavaScriptSerializer()

        ' Runs outside the Try below, so a body that is not valid JSON throws to the caller.
        Dim Dict As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(resp)

        ' An exception while reading drops the location being read and all later ones and shows
        ' the exception message. Locations already added are still listed.
        Try
            'Daten einlesen
            For Each Dic As KeyValuePair(Of String, Object) In Dict
                If Dic.Key.ToUpper = "LOCATIONS" Then
                    Dim DataList1 As ArrayList = CType(Dic.Value, ArrayList)
                    For Each DataList2 As Dictionary(Of String, Object) In DataList1
                        Dim ListofLocation As New clsLocation
                        For Each Location As KeyValuePair(Of String, Object) In DataList2
                            Dim AdresseTemp As String = ""
                            With ListofLocation
                                Select Case Location.Key.ToUpper
                                    Case "ADDRESS"
                                        Dim DataList3 As Dictionary(Of String, Object) = CType(Location.Value, Dictionary(Of String, Object))
                                        For Each Adresse As KeyValuePair(Of String, Object) In DataList3
                                            Select Case Adresse.Key.ToUpper
                                                Case "LINE1"
                                                    ListofLocation.Strasse1 = Adresse.Value.ToString
                                                Case "CITY"
                                                    ListofLocation.Ort = Adresse.Value.ToString
                                                Case "COUNTRY"
                                                    ListofLocation.Land = Adresse.Value.ToString
                                                Case "POSTALCODE"
                                                    ListofLocation.PLZ = Adresse.Value.ToString
                                            End Select

                                        Next
                                    Case "NAME"
                                        .LocationName = Location.Value.ToString
                                    Case "ID"
                                        .ID = Location.Value.ToString
                                    Case "AVAILABILITY"
                                        .Available = Location.Value.ToString
                                    Case "MOBILITY"
                                        Dim fixmobil As String = Location.Value.ToString
                                        ' Only the exact lowercase text "mobile" gives 1; any
                                        ' other value, including "Mobile", gives 0.
                                        If fixmobil = "mobile" Then
                                            .Mobil = 1
                                        Else
                                            .Mobil = 0
                                        End If
                                    ' ToString on the deserialized number uses the current
                                    ' culture, so with a comma culture the field shows "48,137".
                                    ' Speichern's point-to-separator step leaves that text
                                    ' unchanged.
                                    Case "LATITUDE"
                                        .Latitude = Location.Value.ToString
                                    Case "LONGITUDE"
                                        .Longitude = Location.Value.ToString
                                    Case "PHONENUMBER"
                                        .Telefon = Location.Value.ToString
                                    Case "DISPLAYMESSAGE"
                                        .Infotext = Location.Value.ToString
                                End Select
                            End With
                        Next
                        ' An entry is cached even when the server sent no id for it, and keys not
                        ' listed above are ignored.
                        iListOfLocation.Add(ListofLocation)
                    Next
                End If
            Next
        Catch ex As Exception
            Mel.Message(ex.Message)
        End Try

        ' Every combo entry is "Name | ID". Other methods split on "|" and trim element 1 to get
        ' the id back, which fails for a name that contains "|".
        For Each Location As clsLocation In iListOfLocation
            cbxLocation.Items.Add(Location.LocationName & " | " & Location.ID)
        Next

    End Sub

    ''' <summary>
    ''' Same request-and-error handling as SendRequestDeleteLocation. Used here for the GET of all
    ''' locations.
    ''' </summary>
    Friend Function SendRequestLocations(ByVal uri As Uri, ByVal contentType As String,
                                         ByVal method As String) As String

        Dim responseData As String = ""

        Try
            Dim hwrequest As WebRequest = WebRequest.Create(uri)
            hwrequest.ContentType = contentType
            hwrequest.Method = method
            hwrequest.Proxy = Nothing

            Dim netcoreMethodObject = hwrequest.GetType()
            Dim met As Reflection.BindingFlags =
                 Reflection.BindingFlags.Instance Or
                 Reflection.BindingFlags.NonPublic
            Dim MethodYouWant As System.Reflection.MethodInfo = netcoreMethodObject.GetMethod("AddWithoutValidate", met)

            hwrequest.Headers("Authorization") = "Bearer " & Config.AccessToken

            Dim hwrequestresponse As WebResponse = hwrequest.GetResponse()
            Dim stream As System.IO.Stream = hwrequestresponse.GetResponseStream()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)

            responseData = sr.ReadToEnd()

            sr.Close()
            stream.Close()

        Catch ex As System.Net.WebException

            If ex.Response IsNot Nothing Then
                If ex.Response.ContentLength <> 0 Then
                    Using errorResponse As System.IO.Stream = ex.Response.GetResponseStream()
                        Using reader As System.IO.StreamReader = New System.IO.StreamReader(errorResponse)
                            responseData = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    responseData = "***ERROR***|" & ex.Message
                End If
            Else
                responseData = "***ERROR***|" & ex.Message
            End If
        End Try

        Return responseData

    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Laden()

    End Sub

    ''' <summary>
    ''' Reloads everything and shows the first location. Setting SelectedIndex also raises
    ''' SelectedIndexChanged, which fills the same fields from the cache. The With block uses
    ''' element 0 because LadeAlleLocation fills the cache and the combo box in the same order. The
    ''' logo field is not set from the cache.
    ''' </summary>
    Private Sub Laden()
        Cursor.Current = Cursors.WaitCursor
        LadeAlleLocation()
        If cbxLocation.Items.Count > 0 Then
            cbxLocation.SelectedIndex = 0
            With iListOfLocation(0)
                tbxID.Text = .ID
                tbxName.Text = .LocationName
                cbxMobil.SelectedIndex = .Mobil
                tbxStrasse1.Text = .Strasse1
                tbxPlz.Text = .PLZ
                tbxOrt.Text = .Ort
                tbxLand.Text = .Land
                tbxLatitude.Text = .Latitude
                tbxLongitude.Text = .Longitude
                tbxInfotext.Text = .Infotext
                tbxTelefon.Text = .Telefon
            End With
            TabControl1.Enabled = True

        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cbxLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxLocation.SelectedIndexChanged

        Dim toCBx As String = cbxLocation.Text

        ' Expects text of the form "Name | ID"; the ID is the trimmed second part. Every cached
        ' location with that ID is applied, and CheckBox1 shows whether it is the stored till
        ' location. A text without an ID (Mono raises the event with "" when the selected entry is
        ' removed) is left alone.
        Dim arr() As String = toCBx.Split(CType("|", Char()))
        If arr.Length < 2 Then Exit Sub

        ' The loop does not stop at a match, so with duplicate ids the last matching entry decides
        ' what the form shows.
        For Each Location As clsLocation In iListOfLocation
            If arr(1).Trim = Location.ID Then
                With Location
                    tbxID.Text = .ID
                    tbxName.Text = .LocationName
                    cbxMobil.SelectedIndex = .Mobil
                    tbxStrasse1.Text = .Strasse1
                    tbxPlz.Text = .PLZ
                    tbxOrt.Text = .Ort
                    tbxLand.Text = .Land
                    tbxLatitude.Text = .Latitude
                    tbxLongitude.Text = .Longitude
                    tbxInfotext.Text = .Infotext
                    tbxTelefon.Text = .Telefon
                    If tbxID.Text = Config.LocationID Then
                        CheckBox1.Checked = True
                    Else
                        CheckBox1.Checked = False
                    End If
                End With
            End If
        Next
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Loeschen()
    End Sub

    ''' <summary>
    ''' Deleting needs a saved id. If Mel.Message(220) returns 2, nothing is sent. After a
    ''' successful DELETE the first matching cache entry and combo entry are removed, and a stored
    ''' id equal to this one is cleared and saved.
    ''' </summary>
    Private Sub Loeschen()
        Cursor.Current = Cursors.WaitCursor
        If tbxID.Text = "" Then Exit Sub
        If Mel.Message(220) = 2 Then Exit Sub
        'Loeschen
        Dim uri As Uri
        If Config.Live Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations/" & tbxID.Text)
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations/" & tbxID.Text)
        End If

        'Location vom PayPal-Server löschen

        Dim resp As String = SendRequestDeleteLocation(uri, "application/json", "DELETE")

        If resp.IndexOf("***ERROR***") > -1 Then
            Dim antw() As String = resp.Split(CType("|", Char()))
            Mel.Message(antw(1))
            Exit Sub
        End If

        'Aus Location Liste löschen
        For Each Location As clsLocation In iListOfLocation
            If Location.ID = tbxID.Text Then
                ' Exit For comes straight after Remove, so the enumeration does not continue over
                ' the changed list; the same holds for the combo loop below.
                iListOfLocation.Remove(Location)
                Exit For
            End If
        Next

        For Each item As String In cbxLocation.Items
            Dim arr() As String = item.Split(CType("|", Char()))
            If arr(1).Trim = tbxID.Text Then
                cbxLocation.Items.Remove(item)
                Exit For
            End If
        Next

        If Config.LocationID = tbxID.Text Then
            Config.LocationID = ""
            Config.Speichern()
        End If

        ' With no entries left the form is emptied. Otherwise selecting index 0 fills the form
        ' through SelectedIndexChanged.
        If cbxLocation.Items.Count = 0 Then
            tbxID.Text = ""
            tbxName.Text = ""
            cbxMobil.SelectedIndex = 0
            tbxStrasse1.Text = ""
            tbxPlz.Text = ""
            tbxOrt.Text = ""
            tbxLand.Text = ""
            tbxLatitude.Text = ""
            tbxLongitude.Text = ""
            tbxInfotext.Text = ""
            tbxLogo.Text = ""
            tbxTelefon.Text = ""
        Else
            cbxLocation.SelectedIndex = 0
        End If

        Cursor.Current = Cursors.Default


    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Coordinates are kept as text exactly as they appear in the geocoder's XML.
    ''' </summary>
    Public Structure Geocode
        Public Longitude As String
        Public Latitude As String
    End Structure

    ''' <summary>
    ''' An empty address returns a Geocode whose fields are Nothing. The address is escaped and each
    ''' delimiter becomes "+,", so "Hauptstr 1,80331,Ort" is appended to the base URL as
    ''' "+Hauptstr%201+,80331+,Ort&amp;sensor=true".
    ''' </summary>
    Public Function GeocodeAdress(adrString As String,
                                  Optional ByVal delim As String = ",") As Geocode
        'wie benutzen das Addressfeld not nicht für Longitude und latitude, 
        'sondern benötigen die adresse als String für Google Geocoder

        Dim geocodeURL As String = Me.GeocodeXMLAddress
        ' The request is read with DTD processing prohibited, so a response that contains a
        ' DOCTYPE throws instead of being processed.
        Dim xmlDoc As XDocument
        Dim Result As Geocode

        If adrString = "" Then
            Exit Function
        End If

        geocodeURL &= "+" & Replace(Uri.EscapeDataString(adrString), Uri.EscapeDataString(delim), "+,") & Me.gcadrAdd
        Dim settings As New Xml.XmlReaderSettings()
        settings.DtdProcessing = Xml.DtdProcessing.Prohibit
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(geocodeURL, settings)
            xmlDoc = XDocument.Load(reader)
        End Using

        Result = New Geocode
        ' Takes the first "location" element; latitude is the value of its first descendant and
        ' longitude that of its last. For <location><lat>48.1</lat><lng>11.5</lng></location> this
        ' gives "48.1" and "11.5", so the order lat before lng matters. If the response has no
        ' location element, First throws InvalidOperationException.
        Dim vRec = (From loc In xmlDoc.Descendants("location")).First
        Result.Latitude = (From res In vRec.Descendants).First.Value
        Result.Longitude = (From res In vRec.Descendants).Last.Value
        Return Result

    End Function

    ''' <summary>
    ''' Geocodes street, postal code and city joined by commas; the country is not included. Any
    ''' exception, such as a network error or a response with no location, shows message 222 and
    ''' leaves the coordinates as they were.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Cursor.Current = Cursors.WaitCursor

        If tbxOrt.Text = "" Or
           tbxStrasse1.Text = "" Or
           tbxPlz.Text = "" Then
            Mel.Message(221)
            Exit Sub
        End If


        Dim Coordinates As Geocode

        Try
            Coordinates = GeocodeAdress(tbxStrasse1.Text & "," & tbxPlz.Text & "," & tbxOrt.Text, ",")

            ' The geocoder's values use a point as separator. Speichern converts that point to the
            ' current culture's separator before it checks the numbers.
            tbxLatitude.Text = Coordinates.Latitude
            tbxLongitude.Text = Coordinates.Longitude
        Catch
            Mel.Message(222)
        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Second button for saving; it runs the same Speichern as btnSpeichern.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Speichern()
    End Sub

    ''' <summary>
    ''' Second button for deleting; it runs the same Loeschen as Button3.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Loeschen()

    End Sub

    ''' <summary>
    ''' Loads the server's locations when the form opens, so the combo box is filled before the user
    ''' can act.
    ''' </summary>
    Private Sub FrmLocation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Laden()

    End Sub
End Class
