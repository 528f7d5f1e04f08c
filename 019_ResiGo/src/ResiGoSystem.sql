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

