' Provides the data holders for bill summaries, and the persistence of the settings that control
' how bills are output. A ClsBillSumme holds one summary line. ClsBillSummen lists these lines.
' ClsBillDatumSumme and ClsBillTotalSumme each group two such lists, one for groups and one for
' items, under a date, and their collections find a bucket by that date. cParms stores the
' template, the footer and two flags, and writes them whole to a file with BinaryFormatter.
' LoadState reads them back and falls back to defaults whenever reading fails.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization


''' <summary>
''' Holds values only and computes nothing: GPreis is not derived from EPreis and Anzahl here, so
''' the caller must set each of them.
''' </summary>
Class ClsBillSumme
    Private mBezeichnung As String = ""
    Private mZusatztext As String = ""
    Private mGpreis As Decimal = 0
    Private mEpreis As Decimal = 0
    Private mAnzahl As Single = 0
    ''' <summary>
    ''' These keys have no initializer, so they start at 0, as do the two discount fields below.
    ''' </summary>
    Private mMwstKey, mMwstKeyZusatz As Integer
    Private mBuchDatum As String = ""
    Private mRabattProzent As Single
    Private mRabattBetrag As Decimal

    Property RabattBetrag As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(value As Decimal)
            mRabattBetrag = value
        End Set
    End Property

    Property RabattProzent As Single
        Get
            Return mRabattProzent
        End Get
        Set(value As Single)
            mRabattProzent = value
        End Set
    End Property

    Property Buchdatum As String
        Get
            Return mBuchDatum
        End Get
        Set(ByVal value As String)
            mBuchDatum = value
        End Set
    End Property


    Friend Property MwstKyZusatz As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(value As Integer)
            mMwstKeyZusatz = value
        End Set
    End Property
    Friend Property MwstKy As Integer
        Get
            Return mMwstKey
        End Get
        Set(value As Integer)
            mMwstKey = value
        End Set
    End Property
    Friend Property Zusatztext As String
        Get
            Return mZusatztext
        End Get
        Set(value As String)
            mZusatztext = value
        End Set
    End Property
    Friend Property Bezeichnung As String
        Get
            Return mBezeichnung
        End Get
        Set(value As String)
            mBezeichnung = value
        End Set
    End Property
    Friend Property GPreis As Decimal
        Get
            Return mGpreis
        End Get
        Set(value As Decimal)
            mGpreis = value
        End Set
    End Property
    Friend Property EPreis As Decimal
        Get
            Return mEpreis
        End Get
        Set(value As Decimal)
            mEpreis = value
        End Set
    End Property
    Friend Property Anzahl As Single
        Get
            Return mAnzahl
        End Get
        Set(value As Single)
            mAnzahl = value
        End Set
    End Property

End Class
''' <summary>
''' The list order is the insertion order, so the index passed to Item follows the order of AddNew
''' calls.
''' </summary>
Class ClsBillSummen
    Inherits CollectionBase
    ''' <summary>
    ''' Holds the item most recently created by AddNew and serves only as a working reference.
    ''' </summary>
    Private cItem As ClsBillSumme
    Friend Sub New()
        Me.List.Clear()
    End Sub
    ''' <summary>
    ''' Creates and appends the item before returning it, so the caller fills in its properties
    ''' after it is already in the list.
    ''' </summary>
    Friend Function AddNew() As ClsBillSumme
        cItem = New ClsBillSumme
        List.Add(cItem)
        Return cItem
    End Function
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillSumme
        Get
            ' An index outside 0 to Count-1 throws from the underlying list instead of returning
            ' Nothing.
            Return CType(List.Item(index), ClsBillSumme)
        End Get

    End Property
End Class
''' <summary>
''' GetGruppensummen and GetPostenSummen return the live inner collections, so adding through them
''' changes this bucket directly.
''' </summary>
Class ClsBillDatumSumme
    Private mDatum As Date
    Private mGruppenSummen As New ClsBillSummen
    Private mPostenSummen As New ClsBillSummen
    ''' <summary>
    ''' Without an argument, Datum keeps the default Date value until the caller sets it.
    ''' </summary>
    Friend Sub New()
    End Sub
    Friend Sub New(Datum As Date)
        mDatum = Datum
    End Sub

    Friend Property Datum As Date
        Get
            Return mDatum
        End Get
        Set(value As Date)
            mDatum = value
        End Set
    End Property
    Friend Function GetGruppensummen() As ClsBillSummen
        Return mGruppenSummen
    End Function
    Friend Function GetPostenSummen() As ClsBillSummen
        Return mPostenSummen
    End Function

End Class
Class ClsBillDatumSummen : Inherits CollectionBase
    Private cItem As ClsBillDatumSumme
    Friend Sub New()
        Me.List.Clear()
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillDatumSumme
        Get
            Return CType(List.Item(index), ClsBillDatumSumme)
        End Get

    End Property
    ''' <summary>
    ''' Scans in insertion order and returns the first bucket whose Datum is exactly equal, time of
    ''' day included. For example, a bucket stored for 12:00 is not found when searching for
    ''' midnight of the same day. Returns Nothing when there is no match.
    ''' </summary>
    Friend Function GetItem(Datum As Date) As ClsBillDatumSumme
        Dim cSig As ClsBillDatumSumme = Nothing
        For Each cItem In List
            If cItem.Datum = Datum Then
                cSig = cItem
                Exit For
            End If
        Next
        Return cSig
    End Function
    ''' <summary>
    ''' Does not check for an existing date, so a second bucket with the same Datum is stored but
    ''' GetItem never returns it.
    ''' </summary>
    Friend Sub Add(cItem As ClsBillDatumSumme)
        List.Add(cItem)
    End Sub
    ''' <summary>
    ''' Uses the parameterless constructor, so Datum must be set before GetItem can find this
    ''' bucket.
    ''' </summary>
    Friend Function AddNew() As ClsBillDatumSumme
        cItem = New ClsBillDatumSumme
        List.Add(cItem)
        Return cItem
    End Function
End Class
''' <summary>
''' Has the same shape as ClsBillDatumSumme but is a separate type, so the two kinds of bucket are
''' never mixed in one collection.
''' </summary>
Class ClsBillTotalSumme
    Private mDatum As Date
    Private mGruppenSummen As New ClsBillSummen
    Private mPostenSummen As New ClsBillSummen
    Friend Sub New()
    End Sub
    Friend Sub New(Datum As Date)
        mDatum = Datum
    End Sub

    Friend Property Datum As Date
        Get
            Return mDatum
        End Get
        Set(value As Date)
            mDatum = value
        End Set
    End Property
    Friend Function GetGruppensummen() As ClsBillSummen
        Return mGruppenSummen
    End Function
    Friend Function GetPostenSummen() As ClsBillSummen
        Return mPostenSummen
    End Function

End Class
Class ClsBillTotalSummen : Inherits CollectionBase
    Private cItem As ClsBillTotalSumme
    Friend Sub New()
        Me.List.Clear()
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillTotalSumme
        Get
            Return CType(List.Item(index), ClsBillTotalSumme)
        End Get

    End Property
    ''' <summary>
    ''' Uses the same exact-match, first-hit rule as ClsBillDatumSummen.GetItem and returns Nothing
    ''' on a miss.
    ''' </summary>
    Friend Function GetItem(Datum As Date) As ClsBillTotalSumme
        Dim Csig As ClsBillTotalSumme = Nothing
        For Each cItem In List
            If cItem.Datum = Datum Then
                Csig = cItem
                Exit For
            End If
        Next
        Return Csig
    End Function
    Friend Sub Add(cItem As ClsBillTotalSumme)
        List.Add(cItem)
    End Sub
    Friend Function AddNew() As ClsBillTotalSumme
        cItem = New ClsBillTotalSumme
        List.Add(cItem)
        Return cItem
    End Function
End Class
''' <summary>
''' Pairs an integer ID with a VAT rate as plain public fields.
''' </summary>
Class HelpMwSt
    Public ID As Integer = 0
    Public Vat As Single = 0
End Class

<Serializable()> Friend Class cParms

    Private mVorlage As String = ""
    Private mFusstext As String = ""
    Private mGruppe As Boolean = False
    Private mTotal As Boolean = False

    ''' <summary>
    ''' Sets only three fields again. mTotal keeps False from its field initializer.
    ''' </summary>
    Friend Sub New()
        mVorlage = ""
        mFusstext = ""
        mGruppe = False
    End Sub
    Public Property Vorlage() As String
        Get
            Return mVorlage
        End Get
        Set(ByVal Name As String)
            mVorlage = Name
        End Set
    End Property
    Public Property FussText() As String
        Get
            Return mFusstext
        End Get
        Set(ByVal Name As String)
            mFusstext = Name
        End Set
    End Property
    Public Property Gruppe() As Boolean
        Get
            Return mGruppe
        End Get
        Set(ByVal Name As Boolean)
            mGruppe = Name
        End Set
    End Property
    Public Property Total() As Boolean
        Get
            Return mTotal
        End Get
        Set(ByVal Name As Boolean)
            mTotal = Name
        End Set
    End Property
    ''' <summary>
    ''' Object vollständig in Datei schreiben
    ''' </summary>
    Friend Sub SaveState(Dateiname As String)
        ' Writes only when this check returns True. Otherwise Mel.Message is called with 179 and
        ' the file is left untouched.
        If Fl.RemoveWriteProtection(Dateiname) Then
            Dim fs As New FileStream(Dateiname, FileMode.OpenOrCreate)
            Dim Bf As New BinaryFormatter
            ' Serializes the whole object, so all four private fields end up in the file.
            Bf.Serialize(fs, Me)
            fs.Close()
        Else
            Mel.Message(179)
        End If
    End Sub
    ''' <summary>
    ''' Objrct aus Datei laden
    ''' </summary>
    Friend Shared Function LoadState(Dateiname As String) As cParms
        Dim Parms As cParms
        Dim fs As FileStream = Nothing
        Try

            ' A missing file is not an error: the caller gets a cParms with default values.
            If File.Exists(Dateiname) Then
                Parms = New cParms
                Dim bf As New BinaryFormatter
                ' The binder limits which type names the stream may resolve to. See ParmsBinder.
                bf.Binder = New ParmsBinder
                fs = New FileStream(Dateiname, FileMode.Open, FileAccess.Read)
                Parms = bf.Deserialize(fs)
                fs.Close()
            Else
                Parms = New cParms
            End If

        Catch
            ' Any failure, such as a corrupt file, a rejected type or an IO error, sets
            ' gbl_ErrorBehandelt and replaces the result with defaults. LoadState therefore always
            ' returns a cParms object and never Nothing.
            gbl_ErrorBehandelt = True
            If fs IsNot Nothing Then fs.Close()
            Parms = New cParms
        End Try
        Return Parms
    End Function

    ''' <summary>
    ''' Ignores assemblyName and compares only the full type name. That lets a file still load after
    ''' the assembly identity changes, as long as the class name stays the same.
    ''' </summary>
    Private NotInheritable Class ParmsBinder
        Inherits SerializationBinder
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            If typeName = GetType(cParms).FullName Then Return GetType(cParms)
            ' The exception this throws lands in LoadState's Catch block, which turns it into a
            ' default cParms.
            Throw New SerializationException(typeName)
        End Function
    End Class
End Class
