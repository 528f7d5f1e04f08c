-- Nordanex.mdb, PririBex's store of the bookings read from the channel (Jet DDL; one
-- statement per ';' at a line end). Read by the Jet stand-in (stubs/Jet) when Nordanex.mdb
-- does not exist yet.

CREATE TABLE Reservations (
    ResID COUNTER PRIMARY KEY,
    ResiGoResNr LONG DEFAULT 0,
    CreateDateTime DATETIME,
    RoomStayReservation YESNO DEFAULT No,
    ID LONG DEFAULT 0,
    Typ LONG DEFAULT 0,
    NumberOfUnits LONG DEFAULT 0,
    RoomTypeCode LONG DEFAULT 0,
    RoomName TEXT(255),
    BookingCode LONG DEFAULT 0,
    AmountAfterTax CURRENCY DEFAULT 0,
    CurrencyCode TEXT(255),
    Abreise DATETIME,
    Anreise DATETIME,
    ResGuestRPH LONG DEFAULT 0,
    ProfileType LONG DEFAULT 0,
    Gender TEXT(255),
    GivenName TEXT(255),
    Surname TEXT(255),
    Telephone TEXT(255),
    Email TEXT(255),
    FormattedInd YESNO DEFAULT No,
    StreetNmbr TEXT(255),
    CityName TEXT(255),
    PostalCode TEXT(255),
    CountryName TEXT(255),
    Personen LONG DEFAULT 0,
    GuestViewable YESNO DEFAULT No,
    Bemerkung MEMO
);

