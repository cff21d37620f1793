-- Plan database: ProPath\Plan.mdb, a SQLite file reached through the OleDb stand-in.
-- Holds the FX rate template; Main.UpdateFXTbl copies FX into a company database that has none.
-- FX is read by position: Curr, TS, Sect, Per1..Per12 (monthly rates), CurrName; keep the order.
-- TS is the series the rates apply to (FCT = NYFCT..FCT6), Sect is PL or BS. FrmImportFX needs a row.
CREATE TABLE FX (
  Curr INTEGER, TS TEXT COLLATE NOCASE, Sect TEXT COLLATE NOCASE,
  Per1 DOUBLE DEFAULT 1, Per2 DOUBLE DEFAULT 1, Per3 DOUBLE DEFAULT 1, Per4 DOUBLE DEFAULT 1,
  Per5 DOUBLE DEFAULT 1, Per6 DOUBLE DEFAULT 1, Per7 DOUBLE DEFAULT 1, Per8 DOUBLE DEFAULT 1,
  Per9 DOUBLE DEFAULT 1, Per10 DOUBLE DEFAULT 1, Per11 DOUBLE DEFAULT 1, Per12 DOUBLE DEFAULT 1,
  CurrName TEXT COLLATE NOCASE
);
INSERT INTO FX (Curr, TS, Sect, CurrName) VALUES
  (1, 'CYFCT', 'PL', 'Currency 1'), (1, 'CYFCT', 'BS', 'Currency 1'),
  (1, 'FCT', 'PL', 'Currency 1'), (1, 'FCT', 'BS', 'Currency 1'),
  (1, 'LYACT', 'PL', 'Currency 1'), (1, 'LYACT', 'BS', 'Currency 1'),
  (1, 'CYBUD', 'PL', 'Currency 1'), (1, 'CYBUD', 'BS', 'Currency 1');
