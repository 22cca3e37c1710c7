' Writes the import log to gBitacoraImportacion_info through the connection Mydb and the command
' helpers inherited from CLS_Logic_Base. Crear inserts a row from a CLS_BitacoraImportacion_Info
' and stores the generated key in that same object, and Guardar later updates that row by its key.
' Run them in that order on the same object, or Guardar has no Id to match.
Imports System.Data.SqlClient
Imports CFDLib
Imports MinetraCore.ControlsCore
Imports MinetraLogic
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik
Imports CryptographyCore

Namespace Logic.Zalrevik
    Public Class CLS_gBitacoraImportacion_Base : Inherits CLS_Logic_Base

        Public Sub Crear(Info As CLS_BitacoraImportacion_Info)

            ' The key column is left out of the insert, and the batch ends with SELECT
            ' Scope_Identity(), so the scalar result is the key made by this insert and not one
            ' made by another session or a trigger.
            Dim cmd As New SqlClient.SqlCommand(
            "INSERT INTO gBitacoraImportacion_info" &
            "(" &
                 "[FechaEjecucion]" &
                ",[FechaTerminacion]" &
                ",[FechaInicio]" &
                ",[FechaFin]" &
                ",[FechaCreacion]" &
                ",[Archivo]" &
                ",[RFCEmpresa]" &
                ",[Status]" &
                ",[Mensaje]" &
            ")" &
            "VALUES" &
            "(" &
            "@FechaEjecucion," &
            "@FechaTerminacion," &
            "@FechaInicio," &
            "@FechaFin," &
            "@FechaCreacion," &
            "@Archivo," &
            "@RFCEmpresa," &
            "@Status," &
            "@Mensaje" &
            ")" &
            "SELECT Scope_Identity()",
            Mydb)
            ' AddWithValue types each parameter from its value, so the dates must fall within the
            ' SQL datetime range and no string may be Nothing.
            With Info
                cmd.Parameters.AddWithValue("@FechaEjecucion", .FechaEjecucion)
                cmd.Parameters.AddWithValue("@FechaTerminacion", .FechaTerminacion)
                cmd.Parameters.AddWithValue("@FechaInicio", .FechaInicio)
                cmd.Parameters.AddWithValue("@FechaFin", .FechaFin)
                cmd.Parameters.AddWithValue("@FechaCreacion", .FechaCreacion)
                cmd.Parameters.AddWithValue("@Archivo", .Archivo)
                cmd.Parameters.AddWithValue("@RFCEmpresa", .RFCEmpresa)
                cmd.Parameters.AddWithValue("@Status", .Status)
                cmd.Parameters.AddWithValue("@Mensaje", .Mensaje)
                ' The returned key goes into Info.Id, which is how Guardar later finds this row.
                .Id = ExecuteScalar(cmd)
            End With

        End Sub


        Public Sub Guardar(Info As CLS_BitacoraImportacion_Info)
            ' Only RFCEmpresa, Status, Archivo, Mensaje and FechaTerminacion are rewritten;
            ' FechaEjecucion, FechaInicio, FechaFin and FechaCreacion keep the values they were
            ' inserted with.
            Dim cmd As New SqlClient.SqlCommand(
                "UPDATE gBitacoraImportacion_info " &
                "SET  " &
                    "[RFCEmpresa] = @RFCEmpresa, " &
                    "[Status] = @Status, " &
                    "[Archivo] = @Archivo, " &
                    "[Mensaje] = @Mensaje, " &
                    "[FechaTerminacion] = @FechaTerminacion " &
                "WHERE [Num_doc]  = @Num_Doc  " &
            "", Mydb)
            With Info
                cmd.Parameters.AddWithValue("@Num_Doc", .Id)
                cmd.Parameters.AddWithValue("@RFCEmpresa", .RFCEmpresa)
                cmd.Parameters.AddWithValue("@Status", .Status)
                cmd.Parameters.AddWithValue("@Archivo", .Archivo)
                cmd.Parameters.AddWithValue("@Mensaje", .Mensaje)
                cmd.Parameters.AddWithValue("@FechaTerminacion", .FechaTerminacion)
                ' The affected-row count is not checked, so an Id that matches no row changes
                ' nothing, and this method does not notice.
                ExecuteNonQuery(cmd)
            End With
        End Sub

    End Class
End Namespace
