-- Test data, Jet statements run on a ResiGo.mdb made from 019_ResiGo/src/ResiGo.sql: company 01
-- with working date 14.12.2026 and reservation counter 1000; category DZ (Lanlavik room 101, three
-- rooms, 2 released) and EZ (Lanlavik room 102, one room, 1 released), each with its room article.
INSERT INTO Companys (Companys_ID, CID, Name1, Arbeitsdatum, ReservierungsNr, Netto, Mwst1, VatName1, Kassenbuch, DoppelterNummernKreis, StornoNachAbschluss) VALUES ('01', '01', 'Hotel Am See', #12/14/2026#, '1000', False, 10, 'MwSt', False, False, False);
INSERT INTO Hauptgruppen (Hauptgruppen_ID, CID, Bezeichnung, Bereich, MwstKey1) VALUES ('01LOG', '01', 'Logis', 0, 1);
INSERT INTO Artikel (Artikel_ID, CID, Bezeichnung, HauptGruppen_ID, BasisPreis, MwStKey, InternetID, Inaktiv, Rabatt) VALUES ('01DZ', '01', 'Doppelzimmer', '01LOG', 100, 1, 101, False, True);
INSERT INTO Artikel (Artikel_ID, CID, Bezeichnung, HauptGruppen_ID, BasisPreis, MwStKey, InternetID, Inaktiv, Rabatt) VALUES ('01EZ', '01', 'Einzelzimmer', '01LOG', 70, 1, 102, False, True);
INSERT INTO Categorys (Categorys_ID, CID, Betten, Sondernutzen, WebresKennung, WebresProzent, WebresAnzahl, ALeistung1, ALeistung2) VALUES ('01DZ', '01', 2, False, '101', False, 2, '01DZ', '01DZ');
INSERT INTO Categorys (Categorys_ID, CID, Betten, Sondernutzen, WebresKennung, WebresProzent, WebresAnzahl, ALeistung1) VALUES ('01EZ', '01', 1, False, '102', False, 1, '01EZ');
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, Betten, Prioritaet, WarteZimmer, Sondernutzen) VALUES ('0101', '01', '01DZ', '1', 1, 2, 1, False, False);
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, Betten, Prioritaet, WarteZimmer, Sondernutzen) VALUES ('0102', '01', '01DZ', '2', 2, 2, 2, False, False);
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, Betten, Prioritaet, WarteZimmer, Sondernutzen) VALUES ('0103', '01', '01DZ', '3', 3, 2, 3, False, False);
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, Betten, Prioritaet, WarteZimmer, Sondernutzen) VALUES ('0111', '01', '01EZ', '11', 11, 1, 11, False, False);
