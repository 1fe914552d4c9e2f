-- The example's data: two inventories, a few vendors and materials, and documents of each kind
-- in December 2026. Years are kept in the Buddhist era (YearSetting 1).
insert into Property values (1);
insert into ProductLevel values (1, 'Main Store', 1, 1, 'inventory', '127.0.0.1'), (2, 'Kitchen', 2, 1, 'inventory', '127.0.0.1');
insert into Staffs values (1, 1, 'Somchai', 'Dee');
insert into StaffRoleAccessInventory values (1, 1), (1, 2);
insert into VendorGroup values (1, 'VG01', 'Fresh food', 1, 0), (2, 'VG02', 'Dry goods', 1, 0);
insert into Vendors values (1, 1, 'V001', 'Farm Fresh', 1, 0), (2, 1, 'V002', 'Green Market', 1, 0), (3, 2, 'V003', 'Rice Trader', 1, 0);
insert into MaterialGroup values (1, 'MG01', 'Food', 0);
insert into MaterialDept values (1, 1, 'MD01', 'Meat', 0), (2, 1, 'MD02', 'Grain', 0);
insert into Materials values (1, 1, 'M001', 'Chicken', 'kg', 0), (2, 1, 'M002', 'Pork', 'kg', 0), (3, 2, 'M003', 'Rice', 'bag', 0);
insert into DocumentType values (1, 'Purchase Order', 'PO', 0, 0), (2, 'Receive from PO', 'RP', 0, 0), (39, 'Receipt', 'RC', 0, 0),
  (3, 'Transfer Out', 'TO', 0, 0), (25, 'Transfer In', 'TI', 0, 0), (10, 'Adjust Add', 'AA', 1, 0), (11, 'Adjust Reduce', 'AR', 1, 0);
-- DocumentID, ShopID, type, number, month, year, date, status, vendor, invoice, remark, other inventory, referred document and its shop
insert into Document values
  (1, 1, 1, 1, 12, 2026, '2026-12-01', 2, 1, null, 'weekly order', null, null, null),
  (2, 1, 1, 2, 12, 2026, '2026-12-01', 2, 3, null, null, null, null, null),
  (3, 1, 1, 3, 12, 2026, '2026-12-08', 2, 1, null, null, null, null, null),
  (4, 1, 2, 1, 12, 2026, '2026-12-02', 2, 1, 'INV-101', null, null, null, null),
  (5, 1, 39, 1, 12, 2026, '2026-12-03', 2, 3, 'INV-202', null, null, null, null),
  (6, 1, 39, 2, 12, 2026, '2026-12-09', 2, 2, 'INV-303', 'late delivery', null, null, null),
  (7, 1, 3, 1, 12, 2026, '2026-12-04', 2, null, null, 'for the kitchen', 2, null, null),
  (1, 2, 3, 1, 12, 2026, '2026-12-05', 2, null, null, 'back to store', 1, null, null),
  (8, 1, 25, 1, 12, 2026, '2026-12-05', 2, null, null, null, 2, 1, 2),
  (9, 1, 10, 1, 12, 2026, '2026-12-06', 2, null, null, 'found in stock', null, null, null),
  (10, 1, 11, 1, 12, 2026, '2026-12-07', 2, null, null, 'spoiled', null, null, null);
-- DocumentID, ShopID, material, Qty, PricePerUnit, Discount, TotalPriceExcludeVAT, VAT
insert into DocDetail values
  (1, 1, 1, 10, 80, 0, 800, 56), (1, 1, 2, 5, 120, 0, 600, 42),
  (2, 1, 3, 4, 900, 100, 3500, 245),
  (3, 1, 1, 5, 90, 0, 450, 31.5),
  (4, 1, 1, 10, 80, 0, 800, 56),
  (5, 1, 3, 2, 950, 0, 1900, 133),
  (6, 1, 2, 3, 130, 0, 390, 27.3),
  (7, 1, 1, 4, 85, 0, 340, 0),
  (1, 2, 2, 1, 120, 0, 120, 0),
  (8, 1, 2, 1, 120, 0, 120, 0),
  (9, 1, 3, 1, 925, 0, 925, 0),
  (10, 1, 1, 2, 85, 0, 170, 0);
