-- Schema additions for the AP (series, tasks, purges, runs), RP (objectives, schemas), EXP and TOOLS jobs of 001.
CREATE DATABASE IF NOT EXISTS payment;
USE payment;

-- ImplAPPURGE/ImplAPTASK m_insertStartTask write the start day and hour as a {ts} timestamp and read it back with CDate.
ALTER TABLE AP_TASK_CAL MODIFY COLUMN STARTDAYHOUR DATETIME NULL;

-- APTASK.ViewTask lists the entity's payment filters by label (COMMONPAY GetFilterPay).
ALTER TABLE FILTERPAY ADD COLUMN IF NOT EXISTS LIBELLE VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS VPNAME VARCHAR(35) NULL;

-- RPObjectif quota jobs compute each quota over its horizon (1 year, 2 half-year, 3 quarter, 4 month, 5 day).
ALTER TABLE RP_OBJECTIF_QUOTA ADD COLUMN IF NOT EXISTS HORIZON INT NULL;

-- RPSchema loads a schema's rules in their rank order (MyRPSchema.LoadFromDatabase).
ALTER TABLE RP_SCHEMA_REGLE ADD COLUMN IF NOT EXISTS RANK INT NULL;

-- TOOLS.DeductBic, ValidIbanIdBank and ValidCombiBicIban find the bank's BICs by country and bank identifier.
ALTER TABLE BIC ADD COLUMN IF NOT EXISTS COUNTRY VARCHAR(2) NULL, ADD COLUMN IF NOT EXISTS BANKID VARCHAR(35) NULL;
