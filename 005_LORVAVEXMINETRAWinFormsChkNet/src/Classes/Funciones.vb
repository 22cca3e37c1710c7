' Builds DevExpress image combo box editors for status columns in three families: process status,
' license status and product update status. Each family has three shared functions: one loads
' icons from My.Resources into an ImageCollection, one builds the ImageComboBoxItem array, and one
' wires both into a RepositoryItemImageComboBox. Each item links an enum value to an image
' position, so the order of AddImage calls and the image index given to each item must stay in
' step. Every call builds new collections and items, so callers share no state.
Namespace Classes

    Public Class Funciones

#Region "Get Status Images"

        ''' <summary>
        ''' Images are indexed by insertion order, 0 to 3. This lines up with StatusProcess
        ''' Processing through Fail, which are used as both value and image index.
        ''' </summary>
        Public Shared Function GetStatusImages() As DevExpress.Utils.ImageCollection
            Try
                Dim Collection As New DevExpress.Utils.ImageCollection
                Collection.AddImage(My.Resources.wait_16px)
                Collection.AddImage(My.Resources.download_16px)
                Collection.AddImage(My.Resources.accept_16px)
                Collection.AddImage(My.Resources.cancel_16px)

                Return Collection
            Catch ex As Exception
                Throw New Exception(String.Format("GetTaskImages: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' A grid cell holding a StatusProcess value shows the item whose Value matches it. Large
        ''' and small images share one collection, so the item's image index resolves the same way
        ''' in either size.
        ''' </summary>
        Public Shared Function GetStatusRepositoryItemImageComboBox(ShowDescription As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Try
                Dim Images As DevExpress.Utils.ImageCollection = GetStatusImages()
                Dim RepositoryItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
                ' AutoHeight off lets the editor take the height of the grid cell instead of
                ' sizing itself.
                RepositoryItem.AutoHeight = False
                RepositoryItem.LargeImages = Images
                RepositoryItem.SmallImages = Images
                RepositoryItem.Items.AddRange(GetStatusImageComboBoxItem)
                ' In icon-only mode the glyph is centred and every description is blanked after
                ' the items are added. The values and image indices stay as they are, so matching
                ' still works and only the text disappears.
                If Not ShowDescription Then
                    RepositoryItem.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
                    For Each item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In RepositoryItem.Items
                        item.Description = String.Empty
                    Next
                End If

                Return RepositoryItem
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' On failure this shows a warning box and returns Nothing instead of throwing, unlike the
        ''' image loaders, which rethrow with a prefixed message.
        ''' </summary>
        Public Shared Function GetStatusImageComboBoxItem() As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
            Dim ImageComboBoxItems As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
            Try
                ' Each item takes description, value and image index. Here the value and the index
                ' are the same enum, so Success (2) shows the accept icon at position 2.
                ImageComboBoxItems = {
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Processando...", StatusProcess.Processing, StatusProcess.Processing),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Descargando...", StatusProcess.Downloading, StatusProcess.Downloading),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Completado", StatusProcess.Success, StatusProcess.Success),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Error", StatusProcess.Fail, StatusProcess.Fail)
                }
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("GetStatusImageComboBoxItem: {0}", ex.Message), "Información", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            End Try

            Return ImageComboBoxItems
        End Function

#End Region

#Region "Get Status License Product Images"

        ''' <summary>
        ''' The three icons at positions 0 to 2 are addressed by the literal indices in
        ''' GetStatusLicenseImageComboBoxItem, not by enum values.
        ''' </summary>
        Public Shared Function GetStatusLicenseImages() As DevExpress.Utils.ImageCollection
            Try
                Dim Collection As New DevExpress.Utils.ImageCollection
                Collection.AddImage(My.Resources.accept_16px)
                Collection.AddImage(My.Resources.warning_16px)
                Collection.AddImage(My.Resources.error_16px)

                Return Collection
            Catch ex As Exception
                Throw New Exception(String.Format("GetStatusLicenseImages: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' This follows the same construction as the process editor. Plural picks between singular
        ''' labels, for one license, and plural labels, for summary rows.
        ''' </summary>
        Public Shared Function GetStatusLicenseRepositoryItemImageComboBox(ShowDescription As Boolean, Plural As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Try
                Dim Images As DevExpress.Utils.ImageCollection = GetStatusLicenseImages()
                Dim RepositoryItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
                RepositoryItem.AutoHeight = False
                RepositoryItem.LargeImages = Images
                RepositoryItem.SmallImages = Images
                RepositoryItem.Items.AddRange(GetStatusLicenseImageComboBoxItem(Plural))
                If Not ShowDescription Then
                    RepositoryItem.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
                    For Each item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In RepositoryItem.Items
                        item.Description = String.Empty
                    Next
                End If

                Return RepositoryItem
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' As with the process items, a failure shows a warning and leaves the result Nothing.
        ''' </summary>
        Public Shared Function GetStatusLicenseImageComboBoxItem(Plural As Boolean) As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
            Dim ImageComboBoxItems As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
            Try
                ' The enum values start at 1, but the image indices start at 0. For example,
                ' Expired has value 3 and image index 2, which is error_16px, so the value and the
                ' index differ by one here.
                ImageComboBoxItems = {
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural = True, "Activas", "Activa"), StatusLicenseProduct.Activated, 0),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural = True, "Alguno proximo a expirar", "Proximo a expirar"), StatusLicenseProduct.NearExpired, 1),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural = True, "Alguno a expirado", "Expirada"), StatusLicenseProduct.Expired, 2)
                }
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("GetStatusImageComboBoxItem: {0}", ex.Message), "Información", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            End Try

            Return ImageComboBoxItems
        End Function

#End Region

#Region "Get Status Product Images"

        ''' <summary>
        ''' The five icons sit at positions 0 to 4. The product items reference only positions 2 and
        ''' 4, because they use the StatusProduct values directly as indices.
        ''' </summary>
        Public Shared Function GetStatusProductImages() As DevExpress.Utils.ImageCollection
            Try
                Dim Collection As New DevExpress.Utils.ImageCollection
                Collection.AddImage(My.Resources.minus_16px)
                Collection.AddImage(My.Resources.wait_16px)
                Collection.AddImage(My.Resources.accept_16px)
                Collection.AddImage(My.Resources.error_16px)
                Collection.AddImage(My.Resources.info_16px)

                Return Collection
            Catch ex As Exception
                Throw New Exception(String.Format("GetStatusLicenseImages: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Plural is passed through to choose between per-product labels and summary labels.
        ''' ShowDescription then decides whether those labels are shown at all.
        ''' </summary>
        Public Shared Function GetStatusProductRepositoryItemImageComboBox(ShowDescription As Boolean, Plural As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Try
                Dim Images As DevExpress.Utils.ImageCollection = GetStatusProductImages()
                Dim RepositoryItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
                RepositoryItem.AutoHeight = False
                RepositoryItem.LargeImages = Images
                RepositoryItem.SmallImages = Images
                RepositoryItem.Items.AddRange(GetStatusProductImageComboBoxItem(Plural))
                If Not ShowDescription Then
                    RepositoryItem.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
                    For Each item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In RepositoryItem.Items
                        item.Description = String.Empty
                    Next
                End If

                Return RepositoryItem
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' This builds two items, one per StatusProduct member. Any other cell value matches no
        ''' item.
        ''' </summary>
        Public Shared Function GetStatusProductImageComboBoxItem(Plural As Boolean) As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
            Dim ImageComboBoxItems As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
            Try
                ' The image index equals the enum value. Updated (2) shows accept_16px at position
                ' 2, and UpdateAvailable (4) shows info_16px at position 4.
                ImageComboBoxItems = {
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural = True, "Productos Actualizados", "Actualizado"), StatusProduct.Updated, StatusProduct.Updated),
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural = True, "Actualizaciones Disponibles", "Actualización Disponible"), StatusProduct.UpdateAvailable, StatusProduct.UpdateAvailable)
                }
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("GetStatusImageComboBoxItem: {0}", ex.Message), "Información", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            End Try

            Return ImageComboBoxItems
        End Function

#End Region

#Region "Enumeraciones"

        ''' <summary>
        ''' The implicit values are 0 to 3. They serve as the image indices into GetStatusImages, so
        ''' reordering the members changes which icon each status shows.
        ''' </summary>
        Public Enum StatusProcess
            Processing
            Downloading
            Success
            Fail
        End Enum

        ''' <summary>
        ''' The values start at 1, so NearExpired is 2 and Expired is 3. The license items use the
        ''' fixed image indices 0 to 2 rather than these values.
        ''' </summary>
        Public Enum StatusLicenseProduct
            Activated = 1 '=> Activadas
            NearExpired
            Expired
        End Enum

        ''' <summary>
        ''' The explicit values 2 and 4 double as positions in GetStatusProductImages. Changing
        ''' them, or the order of AddImage calls, changes the icon shown.
        ''' </summary>
        Public Enum StatusProduct
            Updated = 2 '=> Productos Actualizados
            UpdateAvailable = 4 '=> Actualizaciones Disponibles
        End Enum

#End Region

    End Class

End Namespace
