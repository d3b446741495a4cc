-- Application database (Dsn / Dsn_App): the profile values that COMMONPAY.TOOLS.GetValueProfilEx reads.
-- One row per value: service, profile (form) name, key; a key with no row (or a NULL value) gives the caller's default.
CREATE DATABASE IF NOT EXISTS payapp;
USE payapp;

CREATE TABLE IF NOT EXISTS PROFILE_VALUE (
  SERVICE_NAME VARCHAR(64)   NOT NULL,
  PROFILE_NAME VARCHAR(128)  NOT NULL,
  KEY_NAME     VARCHAR(128)  NOT NULL,
  KEY_VALUE    VARCHAR(4000) NULL,
  PRIMARY KEY (SERVICE_NAME, PROFILE_NAME, KEY_NAME)
) DEFAULT CHARSET = utf8mb4 COLLATE = utf8mb4_general_ci;
