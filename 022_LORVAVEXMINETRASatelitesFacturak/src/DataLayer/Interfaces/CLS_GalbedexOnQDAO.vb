' Loads one configuration record for the GalbedexOnQ interface from the header table of the book
' GalbedexOnQCfg, and attaches the rows of that book's detail table as a list of product keys and
' descriptions. Each method builds a CLS_MAESTRA on this object's ConnectionString and asks it for
' the physical table name at call time, so no table name is kept between calls.
' GalbedexOnQConfiguration fills the header fields first and then calls
' GalbedexOnQConfigurationDetails. GalbedexOnQConfigurationDetailsTable returns the same detail
' rows as a plain DataTable. GetDocumentId and GetClaveMetododePago run their scalar queries on
' SystemConnectionString instead of ConnectionString.
#Region "Imports"

Imports System.Text
Imports LORVAVEX.PROCNASA.Funciones
Imports eFacturaBasic.My.Resources
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Contenedores
Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.PROCNASA.GLOBAL.DATOS
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

#End Region

Namespace DataLayer.Interfaces

#Region "CLS_GalbedexOnQDAO"

    ''' <summary>
    ''' Reads the GalbedexOnQ interface settings from the header and detail tables of the book named
    ''' below.
    ''' </summary>
    Public Class CLS_GalbedexOnQDAO
        Inherits CLS_BaseDataObject

#Region "Declarations"
        ''' <summary>
        ''' Logical book name. The real header and detail table names are looked up from it on every
        ''' call, so changing it changes which tables every method here reads.
        ''' </summary>
        Public Const BookName As String = "GalbedexOnQCfg"

#End Region

#Region "Constructor"
        Public Sub New()

        End Sub
#End Region

#Region "GralConfig"
        ''' <summary>
        ''' This overload fills a new info object. Any column that is DBNull therefore leaves that
        ''' property at the object's default value.
        ''' </summary>
        Public Function GalbedexOnQConfiguration() As CLS_GalbedexOnQInfo
            Return GalbedexOnQConfiguration(New CLS_GalbedexOnQInfo)
        End Function

        ''' <summary>
        ''' Fills the object that is passed in and returns that same instance. When a header row
        ''' exists, a DBNull column leaves the value the object already had, but the two flag
        ''' properties are always set to True or False. The detail list is loaded even when the
        ''' header query finds no row.
        ''' </summary>
        Public Function GalbedexOnQConfiguration(ByVal GalbedexOnQConfigurationInfo As CLS_GalbedexOnQInfo) As CLS_GalbedexOnQInfo
            Dim data As String = ""

            Try
                Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = oMAESTRA.GetHeaderTableName(BookName)

                ' A book that is not registered gives an empty name. The method stops here instead
                ' of building SQL with an empty table name.
                If String.IsNullOrEmpty(TableName) Then
                    Throw New Exception("No existe book eFact_GralConfig...")
                End If
                ' Only rows whose num_doc is greater than zero count as saved records. The query
                ' has no ORDER BY, so the database decides which one top 1 returns.
                data = String.Format("select top 1 * from {0} where (num_doc>0);", TableName)

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(data, Me.ConnectionString)
                If dt IsNot Nothing And dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)

                    With GalbedexOnQConfigurationInfo

                        If Not IsDBNull(dr("DirectorioDeEntrada")) Then .DirectorioDeEntrada = dr("DirectorioDeEntrada")
                        If Not IsDBNull(dr("DirectorioDeSalida")) Then .DirectorioDeSalida = dr("DirectorioDeSalida")

                        ' These two percentages are copied without the DBNull check that the other
                        ' columns get.
                        .IVA = dr("IVAPorcentaje")
                        .ISH = dr("ISHPorcentaje")
                        If Not IsDBNull(dr("Serie")) Then .Serie = dr("Serie")
                        ' The flag is True only when the stored value equals 1. Null, 0 or any
                        ' other number, such as 2, gives False. AndAlso keeps the comparison from
                        ' running on DBNull.
                        If Not IsDBNull(dr("PreFactPorUser")) AndAlso dr("PreFactPorUser") = 1 Then
                            .PreFactPorUser = True
                        Else
                            .PreFactPorUser = False
                        End If
                        If Not IsDBNull(dr("TipoInterfaz")) Then .TipoInterfaz = dr("TipoInterfaz")
                        If Not IsDBNull(dr("FacturaMasDeUnaRazon")) AndAlso dr("FacturaMasDeUnaRazon") = 1 Then
                            .FacturaMasDeUnaRazonSocial = True
                        Else
                            .FacturaMasDeUnaRazonSocial = False
                        End If
                        If Not IsDBNull(dr("TipoBusqueda")) Then
                            .TipoBusqueda = dr("TipoBusqueda")
                        End If
                        If Not IsDBNull(dr("RFCPublicoGral")) Then
                            .RFCPublicoGral = dr("RFCPublicoGral")
                        End If
                        If Not IsDBNull(dr("SeriePublicoGral")) Then
                            .SeriePublicoGral = dr("SeriePublicoGral")
                        End If
                        If Not IsDBNull(dr("SerieCXC")) Then
                            .SerieCXC = dr("SerieCXC")
                        End If
                        If Not IsDBNull(dr("SerieBoletos")) Then
                            .SerieBoletos = dr("SerieBoletos")
                        End If
                        If Not IsDBNull(dr("SerieConsumos")) Then
                            .SerieConsumos = dr("SerieConsumos")
                        End If
                        If Not IsDBNull(dr("HoraGeneraFG")) Then
                            .HoraGeneraFG = dr("HoraGeneraFG")
                        End If
                        If Not IsDBNull(dr("CorreoFG")) Then
                            .CorreoFG = dr("CorreoFG")
                        End If

                        ' The four columns ending in TCA are copied as stored. A null column
                        ' leaves the object's earlier value in place.
                        If Not IsDBNull(dr("ServidorTCA")) Then
                            .ServidorTCA = dr("ServidorTCA")
                        End If
                        If Not IsDBNull(dr("UsuarioTCA")) Then
                            .UsuarioTCA = dr("UsuarioTCA")
                        End If
                        If Not IsDBNull(dr("PassTCA")) Then
                            .PassTCA = dr("PassTCA")
                        End If
                        If Not IsDBNull(dr("dbTCA")) Then
                            .dbTCA = dr("dbTCA")
                        End If
                        If Not IsDBNull(dr("AgruparDetalle")) Then
                            .AgruparDetalle = dr("AgruparDetalle")
                        End If
                        If Not IsDBNull(dr("EditarDetalle")) Then
                            .EditarDetalle = dr("EditarDetalle")
                        End If
                        If Not IsDBNull(dr("ImprimirFactura")) Then
                            .ImprimirFactura = dr("ImprimirFactura")
                        End If

                    End With

                End If

                'Carga Detalle
                GalbedexOnQConfigurationInfo.Detalle = GalbedexOnQConfigurationDetails()
                Return GalbedexOnQConfigurationInfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds one CLS_RenvovikOnQDetalleInfo for each detail row whose num_doc is greater than
        ''' zero, copying only ClaveProducto and Descripcion. When nothing matches, the list comes
        ''' back empty, not Nothing.
        ''' </summary>
        Public Function GalbedexOnQConfigurationDetails() As List(Of CLS_RenvovikOnQDetalleInfo)
            Dim data As String = ""
            Dim dt As DataTable

            Try
                Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = oMAESTRA.GetDetailTableName(BookName)
                If String.IsNullOrEmpty(TableName) Then
                    Throw New Exception("No existe book eFact_GralConfig...")
                End If
                data = String.Format("select * from {0} where (num_doc>0);", TableName)

                ' This query runs through the inherited ExecuteDatatable with no parameters, not
                ' through SqlHelper with ConnectionString as the header query does.
                dt = ExecuteDatatable(data, Nothing, Nothing)

                'Instancio nueva lista de Conceptos
                Dim DetailsList As New List(Of CLS_RenvovikOnQDetalleInfo)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim ConceptoDr As DataRow
                    Dim GalbedexOnQConfigurationDetail As CLS_RenvovikOnQDetalleInfo
                    For Each ConceptoDr In dt.Rows

                        GalbedexOnQConfigurationDetail = New CLS_RenvovikOnQDetalleInfo

                        ' Both columns are read without a DBNull check.
                        GalbedexOnQConfigurationDetail.ClaveProducto = ConceptoDr("ClaveProducto")
                        GalbedexOnQConfigurationDetail.Descripcion = ConceptoDr("Descripcion")

                        DetailsList.Add(GalbedexOnQConfigurationDetail)
                    Next
                End If

                Return DetailsList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs the same query as GalbedexOnQConfigurationDetails but returns the rows without
        ''' converting them, for callers that need every column of the detail table.
        ''' </summary>
        Public Function GalbedexOnQConfigurationDetailsTable() As DataTable
            Dim data As String = ""

            Try
                Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = oMAESTRA.GetDetailTableName(BookName)
                If String.IsNullOrEmpty(TableName) Then
                    Throw New Exception("No existe book eFact_GralConfig...")
                End If
                data = String.Format("select * from {0} where (num_doc>0);", TableName)

                Return ExecuteDatatable(data, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "GetDocumentId"
        ''' <summary>
        ''' Returns the num_doc of one saved header row, or 0 when no such row exists. The if exists
        ''' / else batch lets a single scalar call cover both cases. For example, if the only saved
        ''' row has num_doc 7, the result is 7; an empty table gives 0.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = oMAESTRA.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(TableName) Then
                    Dim SQLBuilder As New StringBuilder

                    SQLBuilder.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", TableName))
                    SQLBuilder.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName))
                    SQLBuilder.AppendLine("else")
                    SQLBuilder.AppendLine("select 0;")

                    ' The batch runs on SystemConnectionString, while the table name above was
                    ' looked up through ConnectionString.
                    Return SqlHelper.ExecuteScalar(SQLBuilder.ToString(), SystemConnectionString)
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                ' Any failure, including a missing header table, is written to the console and
                ' thrown again as a new exception whose message starts with the class and method
                ' name.
                Dim StrMensaje As String = String.Format("CLS_GalbedexOnQDAO.GetDocumentId: {0}", ex.Message)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Function
        ''' <summary>
        ''' Turns a payment method description into the Clave stored in eMetodoDePago by matching it
        ''' against DescripcionDet in eMetodoDePagoDet. Each single quote in the description is
        ''' doubled, so a quote inside the text stays part of the string literal.
        ''' </summary>
        Public Function GetClaveMetododePago(ByVal DescMetodoPago As String) As String
            Dim StrSQL As String = ""
            Try
                StrSQL = String.Format("SELECT eMetodoDePago.Clave AS ClaveSAT FROM eMetodoDePago INNER JOIN eMetodoDePagoDet ON eMetodoDePago.CVE_ENC = eMetodoDePagoDet.CVE_ENC Where eMetodoDePagoDet.DescripcionDet = '{0}'", Replace(DescMetodoPago, "'", "''"))
                Dim ClaveSat As String = ""
                ClaveSat = SqlHelper.ExecuteScalar(StrSQL, SystemConnectionString)
                Return ClaveSat
            Catch ex As Exception
                Dim StrMensaje As String = String.Format("CLS_GalbedexOnQDAO.GetDocumentId: {0}-{1}", ex.Message, StrSQL)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Function
#End Region

    End Class

#End Region


End Namespace
