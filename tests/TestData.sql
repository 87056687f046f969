-- The tests' data for the SQL Server stand-in: one row today, and on 2024-03-04 a row for each case of LoadData's rule.
INSERT INTO uInspectionInstructions VALUES ('P1', 10, 1), ('P2', 20, 10);
INSERT INTO JobOperations VALUES ('J1', 10, 40), ('J2', 20, 35), ('J3', 20, 0), ('J4', 20, 10), ('J5', 30, 8);
INSERT INTO uInspectionResults VALUES
    (datetime('now', 'localtime'), 'E1', 'J1', 10, 'P1'),
    ('2024-03-04 08:00:00', 'E1', 'J1', 10, 'P1'),
    ('2024-03-04 09:00:00', 'E2', 'J3', 20, 'P2'),
    ('2024-03-04 10:00:00', 'E3', 'J2', 20, 'P2'),
    ('2024-03-04 11:00:00', 'E4', 'J4', 20, 'P2'),
    ('2024-03-04 12:00:00', 'E4', 'J4', 20, 'P2'),
    ('2024-03-04 13:00:00', 'E5', 'J5', 30, 'P3'),
    ('2024-03-05 08:00:00', 'E1', 'J1', 10, 'P1'),
    ('2024-03-07 08:00:00', 'E1', 'J1', 10, 'P1');
