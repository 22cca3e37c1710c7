' Holds a numeric Id plus a key and description for one catalog entry. Id is an Integer, so an
' unset instance reads 0, not Nothing.
Namespace EntityObjects
    Public Class CLS_CFDIPeriodicidadRetencionInfo
        Private m_Id As Integer
        Private m_Clave, m_Descripcion As String

#Region " PROPERTIES "

        Public Property Id As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property

        Public Property Clave As String
            Get
                Return Me.m_Clave
            End Get
            Set(ByVal value As String)
                Me.m_Clave = value
            End Set
        End Property

        Public Property Descripcion As String
            Get
                Return Me.m_Descripcion
            End Get
            Set(ByVal value As String)
                Me.m_Descripcion = value
            End Set
        End Property

#End Region

#Region " FIELDNAME "

        Public Class Fieldname

            ''' <summary>
            ''' Unlike the other constants, Id maps to the name NUM_DOC, not to the property name.
            ''' Mapping by property name alone would miss this column.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"

        End Class

#End Region
    End Class
End Namespace
