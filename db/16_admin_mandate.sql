-- What the currency administration (004_ADMIN) and the mandate signature batch (003_MANDATE) need of
-- tables that 10_payment.sql creates: a currency saved by ImplSave (DEVISE, COURS only) is listed by
-- ImpList, which reads MAJDATE as a date and MAJSTATUS as a flag; IsMdtAccess finds a profile's
-- functions in PRF_FN.FNNAME. Re-runnable.
USE payment;
ALTER TABLE COURS_DEVISE_WEB MODIFY MAJDATE DATETIME NULL DEFAULT CURRENT_TIMESTAMP, MODIFY MAJSTATUS INT NULL DEFAULT 0;
ALTER TABLE PRF_FN ADD COLUMN IF NOT EXISTS FNNAME VARCHAR(35) NULL;
