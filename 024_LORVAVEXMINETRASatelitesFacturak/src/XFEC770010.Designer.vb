<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XFEC770010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        lstDetalles = New System.Windows.Forms.ListView()
        SuspendLayout()
        ' 
        ' lstDetalles
        ' 
        lstDetalles.Dock = System.Windows.Forms.DockStyle.Fill
        lstDetalles.Location = New System.Drawing.Point(0, 0)
        lstDetalles.Name = "lstDetalles"
        lstDetalles.Size = New System.Drawing.Size(681, 380)
        lstDetalles.TabIndex = 0
        lstDetalles.UseCompatibleStateImageBehavior = False
        lstDetalles.View = System.Windows.Forms.View.Details
        ' 
        ' XFEC770010
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(681, 380)
        Controls.Add(lstDetalles)
        Name = "XFEC770010"
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Problemas de Existencia"
        ResumeLayout(False)

    End Sub
    Friend WithEvents lstDetalles As ListView
End Class
