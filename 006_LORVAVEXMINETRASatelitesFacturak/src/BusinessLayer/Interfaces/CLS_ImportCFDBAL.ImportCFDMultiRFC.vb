' Adds a multi-RFC import entry point that turns the result of the extended import routine into a
' plain success flag.
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.Web.UI
Imports CFDLib.v4_0_2_0.CFDRegister
Imports CFDLib.v4_0_2_0.DocumentsLib
Imports CFDLib.v4_0_2_0.XSD3_3
Imports CFDlibSerializer.v1_0_0_2
Imports ClosedXML
Imports MinetraCore.v5_2_4_2
Imports MinetraCore.v5_2_4_2.ConstantsMinetra.ConstantsCfdi
Imports MinetraCore.v5_2_4_2.ConstantsMinetra.ConstantsImportCore
Imports MinetraCore.v5_2_4_2.ConstantsMinetra.ConstntsFacturasElectronicas
Imports MinetraCore.v5_2_4_2.Utils
Imports MinetraCore.v5_2_4_2.UtilsSat
Imports MinetraData.v5_2_4_2
Imports MinetraLogic.v5_2_4_2
Imports Cryptography.v4_0_2_0
Imports DevExpress.XtraEditors
Imports LorvavexOCR.v1_0_0_0
Imports Procnasa.v5_2_4_2
Imports SpreadsheetGear
Imports ThoughtWorks.QRCode.Codec

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

#Region "Facturación multi-rfc"

        ''' <summary>
        ''' Passes path, version and row unchanged to ImportCfdEx_MultiRFC and returns True only
        ''' when that call yields something other than Nothing; callers get only the flag, not the
        ''' returned object.
        ''' </summary>
        Public Function ImportCFD_MultiRFC(XMLPath As String, Version As String, Row As DataRow) As Boolean
            'llamamos al contento anterior
            Return IIf(ImportCfdEx_MultiRFC(XMLPath, Version, Row) IsNot Nothing, True, False)
        End Function
#End Region

    End Class
End Namespace
