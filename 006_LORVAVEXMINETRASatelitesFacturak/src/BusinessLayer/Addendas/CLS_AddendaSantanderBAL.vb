' Adjusts the inherited addenda merge for one RFC. After the base merge has filled CfdInfo, this
' text in the CFDXML string is rewritten, but only when Addenda.Rfc equals the fixed value.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports CFDLib
Imports CFDLib.InvoiceTypes
Imports CFDLib.Entities
Imports CFDLib.Addendas
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Addendas


    Public Class CLS_AddendaSantanderBAL
        Inherits CLS_AddendaBAL

        Public Const AddendaTypeCode As String = "Santander"

        Public Sub New()

        End Sub

        Public Overrides Sub MergeCfdAndAddenda(
                            ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                            ByVal Addenda As CLS_AddendaInfo)

            MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)

            ' The base merge runs first so that the replacement works on its output.
            ' String.Replace is case-sensitive, changes every occurrence, and leaves the XML
            ' unchanged when the text is absent.
            If Addenda.Rfc = "BSM970519DU8" Then

                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsischemaLocation=", "xsi:schemaLocation=")

            End If

        End Sub


    End Class

End Namespace
