' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBD220010: opening and closing of an accounting
' system's periods. The period in process is the pair of project variables MesProceso and AnioProceso of ProgramName/SectionName;
' APERTURA sets it to the month and year the user picks, CIERRE moves it on to the month after it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBD220010
        Inherits Form

        Private ReadOnly Period As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "MMMM yyyy", .ShowUpDown = True, .Width = 200}
        Private ReadOnly Info As New Label With {.AutoSize = True}
        Public Property AccountingSystemInfo As CLS_AccountingSystemInfo
        Public Property ProgramName As String = ""
        Public Property SectionName As String = ""
        ''' <summary>APERTURA (open the month picked) or CIERRE (close the month in process).</summary>
        Public Property TipoDeProceso As String = "APERTURA"
        Public Property ConnectionString As String = ""

        Public Sub New()
            Text = "Periodos contables" : Size = New Size(420, 170) : StartPosition = FormStartPosition.CenterParent
            Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8)}
            panel.Controls.Add(Info) : panel.Controls.Add(Period)
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "Aceptar"}
            AddHandler ok.Click, AddressOf Accept
            buttons.Controls.AddRange({cancel, ok})
            Controls.Add(panel) : Controls.Add(buttons)
            CancelButton = cancel
            AddHandler Load, AddressOf ShowPeriod
        End Sub

        Private Function Variable(name As String) As CLS_ProjectVariableInfo
            Dim v = New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}.GetProjectVariable(ProgramName, SectionName, name)
            Return If(v, New CLS_ProjectVariableInfo With {.ProgramName = ProgramName, .SectionName = SectionName, .VariableName = name, .ValueType = "NUMERO"})
        End Function

        ' The period in process, this month when none is set yet.
        Private Function Current() As Date
            Dim mes = CInt(Variable("MesProceso").NumeroValue), anio = CInt(Variable("AnioProceso").NumeroValue)
            If mes < 1 OrElse mes > 12 OrElse anio < 1 Then Return New Date(Today.Year, Today.Month, 1)
            Return New Date(anio, mes, 1)
        End Function

        Private Sub ShowPeriod(sender As Object, e As EventArgs)
            Dim sistema = If(AccountingSystemInfo Is Nothing, "", AccountingSystemInfo.Name)
            Info.Text = String.Format("{0} {1}: periodo en proceso {2:MMMM yyyy}", If(TipoDeProceso = "CIERRE", "Cierre", "Apertura"), sistema, Current())
            Period.Value = If(TipoDeProceso = "CIERRE", Current().AddMonths(1), Current())
            Period.Enabled = TipoDeProceso <> "CIERRE"
        End Sub

        Private Sub Accept(sender As Object, e As EventArgs)
            Dim bal As New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}
            For Each v In {Tuple.Create("MesProceso", Period.Value.Month), Tuple.Create("AnioProceso", Period.Value.Year)}
                Dim info = Variable(v.Item1)
                info.NumeroValue = v.Item2
                bal.Save(info)
            Next
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
