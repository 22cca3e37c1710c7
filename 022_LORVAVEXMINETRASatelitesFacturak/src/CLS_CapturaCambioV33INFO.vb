''' <summary>
''' Carries the data of one captured change: an RFC and name, a contact's name, phone and email, a
''' distributor, a license id and license, a project id, and the date, user and message of the
''' capture. Every property passes straight through to its own field, with no validation. Most
''' strings start as "", but m_IdLicencia, m_Usuario and m_Mensaje have no initializer, so they read
''' as Nothing until assigned. m_Fecha starts at Date's default, midnight on 1 January of year 1, so
''' callers cannot tell an unset date apart from a real one unless they check for that value.
''' </summary>
Public Class CLS_CapturaCambioV33INFO
    Private m_RFC As String = ""
    Private m_Nombre As String = ""
    Private m_NombreContacto As String = ""
    Private m_Telefono As String = ""
    Private m_Correo As String = ""
    Private m_Distribuidor As String = ""
    ''' <summary>
    ''' Unlike the fields around it, this one has no "" initializer, so IdLicencia returns Nothing
    ''' on a new object.
    ''' </summary>
    Private m_IdLicencia As String
    Private m_Licencia As String = ""
    Private m_IdProyecto As String = ""
    ''' <summary>
    ''' Date is a value type, so Fecha is never Nothing; when unset it holds Date.MinValue.
    ''' </summary>
    Private m_Fecha As Date
    ''' <summary>
    ''' Without an initializer, both Usuario and Mensaje return Nothing until a caller sets them.
    ''' </summary>
    Private m_Usuario As String
    Private m_Mensaje As String

    Property RFC() As String
        Get
            Return Me.m_RFC
        End Get
        Set(ByVal Value As String)
            Me.m_RFC = Value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return Me.m_Nombre
        End Get
        Set(ByVal Value As String)
            Me.m_Nombre = Value
        End Set
    End Property
    Property NombreContacto() As String
        Get
            Return Me.m_NombreContacto
        End Get
        Set(ByVal Value As String)
            Me.m_NombreContacto = Value
        End Set
    End Property
    Property Telefono() As String
        Get
            Return Me.m_Telefono
        End Get
        Set(ByVal Value As String)
            Me.m_Telefono = Value
        End Set
    End Property
    Property Correo() As String
        Get
            Return Me.m_Correo
        End Get
        Set(ByVal Value As String)
            Me.m_Correo = Value
        End Set
    End Property
    Property Distribuidor() As String
        Get
            Return Me.m_Distribuidor
        End Get
        Set(ByVal Value As String)
            Me.m_Distribuidor = Value
        End Set
    End Property
    Property IdLicencia() As String
        Get
            Return Me.m_IdLicencia
        End Get
        Set(ByVal Value As String)
            Me.m_IdLicencia = Value
        End Set
    End Property
    Property Licencia() As String
        Get
            Return Me.m_Licencia
        End Get
        Set(ByVal Value As String)
            Me.m_Licencia = Value
        End Set
    End Property
    Property IdProyecto() As String
        Get
            Return Me.m_IdProyecto
        End Get
        Set(ByVal Value As String)
            Me.m_IdProyecto = Value
        End Set
    End Property

    Property Fecha() As Date
        Get
            Return Me.m_Fecha
        End Get
        Set(ByVal Value As Date)
            Me.m_Fecha = Value
        End Set
    End Property

    Property Usuario() As String
        Get
            Return Me.m_Usuario
        End Get
        Set(ByVal Value As String)
            Me.m_Usuario = Value
        End Set
    End Property

    Property Mensaje() As String
        Get
            Return Me.m_Mensaje
        End Get
        Set(ByVal Value As String)
            Me.m_Mensaje = Value
        End Set
    End Property
End Class
