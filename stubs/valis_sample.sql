-- Valis sample database on PostgreSQL, standing in for the Oracle schema C##VALIS.
-- Run as the postgres superuser; it drops and recreates role and database, so it can be run again:
--   runuser -u postgres -- psql -v ON_ERROR_STOP=1 -q -f - < stubs/valis_sample.sql
-- Names are unquoted (so lower case); the Oracle stand-in reports unquoted column names in upper case.

SET client_min_messages = warning;
DROP DATABASE IF EXISTS "VALIS" WITH (FORCE);
DROP ROLE IF EXISTS "C##VALIS";
CREATE ROLE "C##VALIS" LOGIN PASSWORD 'valis';
CREATE DATABASE "VALIS" OWNER "C##VALIS";
\connect "VALIS"
SET ROLE "C##VALIS";

-- Oracle's dictionary view: columns of the connected user's own tables and views, upper-case names.
CREATE VIEW user_tab_columns AS
SELECT upper(c.relname::text) AS table_name, upper(a.attname::text) AS column_name,
       upper(format_type(a.atttypid, a.atttypmod)) AS data_type, a.attnum::bigint AS column_id
  FROM pg_class c JOIN pg_attribute a ON a.attrelid = c.oid
 WHERE c.relkind IN ('r', 'v') AND a.attnum > 0 AND NOT a.attisdropped
   AND pg_get_userbyid(c.relowner) = current_user AND c.relname <> 'user_tab_columns';

-- the project list
CREATE TABLE v_datenbank (id bigint PRIMARY KEY, name text);
INSERT INTO v_datenbank VALUES (1, 'Rheinhafen'), (2, 'Talstrasse');

-- project 1 'Rheinhafen': PLAN 3 data in X 1000..1300, Y 2000..2200 (m); PLAN 2 rows in the title block (paper mm)
CREATE TABLE v_1_objekttyp (id bigint PRIMARY KEY, name text, name_v text, lage integer);
CREATE TABLE v_1_objekttypfeld (objtyp_id bigint, name text, typ integer, msk text, wert text, row integer, col integer);
CREATE TABLE v_1_leitung (id bigint PRIMARY KEY, obj_type bigint, segment_id integer[], segment_type integer[], code text,
                          bezeichnung text, baujahr integer, durchmesser double precision);
CREATE TABLE v_1_schacht (id bigint PRIMARY KEY, obj_type bigint, segment_id integer[], segment_type integer[], code text,
                          bezeichnung text, baujahr integer, tiefe double precision);
CREATE TABLE v_1_punkt (id bigint PRIMARY KEY, x double precision, y double precision, z double precision,
                        code text, layer integer, plan integer, marker_rot double precision);
CREATE TABLE v_1_grafik (id bigint PRIMARY KEY, punkt_id integer[], code text, layer integer, plan integer);
CREATE TABLE v_1_besch (id bigint PRIMARY KEY, x double precision, y double precision, text text,
                        code text, layer integer, plan integer, marker_rot double precision);
CREATE TABLE v_1_symbol (id bigint PRIMARY KEY, hook_id bigint, code text, layer integer, plan integer, marker_rot double precision);
CREATE TABLE v_1_flaeche (id bigint PRIMARY KEY, verb_id integer[], insel_anz integer, insel_id integer[],
                          code text, layer integer, plan integer);
CREATE TABLE v_1_hektar (id bigint PRIMARY KEY, x double precision, y double precision,
                         code text, layer integer, plan integer, marker_rot double precision);

INSERT INTO v_1_objekttyp VALUES (1, 'LEITUNG', 'V_1_LEITUNG', 0), (2, 'SCHACHT', 'V_1_SCHACHT', 1);
-- TYP 0 Double, 1 String, 4 Integer, 10 Date, 11 not implemented
INSERT INTO v_1_objekttypfeld VALUES
  (1, 'BEZEICHNUNG', 1, '', '', 1, 1), (1, 'BAUJAHR', 4, '9999', '1998', 2, 1),
  (1, 'DURCHMESSER', 0, '999.9', '200', 3, 1), (1, 'PRUEFDATUM', 10, 'TT.MM.JJJJ', '2020-06-01', 4, 1),
  (2, 'BEZEICHNUNG', 1, '', '', 1, 1), (2, 'TIEFE', 0, '99.99', '2.5', 2, 1), (2, 'FOTO', 11, '', '', 3, 1);
-- SEGMENT_TYPE 0 Punkt, 1 Beschriftung, 2 Symbol, 4 Verbindung; every SEGMENT_ID is also a _GRAFIK ID
INSERT INTO v_1_leitung VALUES (1, 1, '{1,2}', '{4,0}', 'LIN01', 'Leitung Kai 1', 1998, 200);
INSERT INTO v_1_schacht VALUES (1, 2, '{3,1}', '{0,1}', 'PKS02', 'Schacht S1', 1998, 2.5);
-- Z = -999: no height
INSERT INTO v_1_punkt VALUES
  (1, 1010, 2010, -999, 'PKS01', 1, 3, 0), (2, 1050, 2020, 101.5, 'PKS01', 2, 3, 0),
  (3, 1100, 2050, 102.0, 'PKS02', 3, 3, 45), (4, 1150, 2080, -999, 'XXX99', 50, 3, 0),
  (5, 1200, 2120, -999, 'PKS02', 33, 3, 0),
  (6, 1000, 2150, -999, 'PKS01', 1, 3, 0), (7, 1060, 2160, -999, 'PKS01', 1, 3, 0), (8, 1120, 2140, -999, 'PKS01', 1, 3, 0),
  (9, 1000, 2190, 100.1, 'PKS01', 2, 3, 0), (10, 1080, 2195, 100.6, 'PKS01', 2, 3, 0), (11, 1160, 2185, 101.2, 'PKS01', 2, 3, 0),
  (12, 1230, 2020, -999, 'PKS01', 33, 3, 0), (13, 1270, 2020, -999, 'PKS01', 33, 3, 0),
  (14, 1270, 2060, -999, 'PKS01', 33, 3, 0), (15, 1230, 2060, -999, 'PKS01', 33, 3, 0),
  (16, 1200, 2000, -999, 'PKS01', 40, 3, 0), (17, 1300, 2000, -999, 'PKS01', 40, 3, 0),
  (18, 1300, 2080, -999, 'PKS01', 40, 3, 0), (19, 1200, 2080, -999, 'PKS01', 40, 3, 0),
  (20, 780, 20, -999, 'PKS01', 1, 2, 0);
-- 1 open line, 2 line with heights, 3 closed line (the island's ring), 4-7 the area's boundary
INSERT INTO v_1_grafik VALUES
  (1, '{6,7,8}', 'LIN01', 5, 3), (2, '{9,10,11}', 'LIN02', 12, 3), (3, '{12,13,14,15,12}', 'LIN01', 33, 3),
  (4, '{16,17}', 'LIN02', 40, 3), (5, '{17,18}', 'LIN02', 40, 3), (6, '{18,19}', 'LIN02', 40, 3), (7, '{19,16}', 'LIN02', 40, 3);
INSERT INTO v_1_besch VALUES
  (1, 1100, 2055, 'S1', 'TXT01', 50, 3, 0), (2, 1020, 2100, E'Leitung Kai 1\nDN 200', 'TXT02', 2, 3, 30),
  (3, 610, 40, E'Rheinhafen\nLageplan 1:500', 'TXT02', 1, 2, 0);
INSERT INTO v_1_symbol VALUES (1, 5, 'SYM01', 33, 3, 90);
INSERT INTO v_1_flaeche VALUES (1, '{4,5,6,7}', 1, '{2}', 'FL01', 3, 3), (2, '{3}', 0, NULL, 'FL01', 3, 3);
INSERT INTO v_1_hektar VALUES (1, 1100, 2100, 'HEK01', 5, 3, 0);

-- project 2 'Talstrasse': X 5000..5200, Y 8000..8150; a few points and a line
CREATE TABLE v_2_objekttyp (LIKE v_1_objekttyp INCLUDING ALL);
CREATE TABLE v_2_objekttypfeld (LIKE v_1_objekttypfeld);
CREATE TABLE v_2_leitung (LIKE v_1_leitung INCLUDING ALL);
CREATE TABLE v_2_punkt (LIKE v_1_punkt INCLUDING ALL);
CREATE TABLE v_2_grafik (LIKE v_1_grafik INCLUDING ALL);
INSERT INTO v_2_objekttyp VALUES (1, 'LEITUNG', 'V_2_LEITUNG', 0);
INSERT INTO v_2_objekttypfeld VALUES (1, 'BEZEICHNUNG', 1, '', '', 1, 1), (1, 'BAUJAHR', 4, '9999', '2005', 2, 1);
INSERT INTO v_2_leitung VALUES (1, 1, '{1}', '{4}', 'LIN01', 'Talstrasse Nord', 2005, 150);
INSERT INTO v_2_punkt VALUES
  (1, 5000, 8000, -999, 'PKS01', 1, 3, 0), (2, 5100, 8075, 250.3, 'PKS01', 1, 3, 0), (3, 5200, 8150, -999, 'PKS02', 2, 3, 0);
INSERT INTO v_2_grafik VALUES (1, '{1,2,3}', 'LIN01', 5, 3);
