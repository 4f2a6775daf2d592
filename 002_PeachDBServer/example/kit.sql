-- Example data: the kit KIT1, built from 4 BOLT and 2 NUT, and a plain part.
INSERT INTO Product (Part, InStkQty, AveCost, LastCost) VALUES ('KIT1', 0, 0, 0), ('BOLT', 100, 2, 2), ('NUT', 50, 0.5, 0.5), ('PLAIN', 10, 5, 5);
INSERT INTO Kit (KitCode, KitPart, KitQty) VALUES ('KIT1', 'BOLT', 4), ('KIT1', 'NUT', 2);
