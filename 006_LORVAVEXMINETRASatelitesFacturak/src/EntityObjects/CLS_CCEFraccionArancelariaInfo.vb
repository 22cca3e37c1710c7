' Holds one tariff-fraction catalog entry as eight string properties over private fields. The
' properties and FieldName have no access keyword, so Visual Basic makes them Public by default.
' Nothing converts or checks the values: dates, units and the IMP and EXP flags all stay in
' whatever text form they are given.
Namespace EntityObjects
Public Class CLS_CCEFraccionArancelariaInfo

    Private _FraccionArancelaria As String
    Private _Descripcion As String
    ''' <summary>
    ''' The validity dates are stored as strings, not DateTime. Comparing or sorting them needs
    ''' parsing first, because text order matches date order only for formats such as
    ''' year-month-day.
    ''' </summary>
    Private _FechaInicioVigencia As String
    Private _FechaFinVigencia As String
    Private _Criterio As String
    Private _UnidadDeMedida As String
    ''' <summary>
    ''' IMP and EXP are free text; no mapping to Boolean or a fixed set of codes is made here.
    ''' </summary>
    Private _IMP As String
    Private _EXP As String

#Region "PROPIEDADES"

    Property FraccionArancelaria() As String
        Get
            Return Me._FraccionArancelaria
        End Get
        Set(ByVal value As String)
            Me._FraccionArancelaria = value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property

    Property FechaInicioVigencia() As String
        Get
            Return Me._FechaInicioVigencia
        End Get
        Set(ByVal value As String)
            Me._FechaInicioVigencia = value
        End Set
    End Property

    Property FechaFinVigencia() As String
        Get
            Return Me._FechaFinVigencia
        End Get
        Set(ByVal value As String)
            Me._FechaFinVigencia = value
        End Set
    End Property

    Property Criterio() As String
        Get
            Return Me._Criterio
        End Get
        Set(ByVal value As String)
            Me._Criterio = value
        End Set
    End Property

    Property UnidadDeMedida() As String
        Get
            Return Me._UnidadDeMedida
        End Get
        Set(ByVal value As String)
            Me._UnidadDeMedida = value
        End Set
    End Property

    Property IMP() As String
        Get
            Return Me._IMP
        End Get
        Set(ByVal value As String)
            Me._IMP = value
        End Set
    End Property

    Property EXP() As String
        Get
            Return Me._EXP
        End Get
        Set(ByVal value As String)
            Me._EXP = value
        End Set
    End Property

#End Region

#Region "CONSTANTES"

    ''' <summary>
    ''' The constants match the property names one for one, including the short IMP and EXP. They
    ''' give name-based access without literal strings scattered through the code.
    ''' </summary>
    Class FieldName
        Public Const FraccionArancelaria As String = "FraccionArancelaria"
        Public Const Descripcion As String = "Descripcion"
        Public Const FechaInicioVigencia As String = "FechaInicioVigencia"
        Public Const FechaFinVigencia As String = "FechaFinVigencia"
        Public Const Criterio As String = "Criterio"
        Public Const UnidadDeMedida As String = "UnidadDeMedida"
        Public Const IMP As String = "IMP"
        Public Const EXP As String = "EXP"
    End Class

#End Region


End Class
End Namespace
