-- usp_AUDITANET_GET_COMPANY_INFO: the company's data (Guardata's company book, eFact_CompanyInfo) that the printed
-- reports head their pages with. CLS_Reports_BAL.VerifyDefaultProcedures installs it (ALTER when it stands).
CREATE PROCEDURE usp_AUDITANET_GET_COMPANY_INFO
AS
SELECT * FROM eFact_CompanyInfo WHERE Num_Doc > 0
