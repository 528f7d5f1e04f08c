''' <summary>
''' Holds the history records stored for one Kurzname as a typed list of ClsHistorie. The
''' parameterless constructor leaves it empty. The other reads every Historie row with that Kurzname
''' through one data reader, copies each column into a new ClsHistorie and appends it. Item returns
''' the records by position.
''' </summary>
Class ClsHistories
    Inherits CollectionBase

    Dim Rdr As OleDb.OleDbDataReader

    Friend Sub New()
        Call List.Clear()
    End Sub

    Friend Sub New(ByVal Kurzname As String)

        MyBase.New()

        Call list.Clear()

        ' When this check on Kurzname fails no query is sent and the collection stays empty.
        If Not Fl.IsLeerStr(Kurzname) Then

            ' The Get calls below read by position, so the order of names here must match their
            ' indexes 0 to 11.
            Dim Feld As String = "Abreise,Anreise,AbreiseZimmer,CID,GastID,HistorieID,Kurzname," &
                             "ReservierungsNr,StorniertAm,StornoGrund,AnzPersonen,Schnittpreis"

            Dim SQL As String = "SELECT " & Feld & " FROM Historie WHERE Kurzname = {$};"

            Rdr = Con.ReaderRead(Fl.ImplantSQL(SQL, Kurzname))

            Do While Rdr.Read

                Dim aHis As New ClsHistorie

                With Fl

                    aHis.Abreise = .GetDate(0, Rdr)
                    aHis.Anreise = .GetDate(1, Rdr)
                    aHis.AbreiseZimmer = .GetString(2, Rdr)
                    aHis.CID = .GetString(3, Rdr)
                    aHis.GastID = .GetInt(4, Rdr)
                    aHis.HistorieID = .GetInt(5, Rdr)
                    aHis.Kurzname = .GetString(6, Rdr)
                    aHis.ReservierungsNr = .GetString(7, Rdr)
                    aHis.StrorniertAm = .GetDate(8, Rdr)
                    aHis.StornoGrund = .GetString(9, Rdr)
                    aHis.AnzahlPersonen = .GetInt(10, Rdr)
                    aHis.Schnittpreis = .GetDec(11, Rdr)

                End With

                Call List.Add(aHis)

            Loop

            Call Con.ReaderClos(Rdr)

        End If

    End Sub

    ''' <summary>
    ''' Index is zero-based in the order rows were read; an index outside 0 to Count-1 throws.
    ''' </summary>
    Friend ReadOnly Property Item(ByVal Index As Integer) As ClsHistorie
        Get
            Return CType(List.Item(Index), ClsHistorie)
        End Get
    End Property



End Class
