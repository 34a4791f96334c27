-- Stand-in for the ERP database behind the Sydadex framework: the MariaDB schema of the tables the
-- site and the Sydadex stand-in read and write. Re-runnable: every table is dropped and created again.
SET NAMES utf8mb4;

DROP TABLE IF EXISTS Configurazioni, LocStrings, InfoComuni, ClientiFatt, ClienteFattDestinazioni,
  RepartiProd, Categorie, Classi, SottoClassi, AliquoteIVA, Articoli, AssortimentiArt, ListiniPrezzi,
  Giacenze, DocVendTestate, DocVendRighe;

-- Settings by type (Configurazioni.TipoConf: 1 DatiAzienda, 2 Varie, 10 PortaleB2B) and code.
CREATE TABLE Configurazioni (
  TipoConf SMALLINT NOT NULL, Codice INT NOT NULL,
  Valore VARCHAR(1000) NOT NULL DEFAULT '', Descrizione VARCHAR(200) NOT NULL DEFAULT '',
  PRIMARY KEY (TipoConf, Codice));

-- Texts by code and language (Lingua: 1 Italiano, 2 Inglese).
CREATE TABLE LocStrings (
  Codice INT NOT NULL, CodLingua SMALLINT NOT NULL, Testo TEXT NOT NULL,
  PRIMARY KEY (Codice, CodLingua));

-- Coded descriptions by table number (55: order states), code and language.
CREATE TABLE InfoComuni (
  NumTabella INT NOT NULL, Codice SMALLINT NOT NULL, CodLingua SMALLINT NOT NULL,
  Descrizione VARCHAR(200) NOT NULL DEFAULT '',
  PRIMARY KEY (NumTabella, Codice, CodLingua));

CREATE TABLE ClientiFatt (
  IDClienteFatt INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Codice VARCHAR(20) NOT NULL UNIQUE,
  RagioneSociale VARCHAR(100) NOT NULL DEFAULT '', Cognome VARCHAR(60) NOT NULL DEFAULT '',
  PartitaIVA VARCHAR(20) NOT NULL DEFAULT '', CodiceFiscale VARCHAR(20) NOT NULL DEFAULT '',
  Indirizzo VARCHAR(100) NOT NULL DEFAULT '', CAP VARCHAR(10) NOT NULL DEFAULT '',
  Citta VARCHAR(60) NOT NULL DEFAULT '', Provincia VARCHAR(5) NOT NULL DEFAULT '',
  IDNazione INT NOT NULL DEFAULT 0,
  IndirizzoEMail VARCHAR(100) NOT NULL DEFAULT '', Telefono VARCHAR(30) NOT NULL DEFAULT '',
  FatturaPA_CodTipo SMALLINT NOT NULL DEFAULT 0, FatturaPA_IDNazione INT NOT NULL DEFAULT 0,
  FatturaPA_Codice VARCHAR(10) NOT NULL DEFAULT '', FatturaPA_EsigibilitaIVA VARCHAR(1) NOT NULL DEFAULT '',
  FatturaPA_IndirizzoPEC VARCHAR(100) NOT NULL DEFAULT '',
  IDPrioritaOrdini INT NOT NULL DEFAULT 0,
  IDAssortimentoArt INT NOT NULL DEFAULT 0, IDClusterPrezzi INT NOT NULL DEFAULT 0, CodPrezzo INT NOT NULL DEFAULT 0,
  ScontoPerc VARCHAR(20) NOT NULL DEFAULT '',
  PortaleB2B_FLEnable TINYINT(1) NOT NULL DEFAULT 0, PortaleB2B_Password VARCHAR(50) NOT NULL DEFAULT '',
  PortaleB2B_CodLingua SMALLINT NOT NULL DEFAULT 1);

-- Codice is unique over all customers: the login looks a destination up by its code alone.
CREATE TABLE ClienteFattDestinazioni (
  IDClienteFattDest INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IDClienteFatt INT NOT NULL, Codice VARCHAR(20) NOT NULL UNIQUE,
  Descrizione VARCHAR(100) NOT NULL DEFAULT '', Indirizzo VARCHAR(100) NOT NULL DEFAULT '',
  CAP VARCHAR(10) NOT NULL DEFAULT '', Citta VARCHAR(60) NOT NULL DEFAULT '', SiglaProv VARCHAR(5) NOT NULL DEFAULT '',
  PortaleB2B_Password VARCHAR(50) NOT NULL DEFAULT '',
  KEY (IDClienteFatt));

-- IDPV -1: department of every point of sale.
CREATE TABLE RepartiProd (IDRepProd INT NOT NULL PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL, IDPV INT NOT NULL DEFAULT -1);
CREATE TABLE Categorie (IDCategoria INT NOT NULL PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE Classi (IDClasse INT NOT NULL PRIMARY KEY, IDCategoria INT NOT NULL, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE SottoClassi (IDSottoClasse INT NOT NULL PRIMARY KEY, IDClasse INT NOT NULL, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE AliquoteIVA (CodAliquotaIVA VARCHAR(5) NOT NULL PRIMARY KEY, Aliquota DECIMAL(5,2) NOT NULL, Descrizione VARCHAR(100) NOT NULL DEFAULT '');

-- CodTipoVendArt: 1 sold by piece, 2 by measure (SiglaUM); FLArtMovMisuraCorpo: a measure article
-- also counted in pieces; FLVendibile 0: no longer sellable (left out of the guide, refused at confirm).
CREATE TABLE Articoli (
  IDArt INT NOT NULL PRIMARY KEY, CodArt VARCHAR(20) NOT NULL UNIQUE, CodCassa VARCHAR(20) NOT NULL DEFAULT '',
  Descrizione VARCHAR(100) NOT NULL,
  IDRepProd INT NOT NULL DEFAULT -1, IDCategoria INT NOT NULL DEFAULT -1, IDClasse INT NOT NULL DEFAULT -1, IDSottoClasse INT NOT NULL DEFAULT -1,
  CodAliquotaIVA VARCHAR(5) NOT NULL, PezziImballo SMALLINT NOT NULL DEFAULT 1, SiglaUM VARCHAR(5) NOT NULL DEFAULT 'PZ',
  CodTipoVendArt SMALLINT NOT NULL DEFAULT 1, FLArtMovMisuraCorpo TINYINT(1) NOT NULL DEFAULT 0,
  FLVendibile TINYINT(1) NOT NULL DEFAULT 1);

CREATE TABLE AssortimentiArt (IDAssortimentoArt INT NOT NULL, IDArt INT NOT NULL, PRIMARY KEY (IDAssortimentoArt, IDArt));

-- Price lists: a customer's price is the one of its IDClusterPrezzi and CodPrezzo (per piece or per unit of measure).
CREATE TABLE ListiniPrezzi (
  IDClusterPrezzi INT NOT NULL, CodPrezzo INT NOT NULL, IDArt INT NOT NULL, PrezzoVend DECIMAL(15,4) NOT NULL,
  PRIMARY KEY (IDClusterPrezzi, CodPrezzo, IDArt));

-- Stock: pieces and measure.
CREATE TABLE Giacenze (IDArt INT NOT NULL PRIMARY KEY, QuantitaGiac DECIMAL(12,3) NOT NULL DEFAULT 0, QtaMisuraGiac DECIMAL(12,3) NOT NULL DEFAULT 0);

-- Sales document headers (CodTipo: 1 Preventivo, 2 Ordine, 3 DDT, 4 Fattura;
-- CodStato: 1 RegistrazioneProvvisoria, 2 Confermato, 3 Evaso).
CREATE TABLE DocVendTestate (
  IDDocVendTestata BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IDPV INT NOT NULL DEFAULT 0, IDClienteFatt INT NOT NULL, IDClienteFattDest INT NOT NULL DEFAULT -1,
  IDVettore INT NOT NULL DEFAULT -1, IDSchemaPagClienteFatt INT NOT NULL DEFAULT -1, IDPVRitiro INT NOT NULL DEFAULT -1,
  IDPrioritaOrdini INT NOT NULL DEFAULT 0,
  CodTipo SMALLINT NOT NULL, CodStato SMALLINT NOT NULL DEFAULT 1,
  CodAspettoBeni SMALLINT NOT NULL DEFAULT 1, CodTipoPorto SMALLINT NOT NULL DEFAULT 2, CodTipoTrasporto SMALLINT NOT NULL DEFAULT 1,
  Numero INT NOT NULL DEFAULT -1, Suffisso VARCHAR(10) NOT NULL DEFAULT '',
  Data DATE NOT NULL, DataCons DATE NOT NULL DEFAULT '1900-01-01', DataTrasporto DATE NOT NULL DEFAULT '1900-01-01',
  CausaleTrasporto VARCHAR(100) NOT NULL DEFAULT '', NumColli INT NOT NULL DEFAULT 1,
  SubTotCostoAggVal DECIMAL(15,4) NOT NULL DEFAULT 0, SubTotCostoAggPerc DECIMAL(7,3) NOT NULL DEFAULT 0,
  SubTotScontoVal DECIMAL(15,4) NOT NULL DEFAULT 0, SubTotScontoPerc DECIMAL(7,3) NOT NULL DEFAULT 0,
  SpeseTrasportoVal DECIMAL(15,4) NOT NULL DEFAULT 0, SpeseTrasportoPerc DECIMAL(7,3) NOT NULL DEFAULT 0,
  SpeseTrasportoIVA DECIMAL(15,4) NOT NULL DEFAULT 0,
  Imponibile DECIMAL(15,4) NOT NULL DEFAULT 0, Imposta DECIMAL(15,4) NOT NULL DEFAULT 0,
  Acconto DECIMAL(15,4) NOT NULL DEFAULT 0, Peso DECIMAL(12,3) NOT NULL DEFAULT 0,
  Nota TEXT NOT NULL DEFAULT '',
  Cliente_Nominativo VARCHAR(100) NOT NULL DEFAULT '', Cliente_Cognome VARCHAR(60) NOT NULL DEFAULT '',
  Cliente_PartitaIVA VARCHAR(20) NOT NULL DEFAULT '', Cliente_CodiceFiscale VARCHAR(20) NOT NULL DEFAULT '',
  Cliente_Indirizzo VARCHAR(100) NOT NULL DEFAULT '', Cliente_Citta VARCHAR(60) NOT NULL DEFAULT '',
  Cliente_CAP VARCHAR(10) NOT NULL DEFAULT '', Cliente_Provincia VARCHAR(5) NOT NULL DEFAULT '',
  Cliente_IDNazione INT NOT NULL DEFAULT 0,
  Cliente_IndirizzoEMail VARCHAR(100) NOT NULL DEFAULT '', Cliente_Telefono VARCHAR(30) NOT NULL DEFAULT '',
  Cliente_FatturaPA_CodTipo SMALLINT NOT NULL DEFAULT 0, Cliente_FatturaPA_IDNazione INT NOT NULL DEFAULT 0,
  Cliente_FatturaPA_Codice VARCHAR(10) NOT NULL DEFAULT '', Cliente_FatturaPA_CodEsigibilitaIVA VARCHAR(1) NOT NULL DEFAULT '',
  Cliente_FatturaPA_IndirizzoPEC VARCHAR(100) NOT NULL DEFAULT '',
  ClienteDest_Nominativo VARCHAR(160) NOT NULL DEFAULT '', ClienteDest_Indirizzo VARCHAR(100) NOT NULL DEFAULT '',
  ClienteDest_Citta VARCHAR(60) NOT NULL DEFAULT '', ClienteDest_CAP VARCHAR(10) NOT NULL DEFAULT '',
  ClienteDest_Provincia VARCHAR(5) NOT NULL DEFAULT '',
  ClienteDest_IndirizzoEMail VARCHAR(100) NOT NULL DEFAULT '', ClienteDest_Telefono VARCHAR(30) NOT NULL DEFAULT '',
  KEY (IDClienteFatt, CodTipo, Data));

-- Sales document rows (Quantita: packs, or pieces when PortaleB2B 1 is set; QtaMisura: measure).
CREATE TABLE DocVendRighe (
  IDDocVendRiga BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IDDocVendTestata BIGINT NOT NULL, NumRiga INT NOT NULL, CodTipo SMALLINT NOT NULL DEFAULT 1,
  IDArt INT NOT NULL, IDLotto INT NOT NULL DEFAULT -1, Descrizione VARCHAR(200) NOT NULL DEFAULT '',
  CodAliquotaIVA VARCHAR(5) NOT NULL DEFAULT '', AliquotaIVA DECIMAL(5,2) NOT NULL DEFAULT 0,
  Prezzo DECIMAL(15,4) NOT NULL DEFAULT 0, ScontoVal DECIMAL(15,4) NOT NULL DEFAULT 0, ScontoPerc VARCHAR(20) NOT NULL DEFAULT '',
  CostoAggVal DECIMAL(15,4) NOT NULL DEFAULT 0, CostoAggPerc DECIMAL(7,3) NOT NULL DEFAULT 0,
  PrezzoNetto DECIMAL(15,4) NOT NULL DEFAULT 0, PezziImballo INT NOT NULL DEFAULT 1, IDUnitaMisura INT NOT NULL DEFAULT 1,
  Quantita INT NOT NULL DEFAULT 0, QtaMisura DECIMAL(12,3) NOT NULL DEFAULT 0,
  Imponibile DECIMAL(15,4) NOT NULL DEFAULT 0, Imposta DECIMAL(15,4) NOT NULL DEFAULT 0,
  Nota VARCHAR(500) NOT NULL DEFAULT '', TipoOmaggio SMALLINT NOT NULL DEFAULT 0,
  KEY (IDDocVendTestata));
