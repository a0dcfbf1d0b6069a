-- Stand-in for the Northwind database's Products table, loaded by stubs/OleDb.vb.
CREATE TABLE Products (ProductID INTEGER PRIMARY KEY, ProductName TEXT, CategoryID INTEGER, UnitPrice DECIMAL);
INSERT INTO Products VALUES (1, 'Chai', 1, 18);
INSERT INTO Products VALUES (2, 'Chang', 1, 19);
INSERT INTO Products VALUES (3, 'Aniseed Syrup', 2, 10);
INSERT INTO Products VALUES (43, 'Ipoh Coffee', 1, 46);
INSERT INTO Products VALUES (70, 'Outback Lager', 1, 15);
