''' <summary>
''' Builds a fixed catalogue of permission modules, some carrying named tasks, and keeps one
''' Berechtigt flag per module and per task. ClsModule fills the catalogue once in its constructor,
''' while clsRechte owns one instance and only changes the flags. getBerechtigung clears every flag
''' and then sets those listed in the Berechtigungen table for a group, SaveBerechtigungen writes
''' the current flags back as rows, and ModulRechte and AufgabenRechte answer queries from the
''' flags. Module and task names serve as keys both in lookups and in stored rows, so stored rows
''' only match while the names here stay unchanged.
''' </summary>
Friend Class ClsModule : Inherits CollectionBase
    Friend Sub New()
        List.Clear()
        ' Filling the list in the constructor means every new instance, and so every clsRechte,
        ' starts with the complete catalogue.
        MachModule()
    End Sub
    Private Sub MachModule()

        ' Psm and Bba are reused as cursors: each is pointed at a fresh object before being
        ' filled, so entries already added keep their own values.
        Dim Bba As cbasBerechtigt
        Dim Psm As New cbasModul

        Psm.Name = "Backoffice"
        Psm.Beschreibung = "Büro"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Lizenz"
        Psm.Beschreibung = "Lizenzierung"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Tools"
        Psm.Beschreibung = "Sonstige Aufgaben (Tools)"
        List.Add(Psm)

        ' Tasks are attached to Tools after the module was added to the list; this still works
        ' because the list holds the same object Psm points to.
        Bba = New cbasBerechtigt
        Bba.Name = "Testdaten"
        Bba.Beschreibung = "Testdaten löschen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Datenexport"
        Bba.Beschreibung = "Datenexport"
        Psm.Aufgaben.Add(Bba)

        Bba = New cbasBerechtigt
        Bba.Name = "Adressenimport"
        Bba.Beschreibung = "Adressenimport"
        Psm.Aufgaben.Add(Bba)

        Bba = New cbasBerechtigt
        Bba.Name = "Reparieren"
        Bba.Beschreibung = "Datenbank komprimieren"
        Psm.Aufgaben.Add(Bba)

        Bba = New cbasBerechtigt
        Bba.Name = "BackUp"
        Bba.Beschreibung = "Datensicherung und Restore durchführen"
        Psm.Aufgaben.Add(Bba)


        Psm = New cbasModul
        Psm.Name = "Zimmerspiegel"
        Psm.Beschreibung = "Zimmerspiegel"

        ' Here the task is added before List.Add; either order gives the same result.
        Bba = New cbasBerechtigt
        Bba.Name = "Eigenschaften"
        Bba.Beschreibung = "Einstellungen ändern"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Kategoriespiegel"
        Psm.Beschreibung = "Kategoriespiegel"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Tagesabschluss"
        Psm.Beschreibung = "Tagesabschluss"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Listenauswahl"
        Psm.Beschreibung = "Listenauswahl"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Listen"
        Psm.Beschreibung = "Listen drucken"

        Bba = New cbasBerechtigt
        Bba.Name = "Stammlist"
        Bba.Beschreibung = "Stammdaten Listen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Backlist"
        Bba.Beschreibung = "Backoffice Listen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Frontlist"
        Bba.Beschreibung = "Frontoffice Listen"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "CheckIn"
        Psm.Beschreibung = "Check-In"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "CheckOut"
        Psm.Beschreibung = "Check-Out"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Reservierung"
        Psm.Beschreibung = "Reservierungen"

        ' Inside the With block .Aufgaben means Psm.Aufgaben, so these five tasks belong to
        ' Reservierung.
        With Psm
            Bba = New cbasBerechtigt
            Bba.Name = "Neu"
            Bba.Beschreibung = "Neue Reservierung anlegen"
            .Aufgaben.Add(Bba)
            Bba = New cbasBerechtigt
            Bba.Name = "Aendern"
            Bba.Beschreibung = "Reservierung ändern"
            .Aufgaben.Add(Bba)
            Bba = New cbasBerechtigt
            Bba.Name = "Storno"
            Bba.Beschreibung = "Reservierung stornieren"
            .Aufgaben.Add(Bba)
            Bba = New cbasBerechtigt
            Bba.Name = "Trennen"
            Bba.Beschreibung = "Reservierung trennen"
            .Aufgaben.Add(Bba)
            Bba = New cbasBerechtigt
            Bba.Name = "Zusammen"
            Bba.Beschreibung = "Reservierung zusammenführen"
            .Aufgaben.Add(Bba)
        End With
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Leistungbuchen"
        Psm.Beschreibung = "Leistung buchen"

        ' Task names such as Storno, Aendern and Neu recur in several modules; every lookup in
        ' clsRechte matches the module name first, so each module and task pair stays distinct.
        Bba = New cbasBerechtigt
        Bba.Name = "Buchen"
        Bba.Beschreibung = "Leistung buchen auf Gastkonto"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Storno"
        Bba.Beschreibung = "gebuchte Leistung stornieren"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Aendern"
        Bba.Beschreibung = "gebuchte Leistung ändern"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Passantenrechnung"
        Psm.Beschreibung = "Passantenrechnung erstellen"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Prospektanfrage"
        Psm.Beschreibung = "Prospektanfrage bearbeiten"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Rechnungssuche"
        Psm.Beschreibung = "Rechnungen suchen"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Preisfindung"
        Psm.Beschreibung = "Ereignisabhängige Preise und Preislisten"


        Bba = New cbasBerechtigt
        Bba.Name = "Ereignisse"
        Bba.Beschreibung = "Ereignisse und Ereignisarten ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Preislisten"
        Bba.Beschreibung = "Preislisten anlegen oder ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Sonderpreise"
        Bba.Beschreibung = "Sonderpreise anlegen oder ändern"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "UserCtrl"
        Psm.Beschreibung = "Mitarbeiter"

        Bba = New cbasBerechtigt
        Bba.Name = "Zugang"
        Bba.Beschreibung = "Mitarbeiter anlegen oder ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Benutzergruppen"
        Bba.Beschreibung = "Benutzergruppen anlegen oder ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Rechte"
        Bba.Beschreibung = "Benutzerrechte anlegen oder ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Nachricht"
        Bba.Beschreibung = "Nachrichten erstellen und bearbeiten"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Arbeitsprotokoll"
        Bba.Beschreibung = "Arbeitsprotokoll bearbeiten"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Textblock"
        Psm.Beschreibung = "Textblöcke anlegen oder ändern"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "DokumentenGenerator"
        Psm.Beschreibung = "Dokumenteneditor"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "netviewer"
        Psm.Beschreibung = "Teamviewer starten"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Kassenbuch"
        Psm.Beschreibung = "Kassenbuch"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Fibuexport"
        Psm.Beschreibung = "FiBu-Export"
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "OPVerwaltung"
        Psm.Beschreibung = "offene Posten-Verwaltung"

        Bba = New cbasBerechtigt
        Bba.Name = "Ausbuchen"
        Bba.Beschreibung = "Rechnung ausbuchen"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Zimmer"
        Psm.Beschreibung = "Zimmer und Kategorien bearbeiten"

        Bba = New cbasBerechtigt
        Bba.Name = "Neu"
        Bba.Beschreibung = "Neue Zimmer der Kategorien anlegen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Aendern"
        Bba.Beschreibung = "Vorhandene Zimmer der Kategorien ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Storno"
        Bba.Beschreibung = "Zimmer der Kategorien löschen"
        Psm.Aufgaben.Add(Bba)
        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Kunden"
        Psm.Beschreibung = "Kundenverwaltung"

        Bba = New cbasBerechtigt
        Bba.Name = "Neu"
        Bba.Beschreibung = "Neue Kunden anlegen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Aendern"
        Bba.Beschreibung = "Vorhandene Kundenadressen ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Storno"
        Bba.Beschreibung = "Kundenadresse löschen"
        Psm.Aufgaben.Add(Bba)
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Leistungen"
        Psm.Beschreibung = "Leistungen"

        Bba = New cbasBerechtigt
        Bba.Name = "Neu"
        Bba.Beschreibung = "Neue Leistung anlegen"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Aendern"
        Bba.Beschreibung = "Vorhandene Leistung ändern"
        Psm.Aufgaben.Add(Bba)
        Bba = New cbasBerechtigt
        Bba.Name = "Storno"
        Bba.Beschreibung = "Leistung löschen"
        Psm.Aufgaben.Add(Bba)
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Rechnung"
        Psm.Beschreibung = "Rechnung"

        Bba = New cbasBerechtigt
        Bba.Name = "Billprint"
        Bba.Beschreibung = "Rechnung drucken"
        Psm.Aufgaben.Add(Bba)

        Bba = New cbasBerechtigt
        Bba.Name = "BillStorno"
        Bba.Beschreibung = "Rechnung stornieren"
        Psm.Aufgaben.Add(Bba)

        List.Add(Psm)


        Psm = New cbasModul
        Psm.Name = "Webres"
        Psm.Beschreibung = "Webres Ressourcen bearbeiten"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Global"
        Psm.Beschreibung = "ResiGo Global Ressourcen bearbeiten"
        List.Add(Psm)

        Psm = New cbasModul
        Psm.Name = "Signatur"
        Psm.Beschreibung = "Signatureinheit verwenden"
        List.Add(Psm)

    End Sub

    ''' <summary>
    ''' Casts the stored Object back to cbasModul; an index outside 0 to Count minus one throws from
    ''' the underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As cbasModul
        Get
            Return CType(List(Index), cbasModul)
        End Get
    End Property

End Class
Friend Class clsRechte

    ''' <summary>
    ''' Each clsRechte has its own catalogue, so flags set on one instance do not affect another.
    ''' </summary>
    Private mModule As ClsModule

    Friend Sub New()
        mModule = New ClsModule
    End Sub

    ''' <summary>
    ''' With UserGroups_ID Nothing every flag stays cleared. Otherwise each row only adds rights: a
    ''' row with module Tools and task BackUp sets both the Tools flag and its BackUp flag, while a
    ''' row with module Kassenbuch and an empty task sets only the module flag.
    ''' </summary>
    Friend Sub getBerechtigung(ByVal UserGroups_ID As String)
        Dim Modul, Aufgabe, SQL As String
        KeineRechte()

        If Not IsNothing(UserGroups_ID) Then
            SQL = "SELECT * FROM Berechtigungen WHERE Usergroups_ID={$};"
            SQL = Fl.ImplantSQL(SQL, UserGroups_ID)
            Dim r As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
            Do While r.Read
                ' Columns 2 and 3 are taken by position from SELECT *, so this relies on module
                ' and task being the third and fourth columns of Berechtigungen.
                Modul = Fl.GetString(2, r)
                Aufgabe = Fl.GetString(3, r)
                RechteVergeben(Modul, Aufgabe)
            Loop
            Con.ReaderClos(r)
        End If
    End Sub

    ''' <summary>
    ''' Deletes all rows of the group first, so saving replaces the stored set rather than adding to
    ''' it. A granted module with tasks writes one row per granted task and none if no task is
    ''' granted, so after reloading such a module its flag is false; tasks under a module whose flag
    ''' is false are not saved.
    ''' </summary>
    Friend Sub SaveBerechtigungen(ByVal UserGroups_ID As String)
        Dim usr As String = UserGroups_ID
        Dim SQL As String
        Dim Modul As String
        Dim Aufgabe As String

        SQL = "DELETE FROM Berechtigungen WHERE Usergroups_ID={$};"
        SQL = Fl.ImplantSQL(SQL, UserGroups_ID)
        Con.ExecuteNQ(SQL)

        For Each Psm As cbasModul In mModule
            Modul = ""
            Aufgabe = ""
            If Psm.Berechtigt Then
                Modul = Psm.Name
                If Psm.Aufgaben.Count > 0 Then
                    For Each Bba As cbasBerechtigt In Psm.Aufgaben
                        If Bba.Berechtigt Then
                            Aufgabe = Bba.Name
                            SpeicherRecht(Modul, Aufgabe, usr)
                        End If
                    Next
                Else
                    ' A module without tasks is stored as one row with an empty task, which
                    ' RechteVergeben later reads back as a module-only grant.
                    SpeicherRecht(Modul, "", usr)
                End If
            End If
        Next

    End Sub

    Friend Sub KeineRechte()
        For Each Psm As cbasModul In mModule
            Psm.Berechtigt = False
            For Each Bba As cbasBerechtigt In Psm.Aufgaben
                Bba.Berechtigt = False
            Next
        Next
    End Sub

    Friend Sub AlleRechte()   ' setzt alle Rechte, auch die für die Lizenzierung und Administrierung
        For Each Psm As cbasModul In mModule
            Psm.Berechtigt = True
            For Each Bba As cbasBerechtigt In Psm.Aufgaben
                Bba.Berechtigt = True
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets exactly the same flags as AlleRechte, including the Lizenz, Backoffice and UserCtrl
    ''' modules and all their tasks.
    ''' </summary>
    Friend Sub AlleBasisRechte()
        For Each Psm As cbasModul In mModule
            Psm.Berechtigt = True
            For Each Bba As cbasBerechtigt In Psm.Aufgaben
                Bba.Berechtigt = True
            Next
        Next
    End Sub

    ''' <summary>
    ''' Grants the module and, if a task name is given and the module has tasks, the first task with
    ''' that name; an unknown task name still grants the module. And evaluates both operands, so
    ''' Aufgabe must not be Nothing. With an empty task or a module without tasks, the loop stops at
    ''' the first matching module.
    ''' </summary>
    Friend Sub RechteVergeben(ByVal Modul As String, ByVal Aufgabe As String)
        For Each Psm As cbasModul In mModule
            If Psm.Name = Modul Then
                Psm.Berechtigt = True
                If Aufgabe.Length > 0 And Psm.Aufgaben.Count > 0 Then
                    For Each Bba As cbasBerechtigt In Psm.Aufgaben
                        If Bba.Name = Aufgabe Then
                            Bba.Berechtigt = True
                            Exit For
                        End If
                    Next
                Else
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears only the module flag; its task flags stay set, so AufgabenRechte still reports those
    ''' tasks as allowed, while SaveBerechtigungen writes nothing for the module.
    ''' </summary>
    Friend Sub RechteWegnehmenModul(ByVal Modul As String)
        For Each Psm As cbasModul In mModule
            If Psm.Name = Modul Then
                Psm.Berechtigt = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears one task flag and leaves the module flag unchanged; an empty task name or a module
    ''' without tasks changes nothing.
    ''' </summary>
    Friend Sub RechteWegnehmenAufgabe(ByVal Modul As String, ByVal Aufgabe As String)
        For Each Psm As cbasModul In mModule
            If Psm.Name = Modul Then
                If Aufgabe.Length > 0 And Psm.Aufgaben.Count > 0 Then
                    For Each Bba As cbasBerechtigt In Psm.Aufgaben
                        If Bba.Name = Aufgabe Then
                            Bba.Berechtigt = False
                            Exit For
                        End If
                    Next
                Else
                    Exit For
                End If
            End If
        Next
    End Sub

    Friend Function ModulRechte(ByVal Modul As String) As Boolean

        ' A Users_ID of exactly one space skips every check and returns True. For an unknown
        ' module name the loop ends without a Return, and the function yields the Boolean default
        ' False.
        If Not modResiStart.Cnf.Users_ID = " " Then
            For Each Psm As cbasModul In mModule
                If Psm.Name = Modul Then
                    If Psm.Berechtigt = True Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The same single-space Users_ID bypass applies. For a module with tasks only the task flag
    ''' counts and the module flag is ignored; for a module without tasks Aufgabe is ignored and the
    ''' module flag decides. Example: after loading only the row Tools, BackUp,
    ''' AufgabenRechte("Tools", "BackUp") is True and AufgabenRechte("Tools", "Datenexport") is
    ''' False; unknown module or task names also give False.
    ''' </summary>
    Friend Function AufgabenRechte(ByVal Modul As String, ByVal Aufgabe As String) As Boolean

        If Not modResiStart.Cnf.Users_ID = " " Then


            For Each Psm As cbasModul In mModule
                If Psm.Name = Modul Then
                    If Psm.Aufgaben.Count > 0 Then
                        For Each Bba As cbasBerechtigt In Psm.Aufgaben
                            If Bba.Name = Aufgabe Then
                                If Bba.Berechtigt Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If
                        Next
                    Else
                        If Psm.Berechtigt Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Next
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes one row per call; SaveBerechtigungen relies on its earlier DELETE so that repeated
    ''' saves do not pile up duplicate rows.
    ''' </summary>
    Private Sub SpeicherRecht(ByVal Modul As String, ByVal Aufgabe As String, ByVal Usergroup As String)
        Dim SQL As String

        SQL = "INSERT INTO Berechtigungen (Usergroups_ID,Modul,Aufgabe) VALUES({$},{$},{$});"
        SQL = Fl.ImplantSQL(SQL, Usergroup, Modul, Aufgabe)
        Con.ExecuteNQ(SQL)


    End Sub

    ''' <summary>
    ''' Returns the live catalogue, not a copy, so flag changes made through it are what
    ''' SaveBerechtigungen writes and what the query functions read.
    ''' </summary>
    Public ReadOnly Property AlleModule() As ClsModule
        Get
            Return mModule
        End Get
    End Property
End Class
