Imports System.Data.SqlClient


Partial Friend Class frmBLP
	Inherits System.Windows.Forms.Form


	' hier beginen die Konfigurationseinstellungen
	Dim cfgTagVor As Integer = 2
	Dim cfgBreite As Integer = 6
	Dim cgfPfeile As Integer = 1
	Dim cgfMitBesteller As Boolean = True
	Dim cfgDoppelAnzeigen As Boolean = False
	Dim cfgWartezimmer As Boolean = False
	Dim cfgHalbtag As Boolean = False
	Dim cfgVollBild As Boolean = False
	Dim cfgZimSort As Integer = 0
	Dim cfgFeiertag As Boolean = True

	''' <summary>
	''' New Color equals Color.Empty, so each colour here reports IsEmpty until the configuration
	''' assigns it.
	''' </summary>
	Dim cfgHeuteColor As Color = New Color
	Dim cfgDatumColor As Color = New Color
	''' <summary>
	''' Fonts start as Nothing, so they must be assigned before any text is drawn with them.
	''' </summary>
	Dim cfgDatumFont As Font
	Dim cfgDatumFontColor As Color = New Color
	Dim cfgWoEndColor As Color = New Color
	Dim cfgWoEndFontColor As Color = New Color
	Dim cfgWoEndFont As Font
	Dim cfgResColor As Color = New Color
	Dim cfgInHausColor As Color = New Color
	Dim cfgAbgereistColor As Color = New Color
	Dim cfgNoShowColor As Color = New Color
	Dim cfgOptionColor As Color = New Color
	Dim cfgMatrixBackColor As Color = New Color

	Dim cfgFontResColor As Color = New Color
	Dim cfgFontInHausColor As Color = New Color
	Dim cfgFontAbgereistColor As Color = New Color
	Dim cfgFontNoShowColor As Color = New Color
	Dim cfgFontOptionColor As Color = New Color


	Dim cfgZimmerFont As Font
	''' <summary>
	''' Without an initializer these colours also start as Color.Empty, the same as those above.
	''' </summary>
	Dim cfgZimmerFontColor As Color
	' Farbe für die Zimmer
	Dim cfgZimmerBackColor As Color

	Dim cfgZimmerSchutzigColor As Color
	Dim cfgZimmerDopFont As Font
	Dim cfgZimmerDopFontColor As Color

	Dim cfgHintergrundZimmer As String
	Dim cfgHintergrundRaster As String

	Dim mFocusPosX As Integer = 0
	Dim mFocusPosY As Integer = 0
	Dim FirstRoomInRaster As Integer = 0 ' wird bei rows.count aufgebaut
	Dim zPosY As Integer

	Dim mNeuZeichnenInArbeit As Boolean = True
	Dim mSortierrichtung As Boolean

	Dim mAnzEreinisse As Integer = 0
	' Ereignisspeicher (kein richtiger Speicher, sondern staic Klasse
	Dim mAnzRooms As Integer = 0
	'Zimmeranzahl (kein richtiger Speicher, sondern staic Klasse

	Dim SchriftGroesseBestimmt As Boolean = False
	Dim SofortRaus As Boolean = False
	Dim MerkmalAnzeige As Boolean = True
	'Toolbox
	Dim LastMouseButton As MouseButtons
	' welcher Gast wird ind der ginfo angezeigt
	Dim GastInfoFensterAktiv As Boolean
	'Die ginfo ist aktiv
	Dim ToolboxAktiv As ToolBoxArten = ToolBoxArten.Keine
	'Welches Toolboxtolle ist gerade Aktiv
	''' <summary>
	''' This starts as an empty string, while the two fields above start as Nothing. VB's = treats
	''' Nothing and "" as equal, but calling a String member on the two Nothing fields throws.
	''' </summary>
	Dim MarkierteResNr As String = ""

	Dim AllChin As Boolean = False
	Dim KeineGastmarkierung As Boolean = False

	Dim bmZimTag As Bitmap
	Dim bmZimmer As Bitmap
	Dim grZimmer As Graphics
	Dim bmDatum As Bitmap
	Dim grDatum As Graphics
	Dim bmFreieZimmer As Bitmap
	Dim grFreieZimmer As Graphics
	Dim bmEvent As Bitmap
	Dim grEvent As Graphics


	Dim BackImage0 As Image = Nothing
	Dim BackImage1 As Image = Nothing


	' erzeugen der Views für die DATEN
	Dim DQ As New ZimmerspiegelDatenQuelle
	''' <summary>
	''' These lists are Nothing until they are loaded, so a For Each over them before that throws.
	''' </summary>
	Dim dtZim As List(Of clsZimmer)
	Dim dtGast As List(Of ClsGäste)
	Dim dtMatrix As List(Of clsMatrix)
	Dim dtEvents As List(Of ClsEreignis)

	'Rubberbox
	Dim rubbervisible As Boolean
	Dim rubberpos As Point
	Dim rubbertimer As Boolean
	Dim rubberboxAktiv As Boolean

	'Objekt Fenster, welche die Toolbox dirstellt

	Dim FTag As ClsFeiertag = New ClsFeiertag
	Dim cKAT As New ClsReservKategorieTest
	Dim RechteMausTaste As Boolean
	Dim MittlereMausTaste As Boolean

	Dim RettAnzZimmerImRaster As Integer = 0

	Dim mLayoutChange As Boolean
	''' <summary>
	''' VB array bounds are upper bounds, so MxCell(0, 0) makes one cell rather than none, and the
	''' field is never Nothing before the grid is sized.
	''' </summary>
	Dim arMatrix(,) As MxCell = New MxCell(0, 0) {} 'Muss mit 0, 0 dimensioniert werden; Darf erst gefühlt werden, wenn die ROws Count bekannt ist
	''' <summary>
	''' Like arMatrix, this starts with a single element at index 0, not as Nothing.
	''' </summary>
	Dim arMxHelp() As MxCell = New MxCell(0) {}

	' Diese Listen dienen der schnelleren Ermittlung von Row Nummern über Name und Nummer
	Dim arZimmerImRaster() As String

	' als RahmenParameter für die gruppentafel wird die maske festgehlaten

	''' <summary>
	''' The bound 76 is inclusive, so this holds 77 strings, indexed 0 to 76.
	''' </summary>
	Dim MelTxt(76) As String

	'Wichtig für den Windows Form-Designer.
	Private components As System.ComponentModel.IContainer

	Friend Sub New()
		mNeuZeichnenInArbeit = True
		InitializeComponent()
	End Sub

	''' <summary>
	''' Only the designer container is released here, and only when disposing is True. On the
	''' finalizer path, managed objects may already be finalized and must not be touched.
	''' MyBase.Dispose runs last, after this form's own cleanup.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub



End Class
