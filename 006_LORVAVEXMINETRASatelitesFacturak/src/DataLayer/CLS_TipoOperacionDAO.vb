' Maintains the eFact_TipoOperacion book of operation types, each made of a TypeDescription and a
' numeric CFDType. Insert and Update write through the inherited InsertinBook and UpdateinBook
' helpers. The readers find the header table through CLS_MAESTRA, keep rows with num_doc > 0, and
' turn each row into a CLS_TipoOperacionInfo through GetTipoOperacion. CheckFields prepares the
' schema: it adds missing columns to the header table, registers both fields in the book template,
' and then calls VerifyDefaultCFDTypes to seed eight default types that are not yet present.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer
Public Class CLS_TipoOperacionDAO
  Inherits CLS_BaseDataObject

  Public Const m_BookNamePrefix As String = "eFact_TipoOperacion"
  Public Const BindingName As String = "Binding-" & m_BookNamePrefix

  ''' <summary>
  ''' Returns the same prefix as m_BookNamePrefix, so both names point to the same book.
  ''' </summary>
  Public Shared ReadOnly Property BookName As String
    Get
      Return m_BookNamePrefix
    End Get
  End Property

  Public Sub New()

  End Sub

#Region "CRUD"

  ''' <summary>
  ''' CFDType is passed as text but tagged FieldType.Numero; the result is whatever InsertinBook
  ''' returns.
  ''' </summary>
  Public Function Insert(ByVal TipoInfo As CLS_TipoOperacionInfo) As Integer
    Try
      Dim Valores As New List(Of CLS_FieldValues)
      Valores.Add(New CLS_FieldValues("TypeDescription", TipoInfo.TypeDescription, FieldType.Texto))
      Valores.Add(New CLS_FieldValues("CfdType", CStr(TipoInfo.CFDType), FieldType.Numero))
      Return InsertinBook(m_BookNamePrefix, Valores, Nothing, ConnectionString)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function Update(ByVal TipoInfo As CLS_TipoOperacionInfo) As Integer
    Try
      Dim Valores As New List(Of CLS_FieldValues)
      Valores.Add(New CLS_FieldValues("TypeDescription", TipoInfo.TypeDescription, FieldType.Texto))
      Valores.Add(New CLS_FieldValues("CfdType", CStr(TipoInfo.CFDType), FieldType.Numero))

      ' The row to change is chosen by TipoInfo.Id.
      Return UpdateinBook(m_BookNamePrefix, Valores, Nothing, TipoInfo.Id, ConnectionString)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

#End Region


  Public Function CheckFields() As Integer
    Try

      Dim dt As DataTable
      Dim CheckFieldsString As String
      Dim schemaTable As String
      Dim instructionWhere As String
      Dim fieldName As String
      Dim fieldDDL As String
      Dim fieldDescription As String
      Dim headerNum As Integer
      Dim dao As New CLS_BaseDataObject

      dt = GetHeaderTableSchema(m_BookNamePrefix)

      ' Finds the CVE_DOC of the active block whose description equals the book prefix. headerNum
      ' is that number and is used to register the template fields.
      instructionWhere = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", m_BookNamePrefix)

      'Obtener numero del bloque del libro consignado
      headerNum = dao.ExecuteScalar(instructionWhere, Nothing, Nothing)

      CheckFieldsString = ""

      If Not dt Is Nothing AndAlso dt.Columns.Count > 0 Then

        ' When the header table has no columns or the book has no active block, the schema steps
        ' are skipped, but the defaults are still seeded at the end.
        If headerNum > 0 Then
          Dim indice As Integer = 0

          'Nombre
          fieldName = "TypeDescription"
          fieldDDL = "[" & fieldName & "] varchar (50)"
          fieldDescription = "Nombre del tipo de operación."
          If Not dt.Columns.Contains(fieldName) Then
            ' Builds a comma-separated DDL list. If both columns are missing, it becomes
            ' "[TypeDescription] varchar (50), [CFDType] int".
            CheckFieldsString &= IIf(CheckFieldsString.Trim = "", fieldDDL, ", " & fieldDDL)
          End If

          ' Template registration runs whether or not the column already existed. indice gives
          ' TypeDescription position 0 and CFDType position 1.
          CheckFieldinTemplate(indice, FieldType.Texto, fieldName, headerNum, fieldDescription, 50)
          indice += 1

          'CFDType
          fieldName = "CFDType"
          fieldDDL = "[" & fieldName & "] int"
          fieldDescription = "Tipo de CFD que debe generar la operación. 1 para ingreso, 2 para egreso."
          If Not dt.Columns.Contains(fieldName) Then
            CheckFieldsString &= IIf(CheckFieldsString.Trim = "", fieldDDL, ", " & fieldDDL)
          End If

          CheckFieldinTemplate(indice, FieldType.Numero, fieldName, headerNum, fieldDescription, 0)

          If CheckFieldsString.Trim <> "" Then

            Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookNamePrefix)
            ' One ALTER TABLE adds all missing columns at once.
            instructionWhere = String.Format("alter table {0} add {1}", HeaderTable, CheckFieldsString)
            dao.ExecuteNonQuery(instructionWhere, Nothing, Nothing)

          End If


        End If
      End If

      ' Runs on every call after the schema checks, including when they were skipped.
      VerifyDefaultCFDTypes()

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function GetTiposOperacionesTable() As DataTable
    Try
      Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookNamePrefix)
      Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)", HeaderTable), ConnectionString)
      Return dt
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Returns the first row with the given CFDType as an entity, or Nothing when there is none. The
  ''' enum is sent as its integer value.
  ''' </summary>
  Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD) As CLS_TipoOperacionInfo
    Dim dt As DataTable
    Try
      Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookNamePrefix)
      dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and CFDType={1}", HeaderTable, Convert.ToInt32(CFDType)), ConnectionString)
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
  ''' Same lookup inside the caller's transaction, read as a table through the transaction's
  ''' ExecuteDatable.
  ''' </summary>
  Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD, ByVal Transaccion As CLS_SqlCommandWithTransaction) As CLS_TipoOperacionInfo
    Dim dt As DataTable
    Try
      Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookNamePrefix)
      Dim Comando As String

      Comando = String.Format("select * from {0} where (num_doc>0) and CFDType={1}", HeaderTable, Convert.ToInt32(CFDType))

      ' The query goes through the caller's transaction object instead of a separate connection.
      dt = Transaccion.ExecuteDatable(Comando)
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
  ''' Columns that are null leave the matching property at the default of a new
  ''' CLS_TipoOperacionInfo. Any failure is printed to the console and thrown again as a new
  ''' exception whose message starts with the method name.
  ''' </summary>
  Public Function GetTipoOperacion(ByVal Row As DataRow) As CLS_TipoOperacionInfo
    Dim tipoOper As CLS_TipoOperacionInfo
    Dim dtInfo As CLS_TipoOperacionInfo = Nothing

    Try
      tipoOper = New CLS_TipoOperacionInfo
      With tipoOper
        If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = Row.Item("NUM_DOC")
        If Not IsDBNull(Row.Item("TypeDescription")) Then .TypeDescription = Row.Item("TypeDescription")
        ' The value passes through CDbl before it is assigned to CFDType.
        If Not IsDBNull(Row.Item("CFDType")) Then .CFDType = CDbl(Row.Item("CFDType"))

      End With
      dtInfo = tipoOper
    Catch ex As Exception
      Console.WriteLine(String.Format("CLS_TipoOperacionDAO.GetTipoOperacion: {0}", ex.Message))
      Throw New Exception(String.Format("CLS_TipoOperacionDAO.GetTipoOperacion: {0}", ex.Message))
    End Try

    Return dtInfo
  End Function

  ''' <summary>
  ''' Returns an empty list, not Nothing, when the table has no live rows.
  ''' </summary>
  Public Function GetTiposComprobante() As List(Of CLS_TipoOperacionInfo)
    Dim dt As DataTable
    Dim tipoOper As CLS_TipoOperacionInfo
    Dim lista As List(Of CLS_TipoOperacionInfo)

    Try
      lista = New List(Of CLS_TipoOperacionInfo)
      dt = GetTiposOperacionesTable()
      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
        For Each drItem As DataRow In dt.Rows
          tipoOper = GetTipoOperacion(drItem)
          lista.Add(tipoOper)
        Next
      End If
      Return lista
    Catch ex As Exception
      Throw ex
    End Try
  End Function


  ''' <summary>
  ''' Builds the WHERE clause only from fields that differ from those of a freshly constructed
  ''' CLS_TipoOperacionInfo. For example, TypeDescription "PAGO" with the default CFDType adds only
  ''' " and TypeDescription = 'PAGO'". Returns Nothing, not an empty list, when no rows match.
  ''' Results are ordered by num_doc.
  ''' </summary>
  Public Function FindBy(TipoOperacion As CLS_TipoOperacionInfo) As List(Of CLS_TipoOperacionInfo)
    Dim Lista As List(Of CLS_TipoOperacionInfo) = Nothing
    Try
      If Not TipoOperacion Is Nothing Then
        Dim [Default] As New CLS_TipoOperacionInfo
        Dim Where As New Text.StringBuilder("num_doc > 0 ")

        With TipoOperacion
          ' The description is compared trimmed and without regard to case, so the filter is added
          ' only when it really differs from the default.
          If String.Compare(.TypeDescription.Trim, [Default].TypeDescription.Trim, True) <> 0 Then
            ' Single quotes are doubled before the value is embedded in the SQL.
            Where.Append(String.Format(" and {0} = '{1}'", "TypeDescription", .TypeDescription.Replace("'", "''")))
          End If


          If .CFDType <> [Default].CFDType Then
            Where.Append(String.Format(" and {0} = {1}", "CFDType", .CFDType))
          End If


        End With

        Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)

        If Not String.IsNullOrEmpty(HeaderTable) Then
          Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1} order by num_doc", HeaderTable, Where.ToString), ConnectionString)

          If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Dim Operacion As CLS_TipoOperacionInfo
            Lista = New List(Of CLS_TipoOperacionInfo)
            For Each drItem As DataRow In dt.Rows
              Operacion = GetTipoOperacion(drItem)
              Lista.Add(Operacion)
            Next

          End If
          Return Lista
        End If

      Else
        ' A Nothing argument is rejected here and then rewrapped by the Catch below with the
        ' method-name prefix.
        Throw New Exception("No recibí el parámetros necesario para ejecutar esta función.")
      End If

    Catch ex As Exception
      Console.WriteLine(String.Format("CLS_TipoOperacionDAO.FindBy: {0}", ex.Message))
      Throw New Exception(String.Format("CLS_TipoOperacionDAO.FindBy: {0}", ex.Message))
    End Try

  End Function


  ''' <summary>
  ''' Reads the existing types once, then goes through eight default types. Each one is inserted
  ''' only when Lista.Find, using that candidate's FindBy as the predicate, finds no match. The list
  ''' is not re-read after an insert, so the check is made against the state before seeding.
  ''' Failures are printed and rethrown with the method name.
  ''' </summary>
  Public Sub VerifyDefaultCFDTypes()
    Try
      ' A separate DAO instance does both the reading and the inserts.
      Dim TipoOperacionDAO As New CLS_TipoOperacionDAO
      Dim TipoOperacionInfo As CLS_TipoOperacionInfo
      Dim Lista As List(Of CLS_TipoOperacionInfo)
      Lista = TipoOperacionDAO.GetTiposComprobante()

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      ' FACTURA, NOTA DE CARGO, RETENCION and ANTICIPOS all use CFDType 1, so
      ' GetTipoOperacionByTypeCFD(1) returns whichever of those rows comes first.
      TipoOperacionInfo.TypeDescription = "FACTURA"
      TipoOperacionInfo.CFDType = 1
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "NOTA DE CREDITO"
      ' NOTA DE CREDITO is the only default type with CFDType 2.
      TipoOperacionInfo.CFDType = 2
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "NOTA DE CARGO"
      TipoOperacionInfo.CFDType = 1
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "TRASLADO"
      ' TRASLADO, NOMINA and PAGO each get their own CFDType: 3, 4 and 5.
      TipoOperacionInfo.CFDType = 3
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "NOMINA"
      TipoOperacionInfo.CFDType = 4
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "PAGO"
      TipoOperacionInfo.CFDType = 5
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "RETENCION"
      ' RETENCION reuses CFDType 1, so it can be told apart from the other type-1 entries only by
      ' its description.
      TipoOperacionInfo.CFDType = 1
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

      TipoOperacionInfo = New CLS_TipoOperacionInfo
      TipoOperacionInfo.TypeDescription = "ANTICIPOS"
      TipoOperacionInfo.CFDType = 1
      If Lista.Find(AddressOf TipoOperacionInfo.FindBy) Is Nothing Then
        TipoOperacionDAO.Insert(TipoOperacionInfo)
      End If

    Catch ex As Exception
      Console.WriteLine(String.Format("CLS_TipoOperacionDAO.VerifyDefaultCFDTypes(): {0}", ex.Message))
      Throw New Exception(String.Format("CLS_TipoOperacionDAO.VerifyDefaultCFDTypes(): {0}", ex.Message))
    End Try
  End Sub

End Class
End Namespace
