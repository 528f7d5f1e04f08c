' Builds a letter salutation from salutation, title, first name, surname and name suffix,
' following the rules in the Anrede table. The parameterless constructor reads that table once per
' instance and keys it on the Anrede column. Every build calls LadeParameter, which fetches the
' rule row's include flags and lead text only when the salutation differs from the last one looked
' up. GetBriefanrede either takes new name parts or rebuilds from the ones already stored.
Imports System.Text

Friend Class ClsBriefAnrede

    Private Dt As DataTable
    ''' <summary>
    ''' Anrede whose rule row currently fills the mp fields; LadeParameter compares against it to
    ''' skip repeated lookups.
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
    ''' This constructor loads the Anrede table through the parameterless constructor before
    ''' building the salutation.
    ''' </summary>
    Friend Sub New(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String)
        Me.New()
        mAnrede = Anrede : mTitel = Titel : mVorname = Vorname : mName1 = Familienname : mName2 = NamensZusatz
        BildeBriefAnrede()
    End Sub

    Friend Sub New()
        ' AnredeTabelleGeladen is cleared right before the check, so each instance reads the
        ' table. It stays False when the table has no rows; LadeParameter then never loads flags,
        ' and every salutation comes out empty.
        mAnrede = "" : mGeladeneAnrede = "" : AnredeTabelleGeladen = False

        If Not AnredeTabelleGeladen Then
            Dt = StartModulNordanex.pp.ConDB.TableRead("Anreden", "SELECT Anrede, gvAnrede, gvTitel, gvVorname, gvName1, gvName2, BriefText FROM Anrede;", False)
            If Dt.Rows.Count > 0 Then
                ' Rows.Find in LadeParameter needs this primary key on the Anrede column.
                Dt.PrimaryKey = New DataColumn() {Dt.Columns(0)}
                AnredeTabelleGeladen = True
            End If
        End If
    End Sub

    Friend Function GetBriefanrede(ByVal Anrede As String, ByVal Titel As String, ByVal Vorname As String, ByVal Familienname As String, ByVal NamensZusatz As String) As String
        mAnrede = Anrede : mTitel = Titel : mVorname = Vorname : mName1 = Familienname : mName2 = NamensZusatz
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function

    ''' <summary>
    ''' Reuses the name parts from the constructor or from the last call with arguments.
    ''' </summary>
    Friend Function GetBriefanrede() As String
        BildeBriefAnrede()
        Return mBriefAnrede
    End Function

    ''' <summary>
    ''' Example: rule text "Dear" with Anrede, Titel and Name1 enabled turns Mr, Dr, Smith into
    ''' "Dear Mr Dr Smith", with the trailing space trimmed. With an empty Anrede mBriefAnrede
    ''' is set to an empty string.
    ''' </summary>
    Private Sub BildeBriefAnrede()
        Dim sb As StringBuilder
        If mAnrede <> "" Then
            sb = New StringBuilder(100)
            LadeParameter()
            sb.Append(mpBrieftext) : sb.Append(" ")
            If mpAnrede And mAnrede <> "" Then
                sb.Append(mAnrede) : sb.Append(" ")
            End If
            If mpTitel And mTitel <> "" Then
                sb.Append(mTitel) : sb.Append(" ")
            End If
            If mpVorname And mVorname <> "" Then
                sb.Append(mVorname) : sb.Append(" ")
            End If
            If mpName1 And mName1 <> "" Then
                sb.Append(mName1) : sb.Append(" ")
            End If
            If mpName2 And mName2 <> "" Then
                ' Name2 comes last and has no trailing space; Trim removes the space left by the
                ' earlier parts.
                sb.Append(mName2)
            End If
            mBriefAnrede = Trim(sb.ToString)
        Else
            mBriefAnrede = ""
        End If
    End Sub

    Private Sub LadeParameter()
        Dim Dr As DataRow

        ' Flags are reloaded only for a new salutation; without a loaded table the previous flags
        ' remain.
        If mAnrede <> mGeladeneAnrede And AnredeTabelleGeladen Then
            mpBrieftext = "" : mpAnrede = False : mpTitel = False : mpVorname = False : mpName1 = False : mpName2 = False
            ' An Anrede missing from the table keeps all flags False and the lead text empty, and
            ' it is still cached, so its salutation stays empty until the Anrede changes.
            Dr = Dt.Rows.Find(New Object() {mAnrede})
            If Not Dr Is Nothing Then
                With StartModulNordanex.pp.ConDB
                    ' Column indices follow the SELECT: 1 to 5 are the gv flags and 6 is
                    ' BriefText.
                    mpAnrede = .GetBool(1, Dr) : mpTitel = .GetBool(2, Dr) : mpVorname = .GetBool(3, Dr)
                    mpName1 = .GetBool(4, Dr) : mpName2 = .GetBool(5, Dr)
                    mpBrieftext = .GetString(6, Dr).Trim
                End With
            End If
            mGeladeneAnrede = mAnrede
        End If
    End Sub

End Class
