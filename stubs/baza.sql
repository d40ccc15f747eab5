-- Stand-in for the ERP's databases, not the ERP itself: the configuration database with the list
-- of companies and two company databases (firma.sql). Loaded anew by stubs/start_db.sh.
SET client_min_messages TO warning;
DROP DATABASE IF EXISTS konfiguracja WITH (FORCE);
DROP DATABASE IF EXISTS firma_demo WITH (FORCE);
DROP DATABASE IF EXISTS firma_druga WITH (FORCE);
CREATE DATABASE konfiguracja;
CREATE DATABASE firma_demo;
CREATE DATABASE firma_druga;

\c konfiguracja
CREATE SCHEMA cdn;
CREATE TABLE cdn.Bazy (Baz_BazID serial PRIMARY KEY, Baz_Nazwa varchar(100), Baz_NazwaBazy varchar(100));
INSERT INTO cdn.Bazy (Baz_Nazwa, Baz_NazwaBazy) VALUES ('Firma Demo Sp. z o.o.', 'firma_demo'), ('Druga Firma S.A.', 'firma_druga');

\c firma_demo
\ir firma.sql
\c firma_druga
\ir firma.sql
