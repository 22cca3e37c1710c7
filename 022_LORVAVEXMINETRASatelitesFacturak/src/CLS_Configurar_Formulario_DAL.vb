' Keeps per-form settings as rows of an eBook book. It writes through the eBOOK Functions helpers
' and reads with SQL against the book's physical header table, which TableName resolves on each
' query. Rows are keyed by Formulario and Tipo. The four-argument GetComponente is the
' get-or-register entry point, used by InstallDefaultValues, and MetodoBusquedaActual reads back a
' form's first search row. Every read counts only rows whose NUM_DOC is positive.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

''' <summary>
''' Data layer of the book Config_Formulario (CLS_Configurar_Formulario_BAL.BookName): per form, its components;
''' rows of Tipo "B" hold the form's search method (Componente "0" month and year, "1" user and dates), rows of
''' Tipo "M" the menu options that can be shown or hidden (Estatus).
''' </summary>
Public Class CLS_Configurar_Formulario_DAL
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' This is the logical book name; TableName maps it to the physical table through CLS_MAESTRA
    ''' with this object's ConnectionString, so that must be set before any query.
    ''' </summary>
    Private Const BookName As String = "Config_Formulario"
    Private Const TipoBusqueda As String = "B"

    Private ReadOnly Property TableName As String
        Get
            Return New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
        End Get
    End Property

    ''' <summary>
    ''' Insert and Update share this list, so both write the same five columns and never Id. Estatus
    ''' is tagged SiNo so the Boolean goes in as the book's yes/no type.
    ''' </summary>
    Private Function Values(Info As CLS_Configurar_Formulario_Info) As List(Of CLS_FieldValues)
        With Info
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente, .Componente),
                New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion, .Descripcion),
                New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus, .Estatus, eBOOK.DataLayer.ModEnums.FieldType.SiNo),
                New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario, .Formulario),
                New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo, .Tipo)}
        End With
    End Function

    Public Function Insert(Info As CLS_Configurar_Formulario_Info) As Integer
        ' The new document number is written back into Info.Id as well as returned.
        Info.Id = eBOOK.DataLayer.Functions.InsertinBook(BookName, Values(Info), Nothing, Me.ConnectionString)
        Return Info.Id
    End Function

    Public Function Update(Info As CLS_Configurar_Formulario_Info) As Integer
        Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Values(Info), Nothing, Info.Id, Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Turns a component of the form on (1) or off (0).
    ''' </summary>
    Public Function Update(Id As Integer, Componente As String, Estatus As Integer, Formulario As String) As Integer
        ' NUM_DOC, Componente and Formulario must all match, so a mismatched triple changes no
        ' row. Estatus is written as the integer given.
        Return ExecuteNonQuery(String.Format("UPDATE {0} SET Estatus = @Estatus WHERE NUM_DOC = @Id AND Componente = @Componente AND Formulario = @Formulario", TableName),
                               {"@Estatus", "@Id", "@Componente", "@Formulario"}, {Estatus, Id, Componente, Formulario})
    End Function

    Public Function GetentityObject(Row As DataRow) As CLS_Configurar_Formulario_Info
        If Row Is Nothing Then Return Nothing
        ' DBNull text columns become empty strings and a DBNull Estatus reads as False. Id has no
        ' such guard: a DBNull Id makes CInt throw.
        Dim Text = Function(c As String) If(IsDBNull(Row(c)), String.Empty, Row(c).ToString())
        Return New CLS_Configurar_Formulario_Info With {
            .Id = CInt(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Id)),
            .Componente = Text(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente),
            .Descripcion = Text(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion),
            .Estatus = Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus)) AndAlso CBool(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus)),
            .Formulario = Text(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario),
            .Tipo = Text(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo)}
    End Function

    Public Function GetentityObject() As List(Of CLS_Configurar_Formulario_Info)
        ' Returns all live rows of every form and type, each mapped through the row overload
        ' above.
        Return ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", TableName), Nothing, Nothing).Rows.Cast(Of DataRow).Select(Function(r) GetentityObject(r)).ToList()
    End Function

    ''' <summary>
    ''' The components of one type of the form, in the order they were added.
    ''' </summary>
    Public Function GetComponente(Formulario As String, Tipo As String) As DataTable
        ' Ordering by NUM_DOC puts the earliest-registered row first; MetodoBusquedaActualInfo
        ' relies on this.
        Return ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND Formulario = @Formulario AND Tipo = @Tipo ORDER BY NUM_DOC", TableName),
                                {"@Formulario", "@Tipo"}, {Formulario, Tipo})
    End Function

    ''' <summary>
    ''' The id of the form's component, registered (turned on) when it is not there yet.
    ''' </summary>
    Public Function GetComponente(componente As String, Descripcion As String, Formulario As String, Tipo As String) As Integer
        ' MIN(NUM_DOC) picks the oldest row when duplicates exist and returns DBNull when none
        ' match. In that case the component is inserted with Estatus True, so the first lookup of
        ' an unknown component both registers and enables it.
        Dim Id = ExecuteScalar(String.Format("SELECT MIN(NUM_DOC) FROM {0} WHERE NUM_DOC > 0 AND Componente = @Componente AND Formulario = @Formulario AND Tipo = @Tipo", TableName),
                               {"@Componente", "@Formulario", "@Tipo"}, {componente, Formulario, Tipo})
        If Id IsNot Nothing AndAlso Not IsDBNull(Id) Then Return CInt(Id)
        Return Insert(New CLS_Configurar_Formulario_Info With {.Componente = componente, .Descripcion = Descripcion, .Estatus = True, .Formulario = Formulario, .Tipo = Tipo})
    End Function

    Public Function MetodoBusquedaActualInfo(Formulario As String) As CLS_Configurar_Formulario_Info
        ' Only the first Tipo "B" row of the form counts. With none, the result is Nothing, and
        ' MetodoBusquedaActual then returns an empty string.
        Dim dt = GetComponente(Formulario, TipoBusqueda)
        Return If(dt.Rows.Count > 0, GetentityObject(dt.Rows(0)), Nothing)
    End Function

    Public Function MetodoBusquedaActual(Formulario As String) As String
        Dim Info = MetodoBusquedaActualInfo(Formulario)
        Return If(Info Is Nothing, String.Empty, Info.Componente)
    End Function

    ''' <summary>
    ''' The received-invoices screen (XFEC630016) starts searching by month and year.
    ''' </summary>
    Public Function InstallDefaultValues() As Boolean
        ' Repeated installs add nothing, because an existing month-and-year row for XFEC630016 is
        ' only looked up. The result is always True.
        GetComponente("0", "Busqueda por Mes y Año", "XFEC630016", TipoBusqueda)
        Return True
    End Function
End Class
