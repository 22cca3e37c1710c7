' Defines the read-only book of the interface log and writes its entries through one
' CLS_BitacoraWelvoNiaDAL held for the instance's lifetime. ConnectionString passes straight
' through to that DAL, so setting it before Save points every later insert and update at that
' database.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo.DataBaseFieldName

Namespace BusinessLayer.Interfaces
    ''' <summary>Log of the WelvoNia/ERP interfaces (book BitacoraWelvoNia), kept through CLS_BitacoraWelvoNiaDAL.</summary>
    Public Class CLS_BitacoraWelvoNiaBAL
        Private m_BitacoraDAL As New CLS_BitacoraWelvoNiaDAL

        Public Property ConnectionString As String
            Get
                Return m_BitacoraDAL.ConnectionString
            End Get
            Set(value As String)
                m_BitacoraDAL.ConnectionString = value
            End Set
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = CLS_BitacoraWelvoNiaDAL.m_BookName, .HeaderTableName = CLS_BitacoraWelvoNiaDAL.m_BookName, .IsForModule = True, .Description = "Bitácora de interfaces"}
            ' Each row is {FieldName from DataBaseFieldName, FieldType, caption}; TEXTO fields get
            ' length 500 and FechaDeEvento gets 50.
            Dim defs = {({FN.FechaDeEvento, "FECHA", "Fecha del evento"}), ({FN.Origen, "TEXTO", "Origen"}), ({FN.Evento, "TEXTO", "Evento"}),
                        ({FN.Descripcion, "TEXTO", "Descripción"}), ({FN.UsuarioEvento, "TEXTO", "Usuario"}), ({FN.Message, "TEXTO", "Mensaje"})}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To defs.Length - 1
                ' Every field is read-only, so entries are viewed in the book, not edited there; Y
                ' grows by 25 from 5, which puts Message (i = 5) at Y 130.
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = If(defs(i)(1) = "TEXTO", 500, 50), .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i, .Read_Only = True})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = CLS_BitacoraWelvoNiaDAL.m_BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Stores the entry (new when its Id is 0); returns its Id.</summary>
        Public Function Save(ByVal BitacoraInfo As CLS_BitacoraWelvoNiaInfo) As Integer
            ' Only a positive Id updates, while 0 and negative ids insert; the DAL's new id is
            ' written back into BitacoraInfo, so a second Save of the same object becomes an
            ' update.
            If BitacoraInfo.Id > 0 Then
                m_BitacoraDAL.Update(BitacoraInfo)
            Else
                BitacoraInfo.Id = m_BitacoraDAL.Insert(BitacoraInfo)
            End If
            Return BitacoraInfo.Id
        End Function
    End Class
End Namespace
