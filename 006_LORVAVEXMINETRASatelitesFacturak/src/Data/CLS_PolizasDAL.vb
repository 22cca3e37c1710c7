' Builds SQL text for accounting polizas from three text resources. Each method creates a
' CLS_MAESTRA that shares this instance's connection string, and uses it to resolve logical names
' such as "gComprobanteENC" into physical header or detail table names. It then replaces the
' placeholder tokens in the template with those names. String.Replace changes every occurrence of
' a token and leaves a template untouched if a token is absent. Nothing is executed here: each
' method only returns the finished text.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Namespace Data
Public Class CLS_PolizasDAL
    Private m_ConnectionString As String
    Sub New()
        If Not String.IsNullOrWhiteSpace(Procnasa.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Invoice template: four tokens are substituted, covering the master header, the comprobante
    ''' header and detail tables, and the general configuration header.
    ''' </summary>
    Public Function GatPolizaFacturaString() As String
        Try
            Dim oMaestra As New DataLayer.CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}

            Dim TableMaeHeadertName As String = oMaestra.GetHeaderTableName("gMaestra")

            Dim TableName As String = oMaestra.GetHeaderTableName("gComprobanteENC")
            Dim TablePartidasName As String = oMaestra.GetDetailTableName("gComprobanteENC")

            Dim TableConfigHeaderName As String = oMaestra.GetHeaderTableName("gGeneralConfig")
            Dim TableConfigDetailName As String = oMaestra.GetDetailTableName("eProduct")

            Dim Poliza As String
            Poliza = My.Resources.PolizaFactura
            Poliza = Poliza.Replace("DBENC49", TableMaeHeadertName)
            Poliza = Poliza.Replace("DBENC47", TableName)
            Poliza = Poliza.Replace("DBDET47", TablePartidasName)
            Poliza = Poliza.Replace("DBENC54", TableConfigHeaderName)

            Return Poliza
        Catch ex As Exception
            ' Only the message of the original error reaches the caller.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Supplier-invoice template: it uses the same master, comprobante and configuration tokens as
    ''' the invoice template, plus supplier, product-supplier and product header tables, for seven
    ''' substitutions in all.
    ''' </summary>
    Public Function GetPolizaProveedoresString() As String
        Try
            Dim oMaestra As New DataLayer.CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}

            Dim TableMaeHeadertName As String = oMaestra.GetHeaderTableName("gMaestra")

            Dim TableName As String = oMaestra.GetHeaderTableName("gComprobanteENC")
            Dim TablePartidasName As String = oMaestra.GetDetailTableName("gComprobanteENC")

            Dim TableSupplier As String = oMaestra.GetHeaderTableName("eSupplier")
            Dim TableProdSupplier As String = oMaestra.GetHeaderTableName("eProductSupplier")
            Dim TableConfigHeaderName As String = oMaestra.GetHeaderTableName("gGeneralConfig")
            Dim TableProdName As String = oMaestra.GetHeaderTableName("eProduct")


            Dim Poliza As String
            Poliza = My.Resources.PolizaFacturasProveedores
            Poliza = Poliza.Replace("DBENC49", TableMaeHeadertName)
            Poliza = Poliza.Replace("DBENC47", TableName)
            Poliza = Poliza.Replace("DBDET47", TablePartidasName)

            ' DBENC63 and DBENC64 resolve to the header tables for the logical names "eSupplier"
            ' and "eProductSupplier".
            Poliza = Poliza.Replace("DBENC63", TableSupplier)
            Poliza = Poliza.Replace("DBENC64", TableProdSupplier)

            Poliza = Poliza.Replace("DBENC54", TableConfigHeaderName)
            Poliza = Poliza.Replace("DBENC62", TableProdName)
            Return Poliza
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Credit-note template: it substitutes the comprobante header and detail tables, the master
    ''' header, and the header tables for the logical names "Clientes" and "ProductosClientes".
    ''' </summary>
    Public Function GetPolizanotaCreditoString() As String

        Try
            Dim oMaestra As New DataLayer.CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}

            Dim TableName As String = oMaestra.GetHeaderTableName("gComprobanteENC")
            Dim TablePartidasName As String = oMaestra.GetDetailTableName("gComprobanteENC")
            Dim TableMaeHeadertName As String = oMaestra.GetHeaderTableName("gMaestra")

            Dim TableClientHeaderName As String = oMaestra.GetHeaderTableName("Clientes")
            Dim TableProdClientHeaderName As String = oMaestra.GetHeaderTableName("ProductosClientes")

            Dim Poliza As String
            Poliza = My.Resources.PolizaNotaDeCredito
            Poliza = Poliza.Replace("DBENC47", TableName)
            Poliza = Poliza.Replace("DBDET47", TablePartidasName)
            Poliza = Poliza.Replace("DBENC49", TableMaeHeadertName)
            Poliza = Poliza.Replace("DBENC56", TableClientHeaderName)
            Poliza = Poliza.Replace("DBENC57", TableProdClientHeaderName)
            Return Poliza

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
End Namespace
