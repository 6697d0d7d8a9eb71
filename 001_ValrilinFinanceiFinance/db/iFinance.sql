-- Phone app database (iFinance.sqlite): every table and column that clsConexao's SQLite side reads,
-- writes or clears. Make one with: sqlite3 iFinance.sqlite < iFinance.sql
CREATE TABLE Banco (IdBanco INTEGER PRIMARY KEY, CodBanco TEXT, Nome TEXT, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE Pais (IdPais INTEGER PRIMARY KEY, Nome TEXT, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE Conta (IdConta INTEGER PRIMARY KEY, IdBanco INTEGER, IdPais INTEGER, IdCorrentista INTEGER, NomeConta TEXT,
  NumAgencia TEXT, DigAgencia TEXT, NumConta TEXT, DigConta TEXT, Saldo DOUBLE, DataSaldo DATETIME, TipoConta INTEGER,
  DiaVencimento INTEGER, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE ItemCentroDeCusto (IdItemCentroCusto INTEGER PRIMARY KEY, IdPai INTEGER, Descricao TEXT,
  Padrao BOOLEAN NOT NULL DEFAULT 0, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE ItemPlanoDeContas (IdItemPlanoDeContas INTEGER PRIMARY KEY, IdPai INTEGER, Descricao TEXT, Tipo INTEGER,
  Icone TEXT, Posicao INTEGER, Pagina INTEGER, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE Lancamento (IdLancamento INTEGER PRIMARY KEY, IdConta INTEGER, IdCadastro INTEGER, IdItemPlanoDeContas INTEGER,
  IdItemCentroDeCusto INTEGER, Descricao TEXT, Valor DOUBLE, Sincronizado BOOLEAN NOT NULL DEFAULT 0, Data DATETIME,
  DataEntrada DATETIME, tipo INTEGER);
CREATE TABLE Divisao (IdDivisao INTEGER PRIMARY KEY, IdLancamento INTEGER, IdItemPlanoDeContas INTEGER, IdItemCentroDeCusto INTEGER,
  Valor DOUBLE, Descricao TEXT, Sincronizado BOOLEAN NOT NULL DEFAULT 0);
-- Cleared with the rest on each sync; the sync reads nothing else from them.
CREATE TABLE Classe (IdClasse INTEGER PRIMARY KEY);
CREATE TABLE Classificacao (IdClassificacao INTEGER PRIMARY KEY);
CREATE TABLE DivisaoLancamento (IdDivisaoLancamento INTEGER PRIMARY KEY);
CREATE TABLE Pessoa (IdPessoa INTEGER PRIMARY KEY);
CREATE TABLE Usuario (IdUsuario INTEGER PRIMARY KEY);
