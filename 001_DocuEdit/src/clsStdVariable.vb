' Holds the description of one standard variable: its identifier, display text, group, and the
' document type and zone it is tied to or prefers, with drDocumentenTypen.Keine and
' drZonenTypen.Keine as the defaults meaning no restriction. Apart from StringLen, the properties
' only read and write their fields.
Option Strict On
Option Explicit On 
Imports DocuEdit.ReportEditor
Public Class clsStdVariable
    Private mKennung As String = ""
    Private mText As String = ""
    Private mGruppe As String = ""
    Private mDokumentExklusiv As drDocumentenTypen = drDocumentenTypen.Keine
    Private mZoneExklusiv As Boolean = False
    Private mZonePrefers As drZonenTypen = drZonenTypen.Keine
    Private mSummieren As Boolean = False

    Friend Property DokumentExklusiv() As drDocumentenTypen
        Get
            Return mDokumentExklusiv
        End Get
        Set(ByVal Value As drDocumentenTypen)
            mDokumentExklusiv = Value
        End Set
    End Property

    Friend Property Kennung() As String
        Get
            Return mKennung
        End Get
        Set(ByVal value As String)
            mKennung = value
        End Set
    End Property
    Friend Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
    Friend Property Gruppe() As String
        Get
            Return mGruppe
        End Get
        Set(ByVal value As String)
            mGruppe = value
        End Set
    End Property
    Friend Property ZoneExklusiv() As Boolean
        Get
            Return mZoneExklusiv
        End Get
        Set(ByVal value As Boolean)
            mZoneExklusiv = value
        End Set
    End Property
    Friend Property ZonePrefers() As drZonenTypen
        Get
            Return mZonePrefers
        End Get
        Set(ByVal value As drZonenTypen)
            mZonePrefers = value
        End Set
    End Property
    ''' <summary>
    ''' Length of the display text; mText starts as "", so this is 0 until Text is set.
    ''' </summary>
    Friend ReadOnly Property StringLen() As Integer
        Get
            Return mText.Length
        End Get
    End Property
End Class
