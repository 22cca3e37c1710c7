' Builds and tears down the ribbon form declared as a partial class, and declares the form-level
' fields that its other partial parts share. The fields start as empty strings, False, zero or an
' empty payment list, so code elsewhere sees those values until it sets them.
Imports LORVAVEX.MINETRA.CORE.General
Imports LORVAVEX.MINETRA.CORE.Extensions
Imports LORVAVEX.MINETRA.LOGIC.BaseDeDatos
Imports LORVAVEX.MINETRA.PRESENTATION.Utility
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.PRINTING.Tools
Imports LORVAVEX.MINETRA.PRINTING.enumsPRT
Imports LORVAVEX.PROCNASA.LogicObject
Imports LORVAVEX.MINETRA.WinForms.eBookInterfases
Imports LORVAVEX.PROCNASA.Cliente
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Utilerias.Help
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Utilerias.CFDBase
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms

    Dim Campos As String = ""
    Dim CamposSimples As String = ""
    Dim CanceladoEnZalrevik As Boolean = False
    Dim seActualizoEnZalrevik As Boolean = False
    Dim PagosTest As New List(Of CLS_Pago)
    Dim m_IsReciboNet As Boolean = False
    Dim IdZalrevikProject As Integer = 0
    Dim IsZalrevikActivate As Boolean = False
    Dim ConnectionString As String = String.Empty

    ''' <summary>
    ''' InitializeComponent must run first so the designer-created controls exist before any other
    ''' member uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit dispose, and only if a component
        ' container was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the form's own resources are released.
        MyBase.Dispose(disposing)
    End Sub

End Class
