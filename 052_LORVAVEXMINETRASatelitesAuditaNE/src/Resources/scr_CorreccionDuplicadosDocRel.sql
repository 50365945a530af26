-- scr_CorreccionDuplicadosDocRel: removes the repeated related documents of a payment (DocRel, the payments'
-- related-documents book) that a payment's XML imported again leaves: of the rows of one payment (PagosPago, the
-- payments' book) for the same document and instalment, the first stays. CLS_Paper_DAL writes the books' tables
-- in place of DocRel and PagosPago.
DELETE FROM DocRel
WHERE Num_Doc > 0
  AND OperacionIdSAT IN (SELECT Num_Doc FROM PagosPago WHERE Num_Doc > 0)
  AND EXISTS (SELECT 1 FROM DocRel D
              WHERE D.OperacionIdSAT = DocRel.OperacionIdSAT AND D.IdDocumentoSAT = DocRel.IdDocumentoSAT
                AND ISNULL(D.NumParcialidadSAT, '') = ISNULL(DocRel.NumParcialidadSAT, '') AND D.Num_Doc > 0
                AND D.Num_Doc < DocRel.Num_Doc)
