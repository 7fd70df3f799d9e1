-- TalbeRix: the tables and seed rows of the document store.
-- Plain SQL that both SQL Server and SQLite accept (the SQL Server stand-in in stubs/SqlServer runs it
-- in SQLite). Column types INT, VARCHAR(n), BIT, DATETIME, FLOAT, IMAGE only; the first column of every
-- table is its key.

CREATE TABLE LC_Dokument (
    DokumentNr INT NOT NULL PRIMARY KEY,
    KeyValue INT,
    DokType INT,
    DokumenttypNr INT,
    Bezeichnung VARCHAR(255),
    Beschreibung VARCHAR(4000),
    Filename VARCHAR(255),
    OriginalFilename_incl_Path VARCHAR(1000),
    Version VARCHAR(50),
    VersionsNr VARCHAR(50),
    Versionsdatum DATETIME,
    Erstellt_am DATETIME,
    Mutiert_am DATETIME,
    Mutierer INT,
    Aktiv BIT,
    SecurityLevelNr INT,
    DocImage IMAGE
);

CREATE TABLE LC_Dokumenttyp (
    Dokumenttypnr INT NOT NULL PRIMARY KEY,
    Bezeichnung VARCHAR(255),
    Erstellt_am DATETIME,
    Mutiert_am DATETIME,
    Mutierer INT,
    Aktiv BIT
);

INSERT INTO LC_Dokumenttyp (Dokumenttypnr, Bezeichnung, Erstellt_am, Mutiert_am, Mutierer, Aktiv) VALUES
    (1, 'Dokument', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1),
    (2, 'Testdrehbuch', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1),
    (3, 'Vertrag', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1),
    (4, 'Protokoll', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1),
    (5, 'Offerte', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1),
    (6, 'Hyperlink', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1);

CREATE TABLE LC_DokumentAblageort (
    DokumentablageortNr INT NOT NULL PRIMARY KEY,
    DokumentNr INT,
    DokumentablagetypNr INT,
    Ablageort VARCHAR(255),
    Beschreibung VARCHAR(255),
    Erstellt_am DATETIME,
    Mutiert_am DATETIME,
    Mutierer INT,
    Aktiv BIT,
    MandantNr INT
);

CREATE TABLE LC_DokumentAblageTyp (
    DokumentAblageTypNr INT NOT NULL PRIMARY KEY,
    Bezeichnung VARCHAR(255),
    Erstellt_am DATETIME,
    Mutiert_am DATETIME,
    Mutierer INT,
    Aktiv BIT,
    MandantNr INT
);

INSERT INTO LC_DokumentAblageTyp (DokumentAblageTypNr, Bezeichnung, Erstellt_am, Mutiert_am, Mutierer, Aktiv, MandantNr) VALUES
    (1, 'Archiv', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, 1),
    (2, 'Laufwerk', '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, 1);

CREATE TABLE Key_Tabelle (
    Tabelle VARCHAR(255) NOT NULL PRIMARY KEY,
    Keyvalue INT
);

CREATE TABLE Spalten (
    Eintragnr INT NOT NULL PRIMARY KEY,
    Tabelle VARCHAR(255),
    Tabellenspalte VARCHAR(255),
    Spaltenname VARCHAR(255),
    Locked BIT,
    AlsHacken BIT,
    Breite INT,
    Reihenfolge INT,
    TipText VARCHAR(255),
    Aktiv BIT,
    Erstellt_am DATETIME,
    Mutiert_am DATETIME,
    Mutierer INT,
    MandantNr INT,
    Numberformat VARCHAR(255)
);

INSERT INTO Spalten (Eintragnr, Tabelle, Tabellenspalte, Spaltenname, Locked, AlsHacken, Breite, Reihenfolge, TipText, Aktiv, Erstellt_am, Mutiert_am, Mutierer, MandantNr, Numberformat) VALUES
    (1, 'Dokument', 'Dokumentnr', 'Nr.', 1, 0, 40, 1, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (2, 'Dokument', 'DokIcon', 'Typ', 1, 0, 30, 2, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (3, 'Dokument', 'Bezeichnung', 'Bezeichnung', 1, 0, 180, 3, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (4, 'Dokument', 'Beschreibung', 'Beschreibung', 1, 0, 200, 4, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (5, 'Dokument', 'Filename', 'Datei', 1, 0, 150, 5, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (6, 'Dokument', 'Version', 'Version', 1, 0, 60, 6, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (7, 'Dokument', 'Versionsdatum', 'Versionsdatum', 1, 0, 90, 7, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (8, 'Dokument', 'Aktiv', 'Aktiv', 1, 1, 40, 8, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (9, 'Dokument', 'Erstellt_am', 'Erstellt am', 1, 0, 110, 9, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, ''),
    (10, 'Dokument', 'Mutiert_am', 'Mutiert am', 1, 0, 110, 10, '', 1, '2024-01-01 00:00:00', '2024-01-01 00:00:00', 1, 1, '');

CREATE TABLE Gremium (
    Gremiumnr INT NOT NULL PRIMARY KEY,
    Bezeichnung VARCHAR(255),
    Type INT,
    Subtype INT,
    Aktiv BIT
);

INSERT INTO Gremium (Gremiumnr, Bezeichnung, Type, Subtype, Aktiv) VALUES
    (1, 'Verwaltungsrat', 1, 1, 1),
    (2, 'Geschäftsleitung', 1, 2, 1),
    (3, 'Projektausschuss', 2, 1, 1);
