-- Sample data: stores 9 and 1, and transfer-outs of series TO on 02-Feb-2017: number 3 from
-- store 9 to store 1, 4 to store 99 (not set up), 5 cancelled from store 9 (cancel watermark
-- on), 6 cancelled from store 1 (no watermark options).
INSERT INTO client_setup VALUES ('Demo Traders & Sons');

INSERT INTO store VALUES
    (9, 'North Street Store', '12 North Street', 'Block B', 'Anna Nagar', 'Chennai', '600040', '044-26261000',
     '9840000001', NULL, 'north@example.com', '33000000001', NULL),
    (1, 'South Mall Store', 'South Mall Store', NULL, 'Velachery', 'Chennai', '600042', NULL,
     '9840000002', NULL, NULL, NULL, 'CST-77');

INSERT INTO store_option VALUES
    (9, 1, 'PricePrecision', '2'), (9, 118, NULL, '1'), (9, 119, NULL, 'Cancelled'),
    (1, 1, 'PricePrecision', '2');

INSERT INTO transfer_out (from_store_code, transaction_series, transfer_out_number, transfer_out_date, to_store_code,
    bill_series, transaction_validity, grand_total, net_quantity, accessable_value, ttl_cenvat, ttl_mrp_value,
    discount_percentage, discount_amount, tax_description, ttl_tngst_amount, transport_name, lr_number, lr_date,
    area_name, remarks) VALUES
    (9, 'TO', 3, '2017-02-02', 1, 'TOGX', 0, 2924.78, 5, 2785.50, 0, 3095.00, '10%', 309.50, '5%', 139.28,
     'City Carriers', 'LR-5521', '2017-02-02', 'Velachery', 'Stock for the sale'),
    (9, 'TO', 4, '2017-02-02', 99, 'TOGX', 0, 499, 1, 499, 0, 499, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
    (9, 'TO', 5, '2017-02-02', 1, 'TOGX', 1, 1297, 3, 1297, 0, 1297, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
    (1, 'TO', 6, '2017-02-02', 9, 'TOSM', 1, 499, 1, 499, 0, 499, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);

INSERT INTO transfer_out_detail VALUES
    (9, 'TO', 3, 1, 'SH-101', 'Cotton shirt', 'Shirt', '6205', '40', 3, 499),
    (9, 'TO', 3, 2, 'TR-202', 'Linen trouser', 'Trouser', '6203', '32', 2, 799),
    (9, 'TO', 4, 1, 'SH-101', 'Cotton shirt', 'Shirt', '6205', '40', 1, 499),
    (9, 'TO', 5, 1, 'SH-101', 'Cotton shirt', 'Shirt', '6205', '40', 1, 499),
    (9, 'TO', 5, 2, 'SH-101', 'Cotton shirt', 'Shirt', '6205', '30', 2, 399),
    (1, 'TO', 6, 1, 'SH-101', 'Cotton shirt', 'Shirt', '6205', '40', 1, 499);
