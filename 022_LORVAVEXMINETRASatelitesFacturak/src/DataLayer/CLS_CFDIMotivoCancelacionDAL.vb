Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace DataLayer
    ''' <summary>
    ''' Data access for the SAT cancellation-reason catalogue (book CFDIMotivoCancelacion): its help
    ''' screen, registered as the other CFDI catalogue DALs register theirs.
    ''' </summary>
    Public Class CLS_CFDIMotivoCancelacionDAL

        Private m_BookName As String = "CFDIMotivoCancelacion"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' The id of the catalogue's help screen (Clave, Descripcion), created on the first call; 0 when
        ''' the book is not registered.
        ''' </summary>
        Public Function GetMotivoCancelacionHelp() As Integer
            Dim nBookid As Integer = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(m_BookName)
            If nBookid <= 0 Then Return 0
            Dim oTableHelp As New CLS_HELP()
            Dim oTabEst As New CLS_TabEstInfo With {.Description = "AYUDA-" + m_BookName}
            Dim oListHelp As List(Of CLS_TabEstInfo) = oTableHelp.FindBy(oTabEst)
            If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then Return oListHelp(0).Id
            With oTabEst
                .Field1 = "Clave"
                .Field2 = "Descripcion"
                .Code = "AF4-" & nBookid
                .Header1 = "Clave"
                .Header2 = "Descripcion"
                .TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookName)
            End With
            Return oTableHelp.Insert(oTabEst)
        End Function

        ''' <summary>
        ''' The catalogue's reasons (Clave, Descripcion) by key, for the lookups; Nothing when the book is
        ''' not registered.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookName)
            If String.IsNullOrEmpty(TableName) Then Return Nothing
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select Clave, Descripcion from {0} where NUM_DOC > 0 order by Clave", TableName), ConnectionString)
        End Function
    End Class
End Namespace
