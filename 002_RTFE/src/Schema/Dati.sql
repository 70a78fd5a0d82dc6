-- The invoice database of RTFE (ConnStringDati's Data Source).
-- sqlite3 Dati.mdb < Dati.sql
CREATE TABLE EFatt (
    IDEF INTEGER PRIMARY KEY AUTOINCREMENT, UIDPec INT, PercorsoXML TEXT, DataFat DATETIME,
    DataConsegna DATETIME, NumFat TEXT, TD TEXT, TotFat DOUBLE, RifIDCFEF INT, Attiva BOOLEAN,
    Stato INT, Esportata BOOLEAN
);
CREATE TABLE [clienti e fornitori] (
    [ID cf] INTEGER PRIMARY KEY AUTOINCREMENT, RifIdSgl INT, denominazione TEXT, indirizzo TEXT,
    cap TEXT, comune TEXT, picf TEXT, cliente BOOLEAN, UsaValuta INT, UsaLingua INT, Utente INT,
    [RifCli/For] INT, Attivo BOOLEAN, CodFis TEXT, RifTC INT, DataRegCli DATETIME
);
CREATE TABLE ProvinceTab (IDProv INTEGER PRIMARY KEY AUTOINCREMENT, Sigla TEXT, Provincia TEXT);
