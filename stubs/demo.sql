-- Demo data for the start command (stubs/start.sh): one company, three branches, an
-- administrator (type A) and a plain user with rights, the menus, items, accounts and SQT
-- quotations over several months of 2026. Q-1002 is closed by a CSL voucher; one line of
-- Q-1005 is cancelled.
insert into adcomp values ('1', 'Demo Trading Co', 'DEMO TRADING COMPANY LLC');
insert into adbranch values ('1', 1, 'Main Office'), ('1', 2, 'North Branch'), ('1', 12, 'Harbour Branch');
insert into adyear values ('2026', '');
insert into aduser values ('admin', 'Administrator', 'A'), ('clerk', 'Sales Clerk', 'U');
insert into adsetup values (1, '220100', 0), (2, '220100', 0), (12, '220100', 400);
insert into admenu values
 ('OE', 'OEOUTSQUOTE', 2, 'Outstanding Quotations', 0, 0, 0, 'OEOUTSQUOTE_IXVOTIA', 'OEQ', 'R', 'OEOutsQuote', '', 0, 0, '1.0'),
 ('OE', 'OESQT', 2, 'Sales Quotation', 0, 0, 0, 'OESQTENTRY', 'SQT', 'T', 'OESQTENTRY', 'SQT', 0, 0, '1.0');
insert into aduserauth values
 ('clerk', 'OEOUTSQUOTE', 1, 0, 0, 0, 0, 0, 1, 0),
 ('clerk', 'OESQT', 1, 1, 0, 0, 1, 0, 0, 0);
insert into glaccts values
 (1, '110010', 'Al Noor Stores'), (1, '110020', 'Gulf Traders'), (1, '310001', 'Sales - Ahmed'), (1, '310002', 'Sales - Sara'),
 (2, '110010', 'Al Noor Stores'), (2, '110030', 'Desert Builders'), (2, '310002', 'Sales - Sara'),
 (12, '110040', 'Port Marine Supplies'), (12, '310001', 'Sales - Ahmed');
insert into icitemctrl values ('CT1', '120100', '410100', '510100', '520100');
insert into icitems values
 ('I001', 'Steel Pipe 2in', 'B01', 'Apex', 'Pipes', 'CT1'),
 ('I002', 'PVC Elbow 1in', 'B02', 'Flowline', 'Fittings', 'CT1'),
 ('I003', 'Gate Valve 2in', 'B01', 'Apex', 'Valves', 'CT1');
insert into glmast (brancode, vochtype, vochno, vochdate, corrcode, prtyname, reference, spercode, projcode, iscancel) values
 (1, 'SQT', 'Q-1001', '2026-09-10', '110010', 'Al Noor Stores', 'REF-ALPHA', '310001', 1, 0),
 (1, 'SQT', 'Q-1002', '2026-10-05', '110020', 'Gulf Traders', 'REF-BRAVO', '310002', 2, 0),
 (2, 'SQT', 'Q-1003', '2026-11-20', '110030', 'Desert Builders', 'REF-CHARLIE', '310002', 0, 0),
 (12, 'SQT', 'Q-1004', '2026-12-01', '110040', 'Port Marine Supplies', 'REF-DELTA', '310001', 1, 0),
 (1, 'SQT', 'Q-1005', '2026-12-10', '110010', 'Al Noor Stores', 'REF-ALPHA-2', '310001', 0, 0);
insert into glmast (brancode, vochtype, vochno, vochdate, corrcode, prtyname, squoteno, iscancel) values
 (1, 'CSL', 'S-5001', '2026-10-12', '110020', 'Gulf Traders', 'Q-1002', 0);
insert into ictran (brancode, vochtype, vochno, vochdate, tranno, itemcode, qty, rate, amount, discpct, discamnt,
  staxpct, staxamnt, netamnt, drcrsign, pctrcode, pctrdesc, iscancel) values
 (1, 'SQT', 'Q-1001', '2026-09-10', 1, 'I001', 10, 25, 250, 0, 0, 5, 12.5, 262.5, -1, 1, 'Trading', 0),
 (1, 'SQT', 'Q-1001', '2026-09-10', 2, 'I002', 40, 2.5, 100, 10, 10, 5, 4.5, 94.5, -1, 1, 'Trading', 0),
 (1, 'SQT', 'Q-1002', '2026-10-05', 1, 'I003', 4, 80, 320, 0, 0, 5, 16, 336, -1, 2, 'Projects', 0),
 (2, 'SQT', 'Q-1003', '2026-11-20', 1, 'I001', 25, 24, 600, 5, 30, 5, 28.5, 598.5, -1, 1, 'Trading', 0),
 (12, 'SQT', 'Q-1004', '2026-12-01', 1, 'I003', 6, 78, 468, 0, 0, 5, 23.4, 491.4, -1, 2, 'Projects', 0),
 (1, 'SQT', 'Q-1005', '2026-12-10', 1, 'I002', 100, 2.4, 240, 0, 0, 5, 12, 252, -1, 1, 'Trading', 0),
 (1, 'SQT', 'Q-1005', '2026-12-10', 2, 'I003', 2, 80, 160, 0, 0, 5, 8, 168, -1, 1, 'Trading', 1);
