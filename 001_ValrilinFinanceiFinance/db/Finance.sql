-- Finance database (the Access side), as a file of the Jet stand-in: every table and column that
-- 001's Access-side SQL reads or writes. Make one with: sqlite3 Finance.mdb < Finance.sql
-- Text compares without regard to case, as in Access.
CREATE TABLE TipoConta (ID INTEGER PRIMARY KEY, TipoConta TEXT COLLATE NOCASE);
INSERT INTO TipoConta VALUES (0, 'Conta Corrente'), (1, 'Poupança'), (2, 'Cartão de Crédito'), (4, 'Caixa');

CREATE TABLE BCONTAS (ID INTEGER PRIMARY KEY, Banco TEXT COLLATE NOCASE, [Agência] TEXT COLLATE NOCASE, [CodAgência] TEXT COLLATE NOCASE,
  Conta TEXT COLLATE NOCASE, Data DATETIME, [Depósito] DOUBLE, ContaPadrao SMALLINT, MedidaA DOUBLE, MedidaB DOUBLE, MedidaC DOUBLE,
  MedidaD DOUBLE, MedidaE DOUBLE, MedidaF DOUBLE, MedidaG DOUBLE, MedidaH DOUBLE, MedidaI DOUBLE, MedidaJ DOUBLE, MedidaK DOUBLE,
  MedidaL DOUBLE, MedidaM DOUBLE, TipoConta INTEGER, Moeda TEXT COLLATE NOCASE, LimiteChequeEspecial DOUBLE, DataSaldo DATETIME,
  Saldo DOUBLE, DistribJuros SMALLINT, TaxaCheque DOUBLE, prz_antc_pag INTEGER, cod_ban TEXT COLLATE NOCASE,
  dig_ver_ag TEXT COLLATE NOCASE, dig_ver_cc TEXT COLLATE NOCASE, cod_inst_mov TEXT COLLATE NOCASE, LimiteDesconto DOUBLE,
  codSisInt INTEGER, IndicadorMoeda TEXT COLLATE NOCASE, FonteIndicadorMoeda TEXT COLLATE NOCASE, id_correntista INTEGER,
  Encerrada BIT NOT NULL DEFAULT 0);

CREATE TABLE InfoContas (Usuario TEXT COLLATE NOCASE, IDConta INTEGER, Escrita BIT NOT NULL DEFAULT 0);

-- Chart of accounts and cost centres: Nome holds the path with character 14 between levels.
CREATE TABLE CCTIPOS (Nome TEXT COLLATE NOCASE, Cond2 TEXT COLLATE NOCASE, Sigla TEXT COLLATE NOCASE,
  IconeiFinance TEXT COLLATE NOCASE, PaginaiFinance INTEGER, PosicaoiFinance INTEGER);
CREATE TABLE CCPROJETO (Nome TEXT COLLATE NOCASE, Cond2 TEXT COLLATE NOCASE, Sigla TEXT COLLATE NOCASE);

CREATE TABLE BANCOS (cod_ban TEXT COLLATE NOCASE, nom_ban TEXT COLLATE NOCASE);

-- Account holders are the Cadastro rows of class 3.
CREATE TABLE Cadastro (Id_Tabela INTEGER PRIMARY KEY, Nome TEXT COLLATE NOCASE);
CREATE TABLE Classes (Id_Tabela INTEGER, id_class INTEGER);

CREATE TABLE padrao (DirAnexosFinanceViewer TEXT COLLATE NOCASE);

CREATE TABLE Split (ID DOUBLE, [Descrição] TEXT COLLATE NOCASE, Valor DOUBLE, Tipo TEXT COLLATE NOCASE, Projeto TEXT COLLATE NOCASE);

-- In the key file (the database's name without its dots, plus ".cdb") this holds the database password.
CREATE TABLE SenhaDB (senha TEXT);

-- One account table, in CriarConta's layout: the cash account "Carteira" (Banco + CodAgência + Conta
-- of its BCONTAS row: 'Conta Caixa' + 'Caixa' + 'Carteira').
CREATE TABLE [Conta CaixaCaixaCarteira] ([Data] DATETIME, [Número] TEXT(15) COLLATE NOCASE, [Descrição] TEXT(50) COLLATE NOCASE,
  [Débito] DOUBLE, [Crédito] DOUBLE, [Tipo] TEXT(255) COLLATE NOCASE, [Saldo] DOUBLE, [OK] SMALLINT, [ID] LONG,
  [Projeto] TEXT(255) COLLATE NOCASE, [Vencimento] DATETIME, [Emissão] DATETIME, [Entrada] DATETIME, [Observação] TEXT COLLATE NOCASE,
  [Atraso] SMALLINT, [IDSPLIT] DOUBLE, [TransACC] LONG, [TransACC_Texto] TEXT(255) COLLATE NOCASE, [NumeroDoc] TEXT(50) COLLATE NOCASE,
  [AVP] BIT NOT NULL DEFAULT 0, [ID_Tabela_Business] LONG, [Qtd] DOUBLE, [Id_Unidade] LONG, [FormaPagto] TEXT(50) COLLATE NOCASE,
  [OverHead] TEXT COLLATE NOCASE, [AgBanco] TEXT(50) COLLATE NOCASE, [ID_Transf] LONG, [Proposta] TEXT(255) COLLATE NOCASE,
  [Fonte] TEXT(255) COLLATE NOCASE, [OrigemImp] TEXT(255) COLLATE NOCASE, [NumSol] TEXT(25) COLLATE NOCASE,
  [Responsavel] TEXT(100) COLLATE NOCASE, [CodDes] DOUBLE, [Orig_Id_Tabela_Business] TEXT(1) COLLATE NOCASE,
  [nos_num_cob] TEXT(25) COLLATE NOCASE, [id_end_bus] LONG, [cod_prod_cob] TEXT(10) COLLATE NOCASE, [cod_tip_cob] TEXT(10) COLLATE NOCASE,
  [origem_id_cad] TEXT(1) COLLATE NOCASE, [lin_dig] TEXT(100) COLLATE NOCASE, [cod_bar] TEXT(100) COLLATE NOCASE,
  [tip_transf] TEXT(10) COLLATE NOCASE, [id_tab_pagto] LONG DEFAULT 0, [hist_pagto] TEXT(255) COLLATE NOCASE, [cod_mod] TEXT(3) COLLATE NOCASE,
  [dscr_mod] TEXT(100) COLLATE NOCASE, [num_bol] LONG, [id_remessa] LONG, [Campanha] TEXT(255) COLLATE NOCASE, [Importado] BIT NOT NULL DEFAULT 0,
  [NumDoc] TEXT(15) COLLATE NOCASE, [Hist] BIT NOT NULL DEFAULT 0, [IDHist] LONG, [AUD] BIT NOT NULL DEFAULT 0, [NumLotePer] LONG,
  [TipoDeDocumento] LONG, [IDHexaDecimal] UNIQUEIDENTIFIER DEFAULT (lower(hex(randomblob(16)))), CONSTRAINT [IDXDATA] PRIMARY KEY ([Data], [ID]));
