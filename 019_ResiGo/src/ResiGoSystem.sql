-- ResiGoSystem.mdb, the system database of the suite: texts, translations, messages,
-- countries (Jet DDL; one statement per ';' at a line end). Read by the Jet stand-in
-- (stubs/Jet) when ResiGoSystem.mdb does not exist yet.

CREATE TABLE Countrys (
    Kurzform TEXT(255),
    DisplayText TEXT(255)
);

CREATE TABLE Message (
    Message_ID LONG PRIMARY KEY,
    MTextID LONG DEFAULT 0,
    ETextID LONG DEFAULT 0,
    TTextID LONG DEFAULT 0,
    B1TextID LONG DEFAULT 0,
    B2TextID LONG DEFAULT 0,
    B3TextID LONG DEFAULT 0,
    B4TextID LONG DEFAULT 0,
    DefaultButton LONG DEFAULT 0,
    CancelButton LONG DEFAULT 0,
    Icon LONG DEFAULT 0,
    Sound TEXT(255),
    ColorStart LONG DEFAULT 0,
    ColorEnd LONG DEFAULT 0,
    Richtung LONG DEFAULT 0
);

CREATE TABLE Multiling (
    Text_ID LONG PRIMARY KEY,
    HashCode LONG DEFAULT 0,
    T0 MEMO,
    T1 MEMO,
    T2 MEMO,
    T3 MEMO,
    T4 MEMO,
    T5 MEMO,
    T6 MEMO,
    T7 MEMO,
    T8 MEMO,
    T9 MEMO,
    T10 MEMO,
    T11 MEMO,
    T30 MEMO,
    T50 MEMO
);

CREATE TABLE MultilingElemente (
    FormName TEXT(255),
    ControlName TEXT(255),
    TextID LONG DEFAULT 0
);

CREATE TABLE States (
    Country TEXT(255),
    Kurzform TEXT(255),
    Bezeichnung TEXT(255)
);


-- Message rows of the suite's programs (CMessage reads MTextID, TTextID and B1..B4TextID as
-- Multiling texts, T0 German). The answer is the position of the clicked button: 1 the first
-- (Ja/OK), 2 the second, 3 the third. ColorStart/ColorEnd -1 paint the window white.
INSERT INTO Multiling (Text_ID, T0) VALUES (10001, 'Ja');
INSERT INTO Multiling (Text_ID, T0) VALUES (10002, 'Nein');
INSERT INTO Multiling (Text_ID, T0) VALUES (10003, 'OK');
INSERT INTO Multiling (Text_ID, T0) VALUES (10004, 'Dokumenteneditor');
INSERT INTO Multiling (Text_ID, T0) VALUES (10005, 'Abbrechen');
INSERT INTO Multiling (Text_ID, T0) VALUES (10006, 'Hinweis');
INSERT INTO Multiling (Text_ID, T0) VALUES (10007, 'Frage');
INSERT INTO Multiling (Text_ID, T0) VALUES (10008, 'Fehler');
INSERT INTO Multiling (Text_ID, T0) VALUES (10601, 'Der Eintrag [1] ist bereits vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (10701, 'Soll der Datensatz gelöscht werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (10801, 'Die Daten wurden geändert. Sollen die Änderungen gespeichert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (11001, 'Der Datensatz wird noch verwendet und kann nicht gelöscht werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (11301, 'Das Geburtsdatum liegt nach dem Arbeitsdatum. Ist es richtig?');
INSERT INTO Multiling (Text_ID, T0) VALUES (11501, 'Die Anreise am [1] liegt vor dem Arbeitsdatum.');
INSERT INTO Multiling (Text_ID, T0) VALUES (11601, 'Der Aufenthalt muss mindestens eine Nacht dauern.');
INSERT INTO Multiling (Text_ID, T0) VALUES (11701, '[1] Nächte: Ist die Anzahl richtig?');
INSERT INTO Multiling (Text_ID, T0) VALUES (11901, 'Es ist kein Gast angegeben. Soll die Firmenadresse für den Gast übernommen werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (12001, 'Die Eingaben sind unvollständig. Der Datensatz wurde nicht gespeichert.');
INSERT INTO Multiling (Text_ID, T0) VALUES (12501, 'Das Schlüsselfeld darf nicht leer sein.');
INSERT INTO Multiling (Text_ID, T0) VALUES (12601, 'Soll der Schlüssel [1] in [2] geändert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (12701, 'Es sind keine Zimmer vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (12801, 'Das Zimmer ist in diesem Zeitraum teilweise belegt. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (12901, 'Das Zimmer ist in diesem Zeitraum belegt. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (13101, 'Soll [1] storniert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (13201, 'Die Stornierung ist nicht möglich: Es gibt noch nicht stornierte Buchungen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (13301, 'Soll die Reservierung [1] ([2]) storniert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (13401, 'Es ist kein Zimmer frei. Soll ein Wartezimmer vergeben werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (13501, 'Die Personenzahl ist kleiner als die Belegung des Zimmers.');
INSERT INTO Multiling (Text_ID, T0) VALUES (13601, 'In dieser Kategorie ist im gewählten Zeitraum kein Zimmer frei.');
INSERT INTO Multiling (Text_ID, T0) VALUES (13701, 'Für [1] Personen wurde kein freies Zimmer gefunden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (13801, 'Der Datensatz wird gerade an [1] von [2] bearbeitet (seit [3]).');
INSERT INTO Multiling (Text_ID, T0) VALUES (14501, 'Es sind keine Zimmer vorhanden. Der Zimmerspiegel kann nicht angezeigt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (14601, 'Für [1] gilt eine Mindestdauer von [2] Nächten.');
INSERT INTO Multiling (Text_ID, T0) VALUES (14701, 'Die Leistung [1] ist nicht vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (14801, 'Die Pauschale [1] ist nicht vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (14901, 'Der Aufenthalt liegt außerhalb des Zeitraums der Pauschale [1].');
INSERT INTO Multiling (Text_ID, T0) VALUES (15001, 'Das Fenster konnte nicht geöffnet werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (15201, 'Die Anreise ist heute. Soll der Gast storniert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (15301, 'Der Gast kann nicht storniert werden: Es gibt noch nicht stornierte Buchungen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (15401, 'Die Abreise ist erst später geplant. Soll die Abreise auf heute geändert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (15402, 'Abreise heute');
INSERT INTO Multiling (Text_ID, T0) VALUES (15403, 'Rest buchen');
INSERT INTO Multiling (Text_ID, T0) VALUES (15501, 'Das Zimmer gehört zu einer anderen Kategorie ([1] / [2]). Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (15901, 'Ungültige Eingabe. Erwartet wird: [1]');
INSERT INTO Multiling (Text_ID, T0) VALUES (16101, 'Der Druck konnte nicht ausgeführt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (16201, 'Der Lizenzschlüssel ist ungültig. Das Programm startet als Testversion.');
INSERT INTO Multiling (Text_ID, T0) VALUES (16401, 'Die Lizenz läuft heute ab.');
INSERT INTO Multiling (Text_ID, T0) VALUES (16501, 'Die Lizenz läuft in [1] Tagen ab.');
INSERT INTO Multiling (Text_ID, T0) VALUES (17901, 'Die Datenbank wurde komprimiert.');
INSERT INTO Multiling (Text_ID, T0) VALUES (18101, 'Es ist kein Drucklayout vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (18701, 'Es sind mehr Zimmer angelegt als lizenziert. Das Programm startet als Testversion.');
INSERT INTO Multiling (Text_ID, T0) VALUES (18901, 'Das Zimmer ist im gewählten Zeitraum voll belegt.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19001, 'Das Zimmer ist nicht vorhanden oder noch nicht verfügbar.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19101, 'Die Datenbank wird gerade verwendet und kann nicht komprimiert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19201, 'Das Komprimieren ist fehlgeschlagen. Die Datenbank wurde wiederhergestellt.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19301, 'Eine Zimmertrennung kann nur als ganzer Aufenthalt verschoben werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19401, 'Ein Umzug in ein Wartezimmer ist nicht möglich.');
INSERT INTO Multiling (Text_ID, T0) VALUES (19501, 'Das Wartezimmer ist belegt. Ein Umzug dorthin ist nicht möglich.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20101, 'Soll das Dokument [1] gelöscht werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (20201, 'Das Dokument konnte nicht geladen werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20301, 'Soll das Dokument geschlossen werden? Nicht gespeicherte Änderungen gehen verloren.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20401, 'Bitte geben Sie eine Beschreibung ein.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20501, 'Das Dokument [1] ist bereits vorhanden. Soll es überschrieben werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (20601, 'Das Dokument konnte nicht gespeichert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20701, 'Für diesen Dokumenttyp ist keine Vorlage vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (20901, 'Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!');
INSERT INTO Multiling (Text_ID, T0) VALUES (20902, 'Fehlermeldung');
INSERT INTO Multiling (Text_ID, T0) VALUES (21001, 'Das Fehlerprotokoll wurde gesendet.');
INSERT INTO Multiling (Text_ID, T0) VALUES (21201, 'Die Stornierung ist nicht möglich: Es gibt noch nicht stornierte Buchungen der Reservierung.');
INSERT INTO Multiling (Text_ID, T0) VALUES (21301, 'Es wurden keine Zimmer angelegt. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (21401, 'Es wurde nur ein Zimmer angelegt. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (21501, 'Die Datenbank konnte nicht aktualisiert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (22001, 'Das Konto hat noch einen Saldo von [1].');
INSERT INTO Multiling (Text_ID, T0) VALUES (22002, 'Abreisen');
INSERT INTO Multiling (Text_ID, T0) VALUES (22003, 'Jetzt buchen');
INSERT INTO Multiling (Text_ID, T0) VALUES (22901, 'Das Konto konnte nicht gespeichert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (24001, 'Soll das Programm beendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (24101, 'Diese Zimmer sind nicht belegt: [1]');
INSERT INTO Multiling (Text_ID, T0) VALUES (24301, 'Die Hilfe konnte nicht geöffnet werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (24401, 'Die Rechnungsnummer gehört nicht zu diesem Konto.');
INSERT INTO Multiling (Text_ID, T0) VALUES (24601, 'Der Bericht kann nicht gedruckt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (24801, 'Bitte markieren Sie mindestens zwei Reservierungen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (25301, 'Der Sicherungsordner [1] kann nicht angelegt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (25601, 'Der gewählte Zeitraum ist dafür nicht möglich.');
INSERT INTO Multiling (Text_ID, T0) VALUES (25701, 'Ein Zeitraum innerhalb des Aufenthalts kann nicht abgetrennt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (25801, 'Bei einem angereisten Gast ist das nicht möglich.');
INSERT INTO Multiling (Text_ID, T0) VALUES (25901, 'Soll für die abgetrennten Nächte eine neue Reservierung angelegt werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (26401, 'Es gibt Rechnungen zu diesem Gast. Sollen sie mit storniert werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (27201, 'Die E-Mail konnte nicht erstellt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (27901, 'Die Datei ist schreibgeschützt und kann nicht gespeichert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (28901, 'Für diesen Gast gibt es bereits eine Rechnung.');
INSERT INTO Multiling (Text_ID, T0) VALUES (29001, 'Soll [1] beendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (29101, 'Es gibt noch keine Daten zum Senden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (29201, 'Die Reservierung wurde bereits übernommen. Soll sie trotzdem gelöscht werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (29301, 'Soll die Reservierung gelöscht werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (29401, 'Die Reservierung wurde in Zimmer [1] gebucht.');
INSERT INTO Multiling (Text_ID, T0) VALUES (29501, 'Die E-Mail an [1] wurde gesendet.');
INSERT INTO Multiling (Text_ID, T0) VALUES (29601, 'Für den E-Mail-Versand fehlt die E-Mail-Adresse des Hotels oder des Gastes.');
INSERT INTO Multiling (Text_ID, T0) VALUES (29801, 'Das Schließsystem meldet einen Fehler. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (30001, 'Die Aktualisierung ist fehlgeschlagen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (30101, 'Die Datenbank konnte nicht geöffnet werden: [1]');
INSERT INTO Multiling (Text_ID, T0) VALUES (30401, 'Kein Zugriff auf den Sicherungsordner [1].');
INSERT INTO Multiling (Text_ID, T0) VALUES (30601, 'Die Rechnung kann nicht mehr storniert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (30801, 'Die Lizenz ist abgelaufen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (31201, 'Die PayPal-Rückzahlung ist fehlgeschlagen: [1]');
INSERT INTO Multiling (Text_ID, T0) VALUES (31301, 'Bitte geben Sie die E-Mail-Adresse des PayPal-Kontos ein.');
INSERT INTO Multiling (Text_ID, T0) VALUES (31401, 'Es ist bereits ein Konto verbunden. Soll ein neues verbunden werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (31501, 'Das Konto wurde verbunden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (31601, 'Das Konto konnte nicht verbunden werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (31701, 'Bitte füllen Sie alle Felder des Standorts aus.');
INSERT INTO Multiling (Text_ID, T0) VALUES (31801, 'Soll dieser Standort für die Kasse verwendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (31901, 'Der Standort wurde gespeichert.');
INSERT INTO Multiling (Text_ID, T0) VALUES (32001, 'Soll der Standort gelöscht werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (32101, 'Bitte geben Sie Straße, PLZ und Ort ein.');
INSERT INTO Multiling (Text_ID, T0) VALUES (32201, 'Die Koordinaten konnten nicht ermittelt werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (32301, 'Soll das PayPal-Programm beendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (32801, 'Die Gutschrift wurde unter der Nummer [1] gebucht.');
INSERT INTO Multiling (Text_ID, T0) VALUES (34001, 'Soll das Signaturprogramm beendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (34101, '[1]');
INSERT INTO Multiling (Text_ID, T0) VALUES (34102, 'TSE');
INSERT INTO Multiling (Text_ID, T0) VALUES (34103, 'Einverstanden');
INSERT INTO Multiling (Text_ID, T0) VALUES (34201, 'Es wurden keine Zimmer angelegt. Trotzdem fortfahren?');
INSERT INTO Multiling (Text_ID, T0) VALUES (34301, 'Der Gast wurde in die Kundendatei übernommen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (50901, 'Soll das Signaturprogramm beendet werden?');
INSERT INTO Multiling (Text_ID, T0) VALUES (51301, 'Das PayPal-Konto ist noch nicht verbunden.');
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (6, 10601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (7, 10701, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (8, 10801, 10007, 10001, 10002, 10005, 0, 1, 3, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (10, 11001, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (13, 11301, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (15, 11501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (16, 11601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (17, 11701, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (19, 11901, 10007, 10001, 10002, 10005, 0, 1, 3, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (20, 12001, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (25, 12501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (26, 12601, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (27, 12701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (28, 12801, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (29, 12901, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (31, 13101, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (32, 13201, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (33, 13301, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (34, 13401, 10007, 10001, 10002, 0, 0, 1, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (35, 13501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (36, 13601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (37, 13701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (38, 13801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (45, 14501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (46, 14601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (47, 14701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (48, 14801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (49, 14901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (50, 15001, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (52, 15201, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (53, 15301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (54, 15401, 10007, 15402, 15403, 10005, 0, 1, 3, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (55, 15501, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (59, 15901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (61, 16101, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (62, 16201, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (64, 16401, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (65, 16501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (79, 17901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (81, 18101, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (87, 18701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (89, 18901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (90, 19001, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (91, 19101, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (92, 19201, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (93, 19301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (94, 19401, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (95, 19501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (101, 20101, 10004, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (102, 20201, 10004, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (103, 20301, 10004, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (104, 20401, 10004, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (105, 20501, 10004, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (106, 20601, 10004, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (107, 20701, 10004, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (109, 20901, 20902, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (110, 21001, 20902, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (112, 21201, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (113, 21301, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (114, 21401, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (115, 21501, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (120, 22001, 10007, 22002, 22003, 10005, 0, 2, 3, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (129, 22901, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (140, 24001, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (141, 24101, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (143, 24301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (144, 24401, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (146, 24601, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (148, 24801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (153, 25301, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (156, 25601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (157, 25701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (158, 25801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (159, 25901, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (164, 26401, 10007, 10001, 10002, 10005, 0, 3, 3, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (172, 27201, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (179, 27901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (189, 28901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (190, 29001, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (191, 29101, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (192, 29201, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (193, 29301, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (194, 29401, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (195, 29501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (196, 29601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (198, 29801, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (200, 30001, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (201, 30101, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (204, 30401, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (206, 30601, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (208, 30801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (212, 31201, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (213, 31301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (214, 31401, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (215, 31501, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (216, 31601, 10008, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (217, 31701, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (218, 31801, 10007, 10001, 10002, 0, 0, 1, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (219, 31901, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (220, 32001, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (221, 32101, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (222, 32201, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (223, 32301, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (228, 32801, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (240, 34001, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (241, 34101, 34102, 34103, 10005, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (242, 34201, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (243, 34301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (409, 50901, 10007, 10001, 10002, 0, 0, 2, 2, -1, -1);
INSERT INTO Message (Message_ID, MTextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, ColorStart, ColorEnd) VALUES (413, 51301, 10006, 10003, 0, 0, 0, 1, 1, -1, -1);

-- Nations (clsNationen) and the states of Germany and Austria (cBundesland: Country = the nation's Kurzform).
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('DE', 'Deutschland');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('AT', 'Österreich');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('CH', 'Schweiz');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('IT', 'Italien');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('FR', 'Frankreich');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('NL', 'Niederlande');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('BE', 'Belgien');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('LU', 'Luxemburg');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('DK', 'Dänemark');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('PL', 'Polen');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('CZ', 'Tschechien');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('ES', 'Spanien');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('GB', 'Großbritannien');
INSERT INTO Countrys (Kurzform, DisplayText) VALUES ('US', 'USA');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'BW', 'Baden-Württemberg');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'BY', 'Bayern');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'BE', 'Berlin');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'BB', 'Brandenburg');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'HB', 'Bremen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'HH', 'Hamburg');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'HE', 'Hessen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'MV', 'Mecklenburg-Vorpommern');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'NI', 'Niedersachsen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'NW', 'Nordrhein-Westfalen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'RP', 'Rheinland-Pfalz');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'SL', 'Saarland');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'SN', 'Sachsen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'ST', 'Sachsen-Anhalt');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'SH', 'Schleswig-Holstein');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('DE', 'TH', 'Thüringen');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'B', 'Burgenland');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'K', 'Kärnten');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'NÖ', 'Niederösterreich');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'OÖ', 'Oberösterreich');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'S', 'Salzburg');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'ST', 'Steiermark');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'T', 'Tirol');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'V', 'Vorarlberg');
INSERT INTO States (Country, Kurzform, Bezeichnung) VALUES ('AT', 'W', 'Wien');

-- Texts the first-start wizard and the login read by number (Mu.GetText).
INSERT INTO Multiling (Text_ID, T0) VALUES (622, 'Willkommen! Dieser Assistent richtet das Programm für Ihr Hotel ein.');
INSERT INTO Multiling (Text_ID, T0) VALUES (623, 'Sie geben Ihre Firmenadresse, Ihren Benutzer, die Zimmerkategorien mit ihren Preisen und die Zimmer ein. Alles kann später in den Stammdaten geändert werden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (626, 'Legen Sie hier Ihre Zimmerkategorien an, z. B. DZ für Doppelzimmer und EZ für Einzelzimmer.');
INSERT INTO Multiling (Text_ID, T0) VALUES (627, 'Geben Sie für jede Kategorie die Anzahl der Betten an.');
INSERT INTO Multiling (Text_ID, T0) VALUES (629, 'Legen Sie hier Ihre Zimmer an und ordnen Sie jedem Zimmer eine Kategorie zu.');
INSERT INTO Multiling (Text_ID, T0) VALUES (630, 'Dieses Feld muss ausgefüllt werden!');
INSERT INTO Multiling (Text_ID, T0) VALUES (631, 'Die Zimmernummer 0 ist nicht erlaubt!');
INSERT INTO Multiling (Text_ID, T0) VALUES (633, 'Bitte wählen Sie eine Kategorie aus!');
INSERT INTO Multiling (Text_ID, T0) VALUES (634, 'Bitte geben Sie eine Zimmernummer ein!');
INSERT INTO Multiling (Text_ID, T0) VALUES (635, 'Dieser Kategoriename ist bereits vergeben!');

-- Texts the reservation window and the guest pop-up read by number (Mu.GetText).
INSERT INTO Multiling (Text_ID, T0) VALUES (336, 'Gast im Kundenstamm');
INSERT INTO Multiling (Text_ID, T0) VALUES (337, 'Firma im Kundenstamm');
INSERT INTO Multiling (Text_ID, T0) VALUES (338, 'Gast nicht im Kundenstamm');
INSERT INTO Multiling (Text_ID, T0) VALUES (339, 'Firma nicht im Kundenstamm');
INSERT INTO Multiling (Text_ID, T0) VALUES (409, 'Bitte Kurzname von Gast oder Besteller angeben');
INSERT INTO Multiling (Text_ID, T0) VALUES (410, 'Bitte Kategorie oder Zimmer angeben');
INSERT INTO Multiling (Text_ID, T0) VALUES (611, 'Neue Reservierung');
INSERT INTO Multiling (Text_ID, T0) VALUES (612, 'Reservierung');
INSERT INTO Multiling (Text_ID, T0) VALUES (613, 'gespeichert');
INSERT INTO Multiling (Text_ID, T0) VALUES (614, 'Neuer Gast');
INSERT INTO Multiling (Text_ID, T0) VALUES (1368, 'Das Datum muss zwischen Arbeitsdatum und Anreise liegen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3063, 'Rabatt XXX %');
INSERT INTO Multiling (Text_ID, T0) VALUES (3064, 'Kein Rabatt');
INSERT INTO Multiling (Text_ID, T0) VALUES (2389, 'Ungültige E-Mail-Adresse');
INSERT INTO Multiling (Text_ID, T0) VALUES (289, 'Zimmer Nr.');
INSERT INTO Multiling (Text_ID, T0) VALUES (2286, 'Reservierung gespeichert');
INSERT INTO Multiling (Text_ID, T0) VALUES (549, 'Pro Person');
INSERT INTO Multiling (Text_ID, T0) VALUES (550, 'Einmal buchen');
INSERT INTO Multiling (Text_ID, T0) VALUES (2313, 'Täglich');
INSERT INTO Multiling (Text_ID, T0) VALUES (2785, 'Arrangement');
INSERT INTO Multiling (Text_ID, T0) VALUES (2514, 'Falscher Status');
INSERT INTO Multiling (Text_ID, T0) VALUES (271, 'Preisliste darf nicht leer sein');
INSERT INTO Multiling (Text_ID, T0) VALUES (1266, 'Geburtsdatum');
INSERT INTO Multiling (Text_ID, T0) VALUES (2318, 'Storniert am');
INSERT INTO Multiling (Text_ID, T0) VALUES (1288, 'Anreise');
INSERT INTO Multiling (Text_ID, T0) VALUES (1123, 'Reservierung Nr.');
INSERT INTO Multiling (Text_ID, T0) VALUES (1124, 'Bitte neue Reservierung wählen.');
INSERT INTO Multiling (Text_ID, T0) VALUES (1138, 'Neue Reservierung?');
INSERT INTO Multiling (Text_ID, T0) VALUES (1125, 'Gast');
INSERT INTO Multiling (Text_ID, T0) VALUES (1126, 'bearbeiten');
INSERT INTO Multiling (Text_ID, T0) VALUES (249, 'Datum außerhalb des Reservierungszeitraums');
INSERT INTO Multiling (Text_ID, T0) VALUES (1127, 'Warnung vor dem Check-in');
INSERT INTO Multiling (Text_ID, T0) VALUES (782, 'Noch kein Bild vorhanden.');
INSERT INTO Multiling (Text_ID, T0) VALUES (1128, 'Datensatz nicht gefunden');
INSERT INTO Multiling (Text_ID, T0) VALUES (873, 'Speicherung beendet.');

-- Texts the room plan reads by number (FrmBLP MelTxt, Mu.GetText).
INSERT INTO Multiling (Text_ID, T0) VALUES (696, 'Monat weiter');
INSERT INTO Multiling (Text_ID, T0) VALUES (950, 'Monat zurück');
INSERT INTO Multiling (Text_ID, T0) VALUES (1113, 'Gast markiert');
INSERT INTO Multiling (Text_ID, T0) VALUES (698, 'Aufenthalt verschieben (Pfeiltasten, Enter übernimmt)');
INSERT INTO Multiling (Text_ID, T0) VALUES (683, 'Zimmer markiert');
INSERT INTO Multiling (Text_ID, T0) VALUES (1114, 'Enter oder Doppelklick: verschieben');
INSERT INTO Multiling (Text_ID, T0) VALUES (575, 'Gast');
INSERT INTO Multiling (Text_ID, T0) VALUES (3109, 'Gast öffnen');
INSERT INTO Multiling (Text_ID, T0) VALUES (1524, 'Reservierung');
INSERT INTO Multiling (Text_ID, T0) VALUES (3110, 'Reservierung öffnen');
INSERT INTO Multiling (Text_ID, T0) VALUES (1068, 'Konto');
INSERT INTO Multiling (Text_ID, T0) VALUES (3111, 'Konto und Leistungen');
INSERT INTO Multiling (Text_ID, T0) VALUES (1175, 'Storno');
INSERT INTO Multiling (Text_ID, T0) VALUES (3112, 'Gast stornieren');
INSERT INTO Multiling (Text_ID, T0) VALUES (1110, 'Check-in');
INSERT INTO Multiling (Text_ID, T0) VALUES (3113, 'Gast einchecken');
INSERT INTO Multiling (Text_ID, T0) VALUES (1111, 'Check-out');
INSERT INTO Multiling (Text_ID, T0) VALUES (3114, 'Gast auschecken');
INSERT INTO Multiling (Text_ID, T0) VALUES (3115, 'Check-in zurücknehmen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3116, 'Check-out zurücknehmen');
INSERT INTO Multiling (Text_ID, T0) VALUES (1380, 'Alle Check-in');
INSERT INTO Multiling (Text_ID, T0) VALUES (3117, 'Alle markierten Gäste einchecken');
INSERT INTO Multiling (Text_ID, T0) VALUES (1381, 'Alle Check-out');
INSERT INTO Multiling (Text_ID, T0) VALUES (3118, 'Alle markierten Gäste auschecken');
INSERT INTO Multiling (Text_ID, T0) VALUES (1382, 'Alle Storno');
INSERT INTO Multiling (Text_ID, T0) VALUES (3119, 'Alle markierten Gäste stornieren');
INSERT INTO Multiling (Text_ID, T0) VALUES (3089, 'Gruppen-Check-in');
INSERT INTO Multiling (Text_ID, T0) VALUES (3120, 'Alle Gäste der Reservierung einchecken');
INSERT INTO Multiling (Text_ID, T0) VALUES (3103, 'Zusammenführen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3121, 'Reservierungen zusammenführen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3044, 'Konten übertragen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3122, 'Konten der zwei Gäste übertragen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3062, 'Mehrere Gäste markiert');
INSERT INTO Multiling (Text_ID, T0) VALUES (2368, 'Erst ein Zimmer zuordnen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3091, 'Verschieben');
INSERT INTO Multiling (Text_ID, T0) VALUES (3133, 'Verschiebung übernehmen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3092, 'Trennen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3108, 'Markierten Zeitraum abtrennen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3138, 'Splitten');
INSERT INTO Multiling (Text_ID, T0) VALUES (3139, 'Markierte Tage als eigener Aufenthalt');
INSERT INTO Multiling (Text_ID, T0) VALUES (125, 'Reservierung');
INSERT INTO Multiling (Text_ID, T0) VALUES (3123, 'Reservierung für das markierte Zimmer');
INSERT INTO Multiling (Text_ID, T0) VALUES (684, 'Blitzreservierung');
INSERT INTO Multiling (Text_ID, T0) VALUES (3124, 'Blitzreservierung ohne Besteller');
INSERT INTO Multiling (Text_ID, T0) VALUES (685, 'Mit Besteller');
INSERT INTO Multiling (Text_ID, T0) VALUES (3125, 'Blitzreservierung mit Besteller');
INSERT INTO Multiling (Text_ID, T0) VALUES (1162, 'Sauber');
INSERT INTO Multiling (Text_ID, T0) VALUES (3126, 'Zimmer sauber melden');
INSERT INTO Multiling (Text_ID, T0) VALUES (727, 'Schmutzig');
INSERT INTO Multiling (Text_ID, T0) VALUES (3127, 'Zimmer schmutzig melden');
INSERT INTO Multiling (Text_ID, T0) VALUES (1163, 'Alle sauber');
INSERT INTO Multiling (Text_ID, T0) VALUES (3128, 'Alle Zimmer sauber melden');
INSERT INTO Multiling (Text_ID, T0) VALUES (1164, 'Wartezimmer');
INSERT INTO Multiling (Text_ID, T0) VALUES (3129, 'Neues Wartezimmer der Kategorie');
INSERT INTO Multiling (Text_ID, T0) VALUES (1587, 'Merkmale');
INSERT INTO Multiling (Text_ID, T0) VALUES (3130, 'Zimmermerkmale zuordnen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3027, 'Wartezimmer leeren');
INSERT INTO Multiling (Text_ID, T0) VALUES (3131, 'Leere Wartezimmer entfernen');
INSERT INTO Multiling (Text_ID, T0) VALUES (17, 'Abbruch');
INSERT INTO Multiling (Text_ID, T0) VALUES (3132, 'Markierung aufheben');
INSERT INTO Multiling (Text_ID, T0) VALUES (1375, 'Wartezimmer ein/aus');
INSERT INTO Multiling (Text_ID, T0) VALUES (1376, 'Mehr Tage');
INSERT INTO Multiling (Text_ID, T0) VALUES (1377, 'Weniger Tage');
INSERT INTO Multiling (Text_ID, T0) VALUES (1378, 'Zimmerspiegel schließen');
INSERT INTO Multiling (Text_ID, T0) VALUES (2359, 'Drucken');
INSERT INTO Multiling (Text_ID, T0) VALUES (2791, 'Gast suchen');
INSERT INTO Multiling (Text_ID, T0) VALUES (3026, 'Merkmale anzeigen');
INSERT INTO Multiling (Text_ID, T0) VALUES (223, 'Zimmernummer anzeigen');
