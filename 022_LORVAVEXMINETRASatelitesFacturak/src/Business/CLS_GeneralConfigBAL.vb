' Wraps one CLS_GeneralConfigDAL instance. The book definition, reading the configuration row and
' seeding a default row all go through it. ConnectionString is passed straight to that DAL, so
' setting it redirects every later call. Running FillDefaulDataBase before GetGeneralConfig means
' an empty book gets a row before it is read.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>
    ''' Zalrevik general configuration (book gGeneralConfig): import folders, date type, tax
    ''' accounts and import options, read and written through CLS_GeneralConfigDAL.
    ''' </summary>
    Public Class CLS_GeneralConfigBAL
        ''' <summary>
        ''' One DAL per instance. The property and every method share it, so the connection string
        ''' set here applies to all of them.
        ''' </summary>
        Private ReadOnly m_GeneralConfigDAL As New CLS_GeneralConfigDAL

        Public Property ConnectionString As String
            Get
                Return m_GeneralConfigDAL.ConnectionString
            End Get
            Set(value As String)
                m_GeneralConfigDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>The book gGeneralConfig with the fields CLS_GeneralConfigDAL reads and writes.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Book and header table names come from the DAL's constant, so the template describes
            ' the table the DAL reads.
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = CLS_GeneralConfigDAL.m_BookName, .HeaderTableName = CLS_GeneralConfigDAL.m_BookName, .IsForModule = True, .Description = "Configuración general"}
            ' Each entry is field name, type (TEXTO, SINO or NUMERO) and caption; the caption also
            ' fills Documentation.
            Dim defs = {({"ImportXmlPath", "TEXTO", "Carpeta de XML a importar"}), ({"ProcesedPath", "TEXTO", "Carpeta de XML procesados"}),
                        ({"ImportErrorPath", "TEXTO", "Carpeta de XML con error"}), ({"TipoFecha", "TEXTO", "Fecha del comprobante para la póliza"}),
                        ({"CtaIvaXPagar", "TEXTO", "Cuenta de IVA por pagar"}), ({"CtaIvaXCobrar", "TEXTO", "Cuenta de IVA por cobrar"}),
                        ({"MostrarImpuestos", "SINO", "Mostrar impuestos"}), ({"MostrarImpuestosSum", "SINO", "Mostrar suma de impuestos"}),
                        ({"MostrarImpuestosDet", "SINO", "Mostrar impuestos del detalle"}), ({"ImportSource", "NUMERO", "Origen de la importación"}),
                        ({"importClient", "SINO", "Importar clientes"}), ({"importSupplier", "SINO", "Importar proveedores"}),
                        ({"importTrabajador", "SINO", "Importar trabajadores"}), ({"importProduct", "SINO", "Importar productos"}),
                        ({"importSupplierProduct", "SINO", "Importar productos de proveedores"}), ({"importTrabajadorProduct", "SINO", "Importar productos de trabajadores"}),
                        ({"ImportarEspirit", "SINO", "Importar a Espirit"}), ({"IDProyEspirit", "TEXTO", "Proyecto de Espirit"}),
                        ({"ExportNameFormat", "TEXTO", "Formato del nombre de exportación"}), ({"ValidarEstatusSAT", "SINO", "Validar estatus en el SAT"})}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To defs.Length - 1
                ' Length is 250 for TEXTO and 50 for any other type. Layout follows the index: the
                ' last entry, ValidarEstatusSAT at i=19, gets TabIndex 19, Coord_Y 5+25*19=480 and
                ' length 50.
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = If(defs(i)(1) = "TEXTO", 250, 50), .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = CLS_GeneralConfigDAL.m_BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>The configuration's live row; Nothing when the book has none.</summary>
        Public Function GetGeneralConfig() As CLS_GeneralConfigInfo
            Return m_GeneralConfigDAL.GetEntityObjects()
        End Function

        ''' <summary>Adds the default configuration row when the book has no live row.</summary>
        Public Sub FillDefaulDataBase()
            ' Only an empty book is seeded, so calling this again leaves an existing row
            ' untouched.
            If m_GeneralConfigDAL.IsGeneralConfigEmpty() Then
                ' The row takes whatever defaults a new CLS_GeneralConfigInfo carries.
                m_GeneralConfigDAL.Insert(New CLS_GeneralConfigInfo)
            End If
        End Sub
    End Class
End Namespace
