-- Stand-in for the ERP database behind the Sydadex framework: sample data. Re-runnable (empties the tables first).
-- Logins (code / password, portal language):
--   C001 / bar001 (Italian, no discount, two destinations; its orders fill two list pages)
--   C001-D01 / duomo01, C001-D02 / stazione02 (the destinations of C001)
--   C002 / green002 (English, discount 10%, no destinations)
--   C003 / mario003 (Italian, portal disabled: cannot log in)
-- Stock: ART007 is short (5 pieces, packs of 10). To make an article unsellable:
--   UPDATE Articoli SET FLVendibile = 0 WHERE CodArt = 'ART008';
SET NAMES utf8mb4;
DELETE FROM Configurazioni; DELETE FROM LocStrings; DELETE FROM InfoComuni; DELETE FROM ClientiFatt;
DELETE FROM ClienteFattDestinazioni; DELETE FROM RepartiProd; DELETE FROM Categorie; DELETE FROM Classi;
DELETE FROM SottoClassi; DELETE FROM AliquoteIVA; DELETE FROM Articoli; DELETE FROM AssortimentiArt;
DELETE FROM ListiniPrezzi; DELETE FROM Giacenze; DELETE FROM DocVendTestate; DELETE FROM DocVendRighe;

-- TipoConf 1 DatiAzienda, 2 Varie, 10 PortaleB2B (1: order in pieces instead of packs, 2: point of sale of new orders).
INSERT INTO Configurazioni (TipoConf, Codice, Valore, Descrizione) VALUES
 (1, 1, 'LorveTo Distribuzione S.r.l.', 'Ragione sociale'),
 (2, 1, 'LORVETO', 'Codice azienda'),
 (10, 1, '0', 'Ordini in pezzi'),
 (10, 2, '1', 'Punto vendita ordini');

-- Order states (InfoComuni table 55), Lingua 1 Italiano, 2 Inglese.
INSERT INTO InfoComuni (NumTabella, Codice, CodLingua, Descrizione) VALUES
 (55, 1, 1, 'Provvisorio'), (55, 1, 2, 'Draft'),
 (55, 2, 1, 'Confermato'), (55, 2, 2, 'Confirmed'),
 (55, 3, 1, 'Evaso'), (55, 3, 2, 'Fulfilled');

INSERT INTO LocStrings (Codice, CodLingua, Testo) VALUES
 (10000001, 1, 'Codice utente'), (10000001, 2, 'User code'),
 (10000002, 1, 'Password'), (10000002, 2, 'Password'),
 (10000003, 1, 'Conferma'), (10000003, 2, 'Confirm'),
 (10000004, 1, 'Codice articolo'), (10000004, 2, 'Item code'),
 (10000011, 1, 'Categoria'), (10000011, 2, 'Category'),
 (10000014, 1, 'Filtri'), (10000014, 2, 'Filters'),
 (10000015, 1, 'Modifica'), (10000015, 2, 'Edit'),
 (10000019, 1, 'Chiudi'), (10000019, 2, 'Close'),
 (10000037, 1, 'Salva'), (10000037, 2, 'Save'),
 (10000047, 1, 'Nuovo'), (10000047, 2, 'New'),
 (10000061, 1, 'Indirizzo'), (10000061, 2, 'Address'),
 (10000062, 1, 'Data'), (10000062, 2, 'Date'),
 (10000063, 1, 'Nota'), (10000063, 2, 'Note'),
 (10000069, 1, 'Sì'), (10000069, 2, 'Yes'),
 (10000070, 1, 'No'), (10000070, 2, 'No'),
 (10000071, 1, 'Descrizione'), (10000071, 2, 'Description'),
 (10000089, 1, 'Stato'), (10000089, 2, 'Status'),
 (10000090, 1, 'Numero'), (10000090, 2, 'Number'),
 (10000091, 1, 'Imponibile'), (10000091, 2, 'Net amount'),
 (10000092, 1, 'Imposta'), (10000092, 2, 'VAT'),
 (10000093, 1, 'Totale'), (10000093, 2, 'Total'),
 (10000094, 1, 'Ordini'), (10000094, 2, 'Orders'),
 (10000095, 1, 'Nuovo ordine'), (10000095, 2, 'New order'),
 (10000096, 1, 'Ordine n. {0} del {1}'), (10000096, 2, 'Order no. {0} of {1}'),
 (10000097, 1, 'Stampa'), (10000097, 2, 'Print'),
 (10000098, 1, 'IVA %'), (10000098, 2, 'VAT %'),
 (10000099, 1, 'Pezzi per collo'), (10000099, 2, 'Pieces per pack'),
 (10000100, 1, 'Prezzo'), (10000100, 2, 'Price'),
 (10000101, 1, 'U.M.'), (10000101, 2, 'Unit'),
 (10000102, 1, 'Quantità'), (10000102, 2, 'Quantity'),
 (10000103, 1, 'Qtà misura'), (10000103, 2, 'Measure qty'),
 (10000104, 1, 'Classe'), (10000104, 2, 'Class'),
 (10000105, 1, 'Sottoclasse'), (10000105, 2, 'Subclass'),
 (10000106, 1, 'Codice cassa'), (10000106, 2, 'Till code'),
 (10000107, 1, 'Reparto'), (10000107, 2, 'Department'),
 (10000108, 1, 'Solo articoli ordinati'), (10000108, 2, 'Ordered items only'),
 (10000109, 1, 'Sconto %'), (10000109, 2, 'Discount %'),
 (10000110, 1, 'Prezzo netto'), (10000110, 2, 'Net price'),
 (10000111, 1, 'Destinazione'), (10000111, 2, 'Destination'),
 (10000112, 1, 'Data consegna'), (10000112, 2, 'Delivery date'),
 (10000113, 1, 'Giacenza'), (10000113, 2, 'Stock'),
 (10000114, 1, 'Giacenza misura'), (10000114, 2, 'Stock (measure)'),
 (20000001, 1, 'Codice utente o password non validi.'), (20000001, 2, 'Invalid user code or password.'),
 (20000047, 1, 'Selezionare l''ordine da modificare.'), (20000047, 2, 'Please select the order to edit.'),
 (20000048, 1, 'Le modifiche non sono state salvate.\nChiudere comunque?'), (20000048, 2, 'The changes have not been saved.\nClose anyway?'),
 (20000049, 1, 'Giacenza insufficiente per:<ul>{0}</ul>Correggere le quantità e confermare di nuovo.'),
 (20000049, 2, 'Not enough stock for:<ul>{0}</ul>Please correct the quantities and confirm again.'),
 (20000050, 1, 'La data di consegna non può essere precedente al {0}.'), (20000050, 2, 'The delivery date cannot be earlier than {0}.'),
 (20000051, 1, 'I seguenti articoli non sono più vendibili e sono stati tolti dall''ordine:<ul>{0}</ul>'),
 (20000051, 2, 'The following items are no longer available and have been removed from the order:<ul>{0}</ul>');

INSERT INTO ClientiFatt (IDClienteFatt, Codice, RagioneSociale, PartitaIVA, CodiceFiscale, Indirizzo, CAP, Citta, Provincia,
  IDNazione, IndirizzoEMail, Telefono, FatturaPA_CodTipo, FatturaPA_IDNazione, FatturaPA_Codice, FatturaPA_EsigibilitaIVA,
  IDAssortimentoArt, IDClusterPrezzi, CodPrezzo, ScontoPerc, PortaleB2B_FLEnable, PortaleB2B_Password, PortaleB2B_CodLingua) VALUES
 (1, 'C001', 'Bar Centrale S.n.c.', '01234560157', '01234560157', 'Corso Buenos Aires 10', '20124', 'Milano', 'MI',
  1, 'ordini@barcentrale.example', '02 1234567', 1, 1, 'M5UXCR1', 'I', 1, 1, 1, '', 1, 'bar001', 1),
 (2, 'C002', 'Green Grocer Ltd', 'GB123456789', '', '12 Market Street', 'M1 1AA', 'Manchester', '',
  2, 'orders@greengrocer.example', '+44 161 555 0100', 2, 2, 'XXXXXXX', 'I', 2, 1, 2, '10', 1, 'green002', 2),
 (3, 'C003', 'Trattoria Da Mario', '09876540155', '09876540155', 'Via Garibaldi 5', '10122', 'Torino', 'TO',
  1, 'info@damario.example', '011 7654321', 1, 1, '0000000', 'I', 1, 1, 1, '', 0, 'mario003', 1);
UPDATE ClientiFatt c SET c.Cognome = 'Rossi' WHERE c.Codice = 'C003';

INSERT INTO ClienteFattDestinazioni (IDClienteFattDest, IDClienteFatt, Codice, Descrizione, Indirizzo, CAP, Citta, SiglaProv, PortaleB2B_Password) VALUES
 (1, 1, 'D01', 'Bar Centrale Duomo', 'Piazza del Duomo 1', '20121', 'Milano', 'MI', 'duomo01'),
 (2, 1, 'D02', 'Bar Centrale Stazione', 'Piazza Duca d''Aosta 1', '20124', 'Milano', 'MI', 'stazione02');

INSERT INTO RepartiProd (IDRepProd, Codice, Descrizione, IDPV) VALUES
 (1, 'BEV', 'Bevande', -1), (2, 'ALI', 'Alimentari', -1), (3, 'GAS', 'Gastronomia', -1), (4, 'NOF', 'Non food', -1),
 (5, 'PV1', 'Reparto interno PV 1', 1);
INSERT INTO Categorie (IDCategoria, Codice, Descrizione) VALUES
 (1, 'BEV', 'Bevande'), (2, 'DOL', 'Dolciario'), (3, 'SAF', 'Salumi e formaggi'), (4, 'CAS', 'Casalinghi'), (5, 'CON', 'Condimenti');
INSERT INTO Classi (IDClasse, IDCategoria, Codice, Descrizione) VALUES
 (1, 1, 'ACQ', 'Acque'), (2, 1, 'VIN', 'Vini'), (3, 1, 'CAF', 'Caffè'), (4, 2, 'BIS', 'Biscotti'),
 (5, 3, 'FOR', 'Formaggi'), (6, 3, 'SAL', 'Salumi'), (7, 4, 'CAR', 'Carta'), (8, 5, 'OLI', 'Oli');
INSERT INTO SottoClassi (IDSottoClasse, IDClasse, Codice, Descrizione) VALUES
 (1, 1, 'NAT', 'Naturale'), (2, 1, 'FRI', 'Frizzante'), (3, 2, 'ROS', 'Rossi'), (4, 2, 'BIA', 'Bianchi'),
 (5, 5, 'STA', 'Stagionati'), (6, 6, 'CRU', 'Crudi'), (7, 7, 'TOV', 'Tovaglioli'), (8, 3, 'GRA', 'In grani'),
 (9, 4, 'FRO', 'Frollini'), (10, 8, 'EVO', 'Extravergine');
INSERT INTO AliquoteIVA (CodAliquotaIVA, Aliquota, Descrizione) VALUES ('22', 22, 'IVA 22%'), ('10', 10, 'IVA 10%');

INSERT INTO Articoli (IDArt, CodArt, CodCassa, Descrizione, IDRepProd, IDCategoria, IDClasse, IDSottoClasse,
  CodAliquotaIVA, PezziImballo, SiglaUM, CodTipoVendArt, FLArtMovMisuraCorpo, FLVendibile) VALUES
 (1, 'ART001', '8001', 'Acqua minerale naturale 1,5 L', 1, 1, 1, 1, '22', 6, 'PZ', 1, 0, 1),
 (2, 'ART002', '8002', 'Acqua minerale frizzante 0,5 L', 1, 1, 1, 2, '22', 24, 'PZ', 1, 0, 1),
 (3, 'ART003', '8003', 'Caffè in grani 1 kg', 2, 1, 3, 8, '22', 1, 'PZ', 1, 0, 1),
 (4, 'ART004', '8004', 'Biscotti frollini 500 g', 2, 2, 4, 9, '10', 12, 'PZ', 1, 0, 1),
 (5, 'ART005', '8005', 'Parmigiano Reggiano 24 mesi (spicchio)', 3, 3, 5, 5, '10', 1, 'KG', 2, 1, 1),
 (6, 'ART006', '8006', 'Prosciutto crudo di Parma', 3, 3, 6, 6, '10', 1, 'KG', 2, 0, 1),
 (7, 'ART007', '8007', 'Tovaglioli di carta 33x33 (100 pz)', 4, 4, 7, 7, '22', 10, 'PZ', 1, 0, 1),
 (8, 'ART008', '8008', 'Chianti Classico DOCG 0,75 L', 1, 1, 2, 3, '22', 6, 'PZ', 1, 0, 1),
 (9, 'ART009', '8009', 'Olio extravergine d''oliva 1 L', 2, 5, 8, 10, '10', 6, 'PZ', 1, 0, 1),
 (10, 'ART010', '8010', 'Vermentino di Gallura 0,75 L', 1, 1, 2, 4, '22', 6, 'PZ', 1, 0, 0);

-- Assortment 1 (C001, C003): every article; assortment 2 (C002): no sparkling water, no Vermentino.
INSERT INTO AssortimentiArt (IDAssortimentoArt, IDArt) SELECT 1, a.IDArt FROM Articoli a;
INSERT INTO AssortimentiArt (IDAssortimentoArt, IDArt) SELECT 2, a.IDArt FROM Articoli a WHERE a.IDArt NOT IN (2, 10);

-- Cluster 1: price list 1 (C001, C003) and 2 (C002).
INSERT INTO ListiniPrezzi (IDClusterPrezzi, CodPrezzo, IDArt, PrezzoVend) VALUES
 (1, 1, 1, 0.35), (1, 1, 2, 0.30), (1, 1, 3, 14.50), (1, 1, 4, 1.80), (1, 1, 5, 18.90),
 (1, 1, 6, 24.00), (1, 1, 7, 1.20), (1, 1, 8, 9.80), (1, 1, 9, 7.90), (1, 1, 10, 6.50),
 (1, 2, 1, 0.38), (1, 2, 2, 0.32), (1, 2, 3, 15.90), (1, 2, 4, 1.95), (1, 2, 5, 19.50),
 (1, 2, 6, 26.00), (1, 2, 7, 1.30), (1, 2, 8, 10.50), (1, 2, 9, 8.40), (1, 2, 10, 6.90);

INSERT INTO Giacenze (IDArt, QuantitaGiac, QtaMisuraGiac) VALUES
 (1, 600, 0), (2, 480, 0), (3, 40, 0), (4, 240, 0), (5, 30, 45.000),
 (6, 0, 25.500), (7, 5, 0), (8, 120, 0), (9, 60, 0), (10, 0, 0);

-- Documents: CodTipo 1 Preventivo, 2 Ordine, 3 DDT, 4 Fattura; CodStato 1 Provvisorio, 2 Confermato, 3 Evaso.
-- Orders are numbered per type and year. C001 has 16 orders (two list pages of 10).
INSERT INTO DocVendTestate (IDDocVendTestata, IDClienteFatt, IDClienteFattDest, CodTipo, CodStato, Numero, Data) VALUES
 (1, 1, 1, 2, 3, 1, '2026-09-01'), (2, 1, -1, 2, 3, 2, '2026-09-05'), (3, 1, 2, 2, 3, 3, '2026-09-12'),
 (4, 2, -1, 2, 3, 4, '2026-09-15'), (5, 1, 1, 2, 3, 5, '2026-09-19'), (6, 1, 2, 2, 3, 6, '2026-09-26'),
 (7, 3, -1, 2, 2, 7, '2026-10-01'), (8, 1, 1, 2, 3, 9, '2026-10-03'), (9, 1, -1, 2, 3, 8, '2026-10-03'),
 (10, 1, 2, 2, 3, 10, '2026-10-10'), (11, 1, 1, 2, 2, 11, '2026-10-17'), (12, 2, -1, 2, 2, 12, '2026-10-20'),
 (13, 1, -1, 2, 2, 13, '2026-10-24'), (14, 1, 2, 2, 2, 14, '2026-10-31'), (15, 1, 1, 2, 2, 15, '2026-11-07'),
 (16, 1, 1, 2, 1, 16, '2026-11-14'), (17, 1, 2, 2, 2, 17, '2026-11-21'), (18, 2, -1, 2, 1, 18, '2026-11-25'),
 (19, 1, -1, 2, 1, 19, '2026-11-28'), (20, 1, 1, 2, 3, 1, '2025-12-19'),
 (21, 1, -1, 1, 2, 1, '2026-10-05'), (22, 1, 1, 3, 2, 1, '2026-10-12'), (23, 1, -1, 4, 2, 1, '2026-10-31');

UPDATE DocVendTestate t JOIN ClientiFatt c ON c.IDClienteFatt = t.IDClienteFatt
  LEFT JOIN ClienteFattDestinazioni d ON d.IDClienteFattDest = t.IDClienteFattDest
SET t.IDPV = 1, t.DataCons = t.Data + INTERVAL 2 DAY, t.IDPrioritaOrdini = c.IDPrioritaOrdini,
  t.Cliente_Nominativo = c.RagioneSociale, t.Cliente_Cognome = c.Cognome, t.Cliente_PartitaIVA = c.PartitaIVA,
  t.Cliente_CodiceFiscale = c.CodiceFiscale, t.Cliente_Indirizzo = c.Indirizzo, t.Cliente_Citta = c.Citta,
  t.Cliente_CAP = c.CAP, t.Cliente_Provincia = c.Provincia, t.Cliente_IDNazione = c.IDNazione,
  t.Cliente_IndirizzoEMail = c.IndirizzoEMail, t.Cliente_Telefono = c.Telefono,
  t.Cliente_FatturaPA_CodTipo = c.FatturaPA_CodTipo, t.Cliente_FatturaPA_IDNazione = c.FatturaPA_IDNazione,
  t.Cliente_FatturaPA_Codice = c.FatturaPA_Codice, t.Cliente_FatturaPA_CodEsigibilitaIVA = c.FatturaPA_EsigibilitaIVA,
  t.Cliente_FatturaPA_IndirizzoPEC = c.FatturaPA_IndirizzoPEC,
  t.ClienteDest_Nominativo = TRIM(CONCAT(c.RagioneSociale, ' ', c.Cognome)),
  t.ClienteDest_IndirizzoEMail = c.IndirizzoEMail, t.ClienteDest_Telefono = c.Telefono,
  t.ClienteDest_Indirizzo = COALESCE(d.Indirizzo, c.Indirizzo), t.ClienteDest_Citta = COALESCE(d.Citta, c.Citta),
  t.ClienteDest_CAP = COALESCE(d.CAP, c.CAP), t.ClienteDest_Provincia = COALESCE(d.SiglaProv, c.Provincia);

-- Rows (Quantita in packs; measure articles 5 and 6: QtaMisura in kg), then prices and amounts as the order form computes them.
INSERT INTO DocVendRighe (IDDocVendTestata, NumRiga, IDArt, Quantita, QtaMisura) VALUES
 (1, 1, 1, 10, 0), (1, 2, 3, 2, 0), (2, 1, 4, 3, 0), (2, 2, 6, 1, 2.500), (3, 1, 8, 2, 0),
 (4, 1, 1, 5, 0), (4, 2, 5, 4, 0.800), (5, 1, 2, 2, 0), (6, 1, 9, 1, 0), (6, 2, 4, 2, 0),
 (7, 1, 8, 1, 0), (8, 1, 1, 8, 0), (9, 1, 3, 3, 0), (10, 1, 5, 2, 1.200), (11, 1, 1, 12, 0),
 (11, 2, 9, 2, 0), (12, 1, 4, 4, 0), (13, 1, 6, 1, 3.000), (14, 1, 2, 3, 0), (15, 1, 8, 1, 0),
 (16, 1, 1, 6, 0), (16, 2, 5, 3, 0.750), (17, 1, 3, 1, 0), (18, 1, 9, 2, 0), (19, 1, 4, 2, 0),
 (19, 2, 1, 4, 0), (20, 1, 1, 5, 0), (21, 1, 1, 20, 0), (22, 1, 1, 10, 0), (23, 1, 1, 10, 0);

UPDATE DocVendRighe r JOIN DocVendTestate t ON t.IDDocVendTestata = r.IDDocVendTestata
  JOIN ClientiFatt c ON c.IDClienteFatt = t.IDClienteFatt JOIN Articoli a ON a.IDArt = r.IDArt
  JOIN AliquoteIVA v ON v.CodAliquotaIVA = a.CodAliquotaIVA
  JOIN ListiniPrezzi lp ON lp.IDClusterPrezzi = c.IDClusterPrezzi AND lp.CodPrezzo = c.CodPrezzo AND lp.IDArt = a.IDArt
SET r.Descrizione = a.Descrizione, r.CodAliquotaIVA = a.CodAliquotaIVA, r.AliquotaIVA = v.Aliquota,
  r.Prezzo = lp.PrezzoVend, r.ScontoPerc = c.ScontoPerc, r.PezziImballo = a.PezziImballo,
  r.PrezzoNetto = ROUND(lp.PrezzoVend * (100 - COALESCE(CAST(NULLIF(c.ScontoPerc, '') AS DECIMAL(9,4)), 0)) / 100, 4),
  r.IDUnitaMisura = IF(a.SiglaUM = 'KG', 4, 1);
UPDATE DocVendRighe r JOIN Articoli a ON a.IDArt = r.IDArt
SET r.Imponibile = IF(a.CodTipoVendArt = 1, r.PrezzoNetto * r.Quantita, r.PrezzoNetto * r.QtaMisura * r.Quantita) * r.PezziImballo;
UPDATE DocVendRighe r SET r.Imposta = ROUND(r.Imponibile * (1 + r.AliquotaIVA / 100), 2) - r.Imponibile;
UPDATE DocVendTestate t JOIN (SELECT r.IDDocVendTestata, SUM(r.Imponibile) AS Imp, SUM(r.Imposta) AS Iva FROM DocVendRighe r GROUP BY r.IDDocVendTestata) s
  ON s.IDDocVendTestata = t.IDDocVendTestata
SET t.Imponibile = s.Imp, t.Imposta = s.Iva;

ALTER TABLE DocVendTestate AUTO_INCREMENT = 100;
