-- The SAT payment methods of CFD 2.2 and CFDI 3.2, added to the payment-method catalogue (book CFDIMetodoPago) when it lacks
-- them; each new row takes the book's next document number.
DECLARE @Enc nvarchar(100), @Bloq int, @Sql nvarchar(max), @Orden int, @Clave nvarchar(10), @Descripcion nvarchar(100)
SELECT @Enc = m.TAB_ENC, @Bloq = b.CVE_BLOQ FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.ESTATUS = 'A' AND b.DES_BLOQ = 'CFDIMetodoPago'
IF @Enc IS NOT NULL
BEGIN
	create table #Metodos (Orden int, Clave nvarchar(10), Descripcion nvarchar(100))
	INSERT INTO #Metodos VALUES (1, '01', 'Efectivo')
	INSERT INTO #Metodos VALUES (2, '02', 'Cheque nominativo')
	INSERT INTO #Metodos VALUES (3, '03', 'Transferencia electrónica de fondos')
	INSERT INTO #Metodos VALUES (4, '04', 'Tarjeta de crédito')
	INSERT INTO #Metodos VALUES (5, '05', 'Monedero electrónico')
	INSERT INTO #Metodos VALUES (6, '06', 'Dinero electrónico')
	INSERT INTO #Metodos VALUES (7, '08', 'Vales de despensa')
	INSERT INTO #Metodos VALUES (8, '28', 'Tarjeta de débito')
	INSERT INTO #Metodos VALUES (9, '29', 'Tarjeta de servicio')
	INSERT INTO #Metodos VALUES (10, '99', 'Otros')
	SET @Orden = 1
	WHILE @Orden <= 10
	BEGIN
		SELECT @Clave = Clave, @Descripcion = Descripcion FROM #Metodos WHERE Orden = @Orden
		SET @Sql = 'if not exists (select * from ' + @Enc + ' where NUM_DOC > 0 and Clave = @c) ' +
			'insert into ' + @Enc + ' (NUM_DOC, CVE_BLOQ, Clave, Descripcion, FHA_ALTA) select isnull(max(NUM_DOC), 0) + 1, @b, @c, @d, getdate() from ' + @Enc
		EXEC sp_executesql @Sql, N'@b int, @c nvarchar(10), @d nvarchar(100)', @b = @Bloq, @c = @Clave, @d = @Descripcion
		SET @Orden = @Orden + 1
	END
	SET @Sql = 'update dbCONF_BLOQ set FOL_ACT = (select isnull(max(NUM_DOC), 0) + 1 from ' + @Enc + ') where CVE_BLOQ = @b and FOL_ACT <= (select isnull(max(NUM_DOC), 0) from ' + @Enc + ')'
	EXEC sp_executesql @Sql, N'@b int', @b = @Bloq
	DROP TABLE #Metodos
END
