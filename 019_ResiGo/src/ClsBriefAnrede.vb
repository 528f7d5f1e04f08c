' Builds a German letter salutation from a salutation key, title, first name, surname and name
' suffix. Construction loads the Anrede table once per instance, keyed by its first column. Each
' row says which name parts follow that key and which opening text goes in front. The name parts
' stay in fields between calls, so the parameterless GetBriefanrede rebuilds from the last values.
' The row flags are cached per key, so repeated calls with the same key skip the lookup.
Imports System.Text

Friend Class ClsBriefAnrede
    Private Dt As DataTable
    ''' <summary>
    ''' Key whose row flags and text are held in the mp fields; LadeParameter compares against it to
    ''' skip a repeated lookup.
    ''' </summary>
    Private mGeladeneAnrede As String
    ''' <summary>
    ''' Set only when the table has at least one row; LadeParameter relies on it because Rows.Find
    ''' needs the primary key that is set in the same step.
    ''' </summary>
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
    Friend Sub New(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String)
        ' Runs the parameterless constructor first so the table is loaded before BildeBriefAnrede
        ' looks up the key.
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
        If Not AnredeTabelleGeladen Then
            ' The column order here fixes the indexes read in LadeParameter: 0 is the key, 1 to 5
            ' the part flags, 6 the opening text.
            Dt = Con.TableRead("Anreden", "SELECT Anrede, gvAnrede, gvTitel, gvVorname, gvName1, gvName2, BriefText FROM Anrede;", False)
            If Dt.Rows.Count > 0 Then
                Dt.PrimaryKey = New DataColumn() {Dt.Columns(0)}
                AnredeTabelleGeladen = True
            End If
        End If
    End Sub

    Friend Function GetBriefanrede(Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String) As String
        mAnrede = Anrede
        mTitel = Titel
        mVorname = Vorname
        mName1 = Familienname
        mName2 = NamensZusatz
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function
    ''' <summary>
    ''' Reuses the name parts from the last constructor or GetBriefanrede call.
    ''' </summary>
    Friend Function GetBriefanrede() As String
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function
    ''' <summary>
    ''' An empty Anrede gives an empty salutation. With BriefText "Sehr geehrter",
    ''' the Anrede and Name1 flags set, Anrede "Herr" and Name1 "Beispiel", the result is "Sehr
    ''' geehrter Herr Beispiel".
    ''' </summary>
    Private Sub BildeBriefAnrede()
        If mAnrede <> "" Then
            Dim DasErgebnis As New StringBuilder(100)
            LadeParameter()
            ' The space after the opening text and each trailing space are removed by the Trim
            ' below, so a missing part leaves no double or trailing blank.
            DasErgebnis.Append(mpBrieftext)
            DasErgebnis.Append(" ")
            If mpAnrede And mAnrede <> "" Then
                DasErgebnis.Append(mAnrede)
                DasErgebnis.Append(" ")
            End If
            If mpTitel And mTitel <> "" Then
                DasErgebnis.Append(mTitel)
                DasErgebnis.Append(" ")
            End If
            If mpVorname And mVorname <> "" Then
                DasErgebnis.Append(mVorname)
                DasErgebnis.Append(" ")
            End If
            If mpName1 And mName1 <> "" Then
                DasErgebnis.Append(mName1)
                DasErgebnis.Append(" ")
            End If
            ' Titel "Dr." with its flag set turns the summary example into "Sehr geehrter Herr Dr.
            ' Beispiel".
            If mpName2 And mName2 <> "" Then
                DasErgebnis.Append(mName2)
            End If
            mBriefAnrede = Trim(DasErgebnis.ToString)
        Else
            mBriefAnrede = ""
        End If
    End Sub
    ''' <summary>
    ''' On an unknown key all flags are false and the text is empty, so the result is "" after the
    ''' Trim; the key is still remembered, so the failed lookup is not repeated.
    ''' </summary>
    Private Sub LadeParameter()
        Dim drr As DataRow
        If mAnrede <> mGeladeneAnrede And AnredeTabelleGeladen Then
            mpBrieftext = ""
            mpAnrede = False
            mpTitel = False
            mpVorname = False
            mpName1 = False
            mpName2 = False
            drr = Dt.Rows.Find(New Object() {mAnrede})
            If drr IsNot Nothing Then
                With Fl
                    mpAnrede = .GetBool(1, drr)
                    mpTitel = .GetBool(2, drr)
                    mpVorname = .GetBool(3, drr)
                    mpName1 = .GetBool(4, drr)
                    mpName2 = .GetBool(5, drr)
                    mpBrieftext = .GetString(6, drr).Trim
                End With
            End If
            mGeladeneAnrede = mAnrede
        End If
    End Sub
End Class
