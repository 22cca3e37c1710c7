' Keeps the operation-type book "eFact_TipoOperacion" in step with its expected shape and
' contents, and reads and writes its entries. CheckFields adds any missing columns to the header
' table and registers both fields in the book template. It then always calls
' VerifyDefaultCFDTypes, which inserts any of eight default operation types not yet present.
' Writes go through the base class's InsertinBook and UpdateinBook. Reads build SQL on the header
' table resolved through CLS_MAESTRA, keep only rows with num_doc > 0, and convert each row to a
' CLS_TipoOperacionInfo through GetTipoOperacion.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    Public Class CLS_TipoOperacionDAO
        Inherits CLS_BaseDataObject
#Region "Public Consts"
        Public Const m_BookNamePrefix As String = "eFact_TipoOperacion"
        ''' <summary>
        ''' Evaluates to "Binding-eFact_TipoOperacion".
        ''' </summary>
        Public Const BindingName As String = "Binding-" & m_BookNamePrefix
#End Region
#Region "Public Properties"
        ''' <summary>
        ''' Exposes the same value as m_BookNamePrefix, so the book name and the prefix cannot
        ''' differ.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property
#End Region
#Region "Public Methods"
        ''' <summary>
        ''' Sends TypeDescription as text and CFDType, turned to a string with CStr, as a number to
        ''' the base class's insert. Its Integer result is passed back unchanged.
        ''' </summary>
        Public Function Insert(TipoInfo As CLS_TipoOperacionInfo) As Integer
            Try
                Dim Fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Fields = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TypeDescription", TipoInfo.TypeDescription, ModEnums.FieldType.Texto))
                Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdType", CStr(TipoInfo.CFDType), ModEnums.FieldType.Numero))

                Return InsertinBook(m_BookNamePrefix, Fields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Same field list as Insert, applied to the entry whose id is TipoInfo.Id.
        ''' </summary>
        Public Function Update(TipoInfo As CLS_TipoOperacionInfo) As Integer
            Try
                Dim Fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Fields = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TypeDescription", TipoInfo.TypeDescription, ModEnums.FieldType.Texto))
                Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdType", CStr(TipoInfo.CFDType), ModEnums.FieldType.Numero))

                Return UpdateinBook(m_BookNamePrefix, Fields, Nothing, TipoInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Brings the header table and template up to the two expected fields, then seeds the
        ''' default types.
        ''' </summary>
        Public Function CheckFields() As Integer
            Try
                Dim basic As New CLS_BaseDataObject
                Dim dt As DataTable = GetHeaderTableSchema(m_BookNamePrefix)
                Dim CFinWIP As String
                Dim sSQL As String
                Dim ActualField As Integer
                Dim FieldName As String
                Dim FieldDef As String
                Dim FieldDes As String
                Dim CVE_DOC As Integer
                ' CVE_DOC is the key of the active (estatus 'A') block registered under this book
                ' name. Schema and template work only happens when it is greater than 0.
                sSQL = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", m_BookNamePrefix)

                CVE_DOC = basic.ExecuteScalar(sSQL, Nothing, Nothing)

                CFinWIP = ""

                If Not dt Is Nothing AndAlso dt.Columns.Count > 0 AndAlso CVE_DOC > 0 Then
                    '* Hay que agregar el campo, nuevo
                    ActualField = 0
                    FieldName = "TypeDescription"
                    ' Each missing column adds its definition to CFinWIP, with a ", " separator
                    ' after the first. With both missing, CFinWIP is "[TypeDescription] varchar
                    ' (50), [CFDType] int".
                    FieldDef = String.Format("[{0}] varchar (50)", FieldName)
                    FieldDes = "Nombre del tipo de operación."
                    If Not dt.Columns.Contains(FieldName) Then
                        CFinWIP = CFinWIP & IIf(CFinWIP.Trim = "", FieldDef, ", " & FieldDef)
                    End If
                    ' The template entry is checked whether or not the column existed. Positions 0
                    ' and 1 follow the order in which the fields are processed.
                    CheckFieldinTemplate(ActualField, FieldType.Texto, FieldName, CVE_DOC, FieldDes, 50)
                    ActualField += 1
                    FieldName = "CFDType"
                    FieldDef = String.Format("[{0}] int", FieldName)
                    FieldDes = "Tipo de CFD que debe generar la operación. 1 para ingreso, 2 para egreso."
                    If Not dt.Columns.Contains(FieldName) Then
                        CFinWIP = CFinWIP & IIf(CFinWIP.Trim = "", FieldDef, ", " & FieldDef)
                    End If
                    CheckFieldinTemplate(ActualField, FieldType.Numero, FieldName, CVE_DOC, FieldDes, 0)
                    ' All missing columns are added in a single ALTER TABLE. When none are
                    ' missing, no DDL is sent.
                    If CFinWIP.Trim <> "" Then
                        Dim Basic2 As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        sSQL = String.Format("alter table {0} add {1}", Basic2.GetHeaderTableName(m_BookNamePrefix), CFinWIP)
                        basic.ExecuteNonQuery(sSQL, Nothing, Nothing)
                    End If
                End If
                ' Runs even when the schema step above was skipped.
                VerifyDefaultCFDTypes()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns the raw rows of all live entries. GetTiposComprobante builds its list from this
        ''' table.
        ''' </summary>
        Public Function GetTiposOperacionesTable() As DataTable
            Try
                Dim sSQL As String
                Dim HeaderTable As String

                Dim BussinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTable = BussinessObject.GetHeaderTableName(m_BookNamePrefix)

                sSQL = String.Format("select * from {0} where (num_doc>0)", HeaderTable)
                Return SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Obteniene un tipo de operación según su bandera de Tipo de CFD (Ingreso, egreso, traslado)
        ''' </summary>
        Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD) As CLS_TipoOperacionInfo
            Try
                Dim sSQL As String
                Dim HeaderTable As String

                Dim BussinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTable = BussinessObject.GetHeaderTableName(m_BookNamePrefix)

                ' The enum is sent as its integer value. Several defaults share CFDType 1, so the
                ' row returned is whichever one the query yields first.
                sSQL = String.Format("select * from {0} where (num_doc>0) and CFDType={1}", HeaderTable, Convert.ToInt32(CFDType))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)
                If dt.Rows.Count > 0 Then
                    Return GetTipoOperacion(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Obteniene un tipo de operación según su bandera de Tipo de CFD (Ingreso, egreso, traslado)
        ''' </summary>
        Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD, Transaccion As CLS_SqlCommandWithTransaction) As CLS_TipoOperacionInfo
            ' Same SQL and mapping as the overload above, but the read goes through the caller's
            ' transaction object.
            Try
                Dim sSQL As String
                Dim HeaderTable As String

                Dim BussinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTable = BussinessObject.GetHeaderTableName(m_BookNamePrefix)

                sSQL = String.Format("select * from {0} where (num_doc>0) and CFDType={1}", HeaderTable, Convert.ToInt32(CFDType))
                ' Same lookup, read as a table through the caller's transaction object instead of a
                ' new connection.
                Dim dt As DataTable = Transaccion.ExecuteDatable(sSQL)
                If dt.Rows.Count > 0 Then
                    Return GetTipoOperacion(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' A null column is skipped, so its property keeps the value a new CLS_TipoOperacionInfo
        ''' starts with. CFDType is read with CDbl.
        ''' </summary>
        Public Function GetTipoOperacion(ByVal Row As DataRow) As CLS_TipoOperacionInfo
            Dim RetVal As CLS_TipoOperacionInfo = Nothing
            Try
                Dim TipoInfo As New CLS_TipoOperacionInfo()
                With TipoInfo
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                    If Not IsDBNull(Row("TypeDescription")) Then .TypeDescription = Row("TypeDescription")
                    If Not IsDBNull(Row("CFDType")) Then .CFDType = CDbl(Row("CFDType"))
                End With
                RetVal = TipoInfo
            Catch ex As Exception
                ' The error is rethrown with the method name prefixed to the message and also
                ' written to the console.
                Dim msg As String = String.Format("CLS_TipoOperacionDAO.GetTipoOperacion: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return RetVal
        End Function
        ''' <summary>
        ''' Gives an empty list, never Nothing, when there are no live rows.
        ''' </summary>
        Public Function GetTiposComprobante() As List(Of CLS_TipoOperacionInfo)
            Try
                Dim RetVal As List(Of CLS_TipoOperacionInfo)
                RetVal = New List(Of CLS_TipoOperacionInfo)
                Dim TipoInfo As CLS_TipoOperacionInfo
                Dim dt As DataTable
                dt = GetTiposOperacionesTable()
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        TipoInfo = GetTipoOperacion(Row)
                        RetVal.Add(TipoInfo)
                    Next
                End If
                Return RetVal
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Query by example: a field becomes a filter only when it differs from a freshly
        ''' constructed CLS_TipoOperacionInfo.
        ''' </summary>
        Public Function FindBy(TipoOperacion As CLS_TipoOperacionInfo) As List(Of CLS_TipoOperacionInfo)
            Dim retVal As List(Of CLS_TipoOperacionInfo) = Nothing
            Try
                If Not TipoOperacion Is Nothing Then
                    Dim basic As New CLS_TipoOperacionInfo
                    Dim sWhere As New StringBuilder("num_doc > 0 ")
                    With TipoOperacion
                        ' The description is compared after trimming and ignoring case. With only
                        ' TypeDescription "PAGO" set, the filter reads "num_doc > 0  and
                        ' TypeDescription = 'PAGO'".
                        If String.Compare(.TypeDescription.Trim, basic.TypeDescription.Trim, True) <> 0 Then
                            sWhere.Append(String.Format(" and {0} = '{1}'", "TypeDescription", .TypeDescription.Replace("'", "''")))
                        End If
                        If .CFDType <> basic.CFDType Then
                            sWhere.Append(String.Format(" and {0} = {1}", "CFDType", .CFDType))
                        End If
                    End With
                    Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim HeaderTableName As String = BusinessObject.GetHeaderTableName(BookName)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        Dim sSQL As String = String.Format("select * from {0} where {1} order by num_doc", HeaderTableName, sWhere.ToString)
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                        ' No match, or an empty header table name, leaves retVal as Nothing rather
                        ' than an empty list.
                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim TipoInfo As CLS_TipoOperacionInfo
                            retVal = New List(Of CLS_TipoOperacionInfo)
                            For Each Row As DataRow In dt.Rows
                                TipoInfo = GetTipoOperacion(Row)
                                retVal.Add(TipoInfo)
                            Next
                            Return retVal
                        End If
                    End If
                Else
                    ' A Nothing argument raises this error, which the Catch below rethrows with
                    ' the "CLS_TipoOperacionDAO.FindBy: " prefix.
                    Throw New Exception("No recibí el parámetros necesario para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOperacionDAO.FindBy: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' The existing types are read once, before any insert. Each default is then looked up in
        ''' that snapshot with its own FindBy as the predicate and inserted only when no match is
        ''' found.
        ''' </summary>
        Public Sub VerifyDefaultCFDTypes()
            Try
                Dim BasicDao As New CLS_TipoOperacionDAO
                Dim Lista As List(Of CLS_TipoOperacionInfo) = BasicDao.GetTiposComprobante()
                Dim Tipo As CLS_TipoOperacionInfo
                Dim TestInfo As CLS_TipoOperacionInfo
                ' Eight defaults in total. FACTURA, NOTA DE CARGO, RETENCION and ANTICIPOS use
                ' CFDType 1. NOTA DE CREDITO, TRASLADO, NOMINA and PAGO use 2, 3, 4 and 5.
                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "FACTURA", .CFDType = 1.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "NOTA DE CREDITO", .CFDType = 2.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "NOTA DE CARGO", .CFDType = 1.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "TRASLADO", .CFDType = 3.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "NOMINA", .CFDType = 4.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "PAGO", .CFDType = 5.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "RETENCION", .CFDType = 1.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If

                Tipo = New CLS_TipoOperacionInfo With {.TypeDescription = "ANTICIPOS", .CFDType = 1.0#}
                TestInfo = Lista.Find(AddressOf Tipo.FindBy)
                If TestInfo Is Nothing Then
                    BasicDao.Insert(Tipo)
                End If
            Catch ex As Exception
                ' Any failed insert stops the remaining defaults. The error is rethrown with this
                ' method's name prefixed.
                Dim msg As String = String.Format("CLS_TipoOperacionDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
#End Region
    End Class
End Namespace
