' Stand-in for DevExpress.Utils.ImageCollection: a list of images, indexed and keyed, that bars and buttons take their glyphs from.
Namespace DevExpress.Utils
    ''' <summary>
    ''' Keeps its images in one WinForms ImageList at 32-bit colour depth, and Images wraps that
    ''' list anew on each call. ImageStream copies the images out to a streamer, or replaces them
    ''' from one, and ignores Nothing. InsertImage clamps the index to the count and rebuilds the
    ''' whole list, keys included, to insert there. BeginInit and EndInit do nothing.
    ''' </summary>
    Public Class ImageCollection
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly List As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Images As ImageItems
            Get
                Return New ImageItems(List)
            End Get
        End Property

        ' The images; the designer names keys for images a blank resource lacks, which then stand as blank images.
        Public Class ImageItems
            Private ReadOnly L As ImageList

            Friend Sub New(list As ImageList)
                L = list
            End Sub

            Default Public ReadOnly Property Item(index As Integer) As Image
                Get
                    Return L.Images(index)
                End Get
            End Property

            Public Sub SetKeyName(index As Integer, name As String)
                While L.Images.Count <= index
                    L.Images.Add(New Bitmap(L.ImageSize.Width, L.ImageSize.Height))
                End While
                L.Images.SetKeyName(index, name)
            End Sub
        End Class

        Public Property ImageSize As Size
            Get
                Return List.ImageSize
            End Get
            Set(value As Size)
                List.ImageSize = value
            End Set
        End Property

        Public Property ImageStream As ImageCollectionStreamer
            Get
                Dim s As New ImageCollectionStreamer()
                For Each i As Image In List.Images
                    s.Images.Add(i)
                Next
                Return s
            End Get
            Set(value As ImageCollectionStreamer)
                If value Is Nothing Then Return
                List.Images.Clear()
                For Each i In value.Images
                    List.Images.Add(i)
                Next
            End Set
        End Property

        Public Sub InsertImage(image As Image, name As String, resourceType As Type, index As Integer)
            If image Is Nothing Then Return
            If index > List.Images.Count Then index = List.Images.Count
            Dim all = List.Images.Cast(Of Image)().ToList()
            Dim keys = Enumerable.Range(0, all.Count).Select(Function(i) List.Images.Keys(i)).ToList()
            all.Insert(index, image) : keys.Insert(index, name)
            List.Images.Clear()
            For i = 0 To all.Count - 1
                List.Images.Add(keys(i), all(i))
            Next
        End Sub

        Public Sub AddImage(image As Image, Optional name As String = Nothing)
            List.Images.Add(If(name, ""), image)
        End Sub

        Friend ReadOnly Property ImageList As ImageList
            Get
                Return List
            End Get
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
