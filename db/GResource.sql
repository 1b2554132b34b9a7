-- GResource: the resources database (bookable resources, reservations and the invoice that billed
-- each reservation), with the tables and columns that GICReservation's SQL reads and writes. Dates
-- are timestamp; numbers default to 0. Reached by the DSN that Ini\GResource.ini names.
-- dsn: GResource
CREATE TABLE Resource (
  CompanyCode varchar(50),
  Code varchar(50),
  Label varchar(255),
  Ticket_Code varchar(50),
  Ticket_MinUnit integer DEFAULT 0
);
CREATE TABLE Reservation (
  CompanyCode varchar(50),
  InternalRef varchar(50),
  Customer_Code varchar(50),
  StartDate timestamp,
  EndDate timestamp,
  GroupNumber integer DEFAULT 0,
  Invoice_Code varchar(50)
);
CREATE TABLE ResourceReservation (
  CompanyCode varchar(50),
  Reservation_InternalRef varchar(50),
  Resource_Code varchar(50)
);
