-- The last step of Facturak's structure check on the system database: every book of Facturak is active and its folio
-- counter starts at its first folio.
UPDATE dbCONF_BLOQ SET ESTATUS = 'A' WHERE ESTATUS IS NULL AND ENSAMBLADO = 'Facturak'
UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_INI WHERE FOL_ACT IS NULL AND FOL_INI IS NOT NULL AND ENSAMBLADO = 'Facturak'
