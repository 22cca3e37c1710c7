' Column names for header rows are in FieldName, and those for detail rows are in the nested
' FieldName.Details, so a reader builds the header from one set of names and each detailsInfo from
' the other. Nothing here computes totals or checks the counters against details; callers set
' every value and create the list.
Namespace Entities.Zalrevik.Multiempresa
    ''' <summary>
    ''' Log of one multi-company run: a header with dates, RFC and counters, plus one detailsInfo
    ''' per document in details. It lives in Zalrevik.Multiempresa, not Zalrevik.
    ''' </summary>
    Public Class CLS_BitacoraMultiempresa_Info
        ''' <summary>
        ''' Id is 0 until a caller assigns the stored key; its column is NUM_DOC.
        ''' </summary>
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        ''' <summary>
        ''' Each DateTime defaults to DateTime.MinValue, so a header saved or shown before its dates
        ''' are filled carries that value.
        ''' </summary>
        Private _FechaEjecucion As DateTime
        Public Property FechaEjecucion() As DateTime
            Get
                Return _FechaEjecucion
            End Get
            Set(ByVal value As DateTime)
                _FechaEjecucion = value
            End Set
        End Property
        Private _FechaTerminacion As DateTime
        Public Property FechaTerminacion() As DateTime
            Get
                Return _FechaTerminacion
            End Get
            Set(ByVal value As DateTime)
                _FechaTerminacion = value
            End Set
        End Property
        ''' <summary>
        ''' FechaInicio and FechaFin are independent fields; nothing here checks that the start
        ''' comes before the end.
        ''' </summary>
        Private _FechaInicio As DateTime
        Public Property FechaInicio() As DateTime
            Get
                Return _FechaInicio
            End Get
            Set(ByVal value As DateTime)
                _FechaInicio = value
            End Set
        End Property

        Private _FechaFin As DateTime
        Public Property FechaFin() As DateTime
            Get
                Return _FechaFin
            End Get
            Set(ByVal value As DateTime)
                _FechaFin = value
            End Set
        End Property

        ''' <summary>
        ''' RFC belongs to the header, while each detail has its own RFCEmpresa, and nothing ties
        ''' the two together.
        ''' </summary>
        Private _RFC As String
        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal value As String)
                _RFC = value
            End Set
        End Property

        ''' <summary>
        ''' The three counters start at 0 and are not derived from details, so only the caller keeps
        ''' NumBuscados, NumError, NumImportados and details.Count consistent.
        ''' </summary>
        Private _NumBuscados As Integer
        Public Property NumBuscados() As Integer
            Get
                Return _NumBuscados
            End Get
            Set(ByVal value As Integer)
                _NumBuscados = value
            End Set
        End Property

        Private _NumError As Integer
        Public Property NumError() As Integer
            Get
                Return _NumError
            End Get
            Set(ByVal value As Integer)
                _NumError = value
            End Set
        End Property
        Private _NumImportados As Integer
        Public Property NumImportados() As Integer
            Get
                Return _NumImportados
            End Get
            Set(ByVal value As Integer)
                _NumImportados = value
            End Set
        End Property


        ''' <summary>
        ''' details is a public field, not a property, and starts as Nothing; a caller must assign a
        ''' new List before adding entries, or Add throws a NullReferenceException.
        ''' </summary>
        Public details As List(Of detailsInfo)
        ''' <summary>
        ''' FieldName has no entry for details because the list is not a column; its rows use the
        ''' names in FieldName.Details.
        ''' </summary>
        Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const RFC As String = "RFC"
            Public Const NumBuscados As String = "NumBuscados"
            Public Const NumError As String = "NumError"
            Public Const NumImportados As String = "NumImportados"
            ''' <summary>
            ''' Detail rows use NUM_DOC for their key, the same name as the header's, so a mapper
            ''' must know which level a row belongs to before choosing constants.
            ''' </summary>
            Class Details
                Public Const Id As String = "NUM_DOC"
                Public Const UUID As String = "UUID"
                Public Const FechaCreacion As String = "FechaCreacion"
                Public Const RealizadoPor As String = "RealizadoPor"
                Public Const Archivo As String = "Archivo"
                Public Const RFCEmpresa As String = "RFCEmpresa"
                Public Const Status As String = "Status"
                Public Const Mensaje As String = "Mensaje"
            End Class
        End Class

        ''' <summary>
        ''' detailsInfo has no FieldName of its own; FieldName.Details supplies one constant for
        ''' each of its eight properties.
        ''' </summary>
        Public Class detailsInfo
            Private _Id As Integer
            Public Property Id() As Integer
                Get
                    Return _Id
                End Get
                Set(ByVal value As Integer)
                    _Id = value
                End Set
            End Property
            ''' <summary>
            ''' UUID is kept as a plain string, with no format check.
            ''' </summary>
            Private _UUID As String
            Public Property UUID() As String
                Get
                    Return _UUID
                End Get
                Set(ByVal value As String)
                    _UUID = value
                End Set
            End Property
            Private _FechaCreacion As DateTime
            Public Property FechaCreacion() As DateTime
                Get
                    Return _FechaCreacion
                End Get
                Set(ByVal value As DateTime)
                    _FechaCreacion = value
                End Set
            End Property

            ''' <summary>
            ''' Compared with CLS_BitacoraImportacion_Info, a detail adds UUID and RealizadoPor and
            ''' drops the run dates, which sit on the header instead.
            ''' </summary>
            Private _RealizadoPor As String
            Public Property RealizadoPor() As String
                Get
                    Return _RealizadoPor
                End Get
                Set(ByVal value As String)
                    _RealizadoPor = value
                End Set
            End Property
            Private _Archivo As String
            Public Property Archivo() As String
                Get
                    Return _Archivo
                End Get
                Set(ByVal value As String)
                    _Archivo = value
                End Set
            End Property
            Private _RFCEmpresa As String
            Public Property RFCEmpresa() As String
                Get
                    Return _RFCEmpresa
                End Get
                Set(ByVal value As String)
                    _RFCEmpresa = value
                End Set
            End Property
            ''' <summary>
            ''' Status and Mensaje are free text; no set of allowed values is enforced here.
            ''' </summary>
            Private _Status As String
            Public Property Status() As String
                Get
                    Return _Status
                End Get
                Set(ByVal value As String)
                    _Status = value
                End Set
            End Property
            Private _Mensaje As String
            Public Property Mensaje() As String
                Get
                    Return _Mensaje
                End Get
                Set(ByVal value As String)
                    _Mensaje = value
                End Set
            End Property
        End Class
    End Class
End Namespace
