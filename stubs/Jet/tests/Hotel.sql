-- Schema of the Jet stand-in's tests, in Jet DDL.
CREATE TABLE Gaeste (
  GastID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY,
  Name TEXT(50),
  Anreise DATETIME,
  Bezahlt YESNO DEFAULT NO,
  Betrag CURRENCY DEFAULT 0,
  Notiz MEMO
);
INSERT INTO Gaeste (Name, Anreise, Bezahlt) VALUES ('Erster Gast; Zimmer 1', #1/2/2024 8:0:0#, True);
