-- Settings database (SQLite, at basicConfig.json's DbPathSQLite): the settings and the
-- version 3 accounts.
CREATE TABLE Settings (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name TEXT NOT NULL,
    Value TEXT,
    Beschreibung TEXT,
    Berechtigungs_ID INTEGER,
    Kategorie_ID INTEGER
);
CREATE TABLE Accounts (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Username TEXT NOT NULL,
    FilePath TEXT,
    PostfachDGVSortorder TEXT
);
