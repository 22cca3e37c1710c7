' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItem: the settings of an editor (read-only, format,
' buttons...), shared by a standalone editor or a grid column.
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItem
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private _readOnly As Boolean
        Friend Event Changed As EventHandler
        Public Event EditValueChanged As EventHandler
        Public Event Click As EventHandler
        Public Event EditValueChanging As EventHandler(Of Controls.ChangingEventArgs)
        ''' <summary>
        ''' Of the settings below, only ReadOnly raises Changed when set; the rest are plain
        ''' auto-properties, so a bound editor sees them only after EndInit, EndUpdate or CopyFrom
        ''' raises Changed.
        ''' </summary>
        Public Property Name As String
        Public Property Tag As Object
        Public Property AutoHeight As Boolean = True
        Public Property AllowFocused As Boolean = True
        Public Property NullText As String = ""
        Public Property AllowHtmlDraw As DevExpress.Utils.DefaultBoolean
        Public Property NullValuePrompt As String
        Public Property NullValuePromptShowForEmptyValue As Boolean
        Public Property EditValueChangedFiringMode As Controls.EditValueChangedFiringMode
        Public Property DisplayFormat As New FormatInfo()
        Public Property EditFormat As New FormatInfo()
        Public Property ExportMode As ExportMode
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceDisabled As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public ReadOnly Property Mask As Object = New OptionBag()
        Public Property BorderStyle As Controls.BorderStyles

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                OnChanged()
            End Set
        End Property

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseEditValueChanged(sender As Object)
            RaiseEvent EditValueChanged(sender, EventArgs.Empty)
        End Sub

        Friend Sub RaiseClick(sender As Object)
            RaiseEvent Click(sender, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            OnChanged()
        End Sub

        ''' <summary>Takes the settings of another item of the same kind (a bar editor's Edit).</summary>
        Friend Sub CopyFrom(other As RepositoryItem)
            If other Is Nothing OrElse Not Me.GetType().IsAssignableFrom(other.GetType()) Then Return
            For Each p In Me.GetType().GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0)
                p.SetValue(Me, p.GetValue(other))
            Next
            For Each f In {"Items", "Buttons", "Columns"}
                Dim p = Me.GetType().GetProperty(f)
                If p IsNot Nothing AndAlso Not p.CanWrite Then
                    Dim mine = TryCast(p.GetValue(Me), IList), theirs = TryCast(p.GetValue(other), IList)
                    If mine IsNot Nothing AndAlso theirs IsNot Nothing Then
                        mine.Clear()
                        For Each x In theirs : mine.Add(x) : Next
                    End If
                End If
            Next
            AddHandler other.Changed, Sub() CopyFrom(other)
            OnChanged()
        End Sub

        ''' <summary>
        ''' BeginUpdate does nothing here, so each ReadOnly change still raises Changed at once;
        ''' DevExpress holds updates back until the matching EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            OnChanged()
        End Sub
    End Class
End Namespace
