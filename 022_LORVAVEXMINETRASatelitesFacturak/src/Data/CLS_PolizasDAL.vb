' Builds SQL text for three póliza scripts. Each takes a script from the project resources and
' replaces placeholder tokens with real table names looked up through CLS_MAESTRA. Every method
' creates its own CLS_MAESTRA and hands it this instance's connection string, so ConnectionString
' must be set, by the constructor or by the caller, before any call. The returned text is not
' executed here.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Data
    Public Class CLS_PolizasDAL
        Private m_ConnectionString As String
        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
            End Set
        End Property
        Public Sub New()
            ' Without a global value, ConnectionString stays Nothing and the lookups below receive
            ' Nothing.
            If Not String.IsNullOrWhiteSpace(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub
        ''' <summary>
        ''' The detail table name of gComprobanteENC, not a header name, replaces DBDET47.
        ''' </summary>
        Public Function GatPolizaFacturaString() As String
            Try

                Dim DL As New CLS_MAESTRA
                DL.ConnectionString = m_ConnectionString
                Dim ConfigTable As String = DL.GetHeaderTableName("gMaestra")
                Dim gComprobanteENCTable As String = DL.GetHeaderTableName("gComprobanteENC")
                Dim gComprobanteDETTable As String = DL.GetDetailTableName("gComprobanteENC")
                Dim gGeneralConfigTable As String = DL.GetHeaderTableName("gGeneralConfig")
                Dim eProductTable As String = DL.GetDetailTableName("eProduct")
                Dim poliza As String = My.Resources.PolizaFactura

                ' Each Replace works on the previous result and changes every case-sensitive
                ' occurrence of its token. A token missing from the script leaves the text
                ' unchanged without error.
                Dim rs1 As String = poliza.Replace("DBENC49", ConfigTable)
                Dim rs2 As String = rs1.Replace("DBENC47", gComprobanteENCTable)
                Dim rs3 As String = rs2.Replace("DBDET47", gComprobanteDETTable)
                Dim rs4 As String = rs3.Replace("DBENC54", gGeneralConfigTable)

                Return rs4
            Catch ex As Exception
                ' Only the message is kept. The original exception type and stack trace are lost
                ' here and in the two sibling methods.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' The supplier script takes seven substitutions. Here eProduct resolves through
        ''' GetHeaderTableName, and its name replaces DBENC62.
        ''' </summary>
        Public Function GetPolizaProveedoresString() As String
            Try
                Dim DL As New CLS_MAESTRA
                DL.ConnectionString = m_ConnectionString
                Dim ConfigTable As String = DL.GetHeaderTableName("gMaestra")
                Dim gComprobanteENCTable As String = DL.GetHeaderTableName("gComprobanteENC")
                Dim gComprobanteDETTable As String = DL.GetDetailTableName("gComprobanteENC")
                Dim eSupplierTable As String = DL.GetHeaderTableName("eSupplier")
                Dim eProductSupplierTable As String = DL.GetHeaderTableName("eProductSupplier")
                Dim gGeneralConfigTable As String = DL.GetHeaderTableName("gGeneralConfig")
                Dim eProductTable As String = DL.GetHeaderTableName("eProduct")
                Dim poliza As String = My.Resources.PolizaFacturasProveedores

                Dim rs1 As String = poliza.Replace("DBENC49", ConfigTable)
                Dim rs2 As String = rs1.Replace("DBENC47", gComprobanteENCTable)
                Dim rs3 As String = rs2.Replace("DBDET47", gComprobanteDETTable)
                Dim rs4 As String = rs3.Replace("DBENC63", eSupplierTable)
                Dim rs5 As String = rs4.Replace("DBENC64", eProductSupplierTable)
                ' The order of these replacements does not matter as long as no resolved table
                ' name itself contains a later token.
                Dim rs54 As String = rs5.Replace("DBENC54", gGeneralConfigTable)
                Dim rs6 As String = rs54.Replace("DBENC62", eProductTable)
                Return rs6
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' The credit-note script takes five substitutions. Clientes and ProductosClientes fill
        ''' DBENC56 and DBENC57, and gMaestra fills DBENC49 as in the other scripts.
        ''' </summary>
        Public Function GetPolizanotaCreditoString() As String
            Try
                Dim DL As New CLS_MAESTRA
                DL.ConnectionString = m_ConnectionString
                Dim gComprobanteENCTable As String = DL.GetHeaderTableName("gComprobanteENC")
                Dim gComprobanteDETTable As String = DL.GetDetailTableName("gComprobanteENC")
                Dim gMaestraTable As String = DL.GetHeaderTableName("gMaestra")
                Dim ClientesTable As String = DL.GetHeaderTableName("Clientes")
                Dim ProductosClientesTable As String = DL.GetHeaderTableName("ProductosClientes")
                Dim poliza As String = My.Resources.PolizaNotaDeCredito

                Dim rs2 As String = poliza.Replace("DBENC47", gComprobanteENCTable)
                Dim rs3 As String = rs2.Replace("DBDET47", gComprobanteDETTable)
                Dim rs4 As String = rs3.Replace("DBENC49", gMaestraTable)
                Dim rs5 As String = rs4.Replace("DBENC56", ClientesTable)
                Dim rs6 As String = rs5.Replace("DBENC57", ProductosClientesTable)
                Return rs6
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

    End Class
End Namespace
