-- ResiGoSignatur.mdb, the fiscal signature queue of the suite (Jet DDL; one statement per ';'
-- at a line end). Read by the Jet stand-in (stubs/Jet) when ResiGoSignatur.mdb does not exist
-- yet. TSESIGNATUR is in the state after all of DBSetup's steps (modResiStart.DatenbankUpdate.vb).

CREATE TABLE Signatur (
    ID COUNTER PRIMARY KEY,
    Txt TEXT(255),
    Erledigt YESNO DEFAULT No,
    OK YESNO DEFAULT No,
    Signatur TEXT(255),
    Header TEXT(255),
    Payload TEXT(255),
    Caption TEXT(255),
    Information TEXT(255),
    Fehler TEXT(255),
    Dauer TEXT(255),
    Belegtyp LONG DEFAULT 0,
    Status LONG DEFAULT 0
);

CREATE TABLE Status (
    ID COUNTER PRIMARY KEY,
    Fehlerzaehler TEXT(255),
    Sammelbeleg YESNO DEFAULT No,
    Status LONG DEFAULT 0,
    Sonderbeleg YESNO DEFAULT No,
    Kassen_ID TEXT(255),
    Ausfalldatum DATETIME
);

CREATE TABLE TSESIGNATUR (
    ID COUNTER PRIMARY KEY,
    SIGNATUR MEMO,
    FEHLER TEXT(255),
    ERLEDIGT YESNO DEFAULT No,
    OK YESNO DEFAULT No,
    TSEID TEXT(255),
    SerialNumber TEXT(255),
    CAPTION TEXT(255),
    STATUS LONG DEFAULT 0,
    ZWEITBELEG YESNO DEFAULT No,
    BelegType LONG DEFAULT 0,
    TSEDATE TEXT(40),
    TSECOUNTER TEXT(100),
    ClientID TEXT(100),
    DBType LONG DEFAULT 0,
    INFORMATION MEMO
);

CREATE INDEX TSESIGNATUR_ID ON TSESIGNATUR (ID);

CREATE INDEX TSESIGNATUR_DONE ON TSESIGNATUR (ERLEDIGT);

