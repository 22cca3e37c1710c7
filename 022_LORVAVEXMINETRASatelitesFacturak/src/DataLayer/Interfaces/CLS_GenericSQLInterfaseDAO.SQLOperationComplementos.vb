' Adds to CLS_GenericSQLInterfaseDAO a step that attaches complement data to a generic operation,
' and three readers that read EDICARTAPORTE by header id. The complement step fills the
' operation's Complemento object in place, using two other DAOs that share this object's
' ConnectionString. Each EDICARTAPORTE reader runs one query on the same connection. On failure it
' writes the message to the console and throws a new exception prefixed with the class name and a
' method tag.
#Region "Imports"

Imports LORVAVEX.PROCNASA.Funciones
Imports eFacturaBasic.My.Resources
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Contenedores
Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.PROCNASA.GLOBAL.DATOS
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.CFDI.CFDLib

#End Region

Namespace DataLayer.Interfaces

#Region "CLS_GenericSQLInterfaseDAO"
	Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "SQLOperationComplementos"

        '***************************************************************
        '   Procedimiento: GetGenericSQLOperationComplementos
        '***************************************************************
        Private Function GetGenericSQLOperationComplementos(ByVal SQLOperation As CLS_InterfaseGenericOperationInfo) As Integer
            Dim cmdParameter As Integer
            Try
                ' The result is 1 whenever no exception occurs, even when SQLOperation is Nothing
                ' and nothing is loaded, so callers cannot tell those two cases apart by the
                ' return value.
                cmdParameter = 0
                If (Not SQLOperation Is Nothing) Then
                    Dim VehiculoUsadoDAO As New CLS_VehiculosUsadosDAO With {.ConnectionString = ConnectionString}
                    Dim ComercioExteriorDAO As New CLS_ComercioExteriorDAO With {.ConnectionString = ConnectionString}
                    ' Creates the container only when it is missing. An existing Complemento keeps
                    ' all its members except the two assigned below.
                    If (SQLOperation.Complemento Is Nothing) Then
                        SQLOperation.Complemento = New CLS_ComplementoInfo
                    End If
                    ' Both lookups use the operation's Id, so the Id must already be set. Their
                    ' results replace any complements that were already there.
                    SQLOperation.Complemento.VehiculoUsado = VehiculoUsadoDAO.GetComplementoByGenericId(SQLOperation.Id)
                    SQLOperation.Complemento.CCE = ComercioExteriorDAO.GetComplementoByGenericId(SQLOperation.Id)
                End If
                Return 1
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

        Public Function GetCartaPorteId(ByVal EncabezadoId As Integer) As Integer
            Try
                ' EncabezadoId is an Integer, so placing it in the SQL adds only digits. top 1
                ' picks a single row when several rows share the header id.
                Dim StrSQL As String = String.Format("SELECT top 1 CCPID FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId)

                Return CInt(SqlHelper.ExecuteScalar(StrSQL.ToString(), Me.ConnectionString))
            Catch ex As Exception
                Dim StrMensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetCartaPorteId: {0}", ex.Message)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Function
        Public Function GetEdiCartaPorteXml(ByVal EncabezadoId As Integer) As String
            Try
                Dim StrSQL As String = String.Format("SELECT top 1 EDICPXML FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId)

                ' Convert.ToString turns both Nothing and DBNull into an empty string, so a
                ' missing row and a null XML column return the same value.
                Return Convert.ToString(SqlHelper.ExecuteScalar(StrSQL.ToString(), Me.ConnectionString))
            Catch ex As Exception
                Dim StrMensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetEdiCartaPorte: {0}", ex.Message)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Function

        Public Function GetTableEdiCartaPorte(ByVal EncabezadoId As Integer) As DataTable
            Try
                Dim StrSQL As String = String.Format("SELECT top 1 * FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId)

                ' Returns the whole matching row as a table, for callers that need columns other
                ' than CCPID and EDICPXML.
                Return SqlHelper.ExecuteDatatable(StrSQL.ToString(), Me.ConnectionString)
            Catch ex As Exception
                Dim StrMensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetEdiCartaPorte: {0}", ex.Message)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Function

    End Class
#End Region

End Namespace
