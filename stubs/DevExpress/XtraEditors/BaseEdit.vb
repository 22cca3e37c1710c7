' Stand-in for DevExpress.XtraEditors.BaseEdit: an editor control holding EditValue, shown through a standard inner control.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class BaseEdit
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private _value As Object
        Private _props As RepositoryItem
        Private _showing As Boolean
        Protected Friend Inner As Control
        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As EventHandler(Of ChangingEventArgs)
        Public Property StyleController As Object
        Public Property ErrorText As String
        Public Property IsModified As Boolean
        Public Property EnterMoveNextControl As Boolean
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Property MenuManager As Object
        Public Property ToolTip As String
        Public Property AllowHtmlTextInToolTip As DevExpress.Utils.DefaultBoolean

        Public Property [ReadOnly] As Boolean
            Get
                Return PropertiesCore.ReadOnly
            End Get
            Set(value As Boolean)
                PropertiesCore.ReadOnly = value
            End Set
        End Property

        Public Sub New()
            Size = New Size(100, 20)
            Inner = CreateInner()
            Inner.Dock = DockStyle.Fill
            Controls.Add(Inner)
            AddHandler Inner.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Inner.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler Inner.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler Inner.Click, Sub(s, e) OnClick(e)
            AddHandler Inner.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Inner.Leave, Sub(s, e) OnLeave(e)
            AddHandler Inner.Enter, Sub(s, e) OnEnter(e)
        End Sub

        Protected Overridable Function CreateInner() As Control
            Return New TextBox()
        End Function

        Protected Overridable Function CreateProperties() As RepositoryItem
            Return New RepositoryItem()
        End Function

        Protected ReadOnly Property PropertiesCore As RepositoryItem
            Get
                If _props Is Nothing Then
                    _props = CreateProperties()
                    AddHandler _props.Changed, Sub() If IsHandleCreated Then ApplyProperties()
                End If
                Return _props
            End Get
        End Property

        Public ReadOnly Property Properties As RepositoryItem
            Get
                Return PropertiesCore
            End Get
        End Property

        Public Overridable Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(value, _value) Then Return
                Dim e As New ChangingEventArgs(_value, value)
                RaiseEvent EditValueChanging(Me, e)
                If e.Cancel Then ShowValue() : Return
                _value = value
                ShowValue()
                OnEditValueChanged()
            End Set
        End Property

        Protected Overridable Sub OnEditValueChanged()
            IsModified = True
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            PropertiesCore.RaiseEditValueChanged(Me)
        End Sub

        ''' <summary>Puts EditValue into the inner control.</summary>
        Protected Sub ShowValue()
            If _showing Then Return
            _showing = True
            Try
                ShowValueCore(_value)
            Finally
                _showing = False
            End Try
        End Sub

        Protected Overridable Sub ShowValueCore(value As Object)
            Inner.Text = FormatValue(value)
        End Sub

        Protected Overridable Function FormatValue(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return PropertiesCore.DisplayFormat.GetDisplayText(value)
        End Function

        ''' <summary>Called by the inner control when the user changes the value.</summary>
        Protected Sub UserChanged(value As Object)
            If _showing Then Return
            _showing = True
            Try
                EditValue = value
            Finally
                _showing = False
            End Try
        End Sub

        Public Overrides Property Text As String
            Get
                Return If(Inner Is Nothing, "", Inner.Text)
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ApplyProperties()
        End Sub

        ''' <summary>Applies the Properties (read-only, items, data source...) to the inner control.</summary>
        Protected Overridable Sub ApplyProperties()
            Inner.Enabled = Enabled
            ShowValue()
        End Sub

        Public Overridable Sub SelectAll()
            Dim tb = TryCast(Inner, TextBoxBase)
            If tb IsNot Nothing Then tb.SelectAll()
        End Sub

        Public Sub Reset()
            EditValue = Nothing
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Inner.Focus()
        End Sub

        ''' <summary>
        ''' Empty here, so settings made between BeginInit and EndInit take effect at once;
        ''' DevExpress editors hold their updates until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
