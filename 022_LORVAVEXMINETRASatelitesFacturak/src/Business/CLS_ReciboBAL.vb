' Turns payroll (nómina) data read from a file into book datasets, with one header-table row per
' payroll movement. Each builder obtains a NominaEntity from CreateNominaObject or
' CreateNominaObject_List, then walks four collections in a fixed order: deductions, perceptions,
' overtime and incapacities. For every item it asks FillRowInfo (or FillRowInfo2_2 for the 2.2
' voucher type) for a row carrying the shared voucher data, then adds the columns specific to that
' movement. The datasets take the connection string captured from CONFIG in the constructor, and
' all column names come from the shared FieldName instance.
Option Strict On
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib
Imports CFDLib.SAT

Namespace Business

    Partial Public Class CLS_ReciboBAL


#Region "Constantes"
        Public Const m_BookDescription As String = ""
        ''' <summary>
        ''' Version tag for this book; nothing in this class reads it, so it matters only to outside
        ''' callers.
        ''' </summary>
        Public Const m_Version As String = "4.1.5.8"
        ''' <summary>
        ''' Book name given to every CLS_BookDataset built here, exposed through the overridable
        ''' BookName property.
        ''' </summary>
        Public Const m_BookName As String = "gRecibos"
#End Region

#Region " Variables "

        ''' <summary>
        ''' Declared as Object and filled with a CLS_ReciboInfo.FieldNames in the constructor.
        ''' FieldName casts it back on each read, so assigning any other type here would make every
        ''' row assignment throw.
        ''' </summary>
        Dim fieldNames As Object
        Private m_ReciboDAL As CLS_ReciboDAL

        ''' <summary>
        ''' Connection string passed to each CLS_BookDataset the builders create. It is set only in
        ''' the constructor from CONFIG.SystemConnectionString and stays Nothing when that setting
        ''' is null or empty.
        ''' </summary>
        Private m_ConnectionString As String

        ''' <summary>
        ''' Reads and writes the DAL's connection string only. Setting it does not change
        ''' m_ConnectionString, so the datasets built below keep the value taken from CONFIG.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ReciboDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ReciboDAL.ConnectionString = Value
            End Set
        End Property

        Property Transaction As CLS_SqlCommandWithTransaction

        Public Overridable ReadOnly Property FieldName() As CLS_ReciboInfo.FieldNames
            Get
                ' Option Strict needs the explicit CType because the backing field is typed
                ' Object.
                Return CType(Me.fieldNames, CLS_ReciboInfo.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Auto-property with its own backing field, distinct from m_ReciboDAL. The constructor
        ''' does not assign it, so it stays Nothing until a caller sets it.
        ''' </summary>
        Property gReciboDAL As CLS_ReciboDAL

#Region " Constructors "
        ''' <summary>
        ''' Field names must exist before any builder runs, because every row assignment indexes
        ''' columns through FieldName.
        ''' </summary>
        Public Sub New()
            Me.fieldNames = New CLS_ReciboInfo.FieldNames()
            m_ReciboDAL = New CLS_ReciboDAL()
            ' Only a non-empty configured value overwrites m_ConnectionString; otherwise the
            ' datasets are built with Nothing as their connection string.
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                m_ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub
#End Region

#Region "Datos para Nomina"
        ''' <summary>
        ''' Thin pass-through that gives callers the parsed payroll entity without building a
        ''' dataset.
        ''' </summary>
        Public Function GetNominaObject(FileName As String) As CFDLib.Entities.NominaEntity
            Return CreateNominaObject(FileName)
        End Function

        ''' <summary>
        ''' Builds one dataset for a single payroll entity read from FileName and tied to a 3.2
        ''' voucher and its UUID. The rows appear in a fixed order, deductions then perceptions then
        ''' overtime then incapacities. For example, 2 deductions, 3 perceptions, no overtime and 1
        ''' incapacity give six rows typed D, D, P, P, P, I. It returns Nothing when no rows were
        ''' added.
        ''' </summary>
        Public Function GetNominaBookDataSet(FileName As String, Comprobante As EntityObjects.cfdv3_2.Comprobante, ByVal UUID As String) As CLS_BookDataset
            Try
                ' If CreateNominaObject returns Nothing, the first property access below throws.
                ' The Catch then rewraps that error, so callers never see a null result for that
                ' case.
                Dim dsNomina As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString),
                    NominaEntity As CFDLib.Entities.NominaEntity = CreateNominaObject(FileName),
                    drNominaHeader As DataRow

                ' Both the container and its inner collection are checked for entries. A missing
                ' DeduccionesEntity just skips this block, and an empty list adds no rows.
                If Not NominaEntity.DeduccionesEntity Is Nothing AndAlso NominaEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                    For Each deduccion As CFDLib.Entities.DeduccionEntity In NominaEntity.DeduccionesEntity.DeduccionEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        ' FillRowInfo supplies the shared voucher and UUID columns on a fresh row.
                        ' The movement-specific columns below are written over that row, so they
                        ' must come after this call.
                        drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        ' D marks a deduction row. TipoPercepcion_Deduccion, Concepto, Clave and
                        ' the two amounts share their columns with perception rows, and
                        ' TipoMovimiento is what tells them apart.
                        drNominaHeader(FieldName.TipoMovimiento) = "D"
                        drNominaHeader(FieldName.TipoPercepcion_Deduccion) = deduccion.TipoDeduccion
                        drNominaHeader(FieldName.Concepto) = deduccion.Concepto
                        drNominaHeader(FieldName.Clave) = deduccion.Clave
                        drNominaHeader(FieldName.ImporteExento) = deduccion.ImporteExento
                        drNominaHeader(FieldName.ImporteGravado) = deduccion.ImporteGravado
                        ' Every row built by these builders is flagged Procesado = 1, whatever its
                        ' movement type.
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If


                ' Perceptions use the same columns as deductions under type P. The collection is
                ' read through the PersepcionEntity member exactly as it is spelled.
                If Not NominaEntity.PercepcionesEntity Is Nothing AndAlso NominaEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                    For Each percepcion As CFDLib.Entities.PercepcionEntity In NominaEntity.PercepcionesEntity.PersepcionEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "P"
                        drNominaHeader(FieldName.TipoPercepcion_Deduccion) = percepcion.TipoPercepcion
                        drNominaHeader(FieldName.Concepto) = percepcion.Concepto
                        drNominaHeader(FieldName.Clave) = percepcion.Clave
                        drNominaHeader(FieldName.ImporteExento) = percepcion.ImporteExento
                        drNominaHeader(FieldName.ImporteGravado) = percepcion.ImporteGravado
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If

                ' Overtime rows (H) leave the concept and amount columns to FillRowInfo and fill
                ' days, hours, paid amount and hour type instead.
                If Not NominaEntity.HorasExtraEntity Is Nothing AndAlso NominaEntity.HorasExtraEntity.Count > 0 Then
                    For Each horaextra As CFDLib.Entities.HoraExtraEntity In NominaEntity.HorasExtraEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "H"
                        drNominaHeader(FieldName.DiasHorasExtra) = horaextra.Dias
                        drNominaHeader(FieldName.HorasExtra) = horaextra.HorasExtra
                        drNominaHeader(FieldName.ImportePagadoHorasExtra) = horaextra.ImportePagado
                        drNominaHeader(FieldName.TipoHorasExtra) = horaextra.TipoHoras
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If

                ' Incapacity rows (I) carry the discount, day count and incapacity type only.
                If Not NominaEntity.IncapacidadEntity Is Nothing AndAlso NominaEntity.IncapacidadEntity.Count > 0 Then
                    For Each incapacidad As CFDLib.Entities.IncapacidadEntity In NominaEntity.IncapacidadEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "I"
                        drNominaHeader(FieldName.DescuentoIncapacidad) = incapacidad.Descuento
                        drNominaHeader(FieldName.DiasIncapacidad) = incapacidad.DiasIncapacidad
                        drNominaHeader(FieldName.TipoIncapacidad) = incapacidad.TipoIncapacidad
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If


                ' An entity with no movements in any of the four collections yields no rows, so
                ' the caller receives Nothing rather than an empty dataset.
                If Not dsNomina Is Nothing AndAlso dsNomina.HeaderTable.Rows.Count > 0 Then
                    Return dsNomina
                End If

            Catch ex As Exception
                ' Callers get a plain Exception holding only the original message. The original
                ' exception type is not passed on, so they cannot catch a specific failure by its
                ' type.
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' Multi-entity form of the 3.2 builder. CreateNominaObject_List receives both the file and
        ''' the voucher, and each returned entity gets its own dataset filled with the same
        ''' four-block logic. For example, three entities where the second has no movements return a
        ''' list of two datasets. An empty entity list returns an empty list, never Nothing.
        ''' </summary>
        Public Function GetNominaBookDataSet_List(FileName As String, Comprobante As EntityObjects.cfdv3_2.Comprobante, ByVal UUID As String) As List(Of CLS_BookDataset)
            Try
                Dim lstNominas As New List(Of CLS_BookDataset),
                    lstNominaEntity As List(Of CFDLib.Entities.NominaEntity) = CreateNominaObject_List(FileName, Comprobante),
                    drNominaHeader As DataRow,
                    dsNomina As CLS_BookDataset

                For Each NominaEntity As CFDLib.Entities.NominaEntity In lstNominaEntity
                    ' A new dataset is made for each entity so that rows from different payroll
                    ' entities never share a header table.
                    dsNomina = New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
                    If Not NominaEntity.DeduccionesEntity Is Nothing AndAlso NominaEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                        For Each deduccion As CFDLib.Entities.DeduccionEntity In NominaEntity.DeduccionesEntity.DeduccionEntity
                            drNominaHeader = dsNomina.HeaderTable.NewRow
                            ' Every entity in the list is paired with the same Comprobante and
                            ' UUID, so the shared columns repeat across all datasets.
                            drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                            drNominaHeader(FieldName.TipoMovimiento) = "D"
                            drNominaHeader(FieldName.TipoPercepcion_Deduccion) = deduccion.TipoDeduccion
                            drNominaHeader(FieldName.Concepto) = deduccion.Concepto
                            drNominaHeader(FieldName.Clave) = deduccion.Clave
                            drNominaHeader(FieldName.ImporteExento) = deduccion.ImporteExento
                            drNominaHeader(FieldName.ImporteGravado) = deduccion.ImporteGravado
                            drNominaHeader(FieldName.Procesado) = 1
                            dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                        Next
                    End If


                    If Not NominaEntity.PercepcionesEntity Is Nothing AndAlso NominaEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                        For Each percepcion As CFDLib.Entities.PercepcionEntity In NominaEntity.PercepcionesEntity.PersepcionEntity
                            drNominaHeader = dsNomina.HeaderTable.NewRow
                            drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                            drNominaHeader(FieldName.TipoMovimiento) = "P"
                            drNominaHeader(FieldName.TipoPercepcion_Deduccion) = percepcion.TipoPercepcion
                            drNominaHeader(FieldName.Concepto) = percepcion.Concepto
                            drNominaHeader(FieldName.Clave) = percepcion.Clave
                            drNominaHeader(FieldName.ImporteExento) = percepcion.ImporteExento
                            drNominaHeader(FieldName.ImporteGravado) = percepcion.ImporteGravado
                            drNominaHeader(FieldName.Procesado) = 1
                            dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                        Next
                    End If

                    If Not NominaEntity.HorasExtraEntity Is Nothing AndAlso NominaEntity.HorasExtraEntity.Count > 0 Then
                        For Each horaextra As CFDLib.Entities.HoraExtraEntity In NominaEntity.HorasExtraEntity
                            drNominaHeader = dsNomina.HeaderTable.NewRow
                            drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                            drNominaHeader(FieldName.TipoMovimiento) = "H"
                            drNominaHeader(FieldName.DiasHorasExtra) = horaextra.Dias
                            drNominaHeader(FieldName.HorasExtra) = horaextra.HorasExtra
                            drNominaHeader(FieldName.ImportePagadoHorasExtra) = horaextra.ImportePagado
                            drNominaHeader(FieldName.TipoHorasExtra) = horaextra.TipoHoras
                            drNominaHeader(FieldName.Procesado) = 1
                            dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                        Next
                    End If

                    If Not NominaEntity.IncapacidadEntity Is Nothing AndAlso NominaEntity.IncapacidadEntity.Count > 0 Then
                        For Each incapacidad As CFDLib.Entities.IncapacidadEntity In NominaEntity.IncapacidadEntity
                            drNominaHeader = dsNomina.HeaderTable.NewRow
                            drNominaHeader = FillRowInfo(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                            drNominaHeader(FieldName.TipoMovimiento) = "I"
                            drNominaHeader(FieldName.DescuentoIncapacidad) = incapacidad.Descuento
                            drNominaHeader(FieldName.DiasIncapacidad) = incapacidad.DiasIncapacidad
                            drNominaHeader(FieldName.TipoIncapacidad) = incapacidad.TipoIncapacidad
                            drNominaHeader(FieldName.Procesado) = 1
                            dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                        Next
                    End If


                    ' Entities that produced no rows are left out of the list instead of adding an
                    ' empty dataset.
                    If Not dsNomina Is Nothing AndAlso dsNomina.HeaderTable.Rows.Count > 0 Then
                        lstNominas.Add(dsNomina)
                    End If
                Next

                ' This return is reached only when nothing threw; any failure leaves through the
                ' Catch as a rewrapped Exception.
                Return lstNominas

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same single-entity logic as GetNominaBookDataSet, but for the 2.2 voucher type. Every
        ''' row starts from FillRowInfo2_2 instead of FillRowInfo. Row order, movement codes and the
        ''' Nothing-on-no-rows rule are identical.
        ''' </summary>
        Public Function GetNominaBookDataSet2_2(FileName As String, Comprobante As EntityObjects.cfdv2_2.Comprobante, ByVal UUID As String) As CLS_BookDataset
            Try
                Dim dsNomina As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString),
                   NominaEntity As CFDLib.Entities.NominaEntity = CreateNominaObject(FileName),
                   drNominaHeader As DataRow

                If Not NominaEntity.DeduccionesEntity Is Nothing AndAlso NominaEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                    For Each deduccion As CFDLib.Entities.DeduccionEntity In NominaEntity.DeduccionesEntity.DeduccionEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        ' FillRowInfo2_2 takes the cfdv2_2 Comprobante, which is why this method
                        ' cannot reuse the 3.2 row filler.
                        drNominaHeader = FillRowInfo2_2(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "D"
                        drNominaHeader(FieldName.TipoPercepcion_Deduccion) = deduccion.TipoDeduccion
                        drNominaHeader(FieldName.Concepto) = deduccion.Concepto
                        drNominaHeader(FieldName.Clave) = deduccion.Clave
                        drNominaHeader(FieldName.ImporteExento) = deduccion.ImporteExento
                        drNominaHeader(FieldName.ImporteGravado) = deduccion.ImporteGravado
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If


                If Not NominaEntity.PercepcionesEntity Is Nothing AndAlso NominaEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                    For Each percepcion As CFDLib.Entities.PercepcionEntity In NominaEntity.PercepcionesEntity.PersepcionEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo2_2(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "P"
                        drNominaHeader(FieldName.TipoPercepcion_Deduccion) = percepcion.TipoPercepcion
                        drNominaHeader(FieldName.Concepto) = percepcion.Concepto
                        drNominaHeader(FieldName.Clave) = percepcion.Clave
                        drNominaHeader(FieldName.ImporteExento) = percepcion.ImporteExento
                        drNominaHeader(FieldName.ImporteGravado) = percepcion.ImporteGravado
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If

                If Not NominaEntity.HorasExtraEntity Is Nothing AndAlso NominaEntity.HorasExtraEntity.Count > 0 Then
                    For Each horaextra As CFDLib.Entities.HoraExtraEntity In NominaEntity.HorasExtraEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo2_2(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "H"
                        drNominaHeader(FieldName.DiasHorasExtra) = horaextra.Dias
                        drNominaHeader(FieldName.HorasExtra) = horaextra.HorasExtra
                        drNominaHeader(FieldName.ImportePagadoHorasExtra) = horaextra.ImportePagado
                        drNominaHeader(FieldName.TipoHorasExtra) = horaextra.TipoHoras
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If

                If Not NominaEntity.IncapacidadEntity Is Nothing AndAlso NominaEntity.IncapacidadEntity.Count > 0 Then
                    For Each incapacidad As CFDLib.Entities.IncapacidadEntity In NominaEntity.IncapacidadEntity
                        drNominaHeader = dsNomina.HeaderTable.NewRow
                        drNominaHeader = FillRowInfo2_2(Comprobante, NominaEntity, dsNomina.HeaderTable.NewRow, UUID)
                        drNominaHeader(FieldName.TipoMovimiento) = "I"
                        drNominaHeader(FieldName.DescuentoIncapacidad) = incapacidad.Descuento
                        drNominaHeader(FieldName.DiasIncapacidad) = incapacidad.DiasIncapacidad
                        drNominaHeader(FieldName.TipoIncapacidad) = incapacidad.TipoIncapacidad
                        drNominaHeader(FieldName.Procesado) = 1
                        dsNomina.HeaderTable.Rows.Add(drNominaHeader)
                    Next
                End If


                ' As in the 3.2 builder, an entity with no movements returns Nothing here instead
                ' of an empty dataset.
                If Not dsNomina Is Nothing AndAlso dsNomina.HeaderTable.Rows.Count > 0 Then
                    Return dsNomina
                End If


            Catch ex As Exception
                ' Errors are rewrapped exactly as in the other builders, keeping only the message.
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
#End Region

    End Class

End Namespace
