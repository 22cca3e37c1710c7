' Carries one import-log record: when a run executed and finished, the date range it covered, a
' creation date, the file, the company's RFC, a status and a message. FieldName gives the column
' name that matches each property, and the key's column is NUM_DOC.
Namespace Entities.Zalrevik
    Public Class CLS_BitacoraImportacion_Info
        ''' <summary>
        ''' Id stays 0 until CLS_gBitacoraImportacion_Base.Crear writes the generated key back into
        ''' it, and Guardar then uses it to find the row.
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
        ''' Each DateTime here defaults to DateTime.MinValue, which lies outside the SQL datetime
        ''' range, so a date sent to the database unset is rejected; set every date before Crear
        ''' runs.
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
        ''' <summary>
        ''' FechaTerminacion is the only date that Guardar rewrites, so it can be filled in after
        ''' the insert; the other dates are fixed once Crear has run.
        ''' </summary>
        Private _FechaTerminacion As DateTime
        Public Property FechaTerminacion() As DateTime
            Get
                Return _FechaTerminacion
            End Get
            Set(ByVal value As DateTime)
                _FechaTerminacion = value
            End Set
        End Property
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
        ''' Strings start as Nothing, and a parameter built from Nothing is reported by SQL Server
        ''' as not supplied, so Archivo, RFCEmpresa, Status and Mensaje all need a value before they
        ''' are saved.
        ''' </summary>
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

        Class FieldName
            ''' <summary>
            ''' The key maps to the column NUM_DOC, not to a column named Id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const FechaCreacion As String = "FechaCreacion"
            Public Const Archivo As String = "Archivo"
            Public Const RFCEmpresa As String = "RFCEmpresa"
            Public Const Status As String = "Status"
            Public Const Mensaje As String = "Mensaje"
        End Class
    End Class
End Namespace
