' Writes and reads nationality types in a book. getTiposNacionalidad builds a list by loading the
' header table rows and mapping each one through GetTipoNacionalidad, and verifyDefaultRegisters
' checks that list for two default values and calls Insert for each one that is missing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_TipoNacionalidad_DAL

#Region "Properties"
        ''' <summary>
        ''' Book name passed to both InsertinBook and GetHeaderTableName, so reads and writes use
        ''' the same book.
        ''' </summary>
        Public Const BookName As String = "Retencion_Nacionalidad"
        Public Property ConnectionString As String
#End Region

#Region "Constructors"
        Public Sub New()
            ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso
                                 Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString),
                                 [GLOBAL].CONFIG.SystemConnectionString,
                                "")
        End Sub
#End Region

#Region "Transactions"
        ''' <summary>
        ''' Sends one text field, TipoNacion, filled from Nacionalidad, to InsertinBook with this
        ''' instance's connection string, and returns that call's integer result unchanged.
        ''' </summary>
        Public Function Insert(ByVal TipoInfo As CLS_TipoNacionalidad_Info) As Integer
            Dim result As Integer

            Try
                Dim Values As New List(Of CLS_FieldValues)
                Values.Add(New CLS_FieldValues("TipoNacion", TipoInfo.Nacionalidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))

                result = InsertinBook(BookName, Values, Nothing, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try

            Return result
        End Function

#End Region

#Region "Queries"
        ''' <summary>
        ''' Obtiene los tipos de nacionalidad de la base de datos
        ''' </summary>
        ''' <returns>Tabla con los tipos de nacionalidad</returns>
        Public Function getTiposNacionalidadTable()
            ' CLS_MAESTRA is used only to resolve the header table name for BookName.
            Try
                Dim oBook As New CLS_MAESTRA
                oBook.ConnectionString = Me.ConnectionString

                ' The num_doc>0 filter keeps only rows with a positive num_doc. Every column is
                ' returned, though GetTipoNacionalidad reads only TipoNacion.
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)",
                                                            oBook.GetHeaderTableName(BookName)),
                                                        Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Obtiene un solo registro de tipo de nacionalidad con la informacion recibida
        ''' </summary>
        ''' <param name="Row">Información sobre el tipo de nacionalidad</param>
        ''' <returns>Información completa dentro del Objeto tipo de nacionalidad</returns>
        Public Function GetTipoNacionalidad(ByVal Row As DataRow) As CLS_TipoNacionalidad_Info
            Try
                Dim TipoNacionalidadInfo As New CLS_TipoNacionalidad_Info
                With TipoNacionalidadInfo
                    ' A DBNull value leaves Nacionalidad at the info object's default instead of
                    ' failing the cast.
                    If Not IsDBNull(Row("TipoNacion")) Then .Nacionalidad = CType(Row("TipoNacion"), String)

                End With
                Return TipoNacionalidadInfo
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Returns an empty list, not Nothing, when the table is Nothing or has no rows. Otherwise
        ''' it holds one entry per row, in table order.
        ''' </summary>
        Public Function getTiposNacionalidad() As List(Of CLS_TipoNacionalidad_Info)
            Try
                Dim TipoNacionalidadInfoList As New List(Of CLS_TipoNacionalidad_Info)

                Dim DTTipoNacionalidad As DataTable = getTiposNacionalidadTable()
                If DTTipoNacionalidad IsNot Nothing AndAlso DTTipoNacionalidad.Rows.Count > 0 Then
                    For Each TipoNacionRow As DataRow In DTTipoNacionalidad.Rows
                        Dim TipoNacionInfo As CLS_TipoNacionalidad_Info = GetTipoNacionalidad(TipoNacionRow)

                        TipoNacionalidadInfoList.Add(TipoNacionInfo)
                    Next
                End If

                Return TipoNacionalidadInfoList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Sub verifyDefaultRegisters()
            Try
                ' A new instance reads the global connection string again, so a ConnectionString
                ' set on this instance is not used by the checks or inserts.
                Dim TipoNacionDAO As New CLS_TipoNacionalidad_DAL
                ' The list is read once, so both checks below see the state from before either
                ' insert.
                Dim TipoNacionInfoList As List(Of CLS_TipoNacionalidad_Info) = TipoNacionDAO.getTiposNacionalidad()
                Dim ToSearch As New CLS_TipoNacionalidad_Info
                ToSearch.Nacionalidad = "Nacional"

                ' Find passes each item to ToSearch.FindBy and yields Nothing when no item
                ' matches, which is the only case that inserts.
                If TipoNacionInfoList.Find(AddressOf ToSearch.FindBy) Is Nothing Then TipoNacionDAO.Insert(ToSearch)

                'Buscamos la infirmación
                ToSearch = New CLS_TipoNacionalidad_Info
                ToSearch.Nacionalidad = "Extranjero"

                ' Example: if the book holds only Nacional and FindBy matches it, the first check
                ' skips, and this check inserts Extranjero.
                If TipoNacionInfoList.Find(AddressOf ToSearch.FindBy) Is Nothing Then TipoNacionDAO.Insert(ToSearch)
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

#End Region

    End Class
End Namespace
