' Holds one catalog entry made of an integer Id, a Clave code and a Descripcion text, kept in
' plain read/write properties with no checks or defaults. The nested Fieldname class gives the
' column name each property is read from or written to.
Namespace EntityObjects
    Public Class CLS_CFDIPeriodicidadInfo

#Region "Attributes"

        Private m_Id As Integer
        Private m_Clave As String
        Private m_Descripcion As String

#End Region

#Region "Properties"


        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property Clave() As String
            Get
                Return m_Clave
            End Get
            Set(ByVal value As String)
                m_Clave = value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal value As String)
                m_Descripcion = value
            End Set
        End Property


#End Region

#Region "Subclasses"

        Class Fieldname
            ''' <summary>
            ''' Id is stored under the NUM_DOC column, not a column called Id, so mapping by column
            ''' name must use this constant rather than the property name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
