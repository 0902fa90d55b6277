-- Sample rows for the stand-in SQL Server, so that each screen can be tried.

-- Work orders: a carton, a roll, a pallet and a shred order, then one order for each refusal.
INSERT INTO VIEW_MO VALUES ('SR1001', '101 - מכונה 1', 'P10-200', 'שקית 20 ליטר', 'O', 'Y', 'Y', 'N', 1500, 40, 3, '2026-12-15 08:30:00', 'P77/12', 'Y', 'N', 30000, 20);
INSERT INTO VIEW_MO VALUES ('SR1002', '102 - מכונה 2', 'R20-050', 'גליל ניילון 50 מיקרון', 'O', 'Y', 'Y', 'N', 25000, 4, 0, '2026-12-15 09:10:00', 'R12/3', 'Y', 'N', 5000, 200);
INSERT INTO VIEW_MO VALUES ('SR1003', '103 - מכונה 3', 'P10-300', 'שקית 30 ליטר', 'O', 'Y', 'N', 'N', 600, 30, 0, '2026-12-14 22:00:00', 'P80/5', 'N', 'N', 1200, 2);
INSERT INTO VIEW_MO VALUES ('G24001', 'GRND1 - גריסה', 'G-REGRIND', 'גרוס חוזר', 'O', 'Y', 'Y', 'N', 1, 1, 0, '2026-12-15 07:00:00', 'G1/1', 'Y', 'N', 100, 1);
INSERT INTO VIEW_MO VALUES ('SR0900', '104 - פקע סגורה', 'P10-200', 'שקית 20 ליטר', 'C', 'Y', 'Y', 'N', 1500, 40, 0, '2026-11-01 08:00:00', 'P1/1', 'Y', 'N', 0, 0);
INSERT INTO VIEW_MO VALUES ('SR0901', '105 - ללא אישור דיווח', 'P10-200', 'שקית 20 ליטר', 'O', 'N', 'Y', 'N', 1500, 40, 0, '2026-12-15 06:00:00', 'P2/1', 'Y', 'N', 0, 0);
INSERT INTO VIEW_MO VALUES ('SR0902', '106 - פקע לא פעילה', 'P10-200', 'שקית 20 ליטר', 'O', 'Y', 'N', 'N', 1500, 40, 0, '2026-12-15 06:00:00', 'P3/1', 'Y', 'N', 0, 0);
INSERT INTO VIEW_MO VALUES ('SR0903', '107 - משטח אחרון חלקי', 'P10-200', 'שקית 20 ליטר', 'O', 'Y', 'Y', 'N', 1500, 40, 0, '2026-12-15 06:00:00', 'P4/1', 'N', 'N', 0, 0);
INSERT INTO VIEW_MO VALUES ('SR0904', '108 - משטח יתרות', 'P10-200', 'שקית 20 ליטר', 'O', 'Y', 'Y', 'N', 1500, 40, 0, '2026-12-15 06:00:00', 'P5/1', 'Y', 'Y', 0, 0);

-- The floor: machine 101 has a shred on GRND1, 103 is idle.
INSERT INTO VIEW_MO_MINIMAL VALUES ('101', 'מכונה 1', 'SR1001', 'P10-200', 30000, 60000, 'GRND1');
INSERT INTO VIEW_MO_MINIMAL VALUES ('102', 'מכונה 2', 'SR1002', 'R20-050', 45, 60, '');
INSERT INTO VIEW_MO_MINIMAL VALUES ('GRND1', 'גריסה', 'G24001', 'G-REGRIND', 10, 100, '');

INSERT INTO VIEW_PALLETS VALUES ('2.SR1003.600', 'במלאי');

INSERT INTO VIEW_PALLETE_LABEL_DATA VALUES ('SR1001', 'רותם פלסט', 'קו 1', '', 'P10-200', 'שקית 20 ליטר', 'Bag 20 L', 2, 500, 0, 0, 0, 0, 'MAC101', '1', '40');
INSERT INTO VIEW_PALLETE_LABEL_DATA VALUES ('SR1002', 'רותם פלסט', 'קו 2', '', 'R20-050', 'גליל ניילון 50 מיקרון', 'Nylon roll 50 mic', 1, 0, 50, 0.5, 0.92, 0, 'MAC102', '0', '0');
INSERT INTO VIEW_PALLETE_LABEL_DATA VALUES ('SR1003', 'רותם פלסט', 'קו 3', '', 'P10-300', 'שקית 30 ליטר', 'Bag 30 L', 2, 200, 0, 0, 0, 1, 'MAC103', '0', '0');
INSERT INTO ROTL_ISMOENGLISH VALUES ('SR1002', 'CP-55', 'Acme Ltd', 'Y', 'Y');

-- Weight sampling: limits, a customer barcode and a sample document with two results.
INSERT INTO ROTL_QC_PARTWHEIGHTS VALUES ('P10-200', 48, 52);
INSERT INTO SERIAL VALUES (1, 'SR1001', 10, 'Y');
INSERT INTO SERIAL VALUES (2, 'SR1002', 11, 'Y');
INSERT INTO CUSTPART VALUES (5, 10);
INSERT INTO CUSTPARTA VALUES (5, '7290000000017');
INSERT INTO DOCUMENTS VALUES (1, 'Q', 'QC26-0001');
INSERT INTO TRANSORDER VALUES (1, 1, 'Q', 1, 1, 1);
INSERT INTO TRANSORDER VALUES (2, 1, 'Q', 1, 2, 2);
INSERT INTO TRANSLABANALYSES VALUES (1, '50.1', 'Y', 48, 52);
INSERT INTO TRANSLABANALYSES VALUES (2, '53.0', 'N', 48, 52);

-- Board members: an admin with a photo.
INSERT INTO tbuser VALUES (1, 'admin', 'Jl. Merdeka 1', 'admin@gmail.com', '0812345678', 'Admin', 'admin12');
INSERT INTO tbpengurus VALUES (1, 1, 'admin', 'Jl. Merdeka 1', 'admin@gmail.com', '0812345678', 'Admin', '-', 'Aktif', 'admin12',
    X'89504E470D0A1A0A0000000D494844520000001000000010080200000090916836000000164944415478DA6390AB3841126218D530AA61F86A000068695E10898D80CE0000000049454E44AE426082');

INSERT INTO Clientes VALUES (1, 'Ana Gómez', '011-4555-1234', 'ana@example.com');
INSERT INTO Clientes VALUES (2, 'Bruno Díaz', '011-4555-5678', 'bruno@example.com');
INSERT INTO Clientes VALUES (3, 'Carla Ruiz', '011-4555-9012', 'carla@example.com');
