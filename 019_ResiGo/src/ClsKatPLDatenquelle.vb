' Loads the events that overlap a grid period into one DataTable that the class keeps and reuses.
' The constructor defines the table's columns. getBPLEreignisse then queries the database, copies
' each result row into that table by column position, and returns the same table instance. It also
' passes back the row count through a ByRef parameter.
Option Strict Off
Option Explicit On

Friend Class ClsKatPLDatenquelle
	
	''' <summary>
	''' Each call to getBPLEreignisse clears and refills this table, so a table returned earlier is
	''' changed by later calls.
	''' </summary>
	Private dtEvents As DataTable
	
	Friend Sub New()
		MyBase.New()
		dtEvents = New DataTable("Events")
		'Tabellenstruktur definieren
		With dtEvents.Columns
			.Add("Ereignis", GetType(System.String))
			.Add("Von", GetType(DateTime))
			.Add("Bis", GetType(DateTime))
			.Add("Rangfolge", GetType(Int32))
            .Add("Mo", GetType(Boolean))
            .Add("Di", GetType(Boolean))
            .Add("Mi", GetType(Boolean))
            .Add("Do", GetType(Boolean))
            .Add("Fr", GetType(Boolean))
            .Add("Sa", GetType(Boolean))
            .Add("So", GetType(Boolean))
			.Add("Farbe", GetType(Int32))
			.Add("Prioritaet", GetType(Int32))
			.Add("Font", GetType(String))
		End With
	End Sub
	
	
	'Liest alle Ereignisse, die in den Zeitraum des Rasters ab StartDatum fallen.
    Friend Function getBPLEreignisse(ByRef mAnzEreinisse As Integer, AnzTageImRaster As Integer, StartDatum As Date) As DataTable
        ' This selects events that overlap the window. For example, with StartDatum at day 1 and 7
        ' days, an event qualifies if it starts before day 8 and ends on or after day 1.
        Dim strsql As String = "SELECT E.Events_ID, E.Von, E.Bis, EventGroups.Prioritaet, E.T1, E.T2, E.T3, E.T4, E.T5, E.T6, E.T7, EventGroups.Color, E.Prioritaet, EventGroups.Font FROM EventGroups INNER JOIN Events AS E ON EventGroups.EventGroups_ID = E.EventGroups_ID WHERE E.CID = {$} AND  von < {@} AND bis >= {@} ORDER BY E.Prioritaet, EventGroups.Prioritaet DESC;"
        strsql = Fl.ImplantSQL(strsql, Cnf.CID, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum), StartDatum)
        dtEvents.Clear()
        mAnzEreinisse = 0
        Dim ordRead As OleDb.OleDbDataReader = Con.ReaderRead(strsql)
        Try
        With Fl
            While ordRead.Read()
                Dim row As DataRow = dtEvents.NewRow()
                ' The first two characters of Events_ID are dropped, so a value shorter than two
                ' characters throws here.
                row.Item(0) = .GetString(0, ordRead).Substring(2)
                row.Item(1) = .GetDate(1, ordRead)
                row.Item(2) = .GetDate(2, ordRead)
                row.Item(3) = .GetInt(3, ordRead)
                row.Item(4) = .GetBool(4, ordRead)
                row.Item(5) = .GetBool(5, ordRead)
                row.Item(6) = .GetBool(6, ordRead)
                row.Item(7) = .GetBool(7, ordRead)
                row.Item(8) = .GetBool(8, ordRead)
                row.Item(9) = .GetBool(9, ordRead)
                row.Item(10) = .GetBool(10, ordRead)
                row.Item(11) = .GetInt(11, ordRead)
                row.Item(12) = .GetInt(12, ordRead)
                row.Item(13) = .GetString(13, ordRead)
                dtEvents.Rows.Add(row)
                mAnzEreinisse = mAnzEreinisse + 1
            End While
        End With
        Finally
        ' The reader is closed in Finally, so it is released even if mapping a row throws.
        Con.ReaderClos(ordRead)
        End Try
        getBPLEreignisse = dtEvents
    End Function

End Class
