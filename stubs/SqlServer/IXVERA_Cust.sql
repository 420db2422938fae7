-- Sample IXVERA_Cust database that the SQL Server stand-in loads at start.
CREATE TABLE Customers (CustID INTEGER PRIMARY KEY, State TEXT NOT NULL);
CREATE TABLE Orders (OrderID INTEGER PRIMARY KEY, CustID INTEGER NOT NULL REFERENCES Customers,
                     OrderDate DATETIME NOT NULL);
CREATE TABLE LineItems (OrderID INTEGER NOT NULL REFERENCES Orders, SKU TEXT NOT NULL,
                        Quantity INTEGER NOT NULL, UnitPrice MONEY NOT NULL, Deleted INTEGER NOT NULL);

INSERT INTO Customers VALUES (1, 'CO'), (2, 'KS'), (3, 'TX'), (4, 'MO'), (5, 'NE'), (6, 'IA');

INSERT INTO Orders VALUES
  (1, 1, '2000-12-15 10:00:00'), (2, 1, '2001-01-10 09:30:00'), (3, 2, '2001-02-20 14:00:00'),
  (4, 3, '2001-03-05 11:00:00'), (5, 1, '2001-04-18 16:45:00'), (6, 4, '2001-05-02 08:15:00'),
  (7, 3, '2001-07-04 12:00:00'), (8, 5, '2001-08-30 13:20:00'), (9, 2, '2001-10-11 10:10:00'),
  (10, 6, '2001-12-31 23:00:00'), (11, 3, '2002-02-14 15:00:00'), (12, 4, '2002-06-01 09:00:00'),
  (13, 5, '2001-01-03 10:00:00');

INSERT INTO LineItems VALUES
  (1, 'AMPL-200', 1, 250.00, 0), (2, 'TVRC-100', 2, 49.99, 0), (2, 'SPKA-300', 1, 120.00, 0),
  (3, 'CAMC-410', 1, 399.50, 0), (4, 'DVDP-220', 3, 89.00, 0), (4, 'SPKB-100', 2, 60.00, 1),
  (5, 'RCVA-500', 1, 300.00, 0), (6, 'CDPL-150', 2, 75.25, 0), (7, 'AMPL-200', 1, 250.00, 0),
  (8, 'SPKF-900', 4, 35.00, 0), (9, 'CASD-120', 2, 45.00, 0), (10, 'RCVH-700', 1, 520.00, 0),
  (11, 'TVRC-100', 1, 49.99, 0), (12, 'SPKS-330', 2, 110.00, 0), (13, 'CAMC-410', 1, 399.50, 0);
