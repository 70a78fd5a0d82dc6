-- RT12.Mde (beside LiveUpdate12.NET.exe) and the RT12.mde of a release: the tables GoUpdate reads and writes.
-- sqlite3 RT12.Mde < RT12.sql
CREATE TABLE IniTab (
    ID INT PRIMARY KEY, VersioneDATI TEXT, VersioneDITTE TEXT, ReleaseRT DATETIME,
    LastLink TEXT, PathUltimoAggiornamento TEXT
);
CREATE TABLE Launcher (ID INT PRIMARY KEY, Comando TEXT);
CREATE TABLE InstalledPrinters (ID INT PRIMARY KEY, NomeStampante TEXT);
CREATE TABLE ModuliAggiunti (ID INT PRIMARY KEY, Modulo TEXT);
CREATE TABLE Margini_Rpt (ID INT PRIMARY KEY, Report TEXT, Margine DOUBLE);
CREATE TABLE Pulsanti (ID INT PRIMARY KEY, Pulsante TEXT);
