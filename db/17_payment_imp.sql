-- What the import jobs of 001 (IMP: RecordFromXmlFile, Benef) need of tables that 10_payment.sql
-- creates: the beneficiary's national identifier is text (ImplIMP.vb registers it as STRING,
-- ImplIMP.21.vb limits it to 35 characters). Re-runnable.
USE payment;
ALTER TABLE BENEF MODIFY ID_NATIONAL VARCHAR(35) NULL;
ALTER TABLE BENEF_TMP MODIFY ID_NATIONAL VARCHAR(35) NULL;
-- m_CreateBatchId writes the payment type (vdom, vts...) into PAYBATCH.IMPTYPE, which APRUN reads back as text.
ALTER TABLE PAYBATCH MODIFY IMPTYPE VARCHAR(10) NULL;
-- The vdom control (ImplIMP.23.vb, .26.vb) finds the debit account by COMPTE or by its split criterion.
ALTER TABLE CPTE ADD COLUMN IF NOT EXISTS CRITERE_ECLATEMENT VARCHAR(100) NULL;
