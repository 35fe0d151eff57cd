-- MAC registry that DatabaseService checks and fills (the table SettingsForm's note describes).
CREATE DATABASE IF NOT EXISTS ipc_device_information DEFAULT CHARSET=utf8;
USE ipc_device_information;

CREATE TABLE IF NOT EXISTS DeviceMacRegistry (
  Id BIGINT AUTO_INCREMENT PRIMARY KEY,
  MacAddress VARCHAR(17) NOT NULL UNIQUE,
  Sn VARCHAR(64) NOT NULL DEFAULT '',
  Model VARCHAR(64) DEFAULT '',
  PrintedBy VARCHAR(64) DEFAULT '',
  PrintedAt DATETIME,
  Status TINYINT DEFAULT 0,
  CreateTime DATETIME,
  UpdateTime DATETIME
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
