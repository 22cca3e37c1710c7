Namespace Entity
    ''' <summary>
    ''' A virtual transfer source (a row of the framework table dbCONF_TRANSFVIRTUAL): the server,
    ''' database, schema and table a book's rows are read from, and the kind of server (PROVEEDORBD).
    ''' </summary>
    Public Class CLS_Conf_TransfVirtual
        ''' <summary>The kind of server in PROVEEDORBD.</summary>
        Public Enum ProveedorBDV
            SqlServer = 0
            Oracle = 1
        End Enum
    End Class
End Namespace
