-- The databases and tables of the billing manager and the MMIS robot, in their plainest form.
-- Load with: mysql -u root < src/schema.sql
CREATE DATABASE IF NOT EXISTS billing;
CREATE DATABASE IF NOT EXISTS kdcbilling;

-- Services and clients
CREATE TABLE IF NOT EXISTS billing.service (id INT AUTO_INCREMENT PRIMARY KEY, servicedate DATE, provider VARCHAR(20), medicaid VARCHAR(20), proc VARCHAR(10), units INT, level INT, status INT);
CREATE TABLE IF NOT EXISTS billing.client (id INT AUTO_INCREMENT PRIMARY KEY, medicaid VARCHAR(20), lastname VARCHAR(50), firstname VARCHAR(50), middle VARCHAR(50), icd10 VARCHAR(200));
CREATE TABLE IF NOT EXISTS billing.icd10 (id INT AUTO_INCREMENT PRIMARY KEY, code VARCHAR(10), name VARCHAR(200), pointcode VARCHAR(10), billable TINYINT DEFAULT 1);
CREATE TABLE IF NOT EXISTS billing.paprovider (id INT AUTO_INCREMENT PRIMARY KEY, MemberId VARCHAR(20), Status VARCHAR(20), REF VARCHAR(20), ProviderName VARCHAR(100), PANumber VARCHAR(20), COS VARCHAR(10), AllowedUnits FLOAT, UsedUnits FLOAT, AllowedAmount FLOAT, Rate FLOAT, UsedAmount FLOAT, Codes VARCHAR(200), FirstName VARCHAR(50), LastName VARCHAR(50), MiddleName VARCHAR(50), StartDate DATE, EndDate DATE, Phone VARCHAR(20));

-- Remittances: their lines as the services grid reads them, and the payer's errors
CREATE TABLE IF NOT EXISTS billing.raline (id INT AUTO_INCREMENT PRIMARY KEY, icn BIGINT UNSIGNED, servicedate DATETIME, provider VARCHAR(20), medicaid VARCHAR(20), proc VARCHAR(10), units INT, charged FLOAT, paid FLOAT, eob VARCHAR(200), radate DATETIME);
CREATE TABLE IF NOT EXISTS kdcbilling.recent_raline LIKE billing.raline;
CREATE TABLE IF NOT EXISTS kdcbilling.claim_error (id INT AUTO_INCREMENT PRIMARY KEY, icn BIGINT UNSIGNED, servicedate DATETIME, code VARCHAR(20), description VARCHAR(500));
CREATE TABLE IF NOT EXISTS billing.raerror (id INT AUTO_INCREMENT PRIMARY KEY, code VARCHAR(20), description VARCHAR(500));
CREATE TABLE IF NOT EXISTS billing.remittance (id INT AUTO_INCREMENT PRIMARY KEY, x12 TINYINT, uid VARCHAR(200), radate DATETIME, paid FLOAT, charged FLOAT, paidcount INT, chargedcount INT);
CREATE TABLE IF NOT EXISTS billing.remittancedetail (id INT AUTO_INCREMENT PRIMARY KEY, remittanceid INT, adjusted VARCHAR(20), status INT, units INT, originalunits INT, paid FLOAT, charged FLOAT, servicedate DATETIME, controlnumber VARCHAR(50), medicaid VARCHAR(20), tracknumber VARCHAR(50), linecontrol VARCHAR(50), cas VARCHAR(200), remarks VARCHAR(200), provider VARCHAR(20), moa VARCHAR(200), procedurecode VARCHAR(10), originalprocedurecode VARCHAR(10), modifier VARCHAR(10), originalmodifier VARCHAR(10));
CREATE TABLE IF NOT EXISTS billing.all_claims (id INT AUTO_INCREMENT PRIMARY KEY, provider VARCHAR(20), member VARCHAR(20), icn BIGINT UNSIGNED, startdate DATETIME, throughdate DATETIME, amount FLOAT, billed FLOAT, status VARCHAR(20), radate DATETIME, remarks VARCHAR(200), cas VARCHAR(200), lq VARCHAR(200), proc_code VARCHAR(10));

-- Robot tasks, providers and portal logins
CREATE TABLE IF NOT EXISTS billing.tasks (id INT AUTO_INCREMENT PRIMARY KEY, task TEXT, provider VARCHAR(20), sort INT, local VARCHAR(50), status INT DEFAULT 0, count INT DEFAULT 0, uid VARCHAR(50));
CREATE TABLE IF NOT EXISTS billing.remote_provider (id INT AUTO_INCREMENT PRIMARY KEY, provider_id VARCHAR(20), group_id VARCHAR(20), tin VARCHAR(20), national VARCHAR(20), name VARCHAR(100));
CREATE TABLE IF NOT EXISTS billing.mmis_security (id INT AUTO_INCREMENT PRIMARY KEY, provider VARCHAR(20), username VARCHAR(50), password VARCHAR(50));

-- The user of the App.config connection string
CREATE USER IF NOT EXISTS 'billing'@'localhost' IDENTIFIED BY 'billing';
GRANT ALL ON billing.* TO 'billing'@'localhost';
GRANT ALL ON kdcbilling.* TO 'billing'@'localhost';

-- Eligibility from 271 files: one row per client and 271 date, and the clients' lock-ins
CREATE TABLE IF NOT EXISTS billing.medicaideligibility (id INT AUTO_INCREMENT PRIMARY KEY, member VARCHAR(20), date DATE, lastname VARCHAR(50), firstname VARCHAR(50), middle VARCHAR(50), address1 VARCHAR(200), address2 VARCHAR(50), city VARCHAR(50), state VARCHAR(10), zip VARCHAR(20), dob DATE, codes VARCHAR(500), provider VARCHAR(20), provider_name VARCHAR(100), provider_type VARCHAR(50));
CREATE TABLE IF NOT EXISTS billing.lockin (id INT AUTO_INCREMENT PRIMARY KEY, medicaid VARCHAR(20), type VARCHAR(50), reference VARCHAR(20), name VARCHAR(100), phone VARCHAR(20), effectivedate DATE, enddate DATE);

-- Providers of services by the provider code of billing.service (the monthly statistics report's rows)
CREATE TABLE IF NOT EXISTS billing.serviceprovider (id INT AUTO_INCREMENT PRIMARY KEY, code VARCHAR(20), name VARCHAR(100));
