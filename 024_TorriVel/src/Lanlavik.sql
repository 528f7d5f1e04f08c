-- Lanlavik.mdb, TorriVel's store of the bookings read from the channel (Jet DDL; one
-- statement per ';' at a line end). Read by the Jet stand-in (stubs/Jet) when Lanlavik.mdb
-- does not exist yet.

CREATE TABLE AddOns (
    AddOnID COUNTER PRIMARY KEY,
    ResID LONG DEFAULT 0,
    UID LONG DEFAULT 0,
    Category LONG DEFAULT 0,
    CategoryString TEXT(255),
    Name TEXT(255),
    PrimarySelected LONG DEFAULT 0,
    SecondarySelected LONG DEFAULT 0,
    PricePerPice CURRENCY DEFAULT 0,
    Price CURRENCY DEFAULT 0
);

CREATE TABLE Guests (
    GuestID COUNTER PRIMARY KEY,
    ResID LONG DEFAULT 0,
    Salutation TEXT(255),
    Title TEXT(255),
    ForeName TEXT(255),
    MiddleName TEXT(255),
    FamilyName TEXT(255),
    Company TEXT(255),
    Street TEXT(255),
    ZipCode TEXT(255),
    City TEXT(255),
    State TEXT(255),
    Country TEXT(255),
    CountryAsIso6392 TEXT(255),
    Phone TEXT(255),
    Phone2 TEXT(255),
    Mobile TEXT(255),
    Mobile2 TEXT(255),
    Fax TEXT(255),
    Fax2 TEXT(255),
    Email TEXT(255),
    Email2 TEXT(255),
    Url TEXT(255),
    Url2 TEXT(255)
);

CREATE TABLE Nights (
    NightsID COUNTER PRIMARY KEY,
    RoomsID LONG DEFAULT 0,
    Datum DATETIME
);

CREATE TABLE Rates (
    RatesID COUNTER PRIMARY KEY,
    NightsID LONG DEFAULT 0,
    UID LONG DEFAULT 0,
    Name TEXT(255),
    Quantity LONG DEFAULT 0,
    NumberOfPersons LONG DEFAULT 0,
    PricePerPiece CURRENCY DEFAULT 0,
    Price CURRENCY DEFAULT 0
);

CREATE TABLE Reservations (
    ResID COUNTER PRIMARY KEY,
    ResiGoResNr LONG DEFAULT 0,
    UID LONG DEFAULT 0,
    RefUID LONG DEFAULT 0,
    PropertyID LONG DEFAULT 0,
    Status LONG DEFAULT 0,
    StatusString TEXT(255),
    Typ LONG DEFAULT 0,
    TypString TEXT(255),
    Created DATETIME,
    SumTotal CURRENCY DEFAULT 0,
    SumRooms CURRENCY DEFAULT 0,
    SumAddOns CURRENCY DEFAULT 0,
    SumThirdPartyAddOns CURRENCY DEFAULT 0,
    CurrencyEnum LONG DEFAULT 0,
    CurrencyString TEXT(255),
    Title TEXT(255),
    LanguageAsIso6392 TEXT(255),
    Street TEXT(255),
    ZipCode TEXT(255),
    City TEXT(255),
    State TEXT(255),
    Country TEXT(255),
    CountryAsIso6392 TEXT(255),
    Phone TEXT(255),
    Phone2 TEXT(255),
    Mobile TEXT(255),
    Mobile2 TEXT(255),
    Fax TEXT(255),
    Fax2 TEXT(255),
    Email TEXT(255),
    Email2 TEXT(255),
    Url TEXT(255),
    Url2 TEXT(255),
    CardType LONG DEFAULT 0,
    CardTypeString TEXT(255),
    NumberMasked TEXT(255),
    ValidUntilMonth LONG DEFAULT 0,
    ValidUntilYear LONG DEFAULT 0,
    Owner TEXT(255),
    Comments MEMO,
    ChannelUID LONG DEFAULT 0,
    ChannelName TEXT(255),
    AgentUID LONG DEFAULT 0,
    AgentName TEXT(255),
    OptionsSmokingPreferece LONG DEFAULT 0,
    OptionsSmokingPrefereceString TEXT(255),
    OptionsArrivalTime TEXT(255),
    OptionsNewsletterSubscribed YESNO DEFAULT No,
    ResExternalDataNumber TEXT(255),
    ResExternalDataRateCode TEXT(255),
    ResExternalDataUniqueID TEXT(255),
    ResExternalHasCancellationFees YESNO DEFAULT No,
    ResExternalCancellationPeriod LONG DEFAULT 0,
    ResExternalCancellationValue CURRENCY DEFAULT 0,
    ResExternalCancellationValueType LONG DEFAULT 0,
    ResExternalCancellationValueTypeString TEXT(255),
    ResExternalAgentyIATA TEXT(255)
);

CREATE TABLE Rooms (
    RoomsID COUNTER PRIMARY KEY,
    ResID LONG DEFAULT 0,
    UID LONG DEFAULT 0,
    Name TEXT(255),
    Category LONG DEFAULT 0,
    CategoryString TEXT(255)
);

CREATE TABLE ThirdPartyAddOn (
    tpAddOnID COUNTER PRIMARY KEY,
    ResID LONG DEFAULT 0,
    Category LONG DEFAULT 0,
    CategoryString TEXT(255),
    Description TEXT(255),
    Price CURRENCY DEFAULT 0
);

