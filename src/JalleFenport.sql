-- JalleFenport.mdb: the database of LohnEx, beside LohnEx.exe. The build creates it from this
-- script when it is missing (sqlite3); the ADODB stand-in reads it.

CREATE TABLE [tblPTemp] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [name] TEXT COLLATE NOCASE,
    [vorname] TEXT COLLATE NOCASE,
    [NameVorsatz] TEXT COLLATE NOCASE,
    [adrbei] TEXT COLLATE NOCASE,
    [gebname] TEXT COLLATE NOCASE,
    [gebort] TEXT COLLATE NOCASE,
    [geb] DATETIME,
    [ein] DATETIME,
    [aus] DATETIME,
    [BefristetBis] DATETIME,
    [BefristetBis2] DATETIME,
    [BefristetBis3] DATETIME,
    [BefristetBis4] DATETIME,
    [geschl] TEXT COLLATE NOCASE,
    [ttg] TEXT COLLATE NOCASE,
    [tber] TEXT COLLATE NOCASE,
    [kz] TEXT COLLATE NOCASE,
    [konfess] TEXT COLLATE NOCASE,
    [konfesse] TEXT COLLATE NOCASE,
    [sv] TEXT COLLATE NOCASE,
    [adresse] TEXT COLLATE NOCASE,
    [plz] TEXT COLLATE NOCASE,
    [ort] TEXT COLLATE NOCASE,
    [Land1] TEXT COLLATE NOCASE,
    [tel] TEXT COLLATE NOCASE,
    [fax] TEXT COLLATE NOCASE,
    [blz] INTEGER DEFAULT 0,
    [kto] TEXT COLLATE NOCASE,
    [Bank] TEXT COLLATE NOCASE,
    [inhaber] TEXT COLLATE NOCASE,
    [IBAN] TEXT COLLATE NOCASE,
    [fa_nr] TEXT COLLATE NOCASE,
    [rv_nr] TEXT COLLATE NOCASE,
    [gem_nr] TEXT COLLATE NOCASE,
    [eTin] TEXT COLLATE NOCASE,
    [SteuerID] TEXT COLLATE NOCASE,
    [kinder] DOUBLE DEFAULT 0,
    [famstand] INTEGER DEFAULT 0,
    [ausz] INTEGER DEFAULT 0,
    [stklasse] INTEGER DEFAULT 0,
    [staat] INTEGER DEFAULT 0,
    [fb_jahr] DOUBLE DEFAULT 0,
    [fb_monat] DOUBLE DEFAULT 0,
    [kk] TEXT COLLATE NOCASE,
    [wostd] DOUBLE DEFAULT 0,
    [KSt] INTEGER DEFAULT 0,
    [Gleitzone] INTEGER DEFAULT 0,
    [PGS] INTEGER DEFAULT 0,
    [Elternsch] INTEGER DEFAULT 0,
    [B1] TEXT COLLATE NOCASE,
    [B2] TEXT COLLATE NOCASE,
    [MALEIST19] DOUBLE DEFAULT 0,
    [MALEIST20] DOUBLE DEFAULT 0,
    [Pfaend] DOUBLE DEFAULT 0,
    [VStrafe] DOUBLE DEFAULT 0,
    [GLohn] DOUBLE DEFAULT 0,
    [PLohn] DOUBLE DEFAULT 0,
    [TarName] TEXT COLLATE NOCASE,
    [TarZulage] DOUBLE DEFAULT 0,
    [TarZulageUP] DOUBLE DEFAULT 0,
    [BehGrad] INTEGER DEFAULT 0,
    [BehBefr] DATETIME,
    [GedrucktAV] INTEGER DEFAULT 0
);
CREATE TABLE [tblPAustritt] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [DatumAbmahnung] DATETIME,
    [VertrwirdVerh] TEXT COLLATE NOCASE
);
CREATE TABLE [tblLohn] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [MAleist01] DOUBLE DEFAULT 0,
    [MAleist02] DOUBLE DEFAULT 0,
    [MAleist03] DOUBLE DEFAULT 0,
    [MAleist04] DOUBLE DEFAULT 0,
    [MAleist05] DOUBLE DEFAULT 0,
    [MAleist06] DOUBLE DEFAULT 0,
    [MAleist07] DOUBLE DEFAULT 0,
    [MAleist08] DOUBLE DEFAULT 0,
    [MAleist09] DOUBLE DEFAULT 0,
    [MAleist10] DOUBLE DEFAULT 0,
    [MAleist11] DOUBLE DEFAULT 0,
    [MAleist12] DOUBLE DEFAULT 0,
    [MAleist13] DOUBLE DEFAULT 0,
    [MAleist14] DOUBLE DEFAULT 0,
    [MAleist15] DOUBLE DEFAULT 0,
    [MAleist16] DOUBLE DEFAULT 0,
    [MAleist17] DOUBLE DEFAULT 0,
    [MAleist18] DOUBLE DEFAULT 0,
    [MAleist19] DOUBLE DEFAULT 0,
    [MAleist20] DOUBLE DEFAULT 0
);
CREATE TABLE [tblLohnarten] (
    [Kurzel] TEXT COLLATE NOCASE,
    [LABez] TEXT COLLATE NOCASE,
    [LAMand] TEXT COLLATE NOCASE,
    [Algorithmus] TEXT COLLATE NOCASE,
    [BS] INTEGER DEFAULT 0,
    [TransA] DOUBLE DEFAULT 0,
    [TransB] DOUBLE DEFAULT 0
);
CREATE TABLE [tblStd] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [Jahr] INTEGER DEFAULT 0,
    [Monat] INTEGER DEFAULT 0,
    [kw] INTEGER DEFAULT 0,
    [T0d] DOUBLE DEFAULT 0,
    [T1d] DOUBLE DEFAULT 0,
    [T2d] DOUBLE DEFAULT 0,
    [T3d] DOUBLE DEFAULT 0,
    [T4d] DOUBLE DEFAULT 0,
    [T5d] DOUBLE DEFAULT 0,
    [T6d] DOUBLE DEFAULT 0,
    [T7d] DOUBLE DEFAULT 0,
    [T0d_code] TEXT COLLATE NOCASE,
    [T1d_code] TEXT COLLATE NOCASE,
    [T2d_code] TEXT COLLATE NOCASE,
    [T3d_code] TEXT COLLATE NOCASE,
    [T4d_code] TEXT COLLATE NOCASE,
    [T5d_code] TEXT COLLATE NOCASE,
    [T6d_code] TEXT COLLATE NOCASE,
    [T7d_code] TEXT COLLATE NOCASE,
    [T0d_LWert] DOUBLE DEFAULT 0,
    [T1d_LWert] DOUBLE DEFAULT 0,
    [T2d_LWert] DOUBLE DEFAULT 0,
    [T3d_LWert] DOUBLE DEFAULT 0,
    [T4d_LWert] DOUBLE DEFAULT 0,
    [T5d_LWert] DOUBLE DEFAULT 0,
    [T6d_LWert] DOUBLE DEFAULT 0,
    [T7d_LWert] DOUBLE DEFAULT 0,
    [ANleist02_anz] DOUBLE DEFAULT 0,
    [ANleist03_anz] DOUBLE DEFAULT 0,
    [ANleist04_anz] DOUBLE DEFAULT 0,
    [ANleist05_anz] DOUBLE DEFAULT 0,
    [ANleist06_anz] DOUBLE DEFAULT 0,
    [ANleist07_anz] DOUBLE DEFAULT 0,
    [ANleist08_anz] DOUBLE DEFAULT 0,
    [ANleist09_anz] DOUBLE DEFAULT 0,
    [ANleist10_anz] DOUBLE DEFAULT 0,
    [ANleist11_anz] DOUBLE DEFAULT 0,
    [ANleist12_anz] DOUBLE DEFAULT 0,
    [ANleist13_anz] DOUBLE DEFAULT 0,
    [ANleist14_anz] DOUBLE DEFAULT 0,
    [ANleist15_anz] DOUBLE DEFAULT 0,
    [ANleist16_anz] DOUBLE DEFAULT 0,
    [ANleist17_anz] DOUBLE DEFAULT 0,
    [ANleist18_anz] DOUBLE DEFAULT 0,
    [ANleist19_anz] DOUBLE DEFAULT 0,
    [ANleist20_anz] DOUBLE DEFAULT 0,
    [ANleist21_anz] DOUBLE DEFAULT 0,
    [ANleist22_anz] DOUBLE DEFAULT 0,
    [ANleist23_anz] DOUBLE DEFAULT 0,
    [ANleist24_anz] DOUBLE DEFAULT 0,
    [ANleist25_anz] DOUBLE DEFAULT 0,
    [ANleist26_anz] DOUBLE DEFAULT 0,
    [ANleist27_anz] DOUBLE DEFAULT 0,
    [ANleist28_anz] DOUBLE DEFAULT 0,
    [ANleist29_anz] DOUBLE DEFAULT 0,
    [ANleist30_anz] DOUBLE DEFAULT 0,
    [ANleist31_anz] DOUBLE DEFAULT 0,
    [ANleist32_anz] DOUBLE DEFAULT 0,
    [ANleist33_anz] DOUBLE DEFAULT 0,
    [ANleist34_anz] DOUBLE DEFAULT 0,
    [ANleist35_anz] DOUBLE DEFAULT 0,
    [ANleist36_anz] DOUBLE DEFAULT 0,
    [ANleist37_anz] DOUBLE DEFAULT 0,
    [ANleist38_anz] DOUBLE DEFAULT 0,
    [ANleist39_anz] DOUBLE DEFAULT 0,
    [ANleist40_anz] DOUBLE DEFAULT 0,
    [ANleist41_anz] DOUBLE DEFAULT 0,
    [ANleist42_anz] DOUBLE DEFAULT 0,
    [ANleist43_anz] DOUBLE DEFAULT 0,
    [ANleist44_anz] DOUBLE DEFAULT 0,
    [ANleist45_anz] DOUBLE DEFAULT 0,
    [ANleist46_anz] DOUBLE DEFAULT 0,
    [ANLEIST19] DOUBLE DEFAULT 0,
    [ANLEIST20] DOUBLE DEFAULT 0,
    [LMonat] DOUBLE DEFAULT 0,
    [ZMonat] DOUBLE DEFAULT 0,
    [kto_vaz] DOUBLE DEFAULT 0,
    [kto_vaz_vormonat] DOUBLE DEFAULT 0,
    [UMonat] DOUBLE DEFAULT 0,
    [Zeitkonto1] DOUBLE DEFAULT 0,
    [Abschlag1] DOUBLE DEFAULT 0,
    [kto_url] DOUBLE DEFAULT 0,
    [kto_urlvj] DOUBLE DEFAULT 0
);
CREATE TABLE [tblStdTemp] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [Name] TEXT COLLATE NOCASE,
    [Vorname] TEXT COLLATE NOCASE,
    [KSt] INTEGER DEFAULT 0,
    [ttg] TEXT COLLATE NOCASE,
    [ein] DATETIME,
    [aus] DATETIME,
    [Pfaend] DOUBLE DEFAULT 0,
    [VStrafe] DOUBLE DEFAULT 0,
    [IRMAZ] DOUBLE DEFAULT 0,
    [stdlohn] DOUBLE DEFAULT 0,
    [Zuschlagslohn] DOUBLE DEFAULT 0,
    [GLohn] DOUBLE DEFAULT 0,
    [LZulage] DOUBLE DEFAULT 0,
    [LZulageUP] DOUBLE DEFAULT 0,
    [azs31] DOUBLE DEFAULT 0,
    [PGLohn] DOUBLE DEFAULT 0,
    [OTStunden] DOUBLE DEFAULT 0,
    [KWert] DOUBLE DEFAULT 0,
    [LWert] DOUBLE DEFAULT 0,
    [AStunden] DOUBLE DEFAULT 0,
    [UStunden] DOUBLE DEFAULT 0,
    [SStunden] DOUBLE DEFAULT 0,
    [KStunden] DOUBLE DEFAULT 0,
    [WStunden] DOUBLE DEFAULT 0,
    [FStunden] DOUBLE DEFAULT 0,
    [TStunden] DOUBLE DEFAULT 0,
    [VStunden] DOUBLE DEFAULT 0,
    [BStunden] DOUBLE DEFAULT 0,
    [YStunden] DOUBLE DEFAULT 0,
    [MStunden] DOUBLE DEFAULT 0,
    [EStunden] DOUBLE DEFAULT 0,
    [XStunden] DOUBLE DEFAULT 0,
    [NStunden] DOUBLE DEFAULT 0,
    [AZ] DOUBLE DEFAULT 0,
    [ZKonto] DOUBLE DEFAULT 0,
    [UMonat] DOUBLE DEFAULT 0,
    [Gehalt] DOUBLE DEFAULT 0,
    [ProdStunden] DOUBLE DEFAULT 0,
    [UnprodStunden] DOUBLE DEFAULT 0,
    [ANleist02] DOUBLE DEFAULT 0,
    [ANleist03] DOUBLE DEFAULT 0,
    [ANleist04] DOUBLE DEFAULT 0,
    [ANleist05] DOUBLE DEFAULT 0,
    [ANleist06] DOUBLE DEFAULT 0,
    [ANleist07] DOUBLE DEFAULT 0,
    [ANleist08] DOUBLE DEFAULT 0,
    [ANleist09] DOUBLE DEFAULT 0,
    [ANleist10] DOUBLE DEFAULT 0,
    [ANleist11] DOUBLE DEFAULT 0,
    [ANleist12] DOUBLE DEFAULT 0,
    [ANleist13] DOUBLE DEFAULT 0,
    [ANleist14] DOUBLE DEFAULT 0,
    [ANleist15] DOUBLE DEFAULT 0,
    [ANleist16] DOUBLE DEFAULT 0,
    [ANleist17] DOUBLE DEFAULT 0,
    [ANleist18] DOUBLE DEFAULT 0,
    [ANleist19] DOUBLE DEFAULT 0,
    [ANleist20] DOUBLE DEFAULT 0,
    [ANleist21] DOUBLE DEFAULT 0,
    [ANleist22] DOUBLE DEFAULT 0,
    [ANleist23] DOUBLE DEFAULT 0,
    [ANleist24] DOUBLE DEFAULT 0,
    [ANleist25] DOUBLE DEFAULT 0,
    [ANleist26] DOUBLE DEFAULT 0,
    [ANleist27] DOUBLE DEFAULT 0,
    [ANleist28] DOUBLE DEFAULT 0,
    [ANleist29] DOUBLE DEFAULT 0,
    [ANleist30] DOUBLE DEFAULT 0,
    [ANleist31] DOUBLE DEFAULT 0,
    [ANleist32] DOUBLE DEFAULT 0,
    [ANleist33] DOUBLE DEFAULT 0,
    [ANleist34] DOUBLE DEFAULT 0,
    [ANleist35] DOUBLE DEFAULT 0,
    [ANleist36] DOUBLE DEFAULT 0,
    [ANleist37] DOUBLE DEFAULT 0,
    [ANleist38] DOUBLE DEFAULT 0,
    [ANleist39] DOUBLE DEFAULT 0,
    [ANleist40] DOUBLE DEFAULT 0,
    [ANleist41] DOUBLE DEFAULT 0,
    [ANleist42] DOUBLE DEFAULT 0,
    [ANleist43] DOUBLE DEFAULT 0,
    [ANleist44] DOUBLE DEFAULT 0,
    [ANleist45] DOUBLE DEFAULT 0,
    [ANleist46] DOUBLE DEFAULT 0,
    [tag01] TEXT COLLATE NOCASE,
    [tag02] TEXT COLLATE NOCASE,
    [tag03] TEXT COLLATE NOCASE,
    [tag04] TEXT COLLATE NOCASE,
    [tag05] TEXT COLLATE NOCASE,
    [tag06] TEXT COLLATE NOCASE,
    [tag07] TEXT COLLATE NOCASE,
    [tag08] TEXT COLLATE NOCASE,
    [tag09] TEXT COLLATE NOCASE,
    [tag10] TEXT COLLATE NOCASE,
    [tag11] TEXT COLLATE NOCASE,
    [tag12] TEXT COLLATE NOCASE,
    [tag13] TEXT COLLATE NOCASE,
    [tag14] TEXT COLLATE NOCASE,
    [tag15] TEXT COLLATE NOCASE,
    [tag16] TEXT COLLATE NOCASE,
    [tag17] TEXT COLLATE NOCASE,
    [tag18] TEXT COLLATE NOCASE,
    [tag19] TEXT COLLATE NOCASE,
    [tag20] TEXT COLLATE NOCASE,
    [tag21] TEXT COLLATE NOCASE,
    [tag22] TEXT COLLATE NOCASE,
    [tag23] TEXT COLLATE NOCASE,
    [tag24] TEXT COLLATE NOCASE,
    [tag25] TEXT COLLATE NOCASE,
    [tag26] TEXT COLLATE NOCASE,
    [tag27] TEXT COLLATE NOCASE,
    [tag28] TEXT COLLATE NOCASE,
    [tag29] TEXT COLLATE NOCASE,
    [tag30] TEXT COLLATE NOCASE,
    [tag31] TEXT COLLATE NOCASE
);
CREATE TABLE [tblLohnZeiten] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [Jahr] INTEGER DEFAULT 0,
    [Monat] INTEGER DEFAULT 0,
    [Algorithmus] TEXT COLLATE NOCASE,
    [Lohnstufe] INTEGER DEFAULT 0,
    [Stunden] DOUBLE DEFAULT 0,
    [Basislohn] DOUBLE DEFAULT 0
);
CREATE TABLE [tblVWL] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [LfdNr] INTEGER DEFAULT 0,
    [vwl_vertr] TEXT COLLATE NOCASE,
    [vwl_empf] TEXT COLLATE NOCASE,
    [vwl_bank] TEXT COLLATE NOCASE,
    [vwl_blz] INTEGER DEFAULT 0,
    [vwl_kto] TEXT COLLATE NOCASE,
    [vwl_betr] DOUBLE DEFAULT 0,
    [vwl_AG] DOUBLE DEFAULT 0,
    [vwl_AG2] DOUBLE DEFAULT 0,
    [vwl_von] DATETIME,
    [vwl_bis] DATETIME,
    [vwl_ab] DATETIME,
    [vwl_ab2] DATETIME
);
CREATE TABLE [tblSAbr] (
    [persnr] INTEGER DEFAULT 0,
    [Fil] INTEGER DEFAULT 0,
    [Jahr] INTEGER DEFAULT 0,
    [Monat] INTEGER DEFAULT 0,
    [LA] TEXT COLLATE NOCASE,
    [SAbrLAAnzahl] DOUBLE DEFAULT 0,
    [SAbrLAWert] DOUBLE DEFAULT 0
);
CREATE TABLE [tblJalleFenportStamm] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE,
    [Zieltabelle] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportLohn] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportLohnarten] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportStd] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportStd2] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportVWL] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblJalleFenportSAbr] (
    [VerRowSize] INTEGER,
    [LfdNr] INTEGER,
    [Type] TEXT COLLATE NOCASE,
    [Len] INTEGER,
    [Contd] TEXT COLLATE NOCASE
);
CREATE TABLE [tblLuG] (
    [lfdSatznummer] INTEGER,
    [Reihenfolge] INTEGER,
    [StammBew] TEXT COLLATE NOCASE,
    [LUGSatznummer] INTEGER,
    [LUGMaskenname] TEXT COLLATE NOCASE,
    [LUGFeld] TEXT COLLATE NOCASE,
    [OPTITabelle] TEXT COLLATE NOCASE,
    [OPTIFeld] TEXT COLLATE NOCASE,
    [Typ] TEXT COLLATE NOCASE,
    [Laenge] INTEGER
);
CREATE TABLE [tblLODAS] (
    [LODASID] INTEGER PRIMARY KEY,
    [LODASSatznummer] INTEGER,
    [StammBew] TEXT COLLATE NOCASE,
    [LODASTabelle] TEXT COLLATE NOCASE,
    [LODASFeld] TEXT COLLATE NOCASE,
    [OPTITabelle] TEXT COLLATE NOCASE,
    [OPTIFeld] TEXT COLLATE NOCASE,
    [Typ] TEXT COLLATE NOCASE,
    [Laenge] INTEGER
);
CREATE TABLE [tblSageCL] (
    [lfdSatznummer] INTEGER,
    [StammBew] TEXT COLLATE NOCASE,
    [SageSatzart] TEXT COLLATE NOCASE,
    [OPTIFeld] TEXT COLLATE NOCASE,
    [Typ] TEXT COLLATE NOCASE,
    [Laenge] INTEGER
);
CREATE TABLE [tblSBS] (
    [Reihenfolge] INTEGER,
    [StammBew] TEXT COLLATE NOCASE,
    [SBSFeld] TEXT COLLATE NOCASE,
    [OptiFeld] TEXT COLLATE NOCASE,
    [FeldTyp] TEXT COLLATE NOCASE,
    [FeldLaenge] INTEGER
);
CREATE TABLE [tblBLaender] (
    [BLandID] INTEGER,
    [BLand] TEXT COLLATE NOCASE,
    [SBSNr] TEXT COLLATE NOCASE
);
CREATE TABLE [tblKonfessExp] (
    [BLandID] INTEGER,
    [ExpTyp] TEXT COLLATE NOCASE,
    [konfess] TEXT COLLATE NOCASE,
    [KonfessExp] TEXT COLLATE NOCASE
);
CREATE TABLE [tblBanken] (
    [Bankleitzahl] INTEGER,
    [Bezeichnung] TEXT COLLATE NOCASE
);
CREATE TABLE [tblFinanzämter] (
    [Feld1] TEXT COLLATE NOCASE,
    [Feld2] INTEGER
);

-- Import layouts, one version each: the fields of a line in order (LfdNr), their type and width.
-- Widths for the Windows format: N 85, B 1, D 10, Y 5, I 11, S 6, T as Len; VerRowSize = their sum + CR LF.
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 1, 'I', 11, 'persnr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 2, 'S', 6, 'Fil', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 3, 'T', 30, 'name', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 4, 'T', 30, 'vorname', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 5, 'T', 10, 'NameVorsatz', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 6, 'T', 30, 'adrbei', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 7, 'T', 30, 'gebname', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 8, 'T', 30, 'gebort', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 9, 'D', 10, 'geb', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 10, 'D', 10, 'ein', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 11, 'D', 10, 'aus', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 12, 'D', 10, 'BefristetBis', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 13, 'D', 10, 'BefristetBis2', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 14, 'D', 10, 'BefristetBis3', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 15, 'D', 10, 'BefristetBis4', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 16, 'T', 1, 'geschl', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 17, 'T', 1, 'ttg', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 18, 'T', 1, 'tber', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 19, 'T', 3, 'kz', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 20, 'T', 2, 'konfess', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 21, 'T', 2, 'konfesse', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 22, 'T', 4, 'sv', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 23, 'T', 30, 'adresse', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 24, 'T', 5, 'plz', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 25, 'T', 30, 'ort', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 26, 'T', 3, 'Land1', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 27, 'T', 20, 'tel', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 28, 'T', 20, 'fax', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 29, 'I', 11, 'blz', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 30, 'T', 12, 'kto', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 31, 'T', 27, 'Bank', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 32, 'T', 27, 'inhaber', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 33, 'T', 22, 'IBAN', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 34, 'T', 4, 'fa_nr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 35, 'T', 12, 'rv_nr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 36, 'T', 8, 'gem_nr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 37, 'T', 14, 'eTin', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 38, 'T', 11, 'SteuerID', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 39, 'N', 85, 'kinder', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 40, 'Y', 5, 'famstand', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 41, 'Y', 5, 'ausz', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 42, 'Y', 5, 'stklasse', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 43, 'S', 6, 'staat', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 44, 'N', 85, 'fb_jahr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 45, 'N', 85, 'fb_monat', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 46, 'T', 8, 'kk', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 47, 'N', 85, 'wostd', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 48, 'I', 11, 'KSt', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 49, 'B', 1, 'Gleitzone', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 50, 'S', 6, 'PGS', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 51, 'B', 1, 'Elternsch', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 52, 'T', 30, 'B1', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 53, 'T', 30, 'B2', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 54, 'N', 85, 'MALEIST19', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 55, 'N', 85, 'MALEIST20', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 56, 'N', 85, 'Pfaend', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 57, 'N', 85, 'VStrafe', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 58, 'N', 85, 'GLohn', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 59, 'N', 85, 'PLohn', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 60, 'T', 20, 'TarName', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 61, 'N', 85, 'TarZulage', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 62, 'N', 85, 'TarZulageUP', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 63, 'S', 6, 'BehGrad', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 64, 'D', 10, 'BehBefr', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 65, 'B', 1, 'GedrucktAV', 'tblPTemp');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 66, 'D', 10, 'DatumAbmahnung', 'tblPAustritt');
INSERT INTO tblJalleFenportStamm (VerRowSize, LfdNr, Type, Len, Contd, Zieltabelle) VALUES (1894, 67, 'T', 200, 'VertrwirdVerh', 'tblPAustritt');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 1, 'I', 11, 'persnr');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 2, 'S', 6, 'Fil');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 3, 'N', 85, 'MAleist01');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 4, 'N', 85, 'MAleist02');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 5, 'N', 85, 'MAleist03');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 6, 'N', 85, 'MAleist04');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 7, 'N', 85, 'MAleist05');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 8, 'N', 85, 'MAleist06');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 9, 'N', 85, 'MAleist07');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 10, 'N', 85, 'MAleist08');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 11, 'N', 85, 'MAleist09');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 12, 'N', 85, 'MAleist10');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 13, 'N', 85, 'MAleist11');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 14, 'N', 85, 'MAleist12');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 15, 'N', 85, 'MAleist13');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 16, 'N', 85, 'MAleist14');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 17, 'N', 85, 'MAleist15');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 18, 'N', 85, 'MAleist16');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 19, 'N', 85, 'MAleist17');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 20, 'N', 85, 'MAleist18');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 21, 'N', 85, 'MAleist19');
INSERT INTO tblJalleFenportLohn (VerRowSize, LfdNr, Type, Len, Contd) VALUES (1719, 22, 'N', 85, 'MAleist20');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 1, 'T', 4, 'LAMand');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 2, 'T', 20, 'Algorithmus');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 3, 'T', 10, 'Kurzel');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 4, 'T', 30, 'LABez');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 5, 'S', 6, 'BS');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 6, 'N', 85, 'TransA');
INSERT INTO tblJalleFenportLohnarten (VerRowSize, LfdNr, Type, Len, Contd) VALUES (242, 7, 'N', 85, 'TransB');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 1, 'I', 11, 'persnr');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 2, 'S', 6, 'Fil');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 3, 'S', 6, 'Jahr');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 4, 'S', 6, 'Monat');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 5, 'S', 6, 'kw');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 6, 'N', 85, 'T0d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 7, 'T', 1, 'T0d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 8, 'N', 85, 'T0d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 9, 'N', 85, 'T1d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 10, 'T', 1, 'T1d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 11, 'N', 85, 'T1d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 12, 'N', 85, 'T2d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 13, 'T', 1, 'T2d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 14, 'N', 85, 'T2d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 15, 'N', 85, 'T3d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 16, 'T', 1, 'T3d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 17, 'N', 85, 'T3d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 18, 'N', 85, 'T4d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 19, 'T', 1, 'T4d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 20, 'N', 85, 'T4d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 21, 'N', 85, 'T5d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 22, 'T', 1, 'T5d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 23, 'N', 85, 'T5d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 24, 'N', 85, 'T6d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 25, 'T', 1, 'T6d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 26, 'N', 85, 'T6d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 27, 'N', 85, 'T7d');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 28, 'T', 1, 'T7d_code');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 29, 'N', 85, 'T7d_LWert');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 30, 'N', 85, 'ANleist02_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 31, 'N', 85, 'ANleist03_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 32, 'N', 85, 'ANleist04_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 33, 'N', 85, 'ANleist05_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 34, 'N', 85, 'ANleist06_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 35, 'N', 85, 'ANleist07_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 36, 'N', 85, 'ANleist08_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 37, 'N', 85, 'ANleist09_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 38, 'N', 85, 'ANleist10_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 39, 'N', 85, 'ANleist11_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 40, 'N', 85, 'ANleist12_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 41, 'N', 85, 'ANleist13_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 42, 'N', 85, 'ANleist14_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 43, 'N', 85, 'ANleist15_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 44, 'N', 85, 'ANleist16_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 45, 'N', 85, 'ANleist17_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 46, 'N', 85, 'ANleist18_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 47, 'N', 85, 'ANleist19_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 48, 'N', 85, 'ANleist20_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 49, 'N', 85, 'ANleist21_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 50, 'N', 85, 'ANleist22_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 51, 'N', 85, 'ANleist23_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 52, 'N', 85, 'ANleist24_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 53, 'N', 85, 'ANleist25_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 54, 'N', 85, 'ANleist26_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 55, 'N', 85, 'ANleist27_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 56, 'N', 85, 'ANleist28_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 57, 'N', 85, 'ANleist29_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 58, 'N', 85, 'ANleist30_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 59, 'N', 85, 'ANleist31_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 60, 'N', 85, 'ANleist32_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 61, 'N', 85, 'ANleist33_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 62, 'N', 85, 'ANleist34_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 63, 'N', 85, 'ANleist35_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 64, 'N', 85, 'ANleist36_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 65, 'N', 85, 'ANleist37_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 66, 'N', 85, 'ANleist38_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 67, 'N', 85, 'ANleist39_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 68, 'N', 85, 'ANleist40_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 69, 'N', 85, 'ANleist41_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 70, 'N', 85, 'ANleist42_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 71, 'N', 85, 'ANleist43_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 72, 'N', 85, 'ANleist44_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 73, 'N', 85, 'ANleist45_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 74, 'N', 85, 'ANleist46_anz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 75, 'N', 85, 'ANLEIST19');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 76, 'N', 85, 'ANLEIST20');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 77, 'N', 85, 'LMonat');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 78, 'N', 85, 'ZMonat');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 79, 'N', 85, 'kto_vaz');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 80, 'N', 85, 'kto_vaz_vormonat');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 81, 'N', 85, 'UMonat');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 82, 'N', 85, 'Zeitkonto1');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 83, 'N', 85, 'Abschlag1');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 84, 'N', 85, 'kto_url');
INSERT INTO tblJalleFenportStd (VerRowSize, LfdNr, Type, Len, Contd) VALUES (6165, 85, 'N', 85, 'kto_urlvj');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 1, 'I', 11, 'persnr');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 2, 'S', 6, 'Fil');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 3, 'S', 6, 'Jahr');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 4, 'S', 6, 'Monat');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 5, 'T', 20, 'Algorithmus');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 6, 'S', 6, 'Lohnstufe');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 7, 'N', 85, 'Stunden');
INSERT INTO tblJalleFenportStd2 (VerRowSize, LfdNr, Type, Len, Contd) VALUES (227, 8, 'N', 85, 'Basislohn');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 1, 'I', 11, 'persnr');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 2, 'S', 6, 'Fil');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 3, 'S', 6, 'LfdNr');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 4, 'T', 27, 'vwl_vertr');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 5, 'T', 27, 'vwl_empf');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 6, 'T', 30, 'vwl_bank');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 7, 'I', 11, 'vwl_blz');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 8, 'T', 12, 'vwl_kto');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 9, 'N', 85, 'vwl_betr');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 10, 'N', 85, 'vwl_AG');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 11, 'N', 85, 'vwl_AG2');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 12, 'D', 10, 'vwl_von');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 13, 'D', 10, 'vwl_bis');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 14, 'D', 10, 'vwl_ab');
INSERT INTO tblJalleFenportVWL (VerRowSize, LfdNr, Type, Len, Contd) VALUES (427, 15, 'D', 10, 'vwl_ab2');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 1, 'I', 11, 'persnr');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 2, 'S', 6, 'Fil');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 3, 'S', 6, 'Jahr');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 4, 'S', 6, 'Monat');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 5, 'T', 10, 'LA');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 6, 'N', 85, 'SAbrLAAnzahl');
INSERT INTO tblJalleFenportSAbr (VerRowSize, LfdNr, Type, Len, Contd) VALUES (211, 7, 'N', 85, 'SAbrLAWert');

-- Reference data for the check run (Prüflauf): a few banks and tax offices.
INSERT INTO tblBanken (Bankleitzahl, Bezeichnung) VALUES (10010010, 'Postbank Berlin');
INSERT INTO tblBanken (Bankleitzahl, Bezeichnung) VALUES (20050550, 'Hamburger Sparkasse');
INSERT INTO tblBanken (Bankleitzahl, Bezeichnung) VALUES (37040044, 'Commerzbank Köln');
INSERT INTO tblBanken (Bankleitzahl, Bezeichnung) VALUES (50010517, 'ING-DiBa Frankfurt');
INSERT INTO tblBanken (Bankleitzahl, Bezeichnung) VALUES (70150000, 'Stadtsparkasse München');
INSERT INTO [tblFinanzämter] (Feld1, Feld2) VALUES ('Finanzamt Musterstadt-Nord', 2741);
INSERT INTO [tblFinanzämter] (Feld1, Feld2) VALUES ('Finanzamt Musterstadt-Süd', 2742);
INSERT INTO [tblFinanzämter] (Feld1, Feld2) VALUES ('Finanzamt Beispielhausen', 9143);

-- Datev L&G master data export: records (lfdSatznummer) 10.. for staff (S), 70 wage supplements (L), 80 savings plans (V).
-- OPTIFeld names a column of OPTITabelle formatted by Typ (T, N, F1, F2, D, B), or a value the export computes.
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 1, 'S', 10, 'Persönliche Daten', 'Familienname', 'tblPTemp', 'name', 'T', 30);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 2, 'S', 10, 'Persönliche Daten', 'Vorname', 'tblPTemp', 'vorname', 'T', 30);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 3, 'S', 10, 'Persönliche Daten', 'Geburtsdatum', 'tblPTemp', 'geb', 'D', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 4, 'S', 10, 'Persönliche Daten', 'Geschlecht', NULL, 'geschl', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 5, 'S', 10, 'Persönliche Daten', 'Strasse', NULL, 'Strasse', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 6, 'S', 10, 'Persönliche Daten', 'Hausnummer', NULL, 'Hausnummer', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 7, 'S', 10, 'Persönliche Daten', 'PLZ', 'tblPTemp', 'plz', 'T', 5);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 8, 'S', 10, 'Persönliche Daten', 'Ort', 'tblPTemp', 'ort', 'T', 30);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (10, 9, 'S', 10, 'Persönliche Daten', 'Familienstand', NULL, 'famstand', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 1, 'S', 11, 'Steuer', 'GueltigAb', NULL, 'GueltigAb', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 2, 'S', 11, 'Steuer', 'Steuerklasse', 'tblPTemp', 'stklasse', 'N', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 3, 'S', 11, 'Steuer', 'GueltigAb', NULL, 'GueltigAb', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 4, 'S', 11, 'Steuer', 'Konfession', NULL, 'konfess', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 5, 'S', 11, 'Steuer', 'Kinderfreibetrag', 'tblPTemp', 'kinder', 'F1', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 6, 'S', 11, 'Steuer', 'Finanzamt', 'tblPTemp', 'fa_nr', 'T', 4);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (11, 7, 'S', 11, 'Steuer', 'Identifikationsnummer', 'tblPTemp', 'SteuerID', 'T', 11);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 1, 'S', 12, 'Sozialversicherung', 'KV', NULL, 'sv1', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 2, 'S', 12, 'Sozialversicherung', 'RV', NULL, 'sv2', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 3, 'S', 12, 'Sozialversicherung', 'AV', NULL, 'sv3', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 4, 'S', 12, 'Sozialversicherung', 'PV', NULL, 'sv4', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 5, 'S', 12, 'Sozialversicherung', 'Krankenkasse', 'tblPTemp', 'kk', 'T', 8);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 6, 'S', 12, 'Sozialversicherung', 'Versicherungsnummer', 'tblPTemp', 'rv_nr', 'T', 12);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 7, 'S', 12, 'Sozialversicherung', 'Taetigkeitsschluessel', NULL, 'kz', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 8, 'S', 12, 'Sozialversicherung', 'Strukturschluessel', NULL, 'Strukturschlüssel', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (12, 9, 'S', 12, 'Sozialversicherung', 'Betriebsstaette', NULL, 'Betriebsstätte', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (13, 1, 'S', 13, 'Bankverbindung', 'BLZ', 'tblPTemp', 'blz', 'N', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (13, 2, 'S', 13, 'Bankverbindung', 'Kontonummer', 'tblPTemp', 'kto', 'T', 12);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (13, 3, 'S', 13, 'Bankverbindung', 'IBAN', 'tblPTemp', 'IBAN', 'T', 22);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (13, 4, 'S', 13, 'Bankverbindung', 'Zahlungsart', NULL, 'ausz', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 1, 'S', 14, 'Beschaeftigung', 'Eintrittsdatum', 'tblPTemp', 'ein', 'D', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 2, 'S', 14, 'Beschaeftigung', 'Austrittsdatum', 'tblPTemp', 'aus', 'D', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 3, 'S', 14, 'Beschaeftigung', 'Abrechnungsmonat', NULL, 'Abrechnungsmonat', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 4, 'S', 14, 'Beschaeftigung', 'GueltigAb', NULL, 'GueltigAb', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 5, 'S', 14, 'Beschaeftigung', 'Entlohnungsart', NULL, 'Standardentlohnung', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 6, 'S', 14, 'Beschaeftigung', 'Stundenlohn', NULL, 'stdlohn', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 7, 'S', 14, 'Beschaeftigung', 'Wochenstunden', 'tblPTemp', 'wostd', 'F2', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 8, 'S', 14, 'Beschaeftigung', 'Gleitzone', 'tblPTemp', 'Gleitzone', 'B', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 9, 'S', 14, 'Beschaeftigung', 'Wochentage', NULL, 'Wochentage', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 10, 'S', 14, 'Beschaeftigung', 'Umlagepflicht', NULL, 'Umlagepflicht', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 11, 'S', 14, 'Beschaeftigung', 'Abmahnung', NULL, 'Abmahnung', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (14, 12, 'S', 14, 'Beschaeftigung', 'Verlaengerung', 'tblPAustritt', 'VertrwirdVerh', 'T', 40);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (70, 1, 'L', 70, 'Lohnzulagen', 'Zulage', NULL, NULL, NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (70, 2, 'L', 70, 'Lohnzulagen', 'Betrag', NULL, NULL, NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (70, 3, 'L', 70, 'Lohnzulagen', 'GueltigAb', NULL, NULL, NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 1, 'V', 80, 'Vermoegensbildung', 'GueltigAb', NULL, 'GueltigAb', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 2, 'V', 80, 'Vermoegensbildung', 'Vertragsnummer', NULL, 'vwl_vertr', 'T', 27);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 3, 'V', 80, 'Vermoegensbildung', 'Empfaenger', NULL, 'vwl_empf', 'T', 27);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 4, 'V', 80, 'Vermoegensbildung', 'BLZ', NULL, 'vwl_blz', 'N', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 5, 'V', 80, 'Vermoegensbildung', 'Kontonummer', NULL, 'vwl_kto', 'T', 12);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 6, 'V', 80, 'Vermoegensbildung', 'Betrag', NULL, 'vwl_betr', 'F2', NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 7, 'V', 80, 'Vermoegensbildung', 'LA-Nummer Nettoabzug', NULL, 'Lohnart Nettoabzug(LA-Nummer Nettoabzug)', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 8, 'V', 80, 'Vermoegensbildung', 'Abrechnungsintervall', NULL, 'Abr.intervall Nettoabzug', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 9, 'V', 80, 'Vermoegensbildung', 'Kuerzung', NULL, 'Kürzung', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 10, 'V', 80, 'Vermoegensbildung', 'Unterdrueckung', NULL, 'Unterdrückung im Ausfallmonat', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 11, 'V', 80, 'Vermoegensbildung', 'Betrag AG-Leistung', NULL, 'Betrag AG-Leistung', NULL, NULL);
INSERT INTO tblLuG (lfdSatznummer, Reihenfolge, StammBew, LUGSatznummer, LUGMaskenname, LUGFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (80, 12, 'V', 80, 'Vermoegensbildung', 'LA-Nummer AG-Leistung', NULL, 'Lohnart Beitrag(LA-Nummer AG-Leistung)', NULL, NULL);

-- Datev LODAS master data export (StammBew S): one record (LODASSatznummer) per table; a field with OPTIFeld is
-- copied from OPTITabelle by Typ (T, N, N4, NN, F1, F2, B, D), one without is computed from its LODASFeld name.
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'pnr#psd', 'tblPTemp', 'persnr', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'duevo_familienname#psd', 'tblPTemp', 'name', 'T', 30);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'duevo_vorname#psd', 'tblPTemp', 'vorname', 'T', 30);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'geburtsdatum_ttmmjj#psd', 'tblPTemp', 'geb', 'D', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'geschlecht#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'familienstand#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_strassenname#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_strasse_nr#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_plz#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_plz_ausland#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_ort#psd', 'tblPTemp', 'ort', 'T', 30);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'adresse_nation_kz#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'eintrittdatum#psd', 'tblPTemp', 'ein', 'D', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'u_lod_psd_mitarbeiter', 'austrittdatum#psd', 'tblPTemp', 'aus', 'D', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'pnr#psd', 'tblPTemp', 'persnr', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'kv_schluessel#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'rv_schluessel#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'av_schluessel#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'pv_schluessel#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'uv_schluessel_1#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'uv_prozentsatz_1#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'betr_nr_ag#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'taetigkeitsmerkmal#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'sozialversicherung_nr#psd', 'tblPTemp', 'rv_nr', 'T', 12);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'uml_schluessel#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'u_lod_psd_sozialversicherung', 'krankenkasse#psd', 'tblPTemp', 'kk', 'T', 8);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'pnr#psd', 'tblPTemp', 'persnr', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'konf#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'vertg_sonstige_kist_st_pfl#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'steuerklasse#psd', 'tblPTemp', 'stklasse', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'kfb_anzahl#psd', 'tblPTemp', 'kinder', 'NN', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'finanzamt_nr#psd', 'tblPTemp', 'fa_nr', 'N4', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (3, 'S', 'u_lod_psd_steuer', 'identifikationsnummer#psd', 'tblPTemp', 'SteuerID', 'T', 11);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (4, 'S', 'u_lod_psd_ma_bank', 'pnr#psd', 'tblPTemp', 'persnr', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (4, 'S', 'u_lod_psd_ma_bank', 'ma_bank_zahlungsart#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (4, 'S', 'u_lod_psd_ma_bank', 'ma_bank_blz#psd', 'tblPTemp', 'blz', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (4, 'S', 'u_lod_psd_ma_bank', 'ma_bank_kto_nr#psd', 'tblPTemp', 'kto', 'T', 12);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (4, 'S', 'u_lod_psd_ma_bank', 'ma_iban#psd', 'tblPTemp', 'IBAN', 'T', 22);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'pnr#psd', 'tblPTemp', 'persnr', 'N', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'url_tage_jhrl#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'url_tage_rest_vj#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'wochenstunden#psd', 'tblPTemp', 'wostd', 'F2', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'gleitzone#psd', 'tblPTemp', 'Gleitzone', 'B', NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'vorweg_abr_abruf_termin_kz#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'kz_abmahnung_voran#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'entlassungsanlass_1#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'entlassungsanlass_2#psd', NULL, NULL, NULL, NULL);
INSERT INTO tblLODAS (LODASSatznummer, StammBew, LODASTabelle, LODASFeld, OPTITabelle, OPTIFeld, Typ, Laenge) VALUES (5, 'S', 'u_lod_psd_taetigkeit', 'abmahnung_datum#psd', 'tblPAustritt', 'DatumAbmahnung', 'D', NULL);

-- Sage KHK CL master data export (StammBew S): one line per record (lfdSatznummer 0..), "Satzart" first; Typ T, N, F1, F2,
-- D, B, L (empty), I (KHKCL.INI key named by OPTIFeld); any other Typ computes the value named by OPTIFeld.
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'persnr', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'name', 'T', 30);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'vorname', 'T', 30);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'geb', 'D', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'famstand', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Religion', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Religion Ehepartner', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'kinder', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Tätigkeitsschlüssel', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Entgeltart', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Firmennummer', 'I', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'ein', 'D', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'aus', 'D', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (0, 'S', 'PERS', 'Gleitzone', 'B', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'persnr', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'KV-Beitragsgruppe', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'RV-Beitragsgruppe', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'AV-Beitraggruppe', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'PV-Beitragsgruppe', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'BG-Gefahrenklasse', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'kk', 'T', 8);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (1, 'S', 'SV', 'rv_nr', 'T', 12);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'persnr', 'X', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'blz', 'N', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'kto', 'T', 12);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'wostd', 'F1', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'fb_monat', 'F2', NULL);
INSERT INTO tblSageCL (lfdSatznummer, StammBew, SageSatzart, OPTIFeld, Typ, Laenge) VALUES (2, 'S', 'BANK', 'Bemerkung', 'L', NULL);

-- SBS master data export (StammBew S), columns in Reihenfolge: OptiFeld copied by FeldTyp (T, N, N4, F1, F2, B, D,
-- W = the OptiFeld text itself); without OptiFeld the export computes the value named by SBSFeld.
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (1, 'S', 'Firmen-Nr.', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (2, 'S', 'Personal-Nr.', 'persnr', 'N', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (3, 'S', 'Anrede', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (4, 'S', 'Name', 'name', 'T', 30);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (5, 'S', 'Vorname', 'vorname', 'T', 30);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (6, 'S', 'Straße o. HausNr.', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (7, 'S', 'Hausnummer', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (8, 'S', 'PLZ', 'plz', 'T', 5);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (9, 'S', 'Ort', 'ort', 'T', 30);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (10, 'S', 'Geburtsdatum', 'geb', 'D', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (11, 'S', 'Geburtsland', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (12, 'S', 'Eintritt', 'ein', 'D', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (13, 'S', 'Austritt', 'aus', 'D', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (14, 'S', 'Familienstand', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (15, 'S', 'Kinderfreibetrag', 'kinder', 'F1', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (16, 'S', 'Steuerklasse', 'stklasse', 'N', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (17, 'S', 'KiSt-Schlüssel AN', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (18, 'S', 'Bundesland', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (19, 'S', 'Tätigkeits-Schl.', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (20, 'S', 'Berufsgruppe', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (21, 'S', 'Auszahlungsart', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (22, 'S', 'BLZ', 'blz', 'N', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (23, 'S', 'Konto-Nr.', 'kto', 'T', 12);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (24, 'S', 'Faktor 1', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (25, 'S', 'Faktor 2', NULL, NULL, NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (26, 'S', 'Wochenstunden', 'wostd', 'F2', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (27, 'S', 'Gleitzone', 'Gleitzone', 'B', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (28, 'S', 'Finanzamt', 'fa_nr', 'N4', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (29, 'S', 'Kennung', 'LE', 'W', NULL);
INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (30, 'S', 'Letzte Änderung', NULL, NULL, NULL);

-- Federal states and church tax keys for SBS (Bundesland from SBS.INI).
INSERT INTO tblBLaender (BLandID, BLand, SBSNr) VALUES (9, 'Bayern', '09');
INSERT INTO tblBLaender (BLandID, BLand, SBSNr) VALUES (5, 'Nordrhein-Westfalen', '05');
INSERT INTO tblKonfessExp (BLandID, ExpTyp, konfess, KonfessExp) VALUES (9, 'SBS', 'A', 'EV');
INSERT INTO tblKonfessExp (BLandID, ExpTyp, konfess, KonfessExp) VALUES (9, 'SBS', 'B', 'RK');
INSERT INTO tblKonfessExp (BLandID, ExpTyp, konfess, KonfessExp) VALUES (5, 'SBS', 'A', 'EV');
INSERT INTO tblKonfessExp (BLandID, ExpTyp, konfess, KonfessExp) VALUES (5, 'SBS', 'B', 'RK');
