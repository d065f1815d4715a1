-- Stand-in for Optima's database, which Optima keeps on MS SQL Server: schema CDN with the tables
-- and columns that the program's SQL and the Optima stand-in (stubs/Optima.vb) use, and a small seed.
DROP SCHEMA IF EXISTS CDN CASCADE;
CREATE SCHEMA CDN;
-- The program's SQL joins text with +, as MS SQL Server does.
DROP OPERATOR IF EXISTS public.+ (text, text);
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

CREATE TABLE CDN.BnkRachunki (BRa_BRaID serial PRIMARY KEY, BRa_Akronim text NOT NULL,
  BRa_Nazwa text NOT NULL, BRa_Nieaktywny int NOT NULL DEFAULT 0);
CREATE TABLE CDN.BnkRaporty (BRp_BRpID serial PRIMARY KEY,
  BRp_BRaID int NOT NULL REFERENCES CDN.BnkRachunki, BRp_NumerPelny text NOT NULL);
CREATE TABLE CDN.Kontrahenci (Knt_KntID serial PRIMARY KEY, Knt_Kod text NOT NULL, Knt_Nazwa1 text);
CREATE TABLE CDN.Pracownicy (Pra_PraID serial PRIMARY KEY, Pra_Kod text NOT NULL);
CREATE TABLE CDN.PracEtaty (PRE_PreID serial PRIMARY KEY, PRE_PraId int NOT NULL REFERENCES CDN.Pracownicy,
  PRE_Kod text NOT NULL, PRE_DataOd date NOT NULL, PRE_DataDo date NOT NULL);
-- SPL_PodmiotTyp: 1 contractor (Knt_KntID), 2 other, 3 employee (PRE_PreID of an etat record).
CREATE TABLE CDN.SchematPlatnosci (SPL_SPLID serial PRIMARY KEY, SPL_PodmiotTyp int NOT NULL,
  SPL_PodmiotID int NOT NULL, SPL_RachunekNr text NOT NULL, SPL_RachunekNr0 text NOT NULL);
CREATE TABLE CDN.DefDokumenty (DDf_DDfID serial PRIMARY KEY, DDf_Symbol text NOT NULL);
CREATE TABLE CDN.BnkZapisy (BZp_BZpID serial PRIMARY KEY,
  BZp_BRaID int NOT NULL REFERENCES CDN.BnkRachunki, BZp_BRpID int NOT NULL REFERENCES CDN.BnkRaporty,
  BZp_DDfID int NOT NULL REFERENCES CDN.DefDokumenty, BZp_Numer int NOT NULL, BZp_NumerPelny text NOT NULL,
  BZp_NumerObcy text, BZp_PodmiotTyp int, BZp_PodmiotID int, BZp_Nazwa1 text, BZp_Nazwa2 text,
  BZp_Nazwa3 text, BZp_Opis text, BZp_DataDok date NOT NULL, BZp_Kwota numeric(15, 2) NOT NULL,
  BZp_Kierunek int NOT NULL);

INSERT INTO CDN.BnkRachunki VALUES (1, 'PKO', 'Rachunek bieżący', 0), (2, 'KASA', 'Kasa gotówkowa', 0),
  (3, 'STARY', 'Rachunek zamknięty', 1);
INSERT INTO CDN.BnkRaporty VALUES (1, 1, 'RKB/1/2026/PKO'), (2, 1, 'RKB/2/2026/PKO'),
  (3, 2, 'RK/1/2026/KASA'), (4, 3, 'RKB/1/2025/STARY');
INSERT INTO CDN.Kontrahenci VALUES (1, '!NIEOKREŚLONY!', '!NIEOKREŚLONY!'), (2, 'ALFA', 'Alfa Sp. z o.o.');
INSERT INTO CDN.Pracownicy VALUES (1, 'P001');
INSERT INTO CDN.PracEtaty VALUES (1, 1, 'P001', '2020-01-01', '2023-12-31'), (2, 1, 'P001', '2024-01-01', '2999-12-31');
INSERT INTO CDN.SchematPlatnosci VALUES
  (1, 1, 2, 'PL 61 1090 1014 0000 0712 1981 2874', '61109010140000071219812874'),
  (2, 3, 1, '27 1140 2004 0000 3002 0135 5387', '27114020040000300201355387');
INSERT INTO CDN.DefDokumenty VALUES (1, 'KP'), (2, 'KW');
