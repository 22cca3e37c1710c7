' Reads rows from a database and turns them into CLS_DescInmuebles objects, and finds the header
' table for the "DescInmNotarios" book. The header table lookup only runs once ConnectionString
' has been set and the global CONFIG object exists. GetEntityObjects maps one DataRow at a time
' and returns Nothing for a row that has no positive document number.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Namespace DataLayer
    Public Class CLS_DescInmueblesDAL
        'Libro asociada a este proyecto
        Public Const m_BookName = "DescInmNotarios"
        Private m_ConnectionString As String
        ''' <summary>
        ''' The name is looked up again on every read, so it stays empty until ConnectionString is
        ''' set.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName() As String
            Get
                Return GetHeaderTableName()
            End Get
        End Property

        ''' <summary>
        ''' Obtiene la cadena de conexion
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' This returns an empty string when CONFIG is missing or the connection string is empty.
        ''' Otherwise it asks CLS_MAESTRA for the table that belongs to m_BookName. The connection
        ''' string is only checked here and is not passed on.
        ''' </summary>
        Private Function GetHeaderTableName() As String
            Dim strReturn As String = String.Empty

            'Validar conexión a la base de datos
            If Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(m_ConnectionString) Then
                Dim objData As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                strReturn = objData.GetHeaderTableName(m_BookName)
            End If
            Return strReturn
        End Function

        ''' <summary>
        ''' Obtiene objetos de la clase CLS_DescInmuebles de un registro de la base de datos
        ''' </summary>
        ''' <returns>Objeto de la clase correspondiente.</returns>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_DescInmuebles
            Try
                GetEntityObjects = Nothing

                'Crear objeto  de la clase a devolver
                Dim ObjDescInmuebles As New CLS_DescInmuebles
                With ObjDescInmuebles
                    ' Each column is copied only when it is not DBNull, so a null column leaves
                    ' its property unchanged. A column name missing from the row raises an error,
                    ' which the Catch wraps.
                    If Not IsDBNull(Row("Calle")) Then .Calle = CType(Row("Calle"), String)
                    If Not IsDBNull(Row("CodigoPostal")) Then .CodigoPostal = CType(Row("CodigoPostal"), String)
                    If Not IsDBNull(Row("Colonia")) Then .Colonia = CType(Row("Colonia"), String)
                    If Not IsDBNull(Row("Estado")) Then .Estado = CType(Row("Estado"), String)
                    ' The document number Num_Doc fills the object's ID.
                    If Not IsDBNull(Row("Num_Doc")) Then .ID = CType(Row("Num_Doc"), Integer)
                    If Not IsDBNull(Row("Localidad")) Then .Localidad = CType(Row("Localidad"), String)
                    If Not IsDBNull(Row("Municipio")) Then .Municipio = CType(Row("Municipio"), String)
                    If Not IsDBNull(Row("NoExterior")) Then .NoExterior = CType(Row("NoExterior"), String)
                    If Not IsDBNull(Row("NoInterior")) Then .NoInterior = CType(Row("NoInterior"), String)
                    If Not IsDBNull(Row("Pais")) Then .Pais = CType(Row("Pais"), String)
                    If Not IsDBNull(Row("Referencia")) Then .Referencia = CType(Row("Referencia"), String)
                    If Not IsDBNull(Row("TipoInmueble")) Then .TipoInmueble = CType(Row("TipoInmueble"), String)

                End With

                ' Only a positive ID produces an object. For example, Num_Doc 15 returns the
                ' filled object, while 0 or -1 returns Nothing.
                If ObjDescInmuebles.ID > 0 Then Return ObjDescInmuebles

                Return Nothing
            Catch ex As Exception
                ' Only the original message is kept, with a prefix added. The original exception
                ' type and stack are lost.
                Throw New Exception("GetEntityObject: " & ex.Message & " ")
            End Try
        End Function

        Public Function Insert(ByVal DescInmuebles As CLS_DescInmuebles) As Integer
            Return 0
        End Function
    End Class
End Namespace
