-- SD370: the database of the SD370 access control (the DAZDatabase of a company's ACSkiCompany
-- row in GData). WDL: the permissions produced on keycards (card serial kcnr, permission serial
-- psnr, production date prdt).
CREATE TABLE WDL (
  kcnr bigint NOT NULL,
  psnr varchar(50) NOT NULL,
  ktja integer,
  prdt timestamp
);
