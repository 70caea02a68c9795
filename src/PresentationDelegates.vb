' Declares callback signatures: two pass a presentation's id and full path, four take no arguments
' and stand for saves of map, graph, gallery and table presentations, and two carry a map legend
' form and theme.
Imports GaltaRio.Lib.DI_LibBAL
Public Delegate Sub RefreshEditedPresentationDelegate(ByVal presId As Integer, ByVal presFullPath As String)
Public Delegate Sub AddPresentationToGalleryDelegate(ByVal presId As Integer, ByVal presFullPath As String)

Public Delegate Sub MapPresentationSaveDelegate()
Public Delegate Sub GraphPresentationSaveDelegate()
Public Delegate Sub GalleryPresentationSaveDelegate()
Public Delegate Sub TablePresentationSaveDelegate()

''' <summary>
''' The form is passed ByRef, so a handler can replace the caller's reference, not just use the
''' object.
''' </summary>
Public Delegate Sub MapLegendEventArgs(ByRef frmMapLoadTheme As Object, ByVal plfLegendFileName As String, ByVal currentTheme As UI.Presentations.Map.Theme)
Public Delegate Sub MapLegendCancelledEventArgs(ByRef frmMapLoadTheme As Object, ByVal currentTheme As UI.Presentations.Map.Theme)
