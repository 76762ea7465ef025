-- The database of Monitor MIDALIO: every table and column that the program's SQL uses.
-- Rights and flags are TINYINT(1) NOT NULL DEFAULT 0 (read as Boolean); numbers default to 0.
CREATE DATABASE IF NOT EXISTS midalio CHARACTER SET utf8mb4;
USE midalio;

CREATE TABLE accounts (
  account_id INT AUTO_INCREMENT PRIMARY KEY,
  account VARCHAR(100) NOT NULL UNIQUE,
  account_password VARCHAR(100) NOT NULL DEFAULT '',
  account_password_md5 VARCHAR(64),
  email VARCHAR(255),
  is_blocked TINYINT(1) NOT NULL DEFAULT 0,
  surname VARCHAR(255),
  organization VARCHAR(255),
  phone VARCHAR(100),
  price_per_device DOUBLE NOT NULL DEFAULT 0,
  price_per_sms DOUBLE NOT NULL DEFAULT 0,
  price_per_online DOUBLE NOT NULL DEFAULT 0,
  credit DOUBLE NOT NULL DEFAULT 0,
  cashless TINYINT(1) NOT NULL DEFAULT 0,
  ixronex TINYINT(1) NOT NULL DEFAULT 0,
  seyba TINYINT(1) NOT NULL DEFAULT 0,
  online_devices INT NOT NULL DEFAULT 0,
  lang VARCHAR(2) NOT NULL DEFAULT 'UA'
);

CREATE TABLE users (
  user_id INT AUTO_INCREMENT PRIMARY KEY,
  user VARCHAR(100) NOT NULL,
  user_password VARCHAR(100) NOT NULL DEFAULT '',
  object TINYINT(1) NOT NULL DEFAULT 0,
  nariad TINYINT(1) NOT NULL DEFAULT 0,
  report TINYINT(1) NOT NULL DEFAULT 0,
  notification TINYINT(1) NOT NULL DEFAULT 0,
  export TINYINT(1) NOT NULL DEFAULT 0,
  map TINYINT(1) NOT NULL DEFAULT 0,
  admin TINYINT(1) NOT NULL DEFAULT 0,
  account_id INT NOT NULL
);

CREATE TABLE objects (
  object_id INT AUTO_INCREMENT PRIMARY KEY,
  out_of_sevice TINYINT(1) NOT NULL DEFAULT 0,
  name VARCHAR(255) NOT NULL DEFAULT '',
  description VARCHAR(255),
  device_code VARCHAR(100) NOT NULL DEFAULT '',
  is_blocked TINYINT(1) NOT NULL DEFAULT 0,
  contacts VARCHAR(255),
  notes VARCHAR(255),
  lon DOUBLE NOT NULL DEFAULT 0,
  lat DOUBLE NOT NULL DEFAULT 0,
  color VARCHAR(8),
  device_phone VARCHAR(100),
  device_password VARCHAR(100),
  odometer DOUBLE NOT NULL DEFAULT 0,
  user VARCHAR(255),
  account_id INT NOT NULL DEFAULT 0,
  `groups` VARCHAR(255) NOT NULL DEFAULT ''
);

CREATE TABLE events (
  event_id INT AUTO_INCREMENT PRIMARY KEY,
  insert_date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  device_code VARCHAR(100) NOT NULL,
  event_code INT NOT NULL DEFAULT 0,
  lon DOUBLE,
  lat DOUBLE,
  speed DOUBLE NOT NULL DEFAULT 0,
  azimut DOUBLE NOT NULL DEFAULT 0,
  sat_number INT NOT NULL DEFAULT 0,
  gps_validity TINYINT(1) NOT NULL DEFAULT 0,
  row_data TEXT,
  accuracy DOUBLE NOT NULL DEFAULT 0,
  account_id INT NOT NULL DEFAULT 0,
  KEY (device_code, insert_date)
);

CREATE TABLE events_details (
  id INT AUTO_INCREMENT PRIMARY KEY,
  event_id INT NOT NULL,
  sensor_id INT NOT NULL,
  data_value DOUBLE NOT NULL DEFAULT 0,
  insert_date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (event_id)
);

CREATE TABLE dictionary_events (event_code INT PRIMARY KEY, value VARCHAR(255) NOT NULL);
CREATE TABLE dictionary_events_ua (event_code INT PRIMARY KEY, value VARCHAR(255) NOT NULL);
CREATE TABLE dictionary_events_en (event_code INT PRIMARY KEY, value VARCHAR(255) NOT NULL);

CREATE TABLE sensors (sensor_id INT PRIMARY KEY, sensor VARCHAR(255) NOT NULL);
CREATE TABLE sensors_ua (sensor_id INT PRIMARY KEY, sensor VARCHAR(255) NOT NULL);
CREATE TABLE sensors_en (sensor_id INT PRIMARY KEY, sensor VARCHAR(255) NOT NULL);

CREATE TABLE sensors_details (id INT AUTO_INCREMENT PRIMARY KEY, sensor_id INT NOT NULL, data_value DOUBLE NOT NULL, text VARCHAR(255));
CREATE TABLE sensors_details_ua (id INT AUTO_INCREMENT PRIMARY KEY, sensor_id INT NOT NULL, data_value DOUBLE NOT NULL, text VARCHAR(255));
CREATE TABLE sensors_details_en (id INT AUTO_INCREMENT PRIMARY KEY, sensor_id INT NOT NULL, data_value DOUBLE NOT NULL, text VARCHAR(255));

CREATE TABLE patrols (
  patrol_id INT AUTO_INCREMENT PRIMARY KEY,
  open_time DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  object_name VARCHAR(255),
  open_notes VARCHAR(255),
  is_closed TINYINT(1) NOT NULL DEFAULT 0,
  close_time DATETIME,
  close_notes VARCHAR(255),
  open_user VARCHAR(100),
  close_user VARCHAR(100),
  account_id INT NOT NULL DEFAULT 0
);

CREATE TABLE history_changes_balance (
  id INT AUTO_INCREMENT PRIMARY KEY,
  operation_date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  balance_before DOUBLE NOT NULL DEFAULT 0,
  balance_after DOUBLE NOT NULL DEFAULT 0,
  amount DOUBLE NOT NULL DEFAULT 0,
  type VARCHAR(50),
  notes VARCHAR(255),
  description VARCHAR(255),
  sms TINYINT(1) NOT NULL DEFAULT 0,
  sms_num INT NOT NULL DEFAULT 0,
  account_id INT NOT NULL
);

CREATE TABLE notification (
  id INT AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(255),
  sensor VARCHAR(255),
  target_value VARCHAR(255),
  above_value TINYINT(1) NOT NULL DEFAULT 0,
  below_value TINYINT(1) NOT NULL DEFAULT 0,
  send_email TINYINT(1) NOT NULL DEFAULT 0,
  email VARCHAR(255),
  send_sms TINYINT(1) NOT NULL DEFAULT 0,
  phone VARCHAR(255),
  device_code VARCHAR(100),
  sensor_id VARCHAR(20),
  lang VARCHAR(2),
  account_id INT NOT NULL DEFAULT 0
);

CREATE TABLE event_text_color (
  id INT AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(255) NOT NULL DEFAULT '%',
  text VARCHAR(255) NOT NULL DEFAULT '%',
  color VARCHAR(8),
  account_id INT NOT NULL DEFAULT 0
);

CREATE TABLE event_text_replace (
  id INT AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(255) NOT NULL DEFAULT '%',
  text VARCHAR(255) NOT NULL DEFAULT '%',
  autoreplace VARCHAR(255),
  account_id INT NOT NULL DEFAULT 0
);

CREATE TABLE payment (
  id INT AUTO_INCREMENT PRIMARY KEY,
  amount DOUBLE NOT NULL DEFAULT 0,
  status VARCHAR(50),
  account_id INT NOT NULL
);

-- The login the program uses by default (Form_main.db_user_name_default and its password).
CREATE USER IF NOT EXISTS 'desktop'@'localhost' IDENTIFIED BY 'DB_PASSWORD_PLACEHOLDER';
CREATE USER IF NOT EXISTS 'desktop'@'%' IDENTIFIED BY 'DB_PASSWORD_PLACEHOLDER';
GRANT SELECT, INSERT, UPDATE, DELETE ON midalio.* TO 'desktop'@'localhost', 'desktop'@'%';
