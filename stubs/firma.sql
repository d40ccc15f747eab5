-- Stand-in for a company database of the ERP, not the ERP itself.
CREATE SCHEMA cdn;
CREATE TABLE cdn.Firma (Fir_FirID serial PRIMARY KEY, Fir_Numer int, Fir_Wartosc varchar(100));
INSERT INTO cdn.Firma (Fir_Numer, Fir_Wartosc) VALUES (1494, '1');

CREATE TABLE cdn.Kontrahenci (Knt_KntID serial PRIMARY KEY, Knt_PodmiotTyp int NOT NULL DEFAULT 1,
    Knt_Kod varchar(50), Knt_Nazwa1 varchar(50), Knt_Nazwa2 varchar(50), Knt_Nazwa3 varchar(50),
    Knt_Nip varchar(20), Knt_NipKraj varchar(2), Knt_NipE varchar(20),
    Knt_KodPocztowy varchar(10), Knt_Miasto varchar(50), Knt_Ulica varchar(100));
INSERT INTO cdn.Kontrahenci (Knt_Kod, Knt_Nazwa1, Knt_Nip, Knt_NipKraj, Knt_NipE, Knt_KodPocztowy, Knt_Miasto, Knt_Ulica) VALUES
    ('!NIEOKREŚLONY!', '!NIEOKREŚLONY!', '', '', '', '', '', ''),
    ('HURTOWNIA', 'Hurtownia Spożywcza Sp. z o.o.', '525-000-11-22', '', '5250001122', '00-950', 'Warszawa', 'Polna 1'),
    ('EXPORT', 'Export GmbH', '123456789', 'DE', 'DE123456789', '10115', 'Berlin', 'Hauptstraße 5');

CREATE TABLE cdn.FormyPlatnosci (FPl_FPlID serial PRIMARY KEY, FPl_Nazwa varchar(20));
INSERT INTO cdn.FormyPlatnosci (FPl_Nazwa) VALUES ('gotówka'), ('przelew');

CREATE TABLE cdn.EwidencjaDodatkowa (Edk_EdkID serial PRIMARY KEY, Edk_Typ int, Edk_Rejestr varchar(20),
    Edk_NumerNr int, Edk_NumerObcy varchar(256), Edk_PodmiotTyp int, Edk_PodmiotID int, Edk_NipE varchar(20),
    Edk_MagazynZrodlowy varchar(256), Edk_MagazynDocelowy varchar(256),
    Edk_DataDok date, Edk_DataOpe date, Edk_DataWys date, Edk_FPlID int, Edk_KwotaRazem numeric(15, 2));
