-- Test data for the availability uploads (ValsaRex and AldeTia), Jet statements run on a ResiGo.mdb
-- made from 019_ResiGo/src/ResiGo.sql: company 01 with working date 14.12.2026, category DZ with
-- two rooms, one reservation (room 101, nights of 15 and 16 December); the night costs 80.00
-- (article UE), on 16 December the event Messe switches to price list SAISON with 95.00.
INSERT INTO Companys (CID, Arbeitsdatum, Netto, GlobalMonate, GlobalID, GlobalMitPreise, GlobalValuta, GlobalPasswort, WebresMonate, WebresID, WebresMitPreise, WebresValuta, VatName1, Mwst1, Zusatz1) VALUES ('01', #12/14/2026#, False, 1, 7, True, 'EUR', 'geheim', 1, 4711, True, 'EUR', 'MwSt', 10, False);
INSERT INTO Categorys (Categorys_ID, CID, Betten, Sondernutzen, WebresKennung, WebresProzent, WebresAnzahl, WebresInklFruest, WebresFruestPreis, WebresPreisPers1, WebresPreisPers2, WebresPreisPers3, WebresPreisPers4, ALeistung1, ALeistung2, ALeistung3, ALeistung4) VALUES ('01DZ', '01', 2, False, 'DZ', False, 5, False, 12.5, 0, 0, 150, 0, '01UE', '01UE', '01UE', '01UE');
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, WarteZimmer) VALUES ('01101', '01', '01DZ', '101', 101, False);
INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Roomname, RoomNr, WarteZimmer) VALUES ('01102', '01', '01DZ', '102', 102, False);
INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer) VALUES ('01', #12/15/2026#, '01101', 1, 2, False);
INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer) VALUES ('01', #12/16/2026#, '01101', 1, 2, False);
INSERT INTO Hauptgruppen (Hauptgruppen_ID, CID, Bezeichnung, Bereich) VALUES ('01LO', '01', 'Logis', 1);
INSERT INTO Artikel (Artikel_ID, CID, Bezeichnung, HauptGruppen_ID, BasisPreis) VALUES ('01UE', '01', 'Übernachtung', '01LO', 80);
INSERT INTO EventGroups (EventGroups_ID, CID, Prioritaet) VALUES ('01MESSE', '01', 1);
INSERT INTO Events (Events_ID, CID, Bezeichnung, EventGroups_ID, Preislisten_ID, Von, Bis, Prioritaet, T1, T2, T3, T4, T5, T6, T7) VALUES ('01M1', '01', 'Messe', '01MESSE', '01SAISON', #12/16/2026#, #12/16/2026#, 1, True, True, True, True, True, True, True);
INSERT INTO Preislisten_Artikel (Preislisten_ID, Artikel_ID, Bp0) VALUES ('01SAISON', '01UE', 95);
