-- GDevice: the device desk's own table, the ticket counters per company and cash desk
-- (GGDevice.FindLastTicketNumber / SaveLastTicketNumber).
-- dsn: GDevice
CREATE TABLE LastTicketNumber (
  CompanyCode varchar,
  CashDeskCode varchar,
  TicketNumber integer,
  FirstDate timestamp,
  LastDate timestamp
);
