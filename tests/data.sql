-- Test data: account "demo" (admin "admin", "operator" with fewer rights), account "other",
-- the supervisor account, objects, events of 2026-12-01 with sensor details, dictionaries.
USE midalio;

INSERT INTO accounts (account_id, account, account_password, email, price_per_sms, credit, price_per_device, online_devices, lang) VALUES
 (1, 'demo', 'demo', 'demo@mail.example', 1.5, 100, 2, 1, 'EN'),
 (2, 'supervisor', 'super', 'boss@mail.example', 0, 0, 0, 0, 'EN'),
 (3, 'other', 'other', 'other@mail.example', 1, 50, 2, 0, 'EN');

INSERT INTO users (user_id, user, user_password, object, nariad, report, notification, export, map, admin, account_id) VALUES
 (1, 'admin', 'admin', 1, 1, 1, 1, 1, 1, 1, 1),
 (2, 'operator', 'op', 1, 0, 1, 0, 0, 1, 0, 1),
 (3, 'admin', 'admin', 1, 1, 1, 1, 1, 1, 1, 2),
 (4, 'admin', 'admin', 1, 1, 1, 1, 1, 1, 1, 3);

INSERT INTO objects (object_id, out_of_sevice, name, description, device_code, is_blocked, contacts, notes, lon, lat, color, device_phone, user, account_id, `groups`) VALUES
 (1, 0, 'Car 1', 'Truck', 'D001', 0, 'Ivan', 'n1', 30.50, 50.40, 'FF00FF00', '+380501111111', 'operator', 1, 'Trucks'),
 (2, 0, 'Car 2', 'Van', 'D002', 0, 'Petro', 'n2', 30.60, 50.45, NULL, '+380502222222', 'admin', 1, 'Vans'),
 (3, 1, 'Old car', 'Out of service', 'D003', 0, '', '', 0, 0, NULL, '', 'admin', 1, ''),
 (4, 0, 'Foreign car', 'Another account', 'D101', 0, '', '', 0, 0, NULL, '', 'admin', 3, ''),
 (5, 0, 'Tracker', 'Report test', 'D004', 0, '', '', 0, 0, NULL, '', 'admin', 1, '');

INSERT INTO dictionary_events (event_code, value) VALUES (0, 'Периодическое событие'), (1, 'Тревога'), (2, 'Постановка на охрану'), (249, 'Периодическое 2'), (549, 'Периодическое 3'), (999, 'Оповещение'), (300, 'Служебное');
INSERT INTO dictionary_events_ua (event_code, value) VALUES (0, 'Періодична подія'), (1, 'Тривога'), (2, 'Постановка на охорону'), (249, 'Періодична 2'), (549, 'Періодична 3'), (999, 'Сповіщення'), (300, 'Службова');
INSERT INTO dictionary_events_en (event_code, value) VALUES (0, 'Periodic event'), (1, 'Alarm'), (2, 'Armed'), (249, 'Periodic 2'), (549, 'Periodic 3'), (999, 'Notification'), (300, 'Service');

INSERT INTO events (event_id, insert_date, device_code, event_code, lon, lat, speed, azimut, sat_number, gps_validity, row_data, accuracy, account_id) VALUES
 (1, '2026-12-01 08:00:00', 'D001', 0,   30.5000, 50.4000, 0,  0, 7, 1, 'p1', 5, 1),
 (2, '2026-12-01 08:10:00', 'D001', 2,   30.5100, 50.4000, 40, 90, 8, 1, 'p2', 5, 1),
 (3, '2026-12-01 08:20:00', 'D001', 1,   30.5200, 50.4100, 80, 45, 8, 1, 'p3', 5, 1),
 (4, '2026-12-01 08:30:00', 'D001', 999, 30.5300, 50.4200, 0,  0, 8, 1, 'p4', 5, 1),
 (5, '2026-12-01 09:00:00', 'D002', 249, 30.6000, 50.4500, 0,  0, 6, 1, 'p5', 5, 1),
 (6, '2026-12-01 09:10:00', 'D002', 1,   30.6100, 50.4500, 30, 0, 6, 1, 'p6', 5, 1),
 (7, '2026-12-01 09:20:00', 'D002', 549, 30.6200, 50.4600, 0,  0, 6, 1, 'p7', 5, 1),
 (8, '2026-12-01 09:30:00', 'D101', 1,   30.7000, 50.5000, 0,  0, 6, 1, 'p8', 5, 3),
 (9, '2026-11-20 10:00:00', 'D001', 1,   30.5000, 50.4000, 0,  0, 6, 1, 'old', 5, 1);

-- Tracker on the equator, 0.01 degree of longitude = 1112.3 m apart: the mileage of 2026-12-02
-- and the parking and motion of 2026-12-03.
INSERT INTO events (insert_date, device_code, event_code, lon, lat, speed, account_id) VALUES
 ('2026-12-02 10:00:00', 'D004', 2, 0.00, 0, 0, 1),
 ('2026-12-02 10:01:00', 'D004', 2, 0.01, 0, 10, 1),
 ('2026-12-02 10:02:00', 'D004', 2, 0.02, 0, 10, 1),
 ('2026-12-02 10:03:00', 'D004', 2, 0.03, 0, 50, 1),
 ('2026-12-02 10:04:00', 'D004', 2, 0.05, 0, 80, 1),
 ('2026-12-02 10:05:00', 'D004', 2, 0.06, 0, 120, 1),
 ('2026-12-02 10:06:00', 'D004', 2, 0.50, 0, 1, 1),
 ('2026-12-02 10:07:00', 'D004', 2, NULL, NULL, 50, 1),
 ('2026-12-02 10:08:00', 'D004', 2, 0.07, 0, 20, 1),
 ('2026-12-03 10:00:00', 'D004', 2, 0.00, 0, 0, 1),
 ('2026-12-03 10:02:00', 'D004', 2, 0.00, 0, 30, 1),
 ('2026-12-03 10:02:08', 'D004', 2, 0.00, 0, 0, 1),
 ('2026-12-03 10:05:00', 'D004', 2, 0.00, 0, 30, 1),
 ('2026-12-03 10:05:05', 'D004', 2, 0.01, 0, 30, 1),
 ('2026-12-03 10:05:20', 'D004', 2, 0.02, 0, 30, 1),
 ('2026-12-03 10:06:00', 'D004', 2, 0.03, 0, 40, 1),
 ('2026-12-03 10:07:00', 'D004', 2, 0.05, 0, 40, 1),
 ('2026-12-03 10:08:00', 'D004', 2, 0.05, 0, 0, 1),
 ('2026-12-03 10:09:00', 'D004', 2, 0.05, 0, 0, 1),
 ('2026-12-03 10:11:00', 'D004', 2, 0.05, 0, 0, 1),
 ('2026-12-03 10:12:00', 'D004', 2, 0.05, 0, 0, 1);

INSERT INTO sensors (sensor_id, sensor) VALUES (1, 'Зона 1'), (2, 'Батарея'), (3, 'Температура'), (4, 'Питание'), (84, 'Служебный');
INSERT INTO sensors_ua (sensor_id, sensor) VALUES (1, 'Зона 1'), (2, 'Батарея'), (3, 'Температура'), (4, 'Живлення'), (84, 'Службовий');
INSERT INTO sensors_en (sensor_id, sensor) VALUES (1, 'Zone 1'), (2, 'Battery'), (3, 'Temperature'), (4, 'Power'), (84, 'Service');

INSERT INTO sensors_details (sensor_id, data_value, text) VALUES (1, '0', 'НОРМА'), (1, '1', 'НАРУШЕНО'), (2, '0', 'НИЗКИЙ'), (2, '1', 'НОРМА'), (4, '1', 'ВКЛЮЧЕНО');
INSERT INTO sensors_details_ua (sensor_id, data_value, text) VALUES (1, '0', 'НОРМА'), (1, '1', 'ПОРУШЕНО'), (2, '0', 'НИЗЬКИЙ'), (2, '1', 'НОРМА'), (4, '1', 'ВВІМКНЕНО');
INSERT INTO sensors_details_en (sensor_id, data_value, text) VALUES (1, '0', 'NORMAL'), (1, '1', 'ALARM'), (2, '0', 'LOW'), (2, '1', 'NORMAL'), (4, '1', 'ON');

INSERT INTO events_details (event_id, sensor_id, data_value, insert_date) VALUES
 (1, 1, '0', '2026-12-01 08:00:00'), (1, 3, '9.5', '2026-12-01 08:00:00'),
 (2, 1, '0', '2026-12-01 08:10:00'), (2, 3, '21.5', '2026-12-01 08:10:00'),
 (3, 1, '1', '2026-12-01 08:20:00'), (3, 2, '0', '2026-12-01 08:20:00'), (3, 3, '23', '2026-12-01 08:20:00'), (3, 4, '1', '2026-12-01 08:20:00'),
 (4, 1, '0', '2026-12-01 08:30:00'), (4, 3, '22', '2026-12-01 08:30:00'), (4, 84, '5', '2026-12-01 08:30:00'),
 (6, 1, '1', '2026-12-01 09:10:00'), (6, 2, '1', '2026-12-01 09:10:00');

INSERT INTO event_text_color (name, text, color, account_id) VALUES ('%', 'Alarm', 'FFFF0000', 1);
INSERT INTO event_text_replace (name, text, autoreplace, account_id) VALUES ('Car 2', 'Alarm', 'Alarm checked', 1);

INSERT INTO patrols (open_time, object_name, open_notes, is_closed, open_user, account_id) VALUES ('2026-12-01 08:25:00', 'Car 1', 'Alarm', 0, 'admin', 1);

INSERT INTO notification (name, sensor, target_value, device_code, sensor_id, lang, account_id) VALUES ('Car 1', 'Zone 1', '1', 'D001', '1', 'EN', 1);

INSERT INTO history_changes_balance (operation_date, balance_before, balance_after, amount, type, notes, account_id) VALUES
 ('2026-11-01 10:00:00', 0, 30, 30, 'Бонус', 'start', 1),
 ('2026-11-15 10:00:00', 30, 130, 100, 'Поповнення', 'refill', 1),
 ('2026-12-01 00:00:00', 130, 126, -4, 'Оплата', 'devices', 1),
 ('2026-11-01 10:00:00', 0, 30, 30, 'Бонус', 'start', 3);
