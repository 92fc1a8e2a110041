-- The table BAGMED2TAB rewrites: rows with an External (Swissmedic) number come from the list,
-- rows without one are kept.
CREATE TABLE T_MedicamentList (
	[TID] int NOT NULL PRIMARY KEY,
	[Medicament] nvarchar(200) NOT NULL,
	[External] int NULL
);
