' Keeps the gallery folder chosen in the explorer panel across changes by storing its display text
' in SelectedGalleryInExplorer. ShowGalleryFolderExplorerIconView selects the panel's mode:
' thumbnail controls, or a TreeView. GetSelectedGalleryFldrFromExplorer reads the current choice
' into that field. SetSelectedGalleryFldrInExplorer applies the stored text back to the panel's
' controls, so it restores whatever the last read captured.
#Region "Imports"

Imports GaltaRio.UC.DI_UCThumbnailViewerControl
#End Region

Partial Public Class frmGallery
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Enums"

    ''' <summary>
    ''' Several names share one value, so views compare equal whichever name is used, but ToString
    ''' on such a value may return any of its names.
    ''' </summary>
    Public Enum GalleryPresentationView As Integer
        ClassicView = 0
        Tiles = 1
        Details = 2
        ' Other names the code uses for the same views.
        Classic = 0
        Folders = 0
        TileView = 1
        DetailsView = 2
        Table = 2
    End Enum

#End Region

#Region "Fields"

#End Region

#Region "Private Methods"

    Private Sub GetSelectedGalleryFldrFromExplorer()
        ' Cleared first so the field ends empty when nothing selected is found.
        SelectedGalleryInExplorer = String.Empty

        If ShowGalleryFolderExplorerIconView = True Then
            For Each c As Control In rtlpnlTileExplorer.Controls

                If TypeOf c Is ThumbnailViewerControl Then

                    If CType(c, ThumbnailViewerControl).ThumbnailSelected = True Then

                        ' A selected thumbnail with empty text is skipped, and the first selected
                        ' thumbnail with text wins.
                        If Not String.IsNullOrEmpty(CType(c, ThumbnailViewerControl).ThumbnailText) Then
                            SelectedGalleryInExplorer = CType(c, ThumbnailViewerControl).ThumbnailText
                            Exit For
                        End If

                    End If

                End If
            Next
        Else
            ' The loop does not stop at a TreeView, so with several TreeViews the last one decides
            ' the result.
            For Each c As Control In rtlpnlTileExplorer.Controls
                If TypeOf c Is TreeView Then
                    Try
                        ' With no selected node, SelectedNode is Nothing, and the resulting
                        ' exception is caught so the field is left empty.
                        SelectedGalleryInExplorer = CType(c, TreeView).SelectedNode.Text
                    Catch ex As Exception
                        SelectedGalleryInExplorer = String.Empty
                    End Try
                End If
            Next
        End If
    End Sub

    Private Sub SetSelectedGalleryFldrInExplorer()
        ' An empty stored name means every selection in the panel is cleared instead.
        If Not String.IsNullOrEmpty(SelectedGalleryInExplorer) Then
            If ShowGalleryFolderExplorerIconView = True Then
                For Each c As Control In rtlpnlTileExplorer.Controls

                    If TypeOf c Is ThumbnailViewerControl Then

                        ' Every thumbnail whose text equals the stored name is selected and
                        ' bolded, and all others are unselected.
                        If CType(c, ThumbnailViewerControl).ThumbnailText = SelectedGalleryInExplorer Then
                            CType(c, ThumbnailViewerControl).ThumbnailSelected = True
                            CType(c, ThumbnailViewerControl).ShowThumbnailTextInBold = True
                        Else
                            CType(c, ThumbnailViewerControl).ThumbnailSelected = False
                            CType(c, ThumbnailViewerControl).ShowThumbnailTextInBold = False
                        End If

                    End If
                Next
            Else
                For Each c As Control In rtlpnlTileExplorer.Controls
                    If TypeOf c Is TreeView Then
                        Try
                            ' Only top-level nodes are compared, and when none matches, the tree's
                            ' current selection is left unchanged.
                            For Each tn As TreeNode In CType(c, TreeView).Nodes

                                If tn.Text = SelectedGalleryInExplorer Then
                                    CType(c, TreeView).SelectedNode = tn
                                    Exit For
                                End If

                            Next
                        Catch ex As Exception
                            ' A failure while matching discards the stored name.
                            SelectedGalleryInExplorer = String.Empty
                        End Try
                    End If
                Next
            End If
        Else
            If ShowGalleryFolderExplorerIconView = True Then
                For Each c As Control In rtlpnlTileExplorer.Controls

                    If TypeOf c Is ThumbnailViewerControl Then
                        CType(c, ThumbnailViewerControl).ThumbnailSelected = False
                        CType(c, ThumbnailViewerControl).ShowThumbnailTextInBold = False
                    End If

                Next
            Else
                For Each c As Control In rtlpnlTileExplorer.Controls
                    If TypeOf c Is TreeView Then
                        CType(c, TreeView).SelectedNode = Nothing
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub SplitterRtlTileView_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitterRtlTileView.SplitterMoved
    End Sub

#End Region

End Class
