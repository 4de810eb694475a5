-- The tables and function that the transfer-out print reads. PostgreSQL stands in for the SQL
-- Server that the code was written for.
CREATE TABLE client_setup (
    client_name text NOT NULL
);

CREATE TABLE store (
    store_code integer PRIMARY KEY,
    store_brand_name text,
    address1 text,
    address2 text,
    address3 text,
    city_name text,
    pincode text,
    land_line text,
    mobile text,
    fax text,
    email text,
    tin_number text,
    cst_number text
);

-- A store's options, read by number or by key.
CREATE TABLE store_option (
    store_code integer NOT NULL,
    option_number integer NOT NULL,
    param_key text,
    option_value text NOT NULL,
    PRIMARY KEY (store_code, option_number)
);

CREATE TABLE transfer_out (
    from_store_code integer NOT NULL,
    transaction_series text NOT NULL,
    transfer_out_number integer NOT NULL,
    transfer_out_date date NOT NULL,
    to_store_code integer NOT NULL,
    bill_series text NOT NULL,
    transaction_validity integer NOT NULL DEFAULT 0, -- 1: cancelled
    grand_total numeric(12,2) NOT NULL,
    net_quantity integer NOT NULL,
    accessable_value numeric(12,2) NOT NULL,
    ttl_cenvat numeric(12,2) NOT NULL,
    ttl_mrp_value numeric(12,2),
    discount_percentage text,
    discount_amount numeric(12,2),
    tax_description text,
    ttl_tngst_amount numeric(12,2),
    transport_name text,
    lr_number text,
    lr_date date,
    area_name text,
    doc_by text,
    bank_name text,
    agent_name text,
    remarks text,
    PRIMARY KEY (from_store_code, transaction_series, transfer_out_number)
);

CREATE TABLE transfer_out_detail (
    from_store_code integer NOT NULL,
    transaction_series text NOT NULL,
    transfer_out_number integer NOT NULL,
    line_number integer NOT NULL,
    alternate_product_codes text NOT NULL,
    product_description text,
    garment_type_desc text NOT NULL,
    chapter_number text,
    size_desc text NOT NULL,
    quantity integer NOT NULL,
    mrp numeric(12,2) NOT NULL,
    PRIMARY KEY (from_store_code, transaction_series, transfer_out_number, line_number)
);

-- <StoreDetails><Store .../></StoreDetails> for the store, an absent value as an empty
-- attribute; a message for a store that is not set up.
CREATE FUNCTION ssp_GetStoreDetails4PrintOut(p_store_code integer) RETURNS text AS $$
    SELECT coalesce(
        (SELECT xmlelement(name "StoreDetails", xmlelement(name "Store", xmlattributes(
            coalesce(store_brand_name, '') AS "StoreBrandName", coalesce(address1, '') AS "Address1",
            coalesce(address2, '') AS "Address2", coalesce(address3, '') AS "Address3",
            coalesce(city_name, '') AS "CityName", coalesce(pincode, '') AS "Pincode",
            coalesce(land_line, '') AS "LandLine", coalesce(mobile, '') AS "Mobile", coalesce(fax, '') AS "Fax",
            coalesce(email, '') AS "Email", coalesce(tin_number, '') AS "TINNumber",
            coalesce(cst_number, '') AS "CSTNumber")))::text
         FROM store WHERE store_code = p_store_code),
        'Store ' || p_store_code || ' is not set up');
$$ LANGUAGE sql;
