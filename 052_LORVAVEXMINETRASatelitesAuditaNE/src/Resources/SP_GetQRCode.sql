-- RPT_USP_GetQRCode: the QR code stored for one record (@Id) in the QR codes book; CLS_Reports_BAL writes the book's
-- table in place of dbQRCode.
CREATE PROCEDURE RPT_USP_GetQRCode
    @Id INT
AS
SELECT * FROM dbQRCode WHERE Num_Doc = @Id
