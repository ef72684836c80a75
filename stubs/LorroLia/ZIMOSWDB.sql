-- Stand-in for the Access software database: its three tables for SQLite, with the columns that
-- DBManager's SQL and ZIMOSWDBDataSet use. Make the file with: sqlite3 FILE < ZIMOSWDB.sql
CREATE TABLE ProduktTyp (ID INTEGER PRIMARY KEY, HT INTEGER, ST INTEGER, G INTEGER, ProduktName TEXT);
CREATE TABLE Beschreibung (ID INTEGER PRIMARY KEY, DE TEXT, EN TEXT, TitelDE TEXT, TitelEN TEXT);
CREATE TABLE SWVersion (ID INTEGER PRIMARY KEY, ProduktID INTEGER, Hnr INTEGER, Nnr INTEGER, Rev INTEGER, Vtxt TEXT,
    stable BOOLEAN, FileLink TEXT, BeschreibungsID INTEGER, Datum DATETIME, InternVersion TEXT);
