' Reads, writes and maintains a single general configuration record kept in an eBook book under
' the "eFact_GralConfig" prefix. Insert and Update copy each property of a CLS_GeneralConfigInfo
' into an ordered list of named, typed CLS_FieldValues and pass it to the eBook InsertinBook or
' UpdateinBook helpers. The other methods first resolve the physical table behind a book prefix
' with CLS_MAESTRA.GetHeaderTableName, then run SQL text through SqlHelper. Most work uses the
' ConnectionString inherited from the base DAL, while ResetSerialFacturak and
' UpdateConfigIdIntegradorColumn use connection strings from [GLOBAL].CONFIG. Failures are
' re-raised with a method prefix, except in SendFoliosToCentral, which turns any failure into
' True.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text
Imports LORVAVEX.PROCNASA

Namespace DataLayer
''' <summary>
''' Adds write and maintenance operations on top of CLS_GeneralConfigDAL and relies on that base
''' class for ConnectionString.
''' </summary>
Public Class CLS_GeneralConfigDAO
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL

    ''' <summary>
    ''' Book name used as the target of InsertinBook and UpdateinBook, and as the key for looking up
    ''' the configuration header table by name.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_GralConfig"
    ''' <summary>
    ''' Only calls the base constructor, so ConnectionString must be set on the instance before
    ''' Insert, SendFoliosToCentral or GetCartaPorteConfigTable is called.
    ''' </summary>
    Public Sub New()

        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the column list from the info object and returns the id that InsertinBook reports for
    ''' the new record.
    ''' </summary>
    Public Function Insert(ByVal GeneralConfiguracionInfo As eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralConfiguracionInfo IsNot Nothing Then
                ' Each entry pairs a column name with a value and a FieldType, and the list keeps
                ' the order in which entries are added.
                Dim fields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With GeneralConfiguracionInfo
                    fields.Add(New CLS_FieldValues("CFDVersion", .CFDVersion, ModEnums.FieldType.eInteger))
                    ' Boolean properties stored as eInteger are turned into 1 or 0 with IIf. For
                    ' example, MostrarFhaGenerarCFD = True writes 1 to the FhaGenerarCFD column.
                    ' Some column names differ from their property names, as here and on the next
                    ' line.
                    fields.Add(New CLS_FieldValues("FhaGenerarCFD", IIf(.MostrarFhaGenerarCFD, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("AgenciasAuto", IIf(.ModoAgenciasAuto, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CFDIEnProduccion", IIf(.CFDIEnProduccion, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("UserName", .UserName, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Password", .Password, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ImportedDirectory", .ImportedDirectory, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ImportInputDirectory", .ImportInputDirectory, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("OldDaysAllowedForImport", .OldDaysAllowedForImport, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("AllowImportUnauthorized", IIf(.AllowImportUnauthorized, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportCFDIdentity", IIf(.ImportCFDIdentity, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SendCFDIToMinetra", IIf(.SendCFDIToMinetra, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportProcessPrefacturas", IIf(.ImportProcessPrefacturas, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ValidateforWebService", IIf(.ValidateforWebService, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("NoDecimalesCFD", .NoDecimalesCFD, ModEnums.FieldType.eInteger))
                    ' RegimenFiscal is sent only when the system clock's current year meets the
                    ' condition, so the column list depends on the machine date at run time.
                    ' Update uses the same test.
                    If Now.Year >= 2012 Then
                        fields.Add(New CLS_FieldValues("RegimenFiscal", .RegimenFiscal, ModEnums.FieldType.eChar))
                    End If
                    fields.Add(New CLS_FieldValues("ValidateXMLforWebService", IIf(.ValidateXMLforWebService, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CxCContabilizaAutomatica", IIf(.CxCContabilizaAutomatica, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("HideExchangeRateXML", IIf(.HideExchangeRateXML, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IdIntegrador", .IdIntegrador, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_token", .Konesh_token, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_cuenta", .Konesh_cuenta, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_usuario", .Konesh_usuario, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_password", .Konesh_password, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("IdVistaFacturasFijas", .IdVistaFacturasFijas, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IdZalrevikProject", .IdZalrevikProject, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsAutomaticSending2Zalrevik", IIf(.IsAutomaticSending2Zalrevik, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsDigitalizadorFacturak", IIf(.IsDigitalizadorFacturak, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsDigitalizadorValidaNET", IIf(.IsDigitalizadorValidaNET, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportProcessSortBy", .ImportProcessSortBy, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SavePDFInDB", IIf(.SavePDFInDB, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("FieldsOperation", .FieldsOperation, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("IsPDFRequired", IIf(.IsPDFRequired, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("FormatOutputName", .FormatOutputName, ModEnums.FieldType.eChar))
                    ' These properties are passed as they are with eBoolean, not converted to 1/0
                    ' like the eInteger flags above, so any conversion is up to CLS_FieldValues or
                    ' InsertinBook.
                    fields.Add(New CLS_FieldValues("IsAutoSendAcuse", .IsAutoSendAcuse, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeEnviaAlGenerar", .SeEnviaAlGenerar, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeImprimeAlGenerar", .SeImprimeAlGenerar, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("CierreDiarioActivo", .CierreDiarioActivo, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("IdProjectHistorial", .IdProjectHistorial, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ConservaNombreOriginal", .ConservaNombreOriginal, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeEnviaCC", .SeEnviaCC, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("ValInterna", .ValInterna, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ValidarSoloEnSAT", .ValidarSoloEnSAT, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("IdSINFProject", .IdSINFProject, ModEnums.FieldType.eChar))
                    ' CuentaPagoDefault is the only field in the list sent as eText rather than
                    ' eChar.
                    fields.Add(New CLS_FieldValues("CuentaPagoDefault", .CuentaPagoDefault, ModEnums.FieldType.eText))
                    fields.Add(New CLS_FieldValues("ValListas", .ValListas, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SerieNCAnticipo", .SerieNCAnticipo, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("AppendTaxAlways", .AppendTaxAlways, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("GenericPDF", IIf(.GenericPDF, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SeriePAGDefault", .SeriePAGDefault, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("TipoPagoClientes", .TipoPagoClientes, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CorreosPago", .CorreosPago, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("PSECFDIconsultas", .PSECFDIconsultas, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SendingZalrevikOC", .SendingZalrevikOC, ModEnums.FieldType.eInteger))
                End With
                ' Nothing is passed for the third argument, and the instance ConnectionString
                ' chooses the database.
                Dim Newid = eBook.DataLayer.Functions.InsertinBook(m_BookNamePrefix, fields, Nothing, ConnectionString)
                Return Newid
            Else
                ' The throw is inside the Try, so the Catch below wraps it too. A Nothing argument
                ' therefore surfaces as "CLS_GeneralConfigDAO.Insert: No recibí los parámetros
                ' necesarios para ejecutar esta función."
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Any failure is prefixed with the method name and written to the console. It is then
            ' re-raised as a new plain Exception that carries only the combined message text.
            Dim msg = String.Format("CLS_GeneralConfigDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the existing record whose id is GeneralConfiguracionInfo.Id, using the same columns
    ''' as Insert. It returns whatever Integer UpdateinBook reports.
    ''' </summary>
    Public Function Update(ByVal GeneralConfiguracionInfo As eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralConfiguracionInfo IsNot Nothing Then
                With GeneralConfiguracionInfo
                    Dim fields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    ' num_doc goes first and holds the record id, alongside the Id that is also
                    ' passed to UpdateinBook.
                    fields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.eInteger))

                    fields.Add(New CLS_FieldValues("CFDVersion", .CFDVersion, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("FhaGenerarCFD", IIf(.MostrarFhaGenerarCFD, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("AgenciasAuto", IIf(.ModoAgenciasAuto, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CFDIEnProduccion", IIf(.CFDIEnProduccion, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("UserName", .UserName, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Password", .Password, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ImportedDirectory", .ImportedDirectory, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ImportInputDirectory", .ImportInputDirectory, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("OldDaysAllowedForImport", .OldDaysAllowedForImport, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("AllowImportUnauthorized", IIf(.AllowImportUnauthorized, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportCFDIdentity", IIf(.ImportCFDIdentity, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SendCFDIToMinetra", IIf(.SendCFDIToMinetra, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportProcessPrefacturas", .ImportProcessPrefacturas, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ValidateforWebService", IIf(.ValidateforWebService, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("NoDecimalesCFD", .NoDecimalesCFD, ModEnums.FieldType.eInteger))
                    ' Same clock-dependent condition as in Insert, so both methods send
                    ' RegimenFiscal under the same circumstances.
                    If Now.Year >= 2012 Then
                        fields.Add(New CLS_FieldValues("RegimenFiscal", .RegimenFiscal, ModEnums.FieldType.eChar))
                    End If
                    fields.Add(New CLS_FieldValues("ValidateXMLforWebService", IIf(.ValidateXMLforWebService, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CxCContabilizaAutomatica", IIf(.CxCContabilizaAutomatica, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("HideExchangeRateXML", IIf(.HideExchangeRateXML, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IdIntegrador", .IdIntegrador, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_token", .Konesh_token, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_cuenta", .Konesh_cuenta, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_usuario", .Konesh_usuario, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("Konesh_password", .Konesh_password, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("IdVistaFacturasFijas", .IdVistaFacturasFijas, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IdZalrevikProject", .IdZalrevikProject, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsAutomaticSending2Zalrevik", IIf(.IsAutomaticSending2Zalrevik, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsDigitalizadorFacturak", IIf(.IsDigitalizadorFacturak, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("IsDigitalizadorValidaNET", IIf(.IsDigitalizadorValidaNET, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ImportProcessSortBy", .ImportProcessSortBy, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SavePDFInDB", IIf(.SavePDFInDB, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("FieldsOperation", .FieldsOperation, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("IsPDFRequired", IIf(.IsPDFRequired, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("FormatOutputName", .FormatOutputName, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("IsAutoSendAcuse", .IsAutoSendAcuse, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeEnviaAlGenerar", .SeEnviaAlGenerar, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeImprimeAlGenerar", .SeImprimeAlGenerar, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("CierreDiarioActivo", .CierreDiarioActivo, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("IdProjectHistorial", .IdProjectHistorial, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("ConservaNombreOriginal", .ConservaNombreOriginal, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("SeEnviaCC", .SeEnviaCC, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("ValInterna", .ValInterna, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("ValidarSoloEnSAT", .ValidarSoloEnSAT, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("IdSINFProject", .IdSINFProject, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("CuentaPagoDefault", .CuentaPagoDefault, ModEnums.FieldType.eText))
                    fields.Add(New CLS_FieldValues("ValListas", .ValListas, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SerieNCAnticipo", .SerieNCAnticipo, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("AppendTaxAlways", .AppendTaxAlways, ModEnums.FieldType.eBoolean))
                    fields.Add(New CLS_FieldValues("GenericPDF", IIf(.GenericPDF, 1, 0), ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SeriePAGDefault", .SeriePAGDefault, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("TipoPagoClientes", .TipoPagoClientes, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("CorreosPago", .CorreosPago, ModEnums.FieldType.eChar))
                    fields.Add(New CLS_FieldValues("PSECFDIconsultas", .PSECFDIconsultas, ModEnums.FieldType.eInteger))
                    fields.Add(New CLS_FieldValues("SendingZalrevikOC", .SendingZalrevikOC, ModEnums.FieldType.eInteger))
                    ' Unlike the Insert call, no connection string is passed here; the call takes
                    ' the prefix, the fields, Nothing and the record id.
                    Return eBook.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, fields, Nothing, GeneralConfiguracionInfo.Id)
                End With
            Else
                ' Caught and wrapped like the Insert case, giving a message that starts with
                ' "CLS_GeneralConfigDAO.Update: ".
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            ' Same wrapping as Insert: the message is written to the console and re-raised as a
            ' new plain Exception.
            Dim msg = String.Format("CLS_GeneralConfigDAO.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Clears the stored serial key for this program and sets a new encrypted expiration value. It
    ''' runs directly against the book connection from [GLOBAL].CONFIG, not the instance
    ''' ConnectionString.
    ''' </summary>
    Public Sub ResetSerialFacturak()
        Dim isUnused As Boolean = False
        ' Placeholder {0} is the table dbSatellites, {1} is the ProgramCode taken from
        ' My.Resources.AssemblyName, and {2} is the expiration. The expiration is today plus 30
        ' days, formatted yyyy-MM-dd and then passed through CLS_Encryption.Encrypt, so the column
        ' holds the encrypted text, not a readable date. {2} appears before {1} in the SQL text
        ' even though it is the later argument.
        Dim sb As String = String.Format("UPDATE {0} SET SerialKey = null, ExpirationDate='{2}'  where ProgramCode = '{1}' ", "dbSatellites", My.Resources.AssemblyName, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(Format(Now.AddDays(30), "yyyy-MM-dd")))
        ' The affected row count returned by ExecuteNonQuery is ignored, so the method cannot tell
        ' whether a row with this ProgramCode was found.
        SqlHelper.ExecuteNonQuery(sb, [GLOBAL].CONFIG.CONN_STRING_BOOK)
    End Sub
    ''' <summary>
    ''' Widens the IdIntegrador column of the configuration header table to NVARCHAR(500) when its
    ''' current maximum length is below 500. It reports whether that change was made.
    ''' </summary>
    Public Function UpdateConfigIdIntegradorColumn() As Boolean
        Try
            ' The table lookup and the ALTER both use the system connection string from
            ' [GLOBAL].CONFIG, not the instance ConnectionString.
            Dim loBase As New eBook.DataLayer.CLS_MAESTRA() With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}

            Dim ldConfigTable As Object = loBase.GetHeaderTableName(m_BookNamePrefix)
            ' Returns False without touching the database schema when no header table is
            ' registered for the prefix.
            If String.IsNullOrEmpty(ldConfigTable) Then Return False
            Dim sb As New StringBuilder()
            ' When the column does not exist, the subquery yields NULL. The comparison with 500 is
            ' then not true in SQL, so the block is skipped and nothing is changed.
            sb.AppendLine($"IF (SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{ldConfigTable}' AND COLUMN_NAME = '{"IdIntegrador"}') < 500 BEGIN")
            sb.AppendLine($"  ALTER TABLE {ldConfigTable} ALTER COLUMN {"IdIntegrador"} NVARCHAR(500)")
            ' Returning a row only inside the IF block lets the caller tell the two outcomes apart
            ' with a single ExecuteScalar call.
            sb.AppendLine("  SELECT 1")
            sb.AppendLine("END;")
            ' The result is True only when the ALTER ran and the batch returned its marker row.
            Return SqlHelper.ExecuteScalar(sb.ToString(), [GLOBAL].CONFIG.SystemConnectionString) IsNot Nothing
        Catch ex As Exception
            ' Any failure, including ALTER errors raised by the database, is re-raised with the
            ' method name prefixed and no console output.
            Throw New Exception($"UpdateConfigIdIntegradorColumn: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Reads the SendFoliosToCentral flag from the configuration header table. It defaults to True
    ''' when the value is missing or the query fails, and returns False only when no table name can
    ''' be resolved or the stored value is false.
    ''' </summary>
    Public Function SendFoliosToCentral() As Boolean
        Try
            Dim loBase As New eBook.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim ldConfigTable = loBase.GetHeaderTableName(m_BookNamePrefix)
            If Not String.IsNullOrWhiteSpace(ldConfigTable) Then
                Dim sb As New StringBuilder
                ' Takes the value from the first row with NUM_DOC greater than zero, which skips
                ' rows whose NUM_DOC is zero or negative.
                sb.Append($"select top 1 SendFoliosToCentral from {ldConfigTable} where NUM_DOC>0;")
                Dim resultado = SqlHelper.ExecuteScalar(sb.ToString, ConnectionString)
                ' No matching row gives Nothing and a NULL column gives DBNull, and both mean
                ' True.
                If resultado Is Nothing OrElse IsDBNull(resultado) Then
                    Return True
                Else
                    ' A stored bit or integer converts as expected: 0 gives False and any non-zero
                    ' value gives True. A string must read "True" or "False", or the conversion
                    ' throws.
                    Return Convert.ToBoolean(resultado)
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Every exception, such as a missing SendFoliosToCentral column or a connection
            ' failure, is swallowed here and treated as True.
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns Object: either a DataTable from the carta porte
    ''' configuration table or Nothing.
    ''' </summary>
    Public Function GetCartaPorteConfigTable()
        Try
            Dim loBase As New eBook.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' Uses the separate "CP_GralConfig" book prefix instead of m_BookNamePrefix, but the
            ' same instance ConnectionString.
            Dim cartaPorteConfig = loBase.GetHeaderTableName("CP_GralConfig")
            If Not String.IsNullOrWhiteSpace(cartaPorteConfig) Then
                Dim sb As String = String.Format("select top 1 * from {0} where NUM_DOC > 0;", cartaPorteConfig)
                ' The DataTable holds at most one row, taken from the rows with NUM_DOC greater
                ' than zero. It can be empty when no such row exists.
                Return SqlHelper.ExecuteDatatable(sb, ConnectionString)
            End If
            ' Returned when no header table name is registered for CP_GralConfig, so callers must
            ' tell Nothing apart from an empty table.
            Return Nothing
        Catch ex As Exception
            ' Lookup and query failures are re-raised with the method name prefixed, unlike
            ' SendFoliosToCentral, which swallows them.
            Throw New Exception($"GetCartaPorteConfigTable: {ex.Message}")
        End Try
    End Function
End Class
End Namespace
