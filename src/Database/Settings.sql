-- Settings database (SQLite, at basicConfig.json's DbPathSQLite): the settings, each that
-- ExportSettings and ExportReg read with its default, and the version 3 accounts.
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
INSERT INTO Settings (Name, Value, Beschreibung) VALUES
    ('tbx_ArchivPfad', '', ''),
    ('tbx_ArchivierungsKopie1', '', ''),
    ('tbx_ArchivierungsKopie2', '', ''),
    ('tbx_ArchivSecondary', '', ''),
    ('ckb_ArchivSecondary', 'False', ''),
    ('ckb_ArchivSecondary_AddArchiv', 'False', ''),
    ('CopyCustomDocToArchive', 'False', ''),
    ('ckb_Klassifizierung', 'False', ''),
    ('ckb_RevilockEnable', 'False', ''),
    ('ckb_UserTrash', 'False', ''),
    ('tbx_TrashFolder', '', ''),
    ('ckb_DatevIF_DirektArchiv', 'False', ''),
    ('ckb_DatevIF_Duevos', 'False', ''),
    ('ckb_DatevIF_SWG', 'False', ''),
    ('ckb_SFrim', 'False', ''),
    ('Datev_Standardbuchung', '0', ''),
    ('rbn_FibuInterface', '0', ''),
    ('tbx_Berater', '', ''),
    ('tbx_datev', '', ''),
    ('tbx_Kontorahmen1', '', ''),
    ('tbx_Kontorahmen2', '', ''),
    ('cbo_BelegnummerVorDatum', 'False', ''),
    ('OCRTool_Quality', '0', ''),
    ('cbx_aktiviereMandanten', 'False', ''),
    ('UseFristenVSWExtended', 'False', ''),
    ('cbx_loadDocsOnShown', 'True', ''),
    ('UseOCRTool32Bit', 'False', ''),
    ('UseVerschlagWortungExtended', 'True', ''),
    ('UseVerschlagWortungOld', 'False', ''),
    ('chbx_benutzeDatumBeiVerschl', 'False', ''),
    ('chbx_zahlungsbedingungen', 'False', ''),
    ('AutoDeskewFromScanner', 'False', ''),
    ('UsePostfachColumnsExtended', 'False', ''),
    ('ckb_Volltextoptimierung', 'False', ''),
    ('mcbx_Dubletten', 'False', ''),
    ('RegistrierungsKey', '', '');
