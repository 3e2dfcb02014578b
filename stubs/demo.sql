-- Demo data for the start command: pick 15-12-2026 in the program's date.
-- Passwords (stored as LoginForm1.StringPassword encodes them): 12345 for JUAN PEREZ, who holds
-- permission IV000110; 54321 for MARIA LOPEZ, who doesn't.

INSERT INTO TABSU (KOSU, NOKOSU) VALUES ('01', 'CASA MATRIZ'), ('02', 'SUCURSAL NORTE');

INSERT INTO TABFU (KOFU, NOKOFU, PWFU) VALUES
    ('JPG', 'JUAN PEREZ', '1727415176342361849631750'),
    ('MLS', 'MARIA LOPEZ', '1727815192342361836831250');
INSERT INTO MAEUS (KOUS, KOOP) VALUES ('JPG', 'IV000110'), ('MLS', 'IV000001');

INSERT INTO MAEEN (KOEN, SUEN, NOKOEN, TIPOSUC) VALUES
    ('76111222', '', 'COMERCIAL ANDES LTDA', 'P'),
    ('12345678', '', 'PEDRO SOTO', 'P');

-- Sales documents: on the 15th in both branches, and on the 3rd in CASA MATRIZ.
INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, ENDO, SUDO, FEEMDO, FEULVEDO, KOFUDO, ESDO, TIDOELEC, VANEDO, VABRDO) VALUES
    (1, 'FCV', '0000001001', '76111222', '01', '2026-12-15', '2026-12-15', 'JPG', '', 1, 100000, 119000),
    (2, 'BLV', '0000002001', '12345678', '01', '2026-12-15', '2026-12-15', 'JPG', '', 1, 10000, 11900),
    (3, 'NCV', '0000003001', '12345678', '01', '2026-12-15', '2026-12-15', 'JPG', '', 1, 5000, 5950),
    (4, 'FDV', '0000004001', '76111222', '01', '2026-12-15', '2026-12-15', 'JPG', '', 1, 2000, 2380),
    (5, 'FCV', '0000001000', '76111222', '01', '2026-12-03', '2026-12-03', 'JPG', '', 1, 50000, 59500),
    (6, 'BLV', '0000002000', '12345678', '01', '2026-12-03', '2026-12-03', 'JPG', '', 0, 10000, 11900),
    (7, 'FCV', '0000001101', '76111222', '02', '2026-12-15', '2026-12-15', 'JPG', '', 1, 200000, 238000),
    (8, 'BLV', '0000002101', '12345678', '02', '2026-12-15', '2026-12-15', 'JPG', '', 1, 30000, 35700);
-- Every document has its electronic signature but BLV 2101; BLV 2000 was saved as non-electronic.
INSERT INTO FMAEDTE (IDMAEEDO) VALUES (1), (2), (3), (4), (5), (6), (7);

-- Payments received on the 15th (and one on the 3rd), one of each type, with their assignments.
INSERT INTO MAEDPCE (IDMAEDPCE, TIDP, NUDP, ENDP, FEEMDP, FEVEDP, SUREDP, VADP, VAASDP, VAVUDP) VALUES
    (1, 'CHV', '0000000001', '76111222', '2026-12-15', '2027-01-15', '01', 119000, 119000, 0),
    (2, 'EFV', '0000000002', '12345678', '2026-12-15', '2026-12-15', '01', 20000, 11900, 8100),
    (3, 'TJV', '0000000003', '76111222', '2026-12-15', '2026-12-15', '01', 2380, 2380, 0),
    (4, 'ncv', '0000000004', '76111222', '2026-12-15', '2026-12-15', '01', 5950, 5950, 0),
    (5, 'EFC', '0000000005', '12345678', '2026-12-15', '2026-12-15', '01', 1000, 1000, 0),
    (6, 'ATB', '0000000006', '76111222', '2026-12-15', '2026-12-15', '01', 59500, 59500, 0),
    (7, 'DEP', '0000000007', '12345678', '2026-12-15', '2026-12-15', '02', 35700, 35700, 0),
    (8, 'EFV', '0000000008', '76111222', '2026-12-15', '2026-12-15', '01', 50000, 0, 0),
    (9, 'EFV', '0000000009', '12345678', '2026-12-03', '2026-12-03', '01', 11900, 11900, 0);
-- Payment 8 is an advance: nothing assigned.
INSERT INTO MAEDPCD (IDMAEDPCE, VAASDP, FEASDP, TIDOPA, IDRST, ARCHIRST) VALUES
    (1, 119000, '2026-12-15', 'FCV', 1, 'MAEEDO'),
    (2, 11900, '2026-12-15', 'BLV', 2, 'MAEEDO'),
    (3, 2380, '2026-12-15', 'FDV', 4, 'MAEEDO'),
    (4, 5950, '2026-12-15', 'FCV', 5, 'MAEEDO'),
    (5, 1000, '2026-12-15', 'NCV', 3, 'MAEEDO'),
    (6, 59500, '2026-12-15', 'FCV', 5, 'MAEEDO'),
    (7, 35700, '2026-12-15', 'BLV', 8, 'MAEEDO'),
    (9, 11900, '2026-12-03', 'BLV', 6, 'MAEEDO');
