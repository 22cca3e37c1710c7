''' <summary>
''' Modal dialog where the user picks an addenda before the CFD is generated. The caller assigns
''' AddendaList to fill the combo box and OrderNumber to extend the instructions, shows the form,
''' and reads SelectedAddenda after an OK result.
''' </summary>
Public Class xFEC620010

    ' Variables privadas
    Private m_AddendaList As List(Of CLS_AddendaInfo)

#Region "Propiedades"

    ''' <summary>
    ''' Obtiene o establece la lista de addendas
    ''' </summary>
    Public Property AddendaList() As List(Of CLS_AddendaInfo)
        Get
            Return Me.m_AddendaList
        End Get
        Set(ByVal value As List(Of CLS_AddendaInfo))
            Me.m_AddendaList = value

            ' A Nothing or empty list is stored but adds no items; the items are added to whatever
            ' the combo box already holds.
            If Not (Me.m_AddendaList Is Nothing) AndAlso (Me.m_AddendaList.Count > 0) Then
                Dim objAddenda As CLS_AddendaInfo

                For Each objAddenda In Me.m_AddendaList
                    Me.AddendaComboBoxEdit.Properties.Items.Add(objAddenda)
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' Devuelve la addenda seleccionada por el usuario
    ''' </summary>
    Public ReadOnly Property SelectedAddenda() As CLS_AddendaInfo
        Get
            ' Returns Nothing while no entry is chosen.
            Return CType(Me.AddendaComboBoxEdit.EditValue, CLS_AddendaInfo)
        End Get
    End Property

    ''' <summary>
    ''' Establece el numero de pedido que se agrega a las instrucciones
    ''' </summary>
    Public WriteOnly Property OrderNumber() As String
        Set(ByVal value As String)
            ' Appends rather than replaces, so setting "123" twice leaves the label ending in
            ' "123123".
            Me.InstructionsLabelControl.Text &= value
        End Set
    End Property

#End Region

#Region "Metodos de los eventos"

    Private Sub CancelSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelSimpleButton.Click
        ' Closing a dialog without setting DialogResult leaves the caller with Cancel.
        Me.Close()
    End Sub

    Private Sub OKSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKSimpleButton.Click
        ' Without a selection the form stays open after the warning.
        If Not (Me.AddendaComboBoxEdit.EditValue Is Nothing) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Debe seleccionar una addenda para generar el CFD.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

End Class
