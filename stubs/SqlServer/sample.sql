-- Sample master data for the SQL Server stand-in, so that the Sales Returns form can be tried.
insert into adbranches values (1, 'Head Office', 0), (2, 'North Branch', 0);

insert into glsalesunits (sunitcode, sunitdesc, sunitprefix, sunitbrief, address, telno, city, country, iscancel) values
  (1, 'Oriental Wholesale', 'OW', 'OW', '12 Market Road', '021-3456789', 'Karachi', 'Pakistan', 0),
  (2, 'Retail Trade', 'RT', 'RT', '5 Mall Street', '021-3456790', 'Karachi', 'Pakistan', 0);

insert into icloca values (1, 'Main Store', 'MS', 0), (2, 'City Store', 'CS', 0);

insert into glsalepersons values ('S001', 'Ahmed Khan', 0), ('S002', 'Bilal Shah', 0);

insert into glacctgroup values ('ASSETS'), ('LIABILITIES'), ('REVENUE');
insert into glAcctType values ('BALANCE SHEET'), ('PROFIT AND LOSS');

insert into glaccts (brancode, acctcode, acctdesc, ctrldetl, openamnt, telno, address, pcatecode, iscancel) values
  (1, '1010000000', 'Trade Debtors', 1, 0, '', '', 0, 0),
  (1, '4010000000', 'Sales Revenue', 1, 0, '', '', 0, 0),
  (1, '1010010001', 'Al Noor Traders', 2, 500, '021-1112223', 'Saddar, Karachi', 1, 0),
  (1, '1010010002', 'Madina Stores', 2, 0, '021-4445556', 'Tariq Road, Karachi', 1, 0),
  (2, '1010010003', 'Khyber Mart', 2, 0, '091-7778889', 'Peshawar', 1, 0),
  (1, '4010010001', 'Invoice Discount', 2, 0, '', '', 0, 0),
  (1, '4010020001', 'Sales - Beverages', 2, 0, '', '', 0, 0),
  (1, '1030010001', 'Stock in Trade', 2, 0, '', '', 0, 0),
  (1, '5010010001', 'Cost of Goods Sold', 2, 0, '', '', 0, 0);

insert into icitemctrl values (1, '4010020001', '1030010001', '5010010001');

insert into icitems values
  (101, 'Mango Juice 250ml', 1, 12, 'CTN', 'PCS', 17, 10.5, 0, 0),
  (102, 'Biscuit Family Pack', 1, 24, 'BOX', 'PCS', 17, 20, 0, 0),
  (103, 'Old Cola 1L', 1, 6, 'CTN', 'PCS', 17, 15, 1, 0);

insert into icitemrate values (101, 1, '2026-01-01', 10), (102, 1, '2026-01-01', 19);

-- Opening stock with its cost, and the opening batches of item 102.
insert into ictran (brancode, vochtype, vochno, vochdate, tranno, locacode, itemcode, itemdesc, qty, stcktran, drcrtype, drcrsign, drqty, dramount, crqty, cramount, iscancel) values
  (1, 'OPN', 'OPN-000001', '2026-01-01', 1, 1, 101, 'Mango Juice 250ml', 120, 1, 'D', 1, 120, 960, 0, 0, 0),
  (1, 'OPN', 'OPN-000001', '2026-01-01', 2, 2, 101, 'Mango Juice 250ml', 24, 1, 'D', 1, 24, 192, 0, 0, 0),
  (1, 'OPN', 'OPN-000001', '2026-01-01', 3, 1, 102, 'Biscuit Family Pack', 17, 1, 'D', 1, 17, 314, 0, 0, 0);

insert into icbatchmast values (1, 'OPN', 'OPN-000001', 102, 'B-0001', 7, 18, 0), (1, 'OPN', 'OPN-000001', 102, 'B-0002', 10, 19, 0);
