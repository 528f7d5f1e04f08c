' Writes entries to the FiskalMessage log and reads them back into a ListView. Each write inserts
' a row, then stores a hash of the row's text, its own ID and the preceding row's ID as Hashcode,
' which ties every entry to its predecessor. Enum values are stored as integers and shown as
' names.
Imports ResiGo.modResiStart
Public Class clsSignaturMessage

    ''' <summary>
    ''' Stored in MessageTyp by position, Start 0 through Andere 3, so reordering the members would
    ''' relabel existing rows.
    ''' </summary>
    Public Enum eSignaturMessage
        Start
        Ende
        Sammelbeleg
        Andere
    End Enum

#Region "Enumerationen"
    ''' <summary>
    ''' Read from Fiskal.Fiskaltyp and stored in SignaturTyp as 0 or 1.
    ''' </summary>
    Public Enum eSignierTyp
        Kein
        Atrust
    End Enum
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Nothing is written for an empty work text. An empty pUser falls back to Cnf.Users_ID. When
    ''' pErfassungDaten is False, the version, cash box, signing type and key stay empty or Kein.
    ''' </summary>
    Public Sub SchreibeEintrag(ByVal pWorkText As String, ByVal pUser As String, Optional ByVal pMessageTyp As eSignaturMessage = eSignaturMessage.Andere, Optional ByVal pErfassungDaten As Boolean = True)
        Dim SQL As String

        Dim PVersion As String = ""
        Dim CashBoxId As String = ""
        Dim SignaturTyp As eSignierTyp = eSignierTyp.Kein
        Dim AesKey As String = ""
        Dim User As String = ""
        If pUser <> "" Then
            User = pUser
        Else
            User = Cnf.Users_ID
        End If
        If pWorkText <> "" Then
            If pErfassungDaten = True Then
                CashBoxId = Fl.GetCashboxID
                PVersion = Application.ProductVersion
                SignaturTyp = Con.ExecuteSCInt("SELECT Fiskaltyp FROM Fiskal")
                AesKey = Con.ExecuteSCString("SELECT Aeskey FROM Fiskal")
            End If

            Dim d As Date = Now
            SQL = "INSERT INTO FiskalMessage (Worktext,UsersID,Datum,MessageTyp,PVersion,CashboxID,SignaturTyp,AesKey) VALUES ({$},{$},{§},{#},{$},{$},{#},{$})"
            SQL = Fl.ImplantSQL(SQL, pWorkText, User, d, pMessageTyp, PVersion, CashBoxId, SignaturTyp, AesKey)
            ' The insert comes first because the hash needs the new ID. The previous ID is the
            ' highest ID below it.
            Dim id As Integer = Con.ExecuteQKey(SQL)
            SQL = "SELECT TOP 1 id FROM FiskalMessage WHERE id < {#} ORDER BY id DESC"
            SQL = Fl.ImplantSQL(SQL, id)
            Dim vorherige_id As Integer = Con.ExecuteSCInt(SQL)
            ' Because the hash uses d.ToString, checking it later needs the same date format.
            ' Example: IDs 41 and 42 give "ResSig4142", then the date text, user and work text.
            Dim source = "ResSig" & vorherige_id.ToString & id.ToString & d.ToString & User & pWorkText
            Dim hash As String = Fl.SHA1StringHash(source)
            SQL = Fl.ImplantSQL("UPDATE FiskalMessage SET Hashcode={$} WHERE ID={#}", hash, id)
            Con.ExecuteNQ(SQL)

        End If
    End Sub


    ''' <summary>
    ''' Follows the same steps as SchreibeEintrag, but also fills the KassenID column, which
    ''' receives the empty local value.
    ''' </summary>
    Public Sub SchreibeAutoEintrag(ByVal pWorkText As String, ByVal pUser As String, ByVal pSignaturFehlerText As eSignaturFehlerText, Optional ByVal pMessageTyp As eSignaturMessage = eSignaturMessage.Andere, Optional ByVal pErfassungDaten As Boolean = True)
        Dim SQL As String

        Dim PVersion As String = ""
        Dim KassenID As String = ""
        Dim CashBoxId As String = ""
        Dim SignaturTyp As eSignierTyp = eSignierTyp.Kein
        Dim AesKey As String = ""
        Dim User As String = ""
        If pUser <> "" Then
            User = pUser
        Else
            User = Cnf.Users_ID
        End If
        If pWorkText <> "" Then
            If pErfassungDaten = True Then
                CashBoxId = Fl.GetCashboxID
                PVersion = Application.ProductVersion
                SignaturTyp = Con.ExecuteSCInt("SELECT Fiskaltyp FROM Fiskal")
                AesKey = Con.ExecuteSCString("SELECT Aeskey FROM Fiskal")
            End If

            Dim d As Date = Now
            SQL = "INSERT INTO FiskalMessage (Worktext,UsersID,Datum,MessageTyp,PVersion,KassenID,CashboxID,SignaturTyp,AesKey) VALUES ({$},{$},{§},{#},{$},{$},{$},{#},{$})"
            SQL = Fl.ImplantSQL(SQL, pWorkText, User, d, pMessageTyp, PVersion, KassenID, CashBoxId, SignaturTyp, AesKey)
            Dim id As Integer = Con.ExecuteQKey(SQL)
            SQL = "SELECT TOP 1 id FROM FiskalMessage WHERE id < {#} ORDER BY id DESC"
            SQL = Fl.ImplantSQL(SQL, id)
            Dim vorherige_id As Integer = Con.ExecuteSCInt(SQL)
            Dim source = "ResSig" & vorherige_id.ToString & id.ToString & d.ToString & User & pWorkText
            Dim hash As String = Fl.SHA1StringHash(source)
            SQL = Fl.ImplantSQL("UPDATE FiskalMessage SET Hashcode={$} WHERE ID={#}", hash, id)
            Con.ExecuteNQ(SQL)

        End If
    End Sub

    ''' <summary>
    ''' Adds one row per log entry from Von to Bis (both inclusive), ordered by Datum. The sub-item
    ''' order has to match the ListView columns, and the selected ID is not shown.
    ''' </summary>
    Friend Sub FuelleListview(ByRef lv As ListView, Von As DateTime, Bis As DateTime)

        ' The two "?" markers are bound in order to Von and Bis when ReaderRead runs.
        Dim SQLSelect As String = Fl.ImplantSQL("SELECT Datum, UsersId, WorkText, MessageTyp, PVersion, CashboxID, SignaturTyp, AesKey,HASHCODE, ID FROM Fiskalmessage WHERE Datum >= ? AND Datum <= ? ")
        Dim SQLSammelbeleg As String = ""
        Dim SQLSort As String = " ORDER BY Datum "

        Dim sql As String = SQLSelect & SQLSammelbeleg & SQLSort & ";"

        lv.Items.Clear()
        ' BeginUpdate pauses redrawing while rows are added, and EndUpdate below resumes it.
        lv.BeginUpdate()

        Dim RD As OleDb.OleDbDataReader = Con.ReaderRead(sql, Von, Bis)
        While RD.Read

            With lv.Items.Add(Fl.GetDate(0, RD).ToString).SubItems
                .Add(Fl.GetString(1, RD))
                .Add(Fl.GetString(2, RD))
                .Add(CType(Fl.GetInt(3, RD), eSignaturMessage).ToString)
                .Add(Fl.GetString(4, RD))
                .Add(Fl.GetString(5, RD))
                ' If reading or converting column 6 throws, the column shows Atrust and the fill
                ' continues.
                Try
                    .Add(CType(Fl.GetInt(6, RD), eSignierTyp).ToString)
                Catch ex As Exception
                    .Add(eSignierTyp.Atrust.ToString)
                End Try
                .Add(Fl.GetString(7, RD))
                .Add(Fl.GetString(8, RD))

            End With
        End While
        lv.EndUpdate()
        Con.ReaderClos(RD)
    End Sub


End Class
