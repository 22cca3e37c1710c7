' The LicenseService proxy's companion types that the generated Service.vb names (its wire types and per-operation event types).
Namespace LicenseService

    ''' <summary>
    ''' XmlType places this type in the namespace given in the attribute, so XmlSerializer matches
    ''' the element type the service uses. Each public read-write property is serialized as a child
    ''' element of the same name.
    ''' </summary>
    <System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_LibraryInfo
        ''' <summary>
        ''' When a response lacks an element, the property keeps its default: 0 for Id and Nothing
        ''' for the strings.
        ''' </summary>
        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
    End Class

    ''' <summary>
    ''' A separate type from CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, which the forms
    ''' use.
    ''' </summary>
    <System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property Name As String
        ''' <summary>
        ''' Decimal keeps the price exact. An element whose text is not a valid decimal makes
        ''' deserialization of the whole response fail.
        ''' </summary>
        Public Property Price As Decimal
        Public Property Comment As String
    End Class

    ''' <summary>
    ''' With no properties it serializes as an empty element, and any child elements sent by the
    ''' service are skipped when reading.
    ''' </summary>
    <System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_CFDIInfo
    End Class

    ''' <summary>
    ''' There is one delegate per asynchronous operation, each typed with that operation's own
    ''' event-argument class. A handler for one operation therefore cannot be attached to another
    ''' operation's completion event.
    ''' </summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub GetSerialTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetSerialTableCompletedEventArgs)
    Public Delegate Sub UpdateVerificationDataCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateVerificationDataCompletedEventArgs)
    Public Delegate Sub GetClientTableForLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetClientTableForLicenseCompletedEventArgs)
    ''' <summary>
    ''' All delegates use the usual (sender, e) event shape, so handlers can be attached with
    ''' AddHandler or Handles.
    ''' </summary>
    Public Delegate Sub GetProjectTableForSerialCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectTableForSerialCompletedEventArgs)
    Public Delegate Sub GetProjectAllInfoTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectAllInfoTableCompletedEventArgs)
    Public Delegate Sub GetProjectDatabaseUsesCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectDatabaseUsesCompletedEventArgs)
    Public Delegate Sub DeleteProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)
    Public Delegate Sub CreateProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)
    Public Delegate Sub RegisterCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCFDICompletedEventArgs)
    Public Delegate Sub ExisteCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ExisteCFDICompletedEventArgs)
    Public Delegate Sub TieneFoliosActivosCompletedEventHandler(ByVal sender As Object, ByVal e As TieneFoliosActivosCompletedEventArgs)
    Public Delegate Sub PuedeTibrarCFDICompletedEventHandler(ByVal sender As Object, ByVal e As PuedeTibrarCFDICompletedEventArgs)
    Public Delegate Sub RecuperaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RecuperaCFDICompletedEventArgs)
    Public Delegate Sub ObtenCategoriasDeBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenCategoriasDeBibliotecasCompletedEventArgs)
    Public Delegate Sub ObtenLicenciasBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenLicenciasBibliotecasCompletedEventArgs)
    Public Delegate Sub ObtenProyectosBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenProyectosBibliotecasCompletedEventArgs)

    ''' <summary>
    ''' Every *CompletedEventArgs class in this file has this same shape. The Friend constructor
    ''' means only code in this assembly creates them, while handlers elsewhere just read them.
    ''' </summary>
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' The exception, the cancellation flag and the user state go to AsyncCompletedEventArgs,
        ''' which exposes them as Error, Cancelled and UserState. A handler checks Error and
        ''' Cancelled before trusting the outcome of the call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetSerialTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' UserState returns the object given when the call was started. This lets one handler tell
    ''' apart several calls of the same operation that are in flight at once.
    ''' </summary>
    Public Class UpdateVerificationDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetClientTableForLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetProjectTableForSerialCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Error is Nothing after a normal completion and holds the exception of a failed call.
    ''' </summary>
    Public Class GetProjectAllInfoTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetProjectDatabaseUsesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class DeleteProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Cancelled is True only when the call was cancelled. A cancelled call may carry no error, so
    ''' checking Error alone misses it.
    ''' </summary>
    Public Class CreateProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class RegisterCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Like the others, these arguments are fixed at construction, because the base class offers no
    ''' setters for Error, Cancelled or UserState.
    ''' </summary>
    Public Class ExisteCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class TieneFoliosActivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class PuedeTibrarCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' AsyncCompletedEventArgs derives from EventArgs, so these arguments also fit handlers written
    ''' with a plain EventArgs parameter.
    ''' </summary>
    Public Class RecuperaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class ObtenCategoriasDeBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class ObtenLicenciasBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' The last of the seventeen argument classes, one for each delegate declared above.
    ''' </summary>
    Public Class ObtenProyectosBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

End Namespace
