-- Tables and sample data of the dashboard. 1900-01-01 is the "no date" marker.
CREATE TABLE Users (
    UserID TEXT PRIMARY KEY,
    LoginName TEXT NOT NULL UNIQUE,
    FirstName TEXT NOT NULL,
    LastName TEXT NOT NULL,
    Address TEXT NOT NULL,
    ApartmentSuite TEXT NOT NULL DEFAULT '',
    City TEXT NOT NULL,
    State TEXT NOT NULL,
    Zip TEXT NOT NULL,
    Phone TEXT NOT NULL,
    UniqueIdentifierID INTEGER NOT NULL
);

CREATE TABLE Redemptions (
    ItemID INTEGER PRIMARY KEY,
    UserID TEXT NOT NULL REFERENCES Users (UserID),
    UniqueIdentifierID INTEGER NOT NULL,
    ClientID INTEGER NOT NULL,
    SubmissionID INTEGER NOT NULL DEFAULT 0,
    Indicator INTEGER NOT NULL,
    PurchaseDate DATETIME NOT NULL DEFAULT '1900-01-01',
    SubmissionDate DATETIME NOT NULL DEFAULT '1900-01-01',
    Promotion TEXT NOT NULL,
    Reward TEXT NOT NULL,
    Status TEXT NOT NULL
);

INSERT INTO Users VALUES
    ('U1001', 'jsmith', 'Jane', 'O''Neil', '12 Oak & Pine St', 'Apt <4>', 'Springfield', 'IL', '62701', '217-555-0101', 5001),
    ('U1002', 'mlopez', 'Maria', 'Lopez', '8 Elm Rd', '', 'Austin', 'TX', '73301', '512-555-0102', -1),
    ('U1003', 'tnguyen', 'Tam', 'Nguyen', '3 Bay Ave', '', 'Tacoma', 'WA', '98402', '253-555-0103', -2),
    ('U1004', 'rjones', 'Rob', 'Jones', '40 Hill Ct', '', 'Springfield', 'IL', '62702', '217-555-0104', 5001);

INSERT INTO Redemptions (ItemID, UserID, UniqueIdentifierID, ClientID, SubmissionID, Indicator, PurchaseDate, SubmissionDate, Promotion, Reward, Status) VALUES
    (1, 'U1001', 5001, 1, 0, 0, '1900-01-01', '1900-01-01', 'Obsalia Spring', '$70 Obsalia MasterCard Prepaid Card', 'Draft'),
    (2, 'U1001', 5001, 2, 0, 0, '2026-03-02', '1900-01-01', 'CydeTec Tires', '$50 Prepaid Card', 'Draft'),
    (3, 'U1001', 5001, 3, 0, 0, '2026-03-03', '1900-01-01', 'Dalvevio Brakes', '$40 Prepaid Card', 'Draft'),
    (4, 'U1001', 5001, 9, 0, 0, '2026-03-04', '1900-01-01', 'Partner Oil', '$20 Prepaid Card', 'Draft'),
    (5, 'U1001', 5001, 1, 30005, 1, '2026-02-05', '2026-02-15', 'Obsalia Winter', '$70 Obsalia MasterCard Prepaid Card', 'Processing'),
    (6, 'U1001', 5001, 2, 30006, 1, '2026-02-06', '2026-02-16', 'CydeTec Winter', '$50 Prepaid Card', 'Processing'),
    (7, 'U1001', 5001, 3, 30007, 1, '2026-02-07', '2026-02-17', 'Dalvevio Winter', '$40 Prepaid Card', 'Approved'),
    (8, 'U1004', 5001, 9, 30008, 1, '2026-02-08', '2026-02-18', 'Partner Winter', '$20 Prepaid Card', 'Approved'),
    (9, 'U1001', 5001, 1, 30009, 2, '2025-11-09', '2025-11-19', 'Obsalia Fall', '$70 Obsalia MasterCard Prepaid Card', 'Paid'),
    (10, 'U1001', 5001, 2, 0, 0, '2026-04-10', '1900-01-01', 'CydeTec Summer', '$50 Prepaid Card', 'Draft'),
    (11, 'U1001', 5001, 1, 0, 0, '2026-04-11', '1900-01-01', 'Obsalia Summer', '$70 Obsalia MasterCard Prepaid Card', 'Draft'),
    (12, 'U1002', -1, 1, 30012, 1, '2026-01-12', '2026-01-22', 'Obsalia Holiday', '$70 Obsalia MasterCard Prepaid Card', 'Processing'),
    (13, 'U1002', -1, 2, 0, 0, '2026-01-13', '1900-01-01', 'CydeTec Holiday', '$50 Prepaid Card', 'Draft'),
    (14, 'U1003', -2, 1, 0, 0, '2026-01-14', '1900-01-01', 'Obsalia Holiday', '$70 Obsalia MasterCard Prepaid Card', 'Draft');
