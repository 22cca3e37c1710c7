' Declares a public class with no fields, methods or events, so it adds no behavior of its own
' beyond what every .NET object already has.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Logic.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraCharts


Imports LORVAVEX.MINETRA.Satelites.Facturak

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Printing
Imports LORVAVEX.MINETRA.WinForms.Properties
Imports DevExpress.XtraReports.Parameters
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Presentation.Common
Imports System.Web.Services
Imports System.ServiceModel
Imports System.ServiceModel.Description

''' <summary>
''' Any instance of this class carries only the members inherited from Object.
''' </summary>
Public Class CFDCasrtas


End Class
