' Builds a letter salutation from a salutation key and name parts, using the Anrede table to
' decide which parts appear and which opening text comes first. The parameterless constructor
' loads that table once per instance. BildeBriefAnrede asks LadeParameter for the flags of the
' current key, which reloads them only when the key has changed, and then joins the enabled,
' non-empty parts with single spaces.
Imports System.Text

Friend Class ClsBriefAnrede

    ''' <summary>
    ''' Anrede table keyed on its first column so that Rows.Find can look up a salutation.
    ''' </summary>
    Private Dt As DataTable

    ''' <summary>
    ''' Key whose flags are currently loaded, used to skip repeated lookups.
    ''' </summary>
    Private mGeladeneAnrede As String
    Private AnredeTabelleGeladen As Boolean

    Private mAnrede As String = ""
    Private mTitel As String = ""
    Private mVorname As String = ""
    Private mName1 As String = ""
    Private mName2 As String = ""

    Private mBriefAnrede As String = ""
    Private mpBrieftext As String = ""
    Private mpAnrede As Boolean = False
    Private mpTitel As Boolean = False
    Private mpVorname As Boolean = False
    Private mpName1 As Boolean = False
    Private mpName2 As Boolean = False

    ''' <summary>
    ''' This constructor loads the table through New() before the salutation is built.
    ''' </summary>
    Friend Sub New(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String)
        Me.New()
        mAnrede = Anrede
        mTitel = Titel
        mVorname = Vorname
        mName1 = Familienname
        mName2 = NamensZusatz
        BildeBriefAnrede()
    End Sub

    Friend Sub New()

        mAnrede = ""
        mGeladeneAnrede = ""
        AnredeTabelleGeladen = False

        If AnredeTabelleGeladen = False Then
            Dt = pp.ConDB.TableRead("Anreden", "SELECT Anrede, gvAnrede, gvTitel, gvVorname, gvName1, gvName2, BriefText FROM Anrede;", False)
            If Dt.Rows.Count > 0 Then
                ' The key is set only when rows exist; with an empty table the flag stays False,
                ' LadeParameter never loads, and every salutation reduces to an empty string.
                Dt.PrimaryKey = New DataColumn() {Dt.Columns(0)}
                AnredeTabelleGeladen = True
            End If
        End If

    End Sub

    Friend Function GetBriefanrede(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String) As String
        mAnrede = Anrede
        mTitel = Titel
        mVorname = Vorname
        mName1 = Familienname
        mName2 = NamensZusatz
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function

    Friend Function GetBriefanrede() As String
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function

    Private Sub BildeBriefAnrede()

        ' With an empty key nothing is rebuilt, so mBriefAnrede keeps the previous result, which
        ' starts empty.
        If mAnrede = "" Then Exit Sub
        Dim sb As New StringBuilder(100)

        LadeParameter()
        sb.Append(mpBrieftext)
        sb.Append(" ")
        If mpAnrede And mAnrede <> "" Then
            sb.Append(mAnrede)
            sb.Append(" ")
        End If
        If mpTitel And mTitel <> "" Then
            sb.Append(mTitel)
            sb.Append(" ")
        End If
        If mpVorname And mVorname <> "" Then
            sb.Append(mVorname)
            sb.Append(" ")
        End If
        If mpName1 And mName1 <> "" Then
            sb.Append(mName1)
            sb.Append(" ")
        End If
        If mpName2 And mName2 <> "" Then
            sb.Append(mName2)
        End If

        ' Example: BriefText T with the Anrede and Name1 flags set, Anrede A and Name1 N give "T A
        ' N"; trimming removes trailing spaces and the leading space left by an empty BriefText.
        mBriefAnrede = Trim(sb.ToString)

    End Sub

    Private Sub LadeParameter()

        If mAnrede <> mGeladeneAnrede And AnredeTabelleGeladen Then

            mpBrieftext = ""
            mpAnrede = False
            mpTitel = False
            mpVorname = False
            mpName1 = False
            mpName2 = False

            ' A key not in the table leaves all flags False and the text empty, yet is still
            ' recorded as loaded, so the result stays empty until the key changes.
            Dim dr As DataRow = Dt.Rows.Find(mAnrede)
            If Not (dr Is Nothing) Then
                With pp.ConDB
                    mpAnrede = .GetBool(1, dr)
                    mpTitel = .GetBool(2, dr)
                    mpVorname = .GetBool(3, dr)
                    mpName1 = .GetBool(4, dr)
                    mpName2 = .GetBool(5, dr)
                    mpBrieftext = .GetString(6, dr).Trim
                End With
            End If
            mGeladeneAnrede = mAnrede
        End If

    End Sub

End Class
