-- Tables and functions that the purchase order print reads (PostgreSQL 15).
-- db/start.sh loads this file; it can be loaded again without losing rows.

CREATE TABLE IF NOT EXISTS Stores (
    StoreCode integer PRIMARY KEY,
    StoreName text NOT NULL,
    StoreBrandName text NOT NULL DEFAULT '',
    Address1 text NOT NULL DEFAULT '',
    Address2 text NOT NULL DEFAULT '',
    Address3 text NOT NULL DEFAULT '',
    CityName text NOT NULL DEFAULT '',
    Pincode text NOT NULL DEFAULT '',
    LandLine text NOT NULL DEFAULT '',
    Mobile text NOT NULL DEFAULT '',
    TINNumber text NOT NULL DEFAULT '',
    CSTNumber text NOT NULL DEFAULT '',
    DecimalPlaces integer NOT NULL DEFAULT 2
);

CREATE TABLE IF NOT EXISTS Suppliers (
    SupplierCode text PRIMARY KEY,
    SupplierName text NOT NULL,
    Address1 text NOT NULL DEFAULT '',
    Address2 text NOT NULL DEFAULT '',
    Address3 text NOT NULL DEFAULT '',
    CityName text NOT NULL DEFAULT '',
    PinCode text NOT NULL DEFAULT '',
    LandLine text NOT NULL DEFAULT '',
    Mobile text NOT NULL DEFAULT '',
    TINNumber text NOT NULL DEFAULT '',
    CSTNumber text NOT NULL DEFAULT '',
    POValidityDays integer NOT NULL DEFAULT 0,
    PODLeadTime integer NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Products (
    ProductCode text PRIMARY KEY,
    EANCode text NOT NULL DEFAULT '',
    ProductName text NOT NULL,
    UnitDescription text NOT NULL DEFAULT '',
    ToonLabel text NOT NULL DEFAULT '',
    Size text NOT NULL DEFAULT '',
    Color text NOT NULL DEFAULT ''
);

-- Status is False for a pending PO.
CREATE TABLE IF NOT EXISTS POHeaders (
    StoreCode integer NOT NULL,
    PODate date NOT NULL,
    POSeries text NOT NULL,
    PONumber integer NOT NULL,
    Status boolean NOT NULL,
    PoStatusDesc text NOT NULL DEFAULT '',
    SupplierCode text NOT NULL DEFAULT '',
    TransactionValidity boolean NOT NULL DEFAULT false,
    Remarks text NOT NULL DEFAULT '',
    PRIMARY KEY (StoreCode, PODate, POSeries, PONumber)
);

CREATE TABLE IF NOT EXISTS POLines (
    StoreCode integer NOT NULL,
    PODate date NOT NULL,
    POSeries text NOT NULL,
    PONumber integer NOT NULL,
    SNo integer NOT NULL,
    ProductCode text NOT NULL REFERENCES Products,
    StockOrdered numeric NOT NULL,
    LandingRate numeric NOT NULL,
    PurchasePrice numeric NOT NULL,
    NetAmount numeric NOT NULL,
    PRIMARY KEY (StoreCode, PODate, POSeries, PONumber, SNo),
    FOREIGN KEY (StoreCode, PODate, POSeries, PONumber) REFERENCES POHeaders
);

CREATE TABLE IF NOT EXISTS Options (
    OptionGroup integer NOT NULL,
    OptionId integer NOT NULL,
    StoreCode integer NOT NULL,
    OptionValue text NOT NULL,
    PRIMARY KEY (OptionGroup, OptionId, StoreCode)
);

CREATE TABLE IF NOT EXISTS Setup (
    ClientName text NOT NULL
);

CREATE OR REPLACE FUNCTION ssp_GetStoreDetails4PrintOut(p_StoreCode text) RETURNS text LANGUAGE sql AS $$
    SELECT coalesce((
        SELECT xmlelement(name "StoreDetails", xmlelement(name "Store", xmlattributes(
            StoreName AS "StoreName", StoreBrandName AS "StoreBrandName", Address1 AS "Address1",
            Address2 AS "Address2", Address3 AS "Address3", CityName AS "CityName", Pincode AS "Pincode",
            LandLine AS "LandLine", Mobile AS "Mobile", TINNumber AS "TINNumber", CSTNumber AS "CSTNumber")))::text
        FROM Stores WHERE StoreCode = p_StoreCode::integer), 'No Record Found');
$$;

CREATE OR REPLACE FUNCTION ssp_GetSupplierDetails4PrintOut(p_SupplierCode text) RETURNS text LANGUAGE sql AS $$
    SELECT coalesce((
        SELECT xmlelement(name "SupplierDetails", xmlelement(name "Supplier", xmlattributes(
            SupplierCode AS "SupplierCode", SupplierName AS "SupplierName", Address1 AS "SPAddress1",
            Address2 AS "SPAddress2", Address3 AS "SPAddress3", CityName AS "SPCityName", PinCode AS "SPPinCode",
            LandLine AS "SPLandLine", Mobile AS "SPMobile", TINNumber AS "TDTINNumber", CSTNumber AS "TDCSTNumber",
            POValidityDays AS "POValidityDays", PODLeadTime AS "PODLeadTime")))::text
        FROM Suppliers WHERE SupplierCode = p_SupplierCode), 'No Record Found');
$$;

-- The PO's header row, with its dates as dd/MM/yyyy and the totals over its lines.
CREATE OR REPLACE FUNCTION ssp_GetPOCopyHeader4Print(p_PODate timestamp, p_PONumber integer, p_SCode integer, p_Status boolean, p_POSeries text)
RETURNS TABLE ("SCode" integer, "PODate" text, "PoDay" text, "PoStatusDesc" text, "SupplierCode" text,
    "TransactionValidity" boolean, "PoDateNew" text, "PODateANDLeadTime" text, "PODateANDLeadDay" text,
    "POValidityANDLeadTime" text, "TotalQty" numeric, "TotalItems" bigint, "SubTotal" numeric, "Remarks" text)
LANGUAGE sql AS $$
    SELECT h.StoreCode, to_char(h.PODate, 'DD/MM/YYYY'), to_char(h.PODate, 'FMDay'), h.PoStatusDesc, h.SupplierCode,
        h.TransactionValidity, to_char(h.PODate, 'DD/MM/YYYY'), to_char(d.LeadDate, 'DD/MM/YYYY'), to_char(d.LeadDate, 'FMDay'),
        to_char(d.LeadDate + coalesce(s.POValidityDays, 0), 'DD/MM/YYYY'),
        t.TotalQty, t.TotalItems, t.SubTotal, h.Remarks
    FROM POHeaders h
    LEFT JOIN Suppliers s ON s.SupplierCode = h.SupplierCode
    CROSS JOIN LATERAL (SELECT h.PODate + coalesce(s.PODLeadTime, 0) AS LeadDate) d
    CROSS JOIN LATERAL (SELECT coalesce(sum(l.StockOrdered), 0) AS TotalQty, count(*) AS TotalItems, coalesce(sum(l.NetAmount), 0) AS SubTotal
        FROM POLines l WHERE (l.StoreCode, l.PODate, l.POSeries, l.PONumber) = (h.StoreCode, h.PODate, h.POSeries, h.PONumber)) t
    WHERE h.StoreCode = p_SCode AND h.PODate = p_PODate::date AND h.POSeries = p_POSeries
        AND h.PONumber = p_PONumber AND h.Status = p_Status;
$$;

-- The PO's lines in order; the amounts are text so that the print can give them its precision.
CREATE OR REPLACE FUNCTION ssp_GetPOCopyDetail4Print(p_PODate timestamp, p_PONumber integer, p_SCode integer, p_Status boolean, p_POSeries text)
RETURNS TABLE ("SNo" integer, "EANCode" text, "ProductCode" text, "ProductName" text, "StockOrdered" numeric,
    "UnitDescription" text, "LandingRate" text, "PurchasePrice" text, "ToonLabel" text, "Size" text, "Color" text, "NetAmount" text)
LANGUAGE sql AS $$
    SELECT l.SNo, p.EANCode, l.ProductCode, p.ProductName, l.StockOrdered, p.UnitDescription, l.LandingRate::text,
        l.PurchasePrice::text, p.ToonLabel, p.Size, p.Color, l.NetAmount::text
    FROM POHeaders h
    JOIN POLines l ON (l.StoreCode, l.PODate, l.POSeries, l.PONumber) = (h.StoreCode, h.PODate, h.POSeries, h.PONumber)
    JOIN Products p ON p.ProductCode = l.ProductCode
    WHERE h.StoreCode = p_SCode AND h.PODate = p_PODate::date AND h.POSeries = p_POSeries
        AND h.PONumber = p_PONumber AND h.Status = p_Status
    ORDER BY l.SNo;
$$;
