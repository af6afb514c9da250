-- The Movies database: its tables, in the column order the inserts of the site without a column
-- list rely on, and a few rows to start with. Order dates are set relative to the day the
-- database is built, so that the reports have recent orders and one older one.

CREATE TABLE Producer (
    ProdID nvarchar(5) NOT NULL PRIMARY KEY,
    Name nvarchar(40) NOT NULL
);

CREATE TABLE Director (
    DirID varchar(5) NOT NULL PRIMARY KEY,
    FirstName varchar(40) NULL,
    LastName varchar(40) NULL,
    DOB datetime NULL,
    BackGround varchar(255) NULL
);

CREATE TABLE Actor (
    ActorID varchar(5) NOT NULL PRIMARY KEY,
    FirstName varchar(40) NULL,
    LastName varchar(20) NULL,
    DOB datetime NULL,
    BackGround varchar(40) NULL
);

CREATE TABLE Movie (
    MovID varchar(5) NOT NULL PRIMARY KEY,
    MovTitle varchar(40) NOT NULL,
    DirID varchar(5) NULL,
    ProdID varchar(5) NULL,
    Duration int NULL,
    Description varchar(255) NULL,
    Category varchar(20) NULL,
    ReleaseYear int NULL
);

CREATE TABLE Video (
    VideoID nvarchar(5) NOT NULL PRIMARY KEY,
    MovID nvarchar(5) NULL,
    Format nvarchar(40) NOT NULL,
    Price money NOT NULL
);

CREATE TABLE ActorMovie (
    ActorID varchar(5) NOT NULL,
    MovID varchar(5) NOT NULL,
    PRIMARY KEY (ActorID, MovID)
);

CREATE TABLE Customer (
    CustID nvarchar(50) NOT NULL PRIMARY KEY,
    LastName nvarchar(50) NULL,
    FirstName nvarchar(50) NOT NULL,
    Address nvarchar(25) NULL,
    City nvarchar(25) NULL,
    State nvarchar(15) NULL,
    Zip nvarchar(7) NULL,
    Phone nvarchar(10) NULL,
    EMail nvarchar(50) NULL,
    DOB datetime NULL,
    CreditCardNum nvarchar(16) NOT NULL,
    CreditCardValidUpto datetime NOT NULL
);

CREATE TABLE Orders (
    OrderID varchar(5) NOT NULL PRIMARY KEY,
    OrderDate datetime NOT NULL,
    CustID nvarchar(50) NOT NULL,
    TotalQtyOrdered int NOT NULL,
    OrderValue money NOT NULL
);

CREATE TABLE OrderDetail (
    OrderID varchar(5) NOT NULL,
    VideoID nvarchar(5) NOT NULL,
    Qty int NOT NULL,
    PRIMARY KEY (OrderID, VideoID)
);

INSERT INTO Producer VALUES ('P0001', 'Northlight Pictures');
INSERT INTO Producer VALUES ('P0002', 'Harbor Films');
INSERT INTO Producer VALUES ('P0003', 'Red Mesa Studios');

INSERT INTO Director VALUES ('D0001', 'Ellen', 'Marsh', '1961-04-12', 'Began in documentaries.');
INSERT INTO Director VALUES ('D0002', 'Victor', 'Lang', '1955-09-30', 'Known for westerns.');
INSERT INTO Director VALUES ('D0003', 'Priya', 'Nair', '1974-01-08', 'Former film editor.');

INSERT INTO Actor VALUES ('A0001', 'Jack', 'Morrow', '1968-07-21', 'Stage actor.');
INSERT INTO Actor VALUES ('A0002', 'Laura', 'Benning', '1979-02-14', 'Comedy and drama.');
INSERT INTO Actor VALUES ('A0003', 'Sam', 'Ortiz', '1983-11-03', 'Action roles.');
INSERT INTO Actor VALUES ('A0004', 'Grace', 'Whitfield', '1990-05-27', 'First film in 2012.');

INSERT INTO Movie VALUES ('M0001', 'The Long Harbor', 'D0001', 'P0002', 118, 'A fishing town in a hard winter.', 'Drama', 2004);
INSERT INTO Movie VALUES ('M0002', 'Dust Road', 'D0002', 'P0003', 102, 'Two brothers ride south.', 'Western', 1998);
INSERT INTO Movie VALUES ('M0003', 'Night Shift', 'D0003', 'P0001', 95, 'A hospital over one night.', 'Comedy', 2011);
INSERT INTO Movie VALUES ('M0004', 'Glass City', 'D0001', 'P0001', 124, 'A heist in a city of towers.', 'Action', 2015);

INSERT INTO Video VALUES ('V0001', 'M0001', 'DVD', 4.50);
INSERT INTO Video VALUES ('V0002', 'M0001', 'VHS', 2.99);
INSERT INTO Video VALUES ('V0003', 'M0002', 'DVD', 3.99);
INSERT INTO Video VALUES ('V0004', 'M0003', 'DVD', 5.00);
INSERT INTO Video VALUES ('V0005', 'M0004', 'DVD', 6.50);
INSERT INTO Video VALUES ('V0006', 'M0004', 'VHS', 3.50);

INSERT INTO ActorMovie VALUES ('A0001', 'M0001');
INSERT INTO ActorMovie VALUES ('A0002', 'M0001');
INSERT INTO ActorMovie VALUES ('A0001', 'M0002');
INSERT INTO ActorMovie VALUES ('A0002', 'M0003');
INSERT INTO ActorMovie VALUES ('A0003', 'M0004');
INSERT INTO ActorMovie VALUES ('A0004', 'M0004');

INSERT INTO Customer VALUES ('C0001', 'Fischer', 'Anna', '12 Elm Street', 'Springfield', 'Illinois', '62701', '2175550101', 'anna@example.com', '1980-03-15', '4111111111111111', '2030-12-31');
INSERT INTO Customer VALUES ('C0002', 'Okafor', 'Daniel', '48 Lake Road', 'Madison', 'Wisconsin', '53703', '6085550142', 'daniel@example.com', '1975-10-02', '5500000000000004', '2029-06-30');
INSERT INTO Customer VALUES ('C0003', 'Reyes', 'Maria', '7 Hill Avenue', 'Austin', 'Texas', '73301', '5125550177', 'maria@example.com', '1992-08-19', '340000000000009', '2031-01-31');

INSERT INTO Orders VALUES ('O0001', DateADD(day, -40, GetDate()), 'C0001', 1, 4.50);
INSERT INTO Orders VALUES ('O0002', DateADD(day, -20, GetDate()), 'C0001', 2, 7.98);
INSERT INTO Orders VALUES ('O0003', DateADD(day, -10, GetDate()), 'C0001', 1, 5.00);
INSERT INTO Orders VALUES ('O0004', DateADD(day, -5, GetDate()), 'C0001', 1, 6.50);
INSERT INTO Orders VALUES ('O0005', DateADD(day, -3, GetDate()), 'C0001', 2, 9.00);
INSERT INTO Orders VALUES ('O0006', DateADD(day, -1, GetDate()), 'C0001', 1, 4.50);
INSERT INTO Orders VALUES ('O0007', DateADD(day, -30, GetDate()), 'C0002', 1, 3.99);
INSERT INTO Orders VALUES ('O0008', DateADD(day, -2, GetDate()), 'C0002', 3, 15.00);

INSERT INTO OrderDetail VALUES ('O0001', 'V0001', 1);
INSERT INTO OrderDetail VALUES ('O0002', 'V0003', 2);
INSERT INTO OrderDetail VALUES ('O0003', 'V0004', 1);
INSERT INTO OrderDetail VALUES ('O0004', 'V0005', 1);
INSERT INTO OrderDetail VALUES ('O0005', 'V0001', 2);
INSERT INTO OrderDetail VALUES ('O0006', 'V0001', 1);
INSERT INTO OrderDetail VALUES ('O0007', 'V0003', 1);
INSERT INTO OrderDetail VALUES ('O0008', 'V0004', 3);
