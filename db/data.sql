-- Small sample data: three locations, two vendor groups, documents of every type and status in December 2026
INSERT INTO ProductLevel VALUES (1, 'Main Store', '127.0.0.1', 'inventory'), (2, 'Kitchen', '127.0.0.1', 'inventory'), (3, 'Bar', '127.0.0.1', 'inventory');
INSERT INTO Staffs VALUES (1, 'Anna Store'), (2, 'Ben Kitchen');
INSERT INTO StaffProductLevel VALUES (1, 1), (1, 2), (1, 3), (2, 2);
INSERT INTO MaterialGroup VALUES (1, 1, 'Food'), (2, 1, 'Beverage');
INSERT INTO MaterialDept VALUES (1, 1, 1, 'Meat'), (2, 1, 1, 'Vegetable'), (3, 1, 2, 'Soft Drink');
INSERT INTO Materials VALUES (1, 1, 1, 'M001', 'Pork', 'kg'), (2, 1, 1, 'M002', 'Chicken', 'kg'), (3, 1, 2, 'G001', 'Cabbage', 'kg'),
    (4, 1, 3, 'D001', 'Cola', 'bottle'), (5, 1, 3, 'D002', 'Water', 'bottle');
INSERT INTO VendorGroup VALUES (1, 1, 'Fresh Market'), (2, 1, 'Drink Supplier');
INSERT INTO Vendors VALUES (1, 1, 1, 'V001', 'Farm Fresh'), (2, 1, 1, 'V002', 'Green Valley'), (3, 1, 1, 'V003', 'Sunny Farm'),
    (4, 1, 2, 'V010', 'Cool Drinks'), (5, 1, 2, 'V011', 'Aqua Pure'), (6, 1, 2, 'V012', 'Jo''s Fizz');
INSERT INTO DocumentType VALUES (1, 'Transfer Bill', 0), (2, 'Receive Transfer', 0), (3, 'Send Back', 0), (4, 'Transfer Out', 0),
    (5, 'Transfer In', 0), (6, 'Adjust Add', 1), (7, 'Adjust Reduce', 1);
INSERT INTO Document VALUES
    (1, 1, 'TB-001', '2026-12-01', 2, 1, NULL, 1, 1),
    (2, 1, 'TB-002', '2026-12-03', 1, 1, NULL, 4, 1),
    (3, 1, 'TB-003', '2026-12-05', 3, 1, NULL, 2, 1),
    (4, 1, 'TB-004', '2026-12-04', 2, 2, NULL, 2, 1),
    (5, 2, 'RT-001', '2026-12-02', 2, 1, NULL, 1, 1),
    (6, 2, 'RT-002', '2026-12-08', 1, 1, NULL, 4, 1),
    (7, 3, 'SB-001', '2026-12-04', 2, 1, NULL, 1, 1),
    (8, 3, 'SB-002', '2026-12-09', 1, 1, NULL, 5, 1),
    (9, 4, 'TO-001', '2026-12-05', 2, 1, 2, NULL, NULL),
    (10, 4, 'TO-002', '2026-12-07', 1, 1, 3, NULL, NULL),
    (11, 5, 'TI-001', '2026-12-06', 2, 1, 2, NULL, NULL),
    (12, 5, 'TI-002', '2026-12-10', 4, 1, 3, NULL, NULL),
    (13, 6, 'AJ-001', '2026-12-06', 2, 1, NULL, NULL, NULL),
    (14, 7, 'AJ-002', '2026-12-11', 2, 1, NULL, NULL, NULL);
INSERT INTO DocDetail VALUES
    (1, 1, 1, 10, 95, 50), (2, 1, 2, 5, 55, 0), (3, 1, 3, 8, 20, 10),
    (4, 2, 4, 24, 14, 0), (5, 2, 5, 48, 6, 12),
    (6, 3, 2, 6, 58, 0), (7, 3, 1, 4, 98, 0),
    (8, 4, 3, 3, 21, 0),
    (9, 5, 1, 20, 100, 0), (10, 5, 2, 10, 60, 0),
    (11, 6, 4, 48, 15, 0), (12, 6, 1, 5, 110, 0),
    (13, 7, 1, 2, 100, 0), (14, 7, 2, 1, 60, 0),
    (15, 8, 5, 12, 6, 0),
    (16, 9, 1, 6, 0, 0), (17, 9, 2, 3, 0, 0),
    (18, 10, 4, 12, 0, 0),
    (19, 11, 2, 2, 0, 0),
    (20, 12, 4, 6, 0, 0), (21, 12, 5, 10, 0, 0),
    (22, 13, 3, 5, 20, 0),
    (23, 14, 1, 1, 100, 0), (24, 14, 4, 2, 15, 0);
