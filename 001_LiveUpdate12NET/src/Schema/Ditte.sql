-- Ditte.Mdb (in PathDitte): the companies whose rows Avvia sends to Check.asp.
-- sqlite3 Ditte.Mdb < Ditte.sql
CREATE TABLE Ditte (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Denominazione TEXT, Indirizzo_Ditta TEXT, [CAP_Città] TEXT, [Città] TEXT, Provincia TEXT,
    CodFisc TEXT, Tel_Ditta TEXT, Fax_Ditta TEXT, Piva TEXT, Informazioni TEXT
);
