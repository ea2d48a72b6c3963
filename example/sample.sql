-- Sample rows for a database made from schema.sql: branch 1, branch 2 held by clntBranch, and
-- four guards. The stored token has expired, so the first online check fetches a new one.
INSERT INTO Company VALUES (1);
INSERT INTO clntBranch VALUES (2);
INSERT INTO Expenses VALUES (1), (1), (3);
INSERT INTO Invoice VALUES (1);
INSERT INTO ProdTrans VALUES (1, 1), (3, 1);
INSERT INTO Settings VALUES ('system', 4, 'demo-api-key', 'ZGVtbzpzZWNyZXQ=', '', '01/01/2026 9:00:00 AM');
INSERT INTO Employees VALUES (1, 'Alan', 'Bell', 'NSW', False, False, NULL, 1),
  (2, 'Carol', 'Dunn', 'VIC', False, True, '01/Jun/2026', 1),
  (3, 'Ed', 'Fox', 'NSW', False, True, '10/Dec/2026', 1),
  (4, 'Gia', 'Hart', 'NSW', False, False, NULL, 1),
  (5, 'Ivy', 'Jones', 'NSW', True, False, NULL, 1);
INSERT INTO grdLics VALUES (1, 1, '100001', '30/Jun/2026'), (1, 2, '100002', '31/Mar/2026'),
  (1, 3, '100003', '01/Jan/2027'), (1, 4, '100004', '01/Feb/2027'), (1, 5, '100005', '01/Feb/2027');
