-- Licence database: ProPath\quabeRix.mdb, a SQLite file reached through the OleDb stand-in.
-- One row (Ref = 1), shipped unregistered. FrmRegister updates it with no WHERE; FrmLogin reads it.
-- Test = licence state (UnReg, RegL, RegN, RegSN, RegSQ, Reg), Pwd = module letters (V, E, F, I or Z),
-- SN = 4-digit serial, Installdate = "dd/MM/yyyy" text of the last key or renewal.
CREATE TABLE Ass (
  Ref INTEGER PRIMARY KEY AUTOINCREMENT,
  Test TEXT COLLATE NOCASE, Distributor TEXT COLLATE NOCASE, Pwd TEXT COLLATE NOCASE,
  Installdate TEXT COLLATE NOCASE, SN TEXT COLLATE NOCASE, Voltemp TEXT COLLATE NOCASE
);
INSERT INTO Ass (Ref, Test, Pwd) VALUES (1, 'UnReg', '');
