Namespace Catalogos
    ''' <summary>The SAT catalogue book CFDIFormaPago (payment forms), named by its type: GetObjectType(GetType(CFDIFormaPago)).</summary>
    Public Class CFDIFormaPago
    End Class

    ''' <summary>The SAT catalogue book CFDIMoneda (currencies), named by its type.</summary>
    Public Class CFDIMoneda
    End Class

    Public Module CFDICatalogos
        ''' <summary>The name of the book a catalogue type stands for (the type's own name: CFDIFormaPago, CFDIMoneda).</summary>
        Public Function GetObjectType(ByVal CatalogType As Type) As String
            Return CatalogType.Name
        End Function
    End Module
End Namespace
