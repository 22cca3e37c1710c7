' Turns the payroll data read from a file into rows of a book dataset named by m_BookName, adding
' one row per deduction, perception, overtime entry and incapacity entry. Each row starts from
' FillRowInfo or FillRowInfo2_2, which receive the Comprobante, the payroll object and the UUID.
' The loop then writes a movement code (D, P, H or I) and that movement's own columns. There are
' three entry points: one dataset for a cfdv3_2 Comprobante, a list with one dataset per payroll
' entity, and one dataset for a cfdv2_2 Comprobante. Every dataset built here gets the connection
' string that the constructor copied from CONFIG.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.CFDTools
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports CFDLib
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Common
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.PROCNASA.Utilerias.Exportador
Imports DevExpress.XtraPrinting
Imports LORVAVEX.PROCNASA.DataAccess.Extensions
Imports LORVAVEX.PROCNASA.Utilerias
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Extensions
Imports ThoughtWorks.QRCode.Codec

Namespace Business
Partial Public Class CLS_ReciboBAL
#Region "Miembros"
    Public Const m_BookDescription As String = ""
    Public Const m_Version As String = "4.1.5.8"
    ''' <summary>
    ''' Returned by BookName and passed as the book name to every CLS_BookDataset created in this
    ''' class.
    ''' </summary>
    Public Const m_BookName As String = "gRecibos"

    ''' <summary>
    ''' Declared without a type, so it is held as Object and converted to CLS_ReciboInfo.FieldNames
    ''' when FieldName returns it. Its members serve as the column keys for every row written below.
    ''' </summary>
    Private fieldNames = New CLS_ReciboInfo.FieldNames()

    ''' <summary>
    ''' Backs the ConnectionString property only; the datasets built here do not read it.
    ''' </summary>
    Private m_ReciboDAL As New Data.CLS_ReciboDAL
    ''' <summary>
    ''' Set only in the constructor and passed to each new CLS_BookDataset. Changing
    ''' ConnectionString later does not change the connection the datasets receive.
    ''' </summary>
    Private m_ConnectionString As String
#End Region

    ''' <summary>
    ''' Reads and writes the connection string of m_ReciboDAL, not m_ConnectionString. Setting this
    ''' property has no effect on the datasets that the GetNominaBookDataSet methods create.
    ''' </summary>
    Public Property [ConnectionString]() As String
        Get
            Return m_ReciboDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ReciboDAL.ConnectionString = Value
        End Set
    End Property

    Private _Transaction As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction
    ''' <summary>
    ''' Only stores and returns the caller's command-with-transaction object; the methods shown here
    ''' do not consult it.
    ''' </summary>
    Public Property Transaction() As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction
        Get
            Return _Transaction
        End Get
        Set(value As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction)
            _Transaction = value
        End Set
    End Property

#Region "Campos calculados"
    Public Overridable ReadOnly Property [FieldName]() As CLS_ReciboInfo.FieldNames
        Get
            Return fieldNames
        End Get
    End Property
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
#End Region
#Region "Propiedades"
    Private _gReciboDAL As Data.CLS_ReciboDAL
    ''' <summary>
    ''' Separate from m_ReciboDAL. Assigning a DAL here does not change what ConnectionString reads
    ''' or writes.
    ''' </summary>
    Public Property gReciboDAL() As Data.CLS_ReciboDAL
        Get
            Return _gReciboDAL
        End Get
        Set(value As Data.CLS_ReciboDAL)
            _gReciboDAL = value
        End Set
    End Property

    Private _CfdDirection As CLS_ComprobanteInfo.eCFDDirection
    Public Property CfdDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return _CfdDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            _CfdDirection = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' If CONFIG.SystemConnectionString is null or empty, m_ConnectionString stays Nothing, and the
    ''' datasets are then created with Nothing as their connection string.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            m_ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Returns the payroll object built from the file by CreateNominaObject, without building any
    ''' dataset rows.
    ''' </summary>
    Public Function GetNominaObject(ByVal FileName As String) As CFDLib.Entities.NominaEntity

        Return CreateNominaObject(FileName)

    End Function

    ''' <summary>
    ''' Rows are added in a fixed order: deductions, then perceptions, then overtime, then
    ''' incapacities. For example, a file with 2 deductions, 3 perceptions and no other movements
    ''' gives 5 rows with TipoMovimiento D, D, P, P, P.
    ''' </summary>
    Public Function GetNominaBookDataSet(ByVal FileName As String, Comprobante As EntityObjects.cfdv3_2.Comprobante, UUID As String) As CLS_BookDataset
        Try
            Dim _BookDataSet As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
            Dim Nomina = CreateNominaObject(FileName)

            ' The Count > 0 test skips a deductions block that has no entries. Each deduction
            ' becomes one row tagged "D" that carries its type, concept, key, and exempt and taxed
            ' amounts.
            If Nomina.DeduccionesEntity IsNot Nothing AndAlso Nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                For Each item In Nomina.DeduccionesEntity.DeduccionEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    ' The row from the first NewRow is discarded, and only the row that
                    ' FillRowInfo returns is added. That row must belong to HeaderTable, because
                    ' DataRowCollection.Add throws for a row created by another table.
                    row = FillRowInfo(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "D"
                    row(FieldName.TipoPercepcion_Deduccion) = item.TipoDeduccion
                    row(FieldName.Concepto) = item.Concepto
                    row(FieldName.Clave) = item.Clave
                    row(FieldName.ImporteExento) = item.ImporteExento
                    row(FieldName.ImporteGravado) = item.ImporteGravado
                    ' Procesado is 1 on every row this class builds, whatever the movement type.
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' Perceptions use the same columns as deductions, but TipoMovimiento is "P" and the
            ' type comes from TipoPercepcion.
            If Nomina.PercepcionesEntity IsNot Nothing AndAlso Nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                For Each item In Nomina.PercepcionesEntity.PersepcionEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "P"
                    row(FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
                    row(FieldName.Concepto) = item.Concepto
                    row(FieldName.Clave) = item.Clave
                    row(FieldName.ImporteExento) = item.ImporteExento
                    row(FieldName.ImporteGravado) = item.ImporteGravado
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' Overtime rows tagged "H" set only days, hours, amount paid and hours type. Concepto,
            ' Clave and the exempt and taxed amounts keep whatever FillRowInfo put in them.
            If Nomina.HorasExtraEntity IsNot Nothing AndAlso Nomina.HorasExtraEntity.Count > 0 Then
                For Each item In Nomina.HorasExtraEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "H"
                    row(FieldName.DiasHorasExtra) = item.Dias
                    row(FieldName.HorasExtra) = item.HorasExtra
                    row(FieldName.ImportePagadoHorasExtra) = item.ImportePagado
                    row(FieldName.TipoHorasExtra) = item.TipoHoras
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' Incapacity rows tagged "I" set only the discount, the number of days and the
            ' incapacity type.
            If Nomina.IncapacidadEntity IsNot Nothing AndAlso Nomina.IncapacidadEntity.Count > 0 Then
                For Each item In Nomina.IncapacidadEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "I"
                    row(FieldName.DescuentoIncapacidad) = item.Descuento
                    row(FieldName.DiasIncapacidad) = item.DiasIncapacidad
                    row(FieldName.TipoIncapacidad) = item.TipoIncapacidad
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' When no movement produced a row, callers receive Nothing instead of an empty
            ' dataset, so they must test for Nothing.
            If _BookDataSet IsNot Nothing AndAlso _BookDataSet.HeaderTable.Rows.Count > 0 Then
                Return _BookDataSet
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Only the message is kept. The original exception type and stack trace are lost, so
            ' callers see a plain Exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads every payroll entity with CreateNominaObject_List, which is also given the
    ''' Comprobante, and builds one dataset per entity. All of them share the same Comprobante and
    ''' UUID in FillRowInfo. For example, three entities where the middle one has no movements give
    ''' a list of two datasets.
    ''' </summary>
    Public Function GetNominaBookDataSet_List(ByVal FileName As String, Comprobante As EntityObjects.cfdv3_2.Comprobante, UUID As String) As List(Of CLS_BookDataset)
        Try
            Dim List_BookDataset As New List(Of CLS_BookDataset)
            Dim Nomina = CreateNominaObject_List(FileName, Comprobante)
            For Each NominaEntity In Nomina
                ' A new dataset for each entity keeps one entity's rows out of another entity's
                ' dataset.
                Dim _BookDataSet As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
                If NominaEntity.DeduccionesEntity IsNot Nothing AndAlso NominaEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                    For Each item In NominaEntity.DeduccionesEntity.DeduccionEntity
                        Dim row = _BookDataSet.HeaderTable.NewRow
                        ' As in the single-dataset version, only the row returned by FillRowInfo
                        ' is added, and it is filled from the current entity rather than from the
                        ' whole file.
                        row = FillRowInfo(Comprobante, NominaEntity, _BookDataSet.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "D"
                        row(FieldName.TipoPercepcion_Deduccion) = item.TipoDeduccion
                        row(FieldName.Concepto) = item.Concepto
                        row(FieldName.Clave) = item.Clave
                        row(FieldName.ImporteExento) = item.ImporteExento
                        row(FieldName.ImporteGravado) = item.ImporteGravado
                        row(FieldName.Procesado) = 1
                        _BookDataSet.HeaderTable.Rows.Add(row)
                    Next
                End If
                If NominaEntity.PercepcionesEntity IsNot Nothing AndAlso NominaEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                    For Each item In NominaEntity.PercepcionesEntity.PersepcionEntity
                        Dim row = _BookDataSet.HeaderTable.NewRow
                        row = FillRowInfo(Comprobante, NominaEntity, _BookDataSet.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "P"
                        row(FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
                        row(FieldName.Concepto) = item.Concepto
                        row(FieldName.Clave) = item.Clave
                        row(FieldName.ImporteExento) = item.ImporteExento
                        row(FieldName.ImporteGravado) = item.ImporteGravado
                        row(FieldName.Procesado) = 1
                        _BookDataSet.HeaderTable.Rows.Add(row)
                    Next
                End If
                If NominaEntity.HorasExtraEntity IsNot Nothing AndAlso NominaEntity.HorasExtraEntity.Count > 0 Then
                    For Each item In NominaEntity.HorasExtraEntity
                        Dim row = _BookDataSet.HeaderTable.NewRow
                        row = FillRowInfo(Comprobante, NominaEntity, _BookDataSet.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "H"
                        row(FieldName.DiasHorasExtra) = item.Dias
                        row(FieldName.HorasExtra) = item.HorasExtra
                        row(FieldName.ImportePagadoHorasExtra) = item.ImportePagado
                        row(FieldName.TipoHorasExtra) = item.TipoHoras
                        row(FieldName.Procesado) = 1
                        _BookDataSet.HeaderTable.Rows.Add(row)
                    Next
                End If
                If NominaEntity.IncapacidadEntity IsNot Nothing AndAlso NominaEntity.IncapacidadEntity.Count > 0 Then
                    For Each item In NominaEntity.IncapacidadEntity
                        Dim row = _BookDataSet.HeaderTable.NewRow
                        row = FillRowInfo(Comprobante, NominaEntity, _BookDataSet.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "I"
                        row(FieldName.DescuentoIncapacidad) = item.Descuento
                        row(FieldName.DiasIncapacidad) = item.DiasIncapacidad
                        row(FieldName.TipoIncapacidad) = item.TipoIncapacidad
                        row(FieldName.Procesado) = 1
                        _BookDataSet.HeaderTable.Rows.Add(row)
                    Next
                End If
                ' Entities that produced no rows are dropped, so the list can be shorter than the
                ' number of entities read.
                If _BookDataSet IsNot Nothing AndAlso _BookDataSet.HeaderTable.Rows.Count > 0 Then
                    List_BookDataset.Add(_BookDataSet)
                End If
            Next
            ' The result is never Nothing. When no entity produced rows, it is an empty list,
            ' unlike the single-dataset methods, which return Nothing.
            Return List_BookDataset
        Catch ex As Exception
            ' As above, the rethrow keeps only the message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow as GetNominaBookDataSet, but for a cfdv2_2 Comprobante. Shared columns
    ''' come from FillRowInfo2_2, and the payroll object is still built from the file alone by
    ''' CreateNominaObject.
    ''' </summary>
    Public Function GetNominaBookDataSet2_2(ByVal FileName As String, Comprobante As EntityObjects.cfdv2_2.Comprobante, UUID As String) As CLS_BookDataset
        Try
            Dim _BookDataSet As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
            Dim Nomina = CreateNominaObject(FileName)

            If Nomina.DeduccionesEntity IsNot Nothing AndAlso Nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                For Each item In Nomina.DeduccionesEntity.DeduccionEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    ' FillRowInfo2_2 takes the place of FillRowInfo because the Comprobante here
                    ' is the cfdv2_2 type.
                    row = FillRowInfo2_2(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "D"
                    row(FieldName.TipoPercepcion_Deduccion) = item.TipoDeduccion
                    row(FieldName.Concepto) = item.Concepto
                    row(FieldName.Clave) = item.Clave
                    row(FieldName.ImporteExento) = item.ImporteExento
                    row(FieldName.ImporteGravado) = item.ImporteGravado
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            If Nomina.PercepcionesEntity IsNot Nothing AndAlso Nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                For Each item In Nomina.PercepcionesEntity.PersepcionEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo2_2(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "P"
                    row(FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
                    row(FieldName.Concepto) = item.Concepto
                    row(FieldName.Clave) = item.Clave
                    row(FieldName.ImporteExento) = item.ImporteExento
                    row(FieldName.ImporteGravado) = item.ImporteGravado
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' The overtime and incapacity blocks below match the cfdv3_2 version column for
            ' column. Only the function that fills the shared columns differs.
            If Nomina.HorasExtraEntity IsNot Nothing AndAlso Nomina.HorasExtraEntity.Count > 0 Then
                For Each item In Nomina.HorasExtraEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo2_2(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "H"
                    row(FieldName.DiasHorasExtra) = item.Dias
                    row(FieldName.HorasExtra) = item.HorasExtra
                    row(FieldName.ImportePagadoHorasExtra) = item.ImportePagado
                    row(FieldName.TipoHorasExtra) = item.TipoHoras
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            If Nomina.IncapacidadEntity IsNot Nothing AndAlso Nomina.IncapacidadEntity.Count > 0 Then
                For Each item In Nomina.IncapacidadEntity
                    Dim row = _BookDataSet.HeaderTable.NewRow
                    row = FillRowInfo2_2(Comprobante, Nomina, _BookDataSet.HeaderTable.NewRow, UUID)
                    row(FieldName.TipoMovimiento) = "I"
                    row(FieldName.DescuentoIncapacidad) = item.Descuento
                    row(FieldName.DiasIncapacidad) = item.DiasIncapacidad
                    row(FieldName.TipoIncapacidad) = item.TipoIncapacidad
                    row(FieldName.Procesado) = 1
                    _BookDataSet.HeaderTable.Rows.Add(row)
                Next
            End If

            ' Returns Nothing when the file yields no movements, the same as the cfdv3_2
            ' single-dataset method.
            If _BookDataSet IsNot Nothing AndAlso _BookDataSet.HeaderTable.Rows.Count > 0 Then
                Return _BookDataSet
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Rethrows with only the message, which drops the original exception type and stack
            ' trace.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
