' Copies postal-code rows from a DataTable into the CFDICodigoPostal2 table and reads them back.
' VerifyData builds one SQL batch of guarded inserts, then numbers the new rows and moves the
' folio counter in dbconf_bloq forward. GetCatalogo and GetCatalogocodNest return only rows whose
' num_doc is above zero, so a row shows up only after that numbering step has run. Every statement
' runs on ConnectionString, which the constructor fills from the global configuration and a caller
' may overwrite first.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDICodigoPostal2DAL
        ''' <summary>
        ''' Table name used in every statement, and also the des_bloq key of this catalog's folio
        ''' row.
        ''' </summary>
        Private m_BookName As String = "CFDICodigoPostal2"

        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                _ConnectionString = Value
            End Set
        End Property

        Sub New()
            ' Both checks must pass, or ConnectionString stays Nothing until a caller assigns it.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles each apostrophe so the value fits inside a quoted SQL literal, turning O'Neil
        ''' into O''Neil. Nothing yields an empty string, and so does DBNull.Value, whose ToString
        ''' is empty.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        ''' <summary>
        ''' Reads columns by position: 0 CodigoPostal, 1 Estado, 2 Municipio, 3 Localidad.
        ''' </summary>
        Public Function VerifyData(ByVal TablaCodigoPostal2 As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            If Not TablaCodigoPostal2 Is Nothing AndAlso TablaCodigoPostal2.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaCodigoPostal2.Rows
                    ' The exists test is checked as the batch runs, one statement after another. A
                    ' code that appears twice in the input is therefore inserted once, because the
                    ' second test sees the first insert.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where CodigoPostal = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, CodigoPostal, Estado, Municipio, Localidad)", m_BookName))
                    ' gUsuario must be set before a non-empty table is passed, because Iniciales
                    ' is read for each row.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2)), SqlText(_Row(3))))
                Next

                ' New inserts carry no num_doc. Copying cve_enc into it is what makes them visible
                ' to the num_doc > 0 filters.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' If the highest num_doc is 57, fol_act becomes 58.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' A null or empty table leaves the batch empty, and it is still passed to
            ' ExecuteNonQuery.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "CodigoPostal"), Me.ConnectionString)
        End Function
        Public Function GetCatalogocodNest(ByVal Estado As String) As DataTable
            ' Applies the same Estado filter to CFDICodigoPostal and to this table. UNION merges
            ' identical (CodigoPostal, Estado) pairs, so a code listed in both tables comes back
            ' once.
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT {0}, {1} FROM CFDICodigoPostal WHERE NUM_DOC > 0 AND {2} = '{3}' " &
                                                           "UNION " &
                                                            "SELECT {4}, {5} FROM {6} WHERE NUM_DOC > 0 AND {7} = '{8}';",
                                                            "CodigoPostal", "Estado",
                                                            "Estado", SqlText(Estado),
                                                            "CodigoPostal", "Estado", m_BookName, "Estado", SqlText(Estado)),
                                                            Me.ConnectionString)

        End Function
    End Class
End Namespace
