-- Stands in for the host planning program's database: the tables the time tracking reads.
DROP TABLE IF EXISTS Ordner, Projekte, Kalender, Vorgaenge, Balken, Zeiten, tblAbsence;
CREATE TABLE Ordner (Ord_ID INT PRIMARY KEY, Bezeich VARCHAR(100), Kennung INT);
CREATE TABLE Projekte (Ord_ID INT, Pro_ID INT, ID_Nr VARCHAR(20), Bezeich VARCHAR(100), Kennung INT, Kal_ID INT,
  PRIMARY KEY (Ord_ID, Pro_ID));
CREATE TABLE Kalender (Kal_ID INT, Bezeich VARCHAR(100), Wochentag INT, Von TIME, Bis TIME);
CREATE TABLE Vorgaenge (Ord_ID INT, Pro_ID INT, Vor_ID INT, Parent_ID INT, Bezeich VARCHAR(100), Sort INT,
  PRIMARY KEY (Ord_ID, Pro_ID, Vor_ID));
CREATE TABLE Balken (Ord_ID INT, Pro_ID INT, Vor_ID INT, Dat_ID INT, ID_Nr VARCHAR(20), Beginn DATETIME, Ende DATETIME,
  Aufwand DOUBLE, Auslastung DOUBLE, Erledigt TINYINT, ErledigtProz DOUBLE, PRIMARY KEY (Ord_ID, Pro_ID, Vor_ID, Dat_ID));
CREATE TABLE Zeiten (Time_ID INT PRIMARY KEY, Ord_ID INT, Pro_ID INT, Vor_ID INT, Dat_ID INT, ID_Nr VARCHAR(20),
  Beginn DATETIME, Ende DATETIME, Auslastung DOUBLE, Aufwand DOUBLE, Notiz VARCHAR(1000));
CREATE TABLE tblAbsence (ID INT PRIMARY KEY, ID_Nr VARCHAR(20), Beginn DATETIME, Ende DATETIME, Grund VARCHAR(100));
