-- Schema of the local PostgreSQL database that stands in for Optima's SQL Server: the tables that
-- the program and the stand-in in stubs/ use, and their seed. Loading it drops what was there.
SET client_encoding = 'UTF8';
SET client_min_messages = warning;
DROP SCHEMA IF EXISTS cdn CASCADE;
CREATE SCHEMA cdn;

CREATE TABLE cdn.Bazy (Baz_BazID serial PRIMARY KEY, Baz_Nazwa text NOT NULL);
CREATE TABLE cdn.Firma (Fir_Numer int PRIMARY KEY, Fir_Wartosc text);
CREATE TABLE cdn.Kontrahenci (
    Knt_KntID serial PRIMARY KEY, Knt_Kod text NOT NULL UNIQUE,
    Knt_Nazwa1 text DEFAULT '', Knt_Nazwa2 text DEFAULT '', Knt_Nazwa3 text DEFAULT '',
    Knt_NipKraj text DEFAULT '', Knt_NipE text DEFAULT '', Knt_Nip text DEFAULT '',
    Knt_KrajISO text DEFAULT '', Knt_Finalny int DEFAULT 0, Knt_Export int DEFAULT 0,
    Knt_Ulica text DEFAULT '', Knt_KodPocztowy text DEFAULT '', Knt_Miasto text DEFAULT '', Knt_Kraj text DEFAULT '');
CREATE TABLE cdn.FormyPlatnosci (FPl_FPlID serial PRIMARY KEY, FPl_Nazwa text NOT NULL);
CREATE TABLE cdn.Waluty (WNa_WNaID serial PRIMARY KEY, WNa_Symbol text NOT NULL, WNa_Kurs numeric(15,4) NOT NULL);
CREATE TABLE cdn.EwidencjeDodatkowe (
    EDO_ID serial PRIMARY KEY, EDO_PodmiotTyp int, EDO_PodID int REFERENCES cdn.Kontrahenci, EDO_NipE text,
    EDO_NumerObcy text, EDO_Typ int, EDO_Rejestr text,
    EDO_DataDok date, EDO_DataWys date, EDO_DataOpe date, EDO_Termin date,
    EDO_FPlID int REFERENCES cdn.FormyPlatnosci, EDO_Waluta text DEFAULT 'PLN',
    EDO_KwotaRazem numeric(15,2), EDO_KwotaRazemSys numeric(15,2));

INSERT INTO cdn.Bazy (Baz_Nazwa) VALUES ('Firma demonstracyjna');
-- Setting 1494 turns the NIP check on.
INSERT INTO cdn.Firma VALUES (1494, '1');
-- The first contractor, ID 1.
INSERT INTO cdn.Kontrahenci (Knt_Kod, Knt_Nazwa1) VALUES ('!NIEOKREŚLONY!', '!NIEOKREŚLONY!');
INSERT INTO cdn.FormyPlatnosci (FPl_Nazwa) VALUES ('przelew'), ('gotówka');
INSERT INTO cdn.Waluty (WNa_Symbol, WNa_Kurs) VALUES ('EUR', 4.2500);
