delete from Property;
delete from ProductLevel;
delete from Staffs;
delete from StaffRoleAccessInventory;
delete from VendorGroup;
delete from Vendors;
delete from MaterialGroup;
delete from MaterialDept;
delete from Materials;
delete from ProductGroup;
delete from ProductDept;
delete from Products;
delete from DocumentType;
delete from Document;
delete from DocDetail;
insert into Property values (1);
insert into ProductLevel values (1, 'Main', 2, 1, 'main_db', '127.0.0.1'), (2, 'Kitchen', 1, 1, 'kitchen_db', '127.0.0.2'),
  (3, 'Office', 3, 0, 'office_db', '127.0.0.3'), (4, 'Bar', 4, 1, 'bar_db', '127.0.0.4');
insert into Staffs values (1, 1, 'Ann', 'Lee'), (2, 2, 'Bob', 'Kim');
insert into StaffRoleAccessInventory values (1, 1), (1, 2), (1, 3), (1, 4), (2, 1);
insert into VendorGroup values (1, 'G1', 'Fresh', 1, 0), (2, 'G2', 'Dry', 2, 0), (3, 'G3', 'Gone', 1, 1);
insert into Vendors values (1, 1, 'CAB', 'Farm', 1, 0), (2, 1, 'AB1', 'Market', 1, 0), (3, 2, 'B1A', 'O''Brien\\Sons', 2, 0),
  (4, 1, 'ABX', 'Deleted', 1, 1), (5, 3, 'ABY', 'In deleted group', 1, 0);
insert into MaterialGroup values (1, 'MG1', 'Food', 0), (2, 'MG2', 'Drink', 0), (3, 'MG3', 'Old', 1);
insert into MaterialDept values (1, 1, 'D1', 'Meat', 0), (2, 1, 'D2', 'Grain', 0), (3, 2, 'D3', 'Juice', 0), (4, 3, 'D4', 'In old group', 0);
insert into Materials values (1, 1, 'M1', 'Chicken', 'kg', 0), (2, 1, 'M2', 'Pork', 'kg', 0), (3, 2, 'M3', 'Rice', 'bag', 0),
  (4, 3, 'M4', 'Orange juice', 'bottle', 0), (5, 1, 'M5', 'Beef', 'kg', 1);
insert into ProductGroup values (1, 'PG1', 'Dishes', 0, 0), (2, 'PG2', 'Comments', 1, 0);
insert into ProductDept values (1, 1, 'PD1', 'Rice dishes', 0), (2, 1, 'PD2', 'Noodles', 0), (3, 2, 'PD3', 'Notes', 0);
insert into Products values (1, 1, 'P1', 'Fried rice', 'B', 0), (2, 2, 'P2', 'Pad thai', 'A', 0), (3, 3, 'P3', 'No chili', 'C', 0);
insert into DocumentType values (1, 'Purchase Order', 'PO', 0, 0), (2, 'Receive from PO', 'RP', 0, 0), (39, 'Receipt', 'RC', 0, 0),
  (3, 'Transfer Out', 'TO', 0, 0), (25, 'Transfer In', 'TI', 0, 0), (10, 'Adjust Add', 'AA', 1, 0), (11, 'Adjust Reduce', 'AR', 1, 0),
  (12, 'Old Adjust', 'OA', 1, 1);
insert into Document values
  (1, 1, 1, 1, 12, 2026, '2026-12-01 09:00', 2, 1, null, 'first', null, null, null),
  (2, 1, 1, 12, 12, 2026, '2026-12-31 23:00', 2, 2, null, null, null, null, null),
  (3, 1, 1, 3, 12, 2026, '2026-12-15', 2, 3, null, null, null, null, null),
  (4, 1, 1, 4, 12, 2026, '2026-12-10', 1, 1, null, 'draft', null, null, null),
  (5, 1, 1, 5, 11, 2026, '2026-11-30', 2, 1, null, null, null, null, null),
  (6, 1, 1, 6, 1, 2027, '2027-01-01', 2, 1, null, null, null, null, null),
  (1, 2, 1, 1, 12, 2026, '2026-12-05', 2, 1, null, null, null, null, null),
  (7, 1, 2, 1, 12, 2026, '2026-12-02', 2, 1, 'INV-1', null, null, null, null),
  (8, 1, 39, 1, 12, 2026, '2026-12-03', 2, 2, 'INV-2', 'late', null, null, null),
  (9, 1, 3, 1, 12, 2026, '2026-12-04', 2, null, null, 'to kitchen', 2, null, null),
  (10, 1, 3, 2, 12, 2026, '2026-12-06', 2, null, null, 'to bar', 4, null, null),
  (2, 2, 3, 7, 12, 2026, '2026-12-03', 2, null, null, null, 1, null, null),
  (11, 1, 25, 1, 12, 2026, '2026-12-05', 2, null, null, 'from kitchen', 2, 2, 2),
  (12, 1, 10, 1, 12, 2026, '2026-12-07', 2, null, null, 'found', null, null, null),
  (13, 1, 11, 1, 12, 2026, '2026-12-08', 2, null, null, 'spoiled', null, 1, 1),
  (14, 1, 12, 1, 12, 2026, '2026-12-08', 2, null, null, null, null, null, null);
insert into DocDetail values
  (1, 1, 1, 10, 80, 0, 800, 56), (1, 1, 2, 5, 120, 0, 600, 42),
  (2, 1, 3, 4, 900, 100, 3500, 245),
  (3, 1, 4, 6, 50, 0, 300, 21),
  (4, 1, 4, 1, 70, 0, 70, 4.9),
  (5, 1, 1, 2, 60, 0, 120, 8.4),
  (6, 1, 1, 1, 200, 0, 200, 14),
  (1, 2, 1, 1, 300, 0, 300, 21),
  (7, 1, 1, 10, 90, 0, 900, 63),
  (8, 1, 2, 3, 130, 0, 390, 27.3),
  (9, 1, 1, 4, 85, 0, 340, 0),
  (10, 1, 3, 1, 900, 0, 900, 0),
  (2, 2, 2, 1, 120, 0, 120, 0),
  (11, 1, 2, 1, 120, 0, 120, 0),
  (12, 1, 3, 1, 925, 0, 925, 0),
  (13, 1, 1, 2, 85, 0, 170, 0), (13, 1, 99, 1, 1, 0, 1, 0),
  (14, 1, 2, 1, 1, 0, 1, 0);
