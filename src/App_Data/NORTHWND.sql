CREATE TABLE [Orders] (
    [OrderID] INTEGER PRIMARY KEY,
    [CustomerID] NCHAR(5),
    [EmployeeID] INTEGER,
    [OrderDate] DATETIME,
    [Freight] MONEY,
    [ShipCity] NVARCHAR(15)
);
INSERT INTO [Orders] VALUES
    (10248, 'VINET', 5, '1996-07-04 00:00:00', 32.38, 'Reims'),
    (10249, 'TOMSP', 6, '1996-07-05 00:00:00', 11.61, 'Münster'),
    (10250, 'HANAR', 4, '1996-07-08 00:00:00', 65.83, 'Rio de Janeiro'),
    (10251, 'VICTE', 3, '1996-07-08 00:00:00', 41.34, 'Lyon'),
    (10252, 'SUPRD', 4, '1996-07-09 00:00:00', 51.30, 'Charleroi'),
    (10253, 'HANAR', 3, '1996-07-10 00:00:00', 58.17, 'Rio de Janeiro'),
    (10254, 'CHOPS', 5, '1996-07-11 00:00:00', 22.98, 'Bern'),
    (10255, 'RICSU', 9, '1996-07-12 00:00:00', 148.33, 'Genève'),
    (10256, 'WELLI', 3, '1996-07-15 00:00:00', 13.97, 'Resende'),
    (10257, 'HILAA', 4, '1996-07-16 00:00:00', 81.91, 'San Cristóbal'),
    (10258, 'ERNSH', 1, '1996-07-17 00:00:00', 140.51, 'Graz'),
    (10259, 'CENTC', 4, '1996-07-18 00:00:00', 3.25, 'México D.F.');
