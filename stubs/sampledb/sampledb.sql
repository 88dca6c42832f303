-- The sample database that 006's Data folder describes (Sample.xds: Customers 1-n Orders), for
-- MariaDB or MySQL on this machine. Run as the server's administrator: mariadb < sampledb.sql
CREATE DATABASE IF NOT EXISTS sqldesigner_sample;
CREATE USER IF NOT EXISTS 'sqldesigner'@'127.0.0.1' IDENTIFIED BY 'sqldesigner';
CREATE USER IF NOT EXISTS 'sqldesigner'@'localhost' IDENTIFIED BY 'sqldesigner';
GRANT ALL ON sqldesigner_sample.* TO 'sqldesigner'@'127.0.0.1';
GRANT ALL ON sqldesigner_sample.* TO 'sqldesigner'@'localhost';
USE sqldesigner_sample;

DROP VIEW IF EXISTS LondonCustomers;
DROP TABLE IF EXISTS Orders;
DROP TABLE IF EXISTS Customers;

CREATE TABLE Customers (
    CustomerID INT PRIMARY KEY,
    Name VARCHAR(50) NOT NULL,
    City VARCHAR(50) NOT NULL
);

CREATE TABLE Orders (
    OrderID INT PRIMARY KEY,
    CustomerID INT NOT NULL REFERENCES Customers (CustomerID),
    OrderDate DATE NOT NULL,
    Amount DECIMAL(10, 2) NOT NULL
);

CREATE VIEW LondonCustomers AS SELECT CustomerID, Name FROM Customers WHERE City = 'London';

INSERT INTO Customers VALUES
    (1, 'Thomas Hardy', 'London'),
    (2, 'Maria Anders', 'Berlin'),
    (3, 'Victoria Ashworth', 'London'),
    (4, 'Ana Trujillo', 'Mexico City');

INSERT INTO Orders VALUES
    (10, 1, '2024-01-15', 120.50),
    (11, 1, '2024-02-03', 75.00),
    (12, 2, '2024-02-10', 310.25),
    (13, 3, '2024-03-01', 42.10),
    (14, 4, '2024-03-12', 18.00);
