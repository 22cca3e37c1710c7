' Records one consumed folio. It holds the consumption date and user name, the license and
' ProjectId it was charged to, the SatelliteName and SatelliteVersion that performed the
' operation, the OperationType and OperationInfo, the PacCode, the RFC and RazonSocial, the
' document's UUID and GUID, and an integer ProcessStatus. The class only stores these values
' through read/write properties and applies no validation. The nested FieldName class lists the
' column name for each property, so data-access code can map rows to and from this object by name.
Namespace EntityObjects

    Public Class CLS_FoliosConsumidos_Info

#Region "Private members"

        Private _Id As Integer
        ''' <summary>
        ''' Date is a value type, so an unset FechaConsumo reads as the Date default (midnight, 1
        ''' January of year 1) rather than Nothing. Code that needs to tell "not set" apart must
        ''' compare against that default.
        ''' </summary>
        Private _FechaConsumo As Date
        Private _NombreUsuario As String
        Private _License As String
        ''' <summary>
        ''' ProjectId is a Double while Id is an Integer, so the project identifier is carried as a
        ''' floating-point number when it is read or written.
        ''' </summary>
        Private _ProjectId As Double
        Private _SatelliteName As String
        Private _SatelliteVersion As String
        Private _OperationType As String
        Private _OperationInfo As String
        Private _PacCode As String
        Private _RFC As String
        Private _RazonSocial As String
        Private _UUID As String
        Private _GUID As String
        ''' <summary>
        ''' Starts at 0 when nobody assigns it. No status values are defined in this class.
        ''' </summary>
        Private _ProcessStatus As Integer

#End Region

#Region "Public properties"

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property FechaConsumo() As Date
            Get
                Return _FechaConsumo
            End Get
            Set(ByVal Value As Date)
                _FechaConsumo = Value
            End Set
        End Property

        Public Property NombreUsuario() As String
            Get
                Return _NombreUsuario
            End Get
            Set(ByVal Value As String)
                _NombreUsuario = Value
            End Set
        End Property


        Public Property License() As String
            Get
                Return _License
            End Get
            Set(ByVal Value As String)
                _License = Value
            End Set
        End Property

        Public Property ProjectId() As Double
            Get
                Return _ProjectId
            End Get
            Set(ByVal Value As Double)
                _ProjectId = Value
            End Set
        End Property

        Public Property SatelliteName() As String
            Get
                Return _SatelliteName
            End Get
            Set(ByVal Value As String)
                _SatelliteName = Value
            End Set
        End Property

        Public Property SatelliteVersion() As String
            Get
                Return _SatelliteVersion
            End Get
            Set(ByVal Value As String)
                _SatelliteVersion = Value
            End Set
        End Property

        Public Property OperationType() As String
            Get
                Return _OperationType
            End Get
            Set(ByVal Value As String)
                _OperationType = Value
            End Set
        End Property

        Public Property OperationInfo() As String
            Get
                Return _OperationInfo
            End Get
            Set(ByVal Value As String)
                _OperationInfo = Value
            End Set
        End Property

        Public Property PacCode() As String
            Get
                Return _PacCode
            End Get
            Set(ByVal Value As String)
                _PacCode = Value
            End Set
        End Property

        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal Value As String)
                _RFC = Value
            End Set
        End Property

        Public Property RazonSocial() As String
            Get
                Return _RazonSocial
            End Get
            Set(ByVal Value As String)
                _RazonSocial = Value
            End Set
        End Property

        Public Property UUID() As String
            Get
                Return _UUID
            End Get
            Set(ByVal Value As String)
                _UUID = Value
            End Set
        End Property

        Public Property GUID() As String
            Get
                ' Me._GUID and _GUID name the same field, so the Me prefix has no effect.
                Return Me._GUID
            End Get
            Set(ByVal value As String)
                Me._GUID = value
            End Set
        End Property

        Public Property ProcessStatus() As Integer
            Get
                Return _ProcessStatus
            End Get
            Set(ByVal Value As Integer)
                _ProcessStatus = Value
            End Set
        End Property


#End Region

#Region "Public properties"

        Class FieldName

            ''' <summary>
            ''' Every constant here equals its property name except Id, which maps to the NUM_DOC
            ''' column.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const FechaConsumo As String = "FechaConsumo"
            Public Const NombreUsuario As String = "NombreUsuario"
            Public Const License As String = "License"
            Public Const ProjectId As String = "ProjectId"
            Public Const SatelliteName As String = "SatelliteName"
            Public Const SatelliteVersion As String = "SatelliteVersion"
            Public Const OperationType As String = "OperationType"
            Public Const OperationInfo As String = "OperationInfo"
            Public Const PacCode As String = "PacCode"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const UUID As String = "UUID"
            Public Const GUID As String = "GUID"
            Public Const ProcessStatus As String = "ProcessStatus"

        End Class

#End Region

    End Class

End Namespace
