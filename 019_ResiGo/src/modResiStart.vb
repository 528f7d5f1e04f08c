' Holds the program's shared state as module-wide fields: database connections, fixed date bounds,
' startup and lock flags, default window size, image lists, configuration helpers and the private
' bookkeeping for version checks and patch downloads. Friend fields are visible throughout the
' assembly.
Option Strict Off
Option Explicit On
Imports Spire.Barcode
Imports Microsoft.Win32
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports Newtonsoft.Json
Imports System.Net.WebClient

Partial Module modResiStart
    'ResiGo
    Friend Lz As clsRechte
    Friend ConSys As ClsConection 'als allere Applikationsdaten
    Friend ConSig As ClsConection ''Applikationsdaten "Signatur"
    Friend Mu As clsMultiling
    Friend iWorkstationID As String = ""
    Friend iSerialNumber As String = ""
    Friend iSignaturStart As Boolean = False
    Friend Bbl_Stm As ClsAlleStammListen
    Friend lay As clsLayout
    Friend Mess As clsResiGoMesserschmitt
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    'TB #4115
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)

    Friend gbl_ProgrmmSperre As Boolean = False
    Friend gbl_ToolbarSperre As Boolean = False
    Friend gbl_AmEndeFragen As Boolean = True
    Friend gbl_ErrorBehandelt As Boolean = False
    ''' <summary>
    ''' Starts at MinDatum. This works because module fields are initialized in declaration order;
    ''' if this line were placed above MinDatum, it would receive the zero Date instead of
    ''' 1900-01-01.
    ''' </summary>
    Friend gbl_LastChange As Date = MinDatum

    Private Frm_Appl As FrmHauptmenu

    Friend gbl_LayoutName As String = "DEFAULT" ' "Resiwahl"

    ''' <summary>
    ''' Together with the width below, the default window size is 1024 by 768 pixels.
    ''' </summary>
    Friend gbl_WindowH As Integer = 768
    Friend gbl_WindowW As Integer = 1024
    Friend gbl_Vollbild As Boolean = True ' Start als Vollbild
    Friend gbl_ApplHight As Integer
    Friend gbl_ApplTop As Integer
    Friend gbl_ApplLeft As Integer

    '04/2017

    Friend Const B1 As String = " "
    Friend Const SEMI As String = ";"

    Friend ImLi As ImageList
    'Image liste für Menü und Symbolleisten erstellen /eindimensional
    Friend Gbl_Li As ImageList

    'Fürs Layout das ini: Öffnen für Layout und lesen der zugehörigen Grösse aus ini
    Friend Const mConfigurationsDatei As String = "Resi.cfg" 'TB 4689

    ''' <summary>
    ''' These objects are created when the module is first accessed, so they already exist before
    ''' any caller uses them.
    ''' </summary>
    Friend ini As New clsIniDateien
    Friend verDaten As New clsVDaten.clsVDaten
    Private FensterArray As New ArrayList
    Friend NeuZeichenVerlangt As Boolean = False
    Friend TagesabschlussAktiv As Boolean = False
    Friend SQLStringSave As String = ""
    Friend AnzahlGelesenerSaetze As Integer = 0

    Friend iNetDriveDatVorhanden As Boolean = False
    Friend gbl_TimerStop As Boolean = False

    Friend gbl_LizenzEndgültigAbgelaufen As Boolean = False
    Private ZurLizenz As Boolean = False

    Friend Helplink As String = ""
    Friend Fragenlink As String = ""


    ''' <summary>
    ''' The patch and update status is Private, so only code of this module, including its other
    ''' partial declarations, can read or change it.
    ''' </summary>
    Private Versionskonflikt As Boolean = False
    Private PatchAusführen As Boolean = False

    Private PatchVersionAufServer As String = ""
    Private AktiveEXEVersionsNummer As String = ""
    Private GespeicherteVersionsNummer As String = ""

    Private IsAutoUpdateErlaubt As Boolean = True
    Private VersionDesHeruntergeladenenPatchs As String = ""
    Private PfadUIndDateinameDowloadOK As String = ""
    Private PfadUndDateinameVersionsText As String = ""
    Private UpdateDownloadOrdner As String = ""
    Private AutoUpdateAktiv As Boolean = False

    ''' <summary>
    ''' The bound 5 gives six slots, with indices 0 through 5.
    ''' </summary>
    Friend tmptexte(5) As String

    Friend gbl_TSE_ConnectionHold As Boolean = False

End Module
