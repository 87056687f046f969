-- Sample data for the SQL Server stand-in, dated relative to today.
INSERT INTO uInspectionInstructions VALUES ('PART-100', 10, 1), ('PART-200', 20, 10), ('PART-300', 30, 5);
INSERT INTO JobOperations VALUES ('J1001', 10, 40), ('J1002', 20, 25), ('J1003', 30, 0), ('J1004', 20, 10), ('J1005', 40, 8);
INSERT INTO uInspectionResults VALUES
    (datetime('now', 'localtime', 'start of day', '+7 hours'), 'E01', 'J1001', 10, 'PART-100'),
    (datetime('now', 'localtime', 'start of day', '+8 hours'), 'E02', 'J1002', 20, 'PART-200'),
    (datetime('now', 'localtime', 'start of day', '+9 hours'), 'E03', 'J1003', 30, 'PART-300'),
    (datetime('now', 'localtime', 'start of day', '+9 hours'), 'E03', 'J1003', 30, 'PART-300'),
    (datetime('now', 'localtime', 'start of day', '+10 hours'), 'E01', 'J1004', 20, 'PART-200'),
    (datetime('now', 'localtime', 'start of day', '+11 hours'), 'E01', 'J1004', 20, 'PART-200'),
    (datetime('now', 'localtime', 'start of day', '+12 hours'), 'E04', 'J1005', 40, 'PART-400'),
    (datetime('now', 'localtime', 'start of day', '-1 day', '+8 hours'), 'E02', 'J1002', 20, 'PART-200'),
    (datetime('now', 'localtime', 'start of day', '-1 day', '+13 hours'), 'E04', 'J1001', 10, 'PART-100'),
    (datetime('now', 'localtime', 'start of day', '-3 days', '+9 hours'), 'E03', 'J1005', 40, 'PART-400');
