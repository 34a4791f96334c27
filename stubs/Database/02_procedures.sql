-- Stand-in for the ERP database behind the Sydadex framework: the two procedures of the B2B portal.
-- Parameters are named as the site passes them (without '@'); inside the bodies every column is
-- qualified with a table alias, since a bare name means the parameter.
DROP PROCEDURE IF EXISTS uspPortaleB2B_GetGuidaOrdineClienteFatt;
DROP PROCEDURE IF EXISTS uspPortaleB2B_ConfermaOrdineClienteFatt;

DELIMITER //

-- The order guide: one row per sellable article of the assortment that has a price in the customer's
-- list, with its price, the discount (ScontoPerc: a number such as '10' or '7,5'; empty for none), the
-- net price, and the quantities, amounts and note of the order's row for it (zero/empty without one).
CREATE PROCEDURE uspPortaleB2B_GetGuidaOrdineClienteFatt(IN IDDocVendTestata BIGINT, IN IDAssortimentoArt INT,
  IN IDClusterPrezzi INT, IN CodPrezzo INT, IN ScontoPerc VARCHAR(20))
BEGIN
  DECLARE vSconto DECIMAL(9,4) DEFAULT 0;
  IF TRIM(ScontoPerc) REGEXP '^[0-9]+([.,][0-9]+)?$' THEN
    SET vSconto = CAST(REPLACE(TRIM(ScontoPerc), ',', '.') AS DECIMAL(9,4));
  END IF;

  -- Declared types, so the columns come back as Int, Decimal and Boolean (TINYINT(1)).
  DROP TEMPORARY TABLE IF EXISTS tmpGuida;
  CREATE TEMPORARY TABLE tmpGuida (
    IDArt INT NOT NULL PRIMARY KEY, CodArt VARCHAR(20), CodCassa VARCHAR(20), DescrArt VARCHAR(100),
    IDRepProd INT, DescrRepProd VARCHAR(100), IDCategoria INT, DescrCategoria VARCHAR(100),
    IDClasse INT, DescrClasse VARCHAR(100), IDSottoClasse INT, DescrSottoClasse VARCHAR(100),
    QuantitaGiac DECIMAL(12,3), QtaMisuraGiac DECIMAL(12,3), CodAliquotaIVA VARCHAR(5), AliquotaIVA DECIMAL(5,2),
    PezziImballo SMALLINT, SiglaUM VARCHAR(5), CodTipoVendArt SMALLINT, FLArtMovMisuraCorpo TINYINT(1),
    PrezzoVend DECIMAL(15,4), ScontoPerc VARCHAR(20), PrezzoVendNetto DECIMAL(15,4),
    Quantita INT, QtaMisura DECIMAL(12,3), Imponibile DECIMAL(15,4), Imposta DECIMAL(15,4), Totale DECIMAL(15,4),
    Nota VARCHAR(500), FLOrdinato TINYINT(1));

  INSERT INTO tmpGuida
  SELECT a.IDArt, a.CodArt, a.CodCassa, a.Descrizione,
    a.IDRepProd, COALESCE(rp.Descrizione, ''), a.IDCategoria, COALESCE(ca.Descrizione, ''),
    a.IDClasse, COALESCE(cl.Descrizione, ''), a.IDSottoClasse, COALESCE(sc.Descrizione, ''),
    COALESCE(g.QuantitaGiac, 0), COALESCE(g.QtaMisuraGiac, 0), a.CodAliquotaIVA, COALESCE(iva.Aliquota, 0),
    a.PezziImballo, a.SiglaUM, a.CodTipoVendArt, a.FLArtMovMisuraCorpo,
    lp.PrezzoVend, COALESCE(TRIM(ScontoPerc), ''), ROUND(lp.PrezzoVend * (100 - vSconto) / 100, 4),
    COALESCE(r.Quantita, 0), COALESCE(r.QtaMisura, 0), COALESCE(r.Imponibile, 0), COALESCE(r.Imposta, 0),
    COALESCE(r.Imponibile + r.Imposta, 0), COALESCE(r.Nota, ''), r.IDArt IS NOT NULL
  FROM AssortimentiArt aa
  JOIN Articoli a ON a.IDArt = aa.IDArt
  JOIN ListiniPrezzi lp ON lp.IDArt = a.IDArt AND lp.IDClusterPrezzi = IDClusterPrezzi AND lp.CodPrezzo = CodPrezzo
  LEFT JOIN RepartiProd rp ON rp.IDRepProd = a.IDRepProd
  LEFT JOIN Categorie ca ON ca.IDCategoria = a.IDCategoria
  LEFT JOIN Classi cl ON cl.IDClasse = a.IDClasse
  LEFT JOIN SottoClassi sc ON sc.IDSottoClasse = a.IDSottoClasse
  LEFT JOIN AliquoteIVA iva ON iva.CodAliquotaIVA = a.CodAliquotaIVA
  LEFT JOIN Giacenze g ON g.IDArt = a.IDArt
  LEFT JOIN (SELECT dr.IDArt, SUM(dr.Quantita) AS Quantita, SUM(dr.QtaMisura) AS QtaMisura, SUM(dr.Imponibile) AS Imponibile,
               SUM(dr.Imposta) AS Imposta, MAX(dr.Nota) AS Nota
             FROM DocVendRighe dr WHERE dr.IDDocVendTestata = IDDocVendTestata GROUP BY dr.IDArt) r ON r.IDArt = a.IDArt
  WHERE aa.IDAssortimentoArt = IDAssortimentoArt AND a.FLVendibile = 1;

  SELECT t.* FROM tmpGuida t ORDER BY t.CodArt;
  DROP TEMPORARY TABLE tmpGuida;
END //

-- Confirms a provisional order. Returns CodErr, Codice, Descrizione for each ordered article that is
-- short of stock (1) or no longer sellable (2); when there is none, the order goes from state 1
-- (RegistrazioneProvvisoria) to 2 (Confermato) and the result set is empty.
-- Needed stock: pieces = Quantita x PezziImballo (x 1 when PortaleB2B 1, order in pieces, is set),
-- for articles by piece or counted in pieces; measure = QtaMisura x pieces (at least one pack), for articles by measure.
CREATE PROCEDURE uspPortaleB2B_ConfermaOrdineClienteFatt(IN IDDocVendTestata BIGINT)
BEGIN
  DECLARE vPezzi TINYINT DEFAULT 0;
  SELECT COALESCE(MAX(c.Valore IN ('1', 'true')), 0) INTO vPezzi FROM Configurazioni c WHERE c.TipoConf = 10 AND c.Codice = 1;

  DROP TEMPORARY TABLE IF EXISTS tmpErr;
  CREATE TEMPORARY TABLE tmpErr (CodErr INT, Codice VARCHAR(20), Descrizione VARCHAR(100));

  INSERT INTO tmpErr
  SELECT DISTINCT IF(a.FLVendibile = 0, 2, 1), a.CodArt, a.Descrizione
  FROM DocVendRighe dr
  JOIN Articoli a ON a.IDArt = dr.IDArt
  LEFT JOIN Giacenze g ON g.IDArt = a.IDArt
  WHERE dr.IDDocVendTestata = IDDocVendTestata AND (dr.Quantita <> 0 OR dr.QtaMisura <> 0) AND (
    a.FLVendibile = 0
    OR ((a.CodTipoVendArt = 1 OR a.FLArtMovMisuraCorpo = 1)
        AND dr.Quantita * IF(vPezzi, 1, a.PezziImballo) > COALESCE(g.QuantitaGiac, 0))
    OR (a.CodTipoVendArt <> 1
        AND dr.QtaMisura * GREATEST(dr.Quantita, 1) * IF(vPezzi, 1, a.PezziImballo) > COALESCE(g.QtaMisuraGiac, 0)));

  IF NOT EXISTS (SELECT 1 FROM tmpErr e) THEN
    UPDATE DocVendTestate t SET t.CodStato = 2 WHERE t.IDDocVendTestata = IDDocVendTestata AND t.CodStato = 1;
  END IF;

  SELECT e.CodErr, e.Codice, e.Descrizione FROM tmpErr e ORDER BY e.CodErr, e.Codice;
  DROP TEMPORARY TABLE tmpErr;
END //

DELIMITER ;
