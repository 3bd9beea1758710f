-- Database "sensors" and its user, as clsGlobals.ConnectionString names them.
-- calProfileNames and calprofiledata hold the loading profiles of calibrateUserControl's menu
-- "Apply Loading Profile": one name per profile, one applied load (loading) per row (pointNo, from 0).
CREATE DATABASE IF NOT EXISTS sensors;
USE sensors;
CREATE TABLE IF NOT EXISTS calProfileNames (
  profileId INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  profileName VARCHAR(64) NOT NULL UNIQUE,
  sortOrder INT NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS calprofiledata (
  profileId INT NOT NULL,
  pointNo INT NOT NULL,
  loading DOUBLE NOT NULL,
  PRIMARY KEY (profileId, pointNo)
);
-- A sample profile.
INSERT IGNORE INTO calProfileNames VALUES (1, '0 to 100 by 25', 1);
INSERT IGNORE INTO calprofiledata VALUES (1, 0, 0), (1, 1, 25), (1, 2, 50), (1, 3, 75), (1, 4, 100);
CREATE USER IF NOT EXISTS 'mfguser'@'localhost' IDENTIFIED BY '<password>';
CREATE USER IF NOT EXISTS 'mfguser'@'%' IDENTIFIED BY '<password>';
GRANT ALL PRIVILEGES ON sensors.* TO 'mfguser'@'localhost', 'mfguser'@'%';
