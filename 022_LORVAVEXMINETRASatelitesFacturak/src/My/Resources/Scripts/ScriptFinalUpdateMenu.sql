-- The last step of Facturak's structure check on the Estuder database: Facturak's menu options without a place take
-- their id as their order.
UPDATE MENU SET ORDEN = ID WHERE ORDEN IS NULL AND PROGRAM_CODE = 'Facturak'
