' Builds the salutation line of a letter from a salutation key and a person's name parts. It uses
' a table that says, for each key, which parts to include and which text opens the line. The
' constructor reads the table once per instance. The flags and opening text for the last key are
' cached, so repeated calls with the same key skip the lookup.
Imports System.Text
Imports System.data.OleDb
Friend Class ClsBriefAnrede

    Dim Dt As DataTable
    ''' <summary>
    ''' Key whose flags are currently held in the mp fields; LadeParameter reloads only when mAnrede
    ''' differs from it.
    ''' </summary>
    Dim mGeladeneAnrede As String
    ''' <summary>
    ''' True only when the table has rows. Otherwise no flags are ever loaded, and every non-empty
    ''' key yields an empty result.
    ''' </summary>
    Dim AnredeTabelleGeladen As Boolean
    Dim mAnrede As String = ""
    Dim mTitel As String = ""
    Dim mVorname As String = ""
    Dim mName1 As String = ""
    Dim mName2 As String = ""
    Dim mBriefAnrede As String = ""
    Dim mpBrieftext As String = ""
    Dim mpAnrede As Boolean = False
    Dim mpTitel As Boolean = False
    Dim mpVorname As Boolean = False
    Dim mpName1 As Boolean = False
    Dim mpName2 As Boolean = False

    Friend Sub New(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, _
                ByVal Familienname As String, ByVal NamensZusatz As String)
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
            Dt = StartWEB.pp.ConDB.TableRead("Anreden", "SELECT Anrede, gvAnrede, gvTitel, gvVorname, gvName1, gvName2, BriefText FROM Anrede;", False)
            If Dt.Rows.Count > 0 Then
                ' Rows.Find needs a primary key, so column 0, the salutation key, serves as that
                ' key.
                Dt.PrimaryKey = New DataColumn() {Dt.Columns(0)}
                AnredeTabelleGeladen = True
            End If
        End If
    End Sub

    Friend Function GetBriefanrede(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, _
            ByVal Familienname As String, ByVal NamensZusatz As String) As String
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
        ' With an empty Anrede nothing is built, and the result is an empty string.
        If mAnrede <> "" Then
            Dim sb As New StringBuilder(100)
            ' Example: if a key's row has opening text "Sehr geehrte", the salutation and
            ' family-name flags set and the others clear, then Frau, Dr., Anna and Beispiel give
            ' "Sehr geehrte Frau Beispiel".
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
            ' Trim removes the trailing space, and also the leading one when the opening text is
            ' empty.
            mBriefAnrede = Trim(sb.ToString)
        Else
            mBriefAnrede = ""
        End If
    End Sub

    Private Sub LadeParameter()
        If mAnrede <> mGeladeneAnrede And AnredeTabelleGeladen Then
            mpBrieftext = ""
            mpAnrede = False
            mpTitel = False
            mpVorname = False
            mpName1 = False
            mpName2 = False
            Dim Dr As DataRow
            ' An unknown key leaves all flags cleared and the text empty, so the built line is
            ' empty.
            Dr = Dt.Rows.Find(New Object() {mAnrede})
            If Not Dr Is Nothing Then
                With StartWEB.pp.ConDB
                    mpAnrede = .GetBool(1, Dr)
                    mpTitel = .GetBool(2, Dr)
                    mpVorname = .GetBool(3, Dr)
                    mpName1 = .GetBool(4, Dr)
                    mpName2 = .GetBool(5, Dr)
                    mpBrieftext = .GetString(6, Dr).Trim()
                End With
            End If
            mGeladeneAnrede = mAnrede
        End If
    End Sub

End Class
