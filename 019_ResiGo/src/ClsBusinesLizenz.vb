''' <summary>
''' Hides controls and tab pages that the configured version does not include, and finds the
''' earliest working date across the Companys table.
''' </summary>
Friend Class ClsBusinesLizenz

    Friend Function GetMinArbeitsdatum() As Date
        'ermittelt ob in Companys Arbeitsdatum > 1.1.2008 ist und gibt das kleinste Datum bzw heute zurück

        Dim dat As New Date
        Dim r As OleDb.OleDbDataReader

        r = Con.ReaderRead("SELECT MIN(Arbeitsdatum) FROM Companys;")
        If r.Read Then
            dat = Fl.GetDate(0, r)
        End If
        Con.ReaderClos(r)

        ' An empty Companys table leaves dat at the default date, which is never after MinDatum,
        ' so today is returned as for any date not after MinDatum.
        If dat <= MinDatum Then dat = Today

        Return dat

    End Function

    Private m As TabControl
    Friend Sub VersionsTest(ByRef Ctrls As System.Windows.Forms.Control.ControlCollection)

        'sucht alle Controls mit Tag... geladen und löscht diese falls Trial oder älterer Version
        For Each c As Control In Ctrls

            ' Tab pages found deeper in the recursion are removed from the TabControl met last, so
            ' it must be stored before descending.
            If TypeOf c Is TabControl Then m = CType(c, TabControl)

            If c.Name.Length > 2 Then
                ' A name like "_3Export" needs version 3 or higher; the digit is the second
                ' character.
                If c.Name.Substring(0, 1) = "_" Then
                    'ist überhaupt Version gemeint oder nur festgetackert ?
                    If Cnf.Version < CInt(c.Name.Substring(1, 1)) Then
                        If TypeOf c Is TabPage Then
                            m.TabPages.Remove(CType(c, TabPage))
                        Else
                            c.Visible = False
                        End If
                        'So richtig löschen ohne Vorsicht geht alles schief
                    End If
                End If
            End If
            ' Child controls are checked too, so tagged controls inside panels and tab pages are
            ' found.
            VersionsTest(c.Controls)
        Next c

    End Sub

End Class
