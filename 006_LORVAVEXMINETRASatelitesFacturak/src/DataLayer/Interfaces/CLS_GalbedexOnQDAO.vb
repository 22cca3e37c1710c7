' Loads the GalbedexOnQCfg configuration book. The first header row with num_doc above zero is
' mapped onto a CLS_GalbedexOnQInfo, and every detail row with num_doc above zero is mapped into a
' list attached to it as Detalle. The book's table names are not hard-coded: each book method
' first asks CLS_MAESTRA for the header or detail table name and throws when it gets an empty
' name. GetDocumentId and GetClaveMetododePago run scalar queries against
' CONFIG.SystemConnectionString. The header and detail reads resolve their table names through the
' instance's ConnectionString.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.MINETRA.Constants
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL


Namespace DataLayer.Interfaces
''' <summary>
''' Reads the settings header and product detail of the GalbedexOnQCfg book. Only records with
''' num_doc &gt; 0 are read.
''' </summary>
Public Class CLS_GalbedexOnQDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name that CLS_MAESTRA resolves to concrete header and detail table names for every
    ''' method in this class.
    ''' </summary>
    Public Const BookName As String = "GalbedexOnQCfg"

    ''' <summary>
    ''' Convenience overload that fills and returns a fresh info object.
    ''' </summary>
    Public Function GalbedexOnQConfiguration() As CLS_GalbedexOnQInfo
        Return GalbedexOnQConfiguration(New CLS_GalbedexOnQInfo)
    End Function
    ''' <summary>
    ''' Fills the caller's object in place and returns that same instance, so the caller can pre-set
    ''' values that a NULL column will leave untouched.
    ''' </summary>
    Public Function GalbedexOnQConfiguration(ByVal GalbedexOnQConfigurationInfo As CLS_GalbedexOnQInfo) As CLS_GalbedexOnQInfo
        Try

            ' The table name is built into the SQL text below, so it must come from this lookup
            ' and not from outside input.
            Dim tabla As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(tabla) Then
                Throw New Exception("No existe book eFact_GralConfig...")
            End If
            ' Buscar el primer Registro...
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where (num_doc>0);", tabla), Me.ConnectionString)
            ' When no header row qualifies, no header field is assigned, but Detalle is still
            ' loaded below.
            If dt IsNot Nothing And dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)

                With GalbedexOnQConfigurationInfo
                    If Not IsDBNull(row.Item("DirectorioDeEntrada")) Then
                        .DirectorioDeEntrada = CStr(row.Item("DirectorioDeEntrada"))
                    End If
                    If Not IsDBNull(row.Item("DirectorioDeSalida")) Then
                        .DirectorioDeSalida = CStr(row.Item("DirectorioDeSalida"))
                    End If
                    ' These two percentages are read without a null check, so the row is expected
                    ' to carry both of them.
                    .IVA = CDbl(row.Item("IVAPorcentaje"))
                    .ISH = CDbl(row.Item("ISHPorcentaje"))
                    If Not IsDBNull(row.Item("Serie")) Then
                        .Serie = CStr(row.Item("Serie"))
                    End If
                    ' The value is compared late-bound against 1. A NULL or any value other than 1
                    ' yields False, so this flag is always assigned, unlike the optional string
                    ' fields.
                    If Not IsDBNull(row.Item("PreFactPorUser")) AndAlso row.Item("PreFactPorUser") = 1 Then
                        .PreFactPorUser = True
                    Else
                        .PreFactPorUser = False
                    End If
                    If Not IsDBNull(row.Item("TipoInterfaz")) Then
                        .TipoInterfaz = CInt(row.Item("TipoInterfaz"))
                    End If
                    If Not IsDBNull(row.Item("FacturaMasDeUnaRazon")) AndAlso row.Item("FacturaMasDeUnaRazon") = 1 Then
                        .FacturaMasDeUnaRazonSocial = True
                    Else
                        .FacturaMasDeUnaRazonSocial = False
                    End If
                    If Not IsDBNull(row.Item("TipoBusqueda")) Then
                        .TipoBusqueda = CInt(row.Item("TipoBusqueda"))
                    End If
                    If Not IsDBNull(row.Item("RFCPublicoGral")) Then
                        .RFCPublicoGral = CStr(row.Item("RFCPublicoGral"))
                    End If
                    If Not IsDBNull(row.Item("SeriePublicoGral")) Then
                        .SeriePublicoGral = CStr(row.Item("SeriePublicoGral"))
                    End If
                    If Not IsDBNull(row.Item("SerieCXC")) Then
                        .SerieCXC = CStr(row.Item("SerieCXC"))
                    End If
                    If Not IsDBNull(row.Item("SerieBoletos")) Then
                        .SerieBoletos = CStr(row.Item("SerieBoletos"))
                    End If
                    If Not IsDBNull(row.Item("SerieConsumos")) Then
                        .SerieConsumos = CStr(row.Item("SerieConsumos"))
                    End If
                    If Not IsDBNull(row.Item("HoraGeneraFG")) Then
                        ' HoraGeneraFG is stored as a full date value, even if only the time is
                        ' used.
                        .HoraGeneraFG = CDate(row.Item("HoraGeneraFG"))
                    End If
                    If Not IsDBNull(row.Item("CorreoFG")) Then
                        .CorreoFG = CStr(row.Item("CorreoFG"))
                    End If
                    If Not IsDBNull(row.Item("ServidorTCA")) Then
                        .ServidorTCA = CStr(row.Item("ServidorTCA"))
                    End If
                    If Not IsDBNull(row.Item("UsuarioTCA")) Then
                        .UsuarioTCA = CStr(row.Item("UsuarioTCA"))
                    End If
                    If Not IsDBNull(row.Item("PassTCA")) Then
                        .PassTCA = CStr(row.Item("PassTCA"))
                    End If
                    If Not IsDBNull(row.Item("dbTCA")) Then
                        .dbTCA = CStr(row.Item("dbTCA"))
                    End If
                    If Not IsDBNull(row.Item("AgruparDetalle")) Then
                        .AgruparDetalle = CInt(row.Item("AgruparDetalle"))
                    End If
                    If Not IsDBNull(row.Item("EditarDetalle")) Then
                        .EditarDetalle = CInt(row.Item("EditarDetalle"))
                    End If
                    If Not IsDBNull(row.Item("ImprimirFactura")) Then
                        .ImprimirFactura = CInt(row.Item("ImprimirFactura"))
                    End If
                End With
            End If
            ' Runs on both paths, so the returned object always has a non-null detail list. The
            ' list is empty when there are no detail rows.
            GalbedexOnQConfigurationInfo.Detalle = GalbedexOnQConfigurationDetails()
            ' Obtener su detalle...
            Return GalbedexOnQConfigurationInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Maps only ClaveProducto and Descripcion from each detail row, in table order. Neither column
    ''' is null-checked, so a NULL in either makes CStr throw.
    ''' </summary>
    Public Function GalbedexOnQConfigurationDetails() As List(Of CLS_RenvovikOnQDetalleInfo)
        Dim command As String = ""
        Try
            Dim tabla As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetDetailTableName(BookName)
            If String.IsNullOrEmpty(tabla) Then
                Throw New Exception("No existe book eFact_GralConfig...")
            End If
            command = String.Format("select * from {0} where (num_doc>0);", tabla)
            ' Uses the base class's ExecuteDatatable, not SqlHelper with this instance's
            ' connection string as the header read does.
            Dim dt As DataTable = ExecuteDatatable(command, Nothing, Nothing)
            Dim galbedexDetails As New List(Of CLS_RenvovikOnQDetalleInfo)

            ' No rows gives an empty list, never Nothing.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    Dim configRow As New CLS_RenvovikOnQDetalleInfo
                    With row
                        configRow.ClaveProducto = CStr(.Item("ClaveProducto"))
                        configRow.Descripcion = CStr(.Item("Descripcion"))
                    End With
                    galbedexDetails.Add(configRow)
                Next
            End If
            Return galbedexDetails
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Runs the same query as GalbedexOnQConfigurationDetails, but returns the raw table with every
    ''' column instead of mapped objects.
    ''' </summary>
    Public Function GalbedexOnQConfigurationDetailsTable() As DataTable
        Dim command As String = ""
        Try
            Dim tabla As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetDetailTableName(BookName)
            If String.IsNullOrEmpty(tabla) Then
                Throw New Exception("No existe book eFact_GralConfig...")
            End If
            command = String.Format("select * from {0} where (num_doc>0);", tabla)
            Dim detalle As DataTable = ExecuteDatatable(command, Nothing, Nothing)
            Return detalle
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the num_doc of the first header row whose num_doc is positive, or 0 when the table
    ''' has no such row. The T-SQL "if exists ... else select 0" keeps the scalar from ever being
    ''' empty.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(tableName) Then
                Dim command As New StringBuilder
                command.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", tableName))
                command.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", tableName))
                command.AppendLine("else")
                command.AppendLine("select 0;")
                Return CInt(SqlHelper.ExecuteScalar(command.ToString, CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If


        Catch ex As Exception
            Dim MessageError As String = String.Format("CLS_GalbedexOnQDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        End Try
    End Function
    ''' <summary>
    ''' Looks up the SAT key of a payment method by matching its detail description exactly.
    ''' </summary>
    Public Function GetClaveMetododePago(ByVal DescMetodoPago As String) As String
        Dim Command As String = ""
        Try

            ' Nothing is treated as an empty string, and single quotes are doubled so the value
            ' stays inside the literal. For example, O'Brien becomes O''Brien.
            Command = String.Format("SELECT eMetodoDePago.Clave AS ClaveSAT FROM eMetodoDePago INNER JOIN eMetodoDePagoDet " & _
                                    "ON eMetodoDePago.CVE_ENC = eMetodoDePagoDet.CVE_ENC Where eMetodoDePagoDet.DescripcionDet = '{0}'", If(DescMetodoPago, "").Replace("'", "''"))

            Return CStr(SqlHelper.ExecuteScalar(Command, CONFIG.SystemConnectionString))

        Catch ex As Exception
            Dim MessageError As String = String.Format("CLS_GalbedexOnQDAO.GetDocumentId: {0}-{1}", ex.Message, Command)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        End Try
    End Function

End Class
End Namespace
