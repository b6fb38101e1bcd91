-- STAND-IN for SQL Server: the sample ERP database, only the tables and columns that the program
-- reads. Dates of the recent invoices follow the day the data is loaded; the 2013 invoices lie
-- before and after the demo limit (2013-10-17). Run by the owning login after setup.sql.
CREATE TABLE dbo.sl_Magazyn (mag_Id int PRIMARY KEY, mag_Symbol varchar(20), mag_Nazwa varchar(50),
  mag_Glowny bit, mag_Status int);
CREATE TABLE dbo.adr__Ewid (adr_Id int PRIMARY KEY, adr_TypAdresu int, adr_Nazwa varchar(50),
  adr_NazwaPelna varchar(255), adr_NIP varchar(20), adr_Adres varchar(100), adr_Kod varchar(10),
  adr_Miejscowosc varchar(40), adr_Telefon varchar(35));
CREATE TABLE dbo.adr_Historia (adrh_Id int PRIMARY KEY, adrh_Nazwa varchar(50));
CREATE TABLE dbo.sl_Kategoria (kat_Id int PRIMARY KEY, kat_Nazwa varchar(50));
CREATE TABLE dbo.kh__Kontrahent (kh_Id int PRIMARY KEY, kh_Symbol varchar(20),
  kh_Pole1 varchar(50), kh_Pole2 varchar(50), kh_Pole3 varchar(50), kh_Pole4 varchar(50),
  kh_Pole5 varchar(50), kh_Pole6 varchar(50), kh_Pole7 varchar(50), kh_Pole8 varchar(50));
CREATE TABLE dbo.kh_parametrG (khp_Nazwa1 varchar(30), khp_Nazwa2 varchar(30), khp_Nazwa3 varchar(30),
  khp_Nazwa4 varchar(30), khp_Nazwa5 varchar(30), khp_Nazwa6 varchar(30), khp_Nazwa7 varchar(30),
  khp_Nazwa8 varchar(30));
CREATE TABLE dbo.tw__Towar (tw_Id int PRIMARY KEY, tw_Symbol varchar(20), tw_Nazwa varchar(50),
  tw_PKWiU varchar(20), tw_PodstKodKresk varchar(20),
  tw_Pole1 varchar(50), tw_Pole2 varchar(50), tw_Pole3 varchar(50), tw_Pole4 varchar(50),
  tw_Pole5 varchar(50), tw_Pole6 varchar(50), tw_Pole7 varchar(50), tw_Pole8 varchar(50));
CREATE TABLE dbo.tw_parametr (twp_Nazwa1 varchar(30), twp_Nazwa2 varchar(30), twp_Nazwa3 varchar(30),
  twp_Nazwa4 varchar(30), twp_Nazwa5 varchar(30), twp_Nazwa6 varchar(30), twp_Nazwa7 varchar(30),
  twp_Nazwa8 varchar(30));
CREATE TABLE dbo.dok__Dokument (dok_Id int PRIMARY KEY, dok_Typ int, dok_Podtyp int, dok_MagId int,
  dok_Nr int, dok_NrPelny varchar(30), dok_DataWyst timestamp, dok_DataMag timestamp,
  dok_PlatTermin timestamp, dok_PlatnikId int, dok_PlatnikAdreshId int, dok_KatId int,
  dok_WartBrutto numeric(18,2), dok_CenyTyp int);
CREATE TABLE dbo.dok_Pozycja (ob_Id int PRIMARY KEY, ob_DokHanId int, ob_DokMagId int, ob_DokHanLp int,
  ob_DoId int, ob_TowId int, ob_Znak int, ob_Ilosc numeric(18,4), ob_Jm varchar(10),
  ob_CenaWaluta numeric(18,2), ob_CenaNetto numeric(18,2), ob_CenaBrutto numeric(18,2),
  ob_Rabat numeric(5,2), ob_VatProc numeric(5,2), ob_WartNetto numeric(18,2), ob_WartVat numeric(18,2),
  ob_WartBrutto numeric(18,2), ob_WartMag numeric(18,2), ob_Termin timestamp, ob_NumerSeryjny varchar(40));
CREATE TABLE dbo.dok_MagRuch (mr_Id int PRIMARY KEY, mr_PozId int, mr_SeriaId int, mr_Ilosc numeric(18,4));
CREATE TABLE dbo.ins_ident (ido_nazwa varchar(50) PRIMARY KEY, ido_wartosc int, ido_minIdValue int);
CREATE TABLE dbo.pd_Uzytkownik (uz_Id int PRIMARY KEY, uz_Nazwisko varchar(50), uz_Imie varchar(30),
  uz_Haslo varchar(30), uz_MagId int, uz_KasaId int, uz_Status int);
CREATE VIEW dbo.vwZstSprzWgKhnt AS
  SELECT D.dok_Id, P.ob_Id, P.ob_TowId FROM dbo.dok__Dokument D
  JOIN dbo.dok_Pozycja P ON P.ob_DokHanId = D.dok_Id WHERE D.dok_Typ = 2;

INSERT INTO dbo.sl_Magazyn VALUES (1, 'MAG', 'Magazyn główny', B'1', 1), (2, 'HURT', 'Hurtownia Łódź', B'0', 1),
  (3, 'ARCH', 'Magazyn zamknięty', B'0', 0);
INSERT INTO dbo.adr__Ewid VALUES (1, 8, 'Hurtownia Żółw', E'Hurtownia Leków Żółw\r\nSpółka z o.o.',
  '111-11-11-111', 'ul. Piłsudskiego 12', '90-001', 'Łódź', '42 123 45 67');
INSERT INTO dbo.adr_Historia VALUES (1, 'Apteka Pod Orłem s.c.'), (2, 'Apteka Słoneczna Jan Wiśniewski'),
  (3, 'Przychodnia Zdrowie Sp. z o.o.');
INSERT INTO dbo.sl_Kategoria VALUES (1, 'Apteki');
INSERT INTO dbo.kh__Kontrahent VALUES
  (1, 'ORZEL', 'DOST-0017', 'ŁDZ/4411', NULL, NULL, NULL, NULL, NULL, NULL),
  (2, 'SLONECZNA', 'DOST-0042', 'ŁDZ/4520', NULL, NULL, NULL, NULL, NULL, NULL),
  (3, 'ZDROWIE', 'DOST-0108', NULL, NULL, NULL, NULL, NULL, NULL, NULL);
INSERT INTO dbo.kh_parametrG VALUES ('Identyfikator dostawcy', 'Kod odbiorcy', NULL, NULL, NULL, NULL, NULL, NULL);
INSERT INTO dbo.tw__Towar VALUES
  (1, 'APAP500', 'Apap 500 mg, 12 tabletek', '21.20.13.0', '5909990733828', '100023456789', 'Przeciwbólowe', NULL, NULL, NULL, NULL, NULL, NULL),
  (2, 'WITC1000', 'Witamina C 1000 mg, 30 kapsułek', '21.20.11.0', '5906204017133', '100098765432', NULL, NULL, NULL, NULL, NULL, NULL, NULL),
  (3, 'ZYWOKOST', 'Maść żywokostowa 50 g', '20.42.15.0', '5907529485129', '100055500011', NULL, NULL, NULL, NULL, NULL, NULL, NULL),
  (4, 'TRANSPORT', 'Usługa transportowa', '49.41.19.0', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
INSERT INTO dbo.tw_parametr VALUES ('Kod BLOZ-12', 'Grupa', NULL, NULL, NULL, NULL, NULL, NULL);
INSERT INTO dbo.pd_Uzytkownik VALUES (1, 'Kowalski', 'Jan', 'tajne', 1, 1, 1), (2, 'Żak', 'Łucja', 'hasło', 2, 1, 1),
  (3, 'Nowak', 'Piotr', '', 1, 1, 0);
INSERT INTO dbo.ins_ident VALUES ('dok__Dokument', 300, 0), ('dok_Pozycja', 300, 0);

-- a delivery (PZ, type 10) with four batches, and its stock movements (each batch is its own series)
INSERT INTO dbo.dok__Dokument VALUES
  (100, 10, 0, 1, 1, 'PZ 1/MAG', current_date - 20, current_date - 20, NULL, NULL, 1, NULL, 3000.00, 1),
  (201, 2, 0, 1, 1, 'FS 1/MAG', current_date - 10, current_date - 10, current_date + 4, 1, 1, 1, 231.20, 1),
  (202, 2, 0, 1, 2, 'FS 2/MAG', current_date - 3, current_date - 3, current_date + 11, 2, 2, NULL, 221.40, 0),
  (203, 2, 0, 1, 3, 'FS 3/MAG', current_date, NULL, NULL, 3, 3, 1, 17.70, 1),
  (204, 2, 0, 2, 1, 'FS 1/HURT', current_date - 5, current_date - 5, current_date + 9, 1, 1, NULL, 46.14, 1),
  (205, 2, 0, 1, 7, 'FS 7/2013', '2013-10-10', '2013-10-10', '2013-10-24', 2, 2, NULL, 10.80, 1),
  (206, 2, 0, 1, 9, 'FS 9/2013', '2013-11-05', '2013-11-05', '2013-11-19', 1, 1, NULL, 15.38, 1);
INSERT INTO dbo.dok_Pozycja VALUES
  (101, NULL, 100, 1, NULL, 1, 1, 100, 'op.', 3.00, 3.00, 3.24, 0, 8, 300.00, 24.00, 324.00, 300.00, '2027-05-31', 'AP2311A'),
  (102, NULL, 100, 2, NULL, 1, 1, 100, 'op.', 3.10, 3.10, 3.35, 0, 8, 310.00, 24.80, 334.80, 310.00, '2027-11-30', 'AP2402B'),
  (103, NULL, 100, 3, NULL, 2, 1, 50, 'op.', 8.00, 8.00, 9.84, 0, 23, 400.00, 92.00, 492.00, 400.00, '2028-03-31', 'WC0001'),
  (104, NULL, 100, 4, NULL, 3, 1, 20, 'szt.', 60.00, 60.00, 73.80, 0, 23, 1200.00, 276.00, 1476.00, 1200.00, '2027-08-31', 'ZYW-77'),
  (211, 201, NULL, 1, NULL, 1, 1, 30, 'op.', 5.00, 5.00, 5.40, 0, 8, 150.00, 12.00, 162.00, 92.00, NULL, NULL),
  (212, 201, NULL, 2, NULL, 2, 1, 5, 'op.', 12.50, 12.50, 15.38, 10, 23, 56.25, 12.95, 69.20, 40.00, NULL, NULL),
  (221, 202, NULL, 1, NULL, 3, 1, 2, 'szt.', 123.00, 100.00, 123.00, 10, 23, 180.00, 41.40, 221.40, 120.00, NULL, NULL),
  (231, 203, NULL, 1, NULL, 1, 1, 1, 'op.', 5.00, 5.00, 5.40, 0, 8, 5.00, 0.40, 5.40, 3.10, NULL, NULL),
  (232, 203, NULL, 2, NULL, 4, 1, 1, 'usł.', 10.00, 10.00, 12.30, 0, 23, 10.00, 2.30, 12.30, 0.00, NULL, NULL),
  (241, 204, NULL, 1, NULL, 2, 1, 3, 'op.', 12.50, 12.50, 15.38, 0, 23, 37.50, 8.64, 46.14, 24.00, NULL, NULL),
  (251, 205, NULL, 1, NULL, 1, 1, 2, 'op.', 5.00, 5.00, 5.40, 0, 8, 10.00, 0.80, 10.80, 6.00, NULL, NULL),
  (261, 206, NULL, 1, NULL, 2, 1, 1, 'op.', 12.50, 12.50, 15.38, 0, 23, 12.50, 2.88, 15.38, 8.00, NULL, NULL);
-- sales movements: FS 1/MAG line 1 draws 20 from batch AP2311A and 10 from AP2402B; the service
-- line of FS 3/MAG has none
INSERT INTO dbo.dok_MagRuch VALUES (1001, 101, 1001, 100), (1002, 102, 1002, 100), (1003, 103, 1003, 50),
  (1004, 104, 1004, 20), (2001, 211, 1001, 20), (2002, 211, 1002, 10), (2003, 212, 1003, 5),
  (2004, 221, 1004, 2), (2005, 231, 1002, 1), (2006, 241, 1003, 3), (2007, 251, 1001, 2), (2008, 261, 1003, 1);
