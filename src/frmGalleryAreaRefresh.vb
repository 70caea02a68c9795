' A modal area picker: the user chooses areas in a tree, and the dialog returns their IDs and
' names. The caller sets DbConnection, DbQuery, FileNameWithPath and PresentationType before
' showing it. Load configures the tree with preferences read from the presentation file. OK then
' queries the chosen IDs and fills SelectedArea before closing. Activated pushes the adaptation's
' theme colours into shared utility settings.
Imports System.IO
Imports System.Text
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibDAL.Collection
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries


Public Class frmGalleryAreaRefresh

    Private moUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
    Private _SelectedArea As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Load and OK both read this, so DbConnection must be set before the form is shown.
    ''' </summary>
    Private _DbConnection As DIConnection = _DbConnection
    Private _DbQuery As DIQueries = _DbQuery
    Private _FileNameWithPath As String
    ''' <summary>
    ''' Defaults to Gallery. Load checks only for Report, so any other value keeps the auto selector
    ''' visible.
    ''' </summary>
    Private _PresentationType As [Global].ReplicateType = ReplicateType.Gallery

    Private Sub frmGalleryAreaRefresh_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on every activation, so the shared colours follow the adaptation each time this
        ' form regains focus.
        UC.Common.CommonUtility.SeparatorColor = goAdaptation.Graphics.SepratorColor
        UC.Common.CommonUtility.GradientBackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantBgColor)
        UC.Common.CommonUtility.GradientBackColor1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0))
        UC.Common.CommonUtility.GradientBackColor2 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1))
        UC.Common.CommonUtility.GradientBackColorToolbar1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(0))
        UC.Common.CommonUtility.GradientBackColorToolbar2 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(1))
    End Sub

    Private Sub frmGalleryAreaReferesh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplyLanguageSettings()
        moUserPreference = [Global].goUserPreference.Clone

        treeSelectionControl.TreeType = UC.DI_UCTreeControl.TreeType.Area
        treeSelectionControl.DITreeControl.EnableContextMenu = True
        treeSelectionControl.DITreeControl.AreaTreeDisplay = UC.DI_UCTreeControl.TreeDisplayType.ID_Name
        treeSelectionControl.ShowAutoSelector = True
        treeSelectionControl.ShowAreaLevelSelector = False
        ' AndAlso means the extension is read only for Report, so FileNameWithPath must be set in
        ' that case or ToLower fails on a missing extension.
        If _PresentationType = ReplicateType.Report _
            AndAlso Path.GetExtension(_FileNameWithPath).ToLower = ".xls" Then
            treeSelectionControl.ShowAutoSelector = False
        End If

        treeSelectionControl.GlobalColor = ColorTranslator.FromHtml([Global].goUserPreference.General.GlobalColor)
        ' The tree gets a Temp folder under the stock folder and the preferences stored in the
        ' presentation file, not the global ones.
        treeSelectionControl.LoadTreeSelectionControl(_DbConnection, _
        _DbQuery, [Global].gsLanguageFilePath, [Global].gsFldrStock & "Temp", GetPresentationUserPrefrence)
        ' A fresh dictionary is created on each load, replacing anything assigned through
        ' SelectedArea beforehand, so OK always fills an empty one.
        _SelectedArea = New Dictionary(Of Integer, String)

    End Sub

    ''' <summary>
    ''' To get selected areas after user press ok button
    ''' </summary>
    Public Property SelectedArea() As Dictionary(Of Integer, String)
        Get
            Return _SelectedArea
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _SelectedArea = value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' With nothing selected, OK does nothing and the dialog stays open, so SelectedArea stays
        ' empty.
        If treeSelectionControl.SelectedNIds.Count > 0 Then
            Dim aNids As New StringBuilder
            Dim sNids As String = String.Empty
            Dim iDataReader As IDataReader
            For Each sAreaNid As String In treeSelectionControl.SelectedNIds
                ' Each ID gets a leading comma. For IDs 3 and 7 this builds ",3,7", and
                ' Substring(1) below turns that into "3,7" for the query filter.
                aNids.Append("," & sAreaNid)
            Next
            If aNids.Length > 0 Then
                sNids = aNids.ToString.Substring(1)
            End If
            iDataReader = _DbConnection.ExecuteReader(_DbQuery.Area.GetArea(FilterFieldType.All, sNids, Area.Select.OrderBy.OrderById))
            While iDataReader.Read()
                ' Keys are Area_NId values. Dictionary.Add throws if the same ID comes back twice.
                _SelectedArea.Add(CInt(iDataReader("Area_NId")), CStr(iDataReader("Area_Name")))
            End While
            iDataReader.Close()
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Get user preference from presentation file
    ''' </summary>
    Private Function GetPresentationUserPrefrence() As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference

        Try
            ' Detects the file's presentation kind, reads its serialized text, and deserializes
            ' the matching type to take its preferences.
            Dim iPresnetationType As Presentation.PresentationType = Presentation.GetPresentationType(_FileNameWithPath)
            Dim iSerializeText As String = Presentation.GetSerializedPresentationText(_FileNameWithPath, iPresnetationType, goUserPreference.General.ShowExcel)

            Select Case iPresnetationType

                Case Presentation.PresentationType.Table
                    Dim iTablePresnetaion As TablePresentation = TablePresentation.LoadFromSerializeText(iSerializeText)
                    Return iTablePresnetaion.UserPreference.Clone

                Case Presentation.PresentationType.Graph
                    Dim iGraphPresnetaion As GraphPresentation = GraphPresentation.LoadFromSerializeText(iSerializeText)
                    ' A graph keeps its preferences on its inner table presentation rather than on
                    ' itself.
                    Return iGraphPresnetaion.TablePresentation.UserPreference.Clone

                Case Presentation.PresentationType.Map
                    Dim iMapPresnetaion As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.LoadFromSerializeText(iSerializeText)
                    Return iMapPresnetaion.UserPreference.Clone

                Case Else
                    ' Unrecognised kinds return the global preference object itself rather than a
                    ' clone.
                    Return goUserPreference
            End Select
        Catch ex As Exception
            ' Any failure while reading or deserializing the file falls back to a new preference
            ' built from the language file path, so the tree can still load.
            Return New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference([Global].gsLanguageFilePath)
        End Try
    End Function

    Private Sub ApplyLanguageSettings()
        UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    ''' <summary>
    ''' Write-only inputs like this one are read by Load and OK, so they must all be set before the
    ''' dialog is shown.
    ''' </summary>
    Public WriteOnly Property DbConnection() As DIConnection
        Set(ByVal value As DIConnection)
            _DbConnection = value
        End Set
    End Property

    Public WriteOnly Property DbQuery() As DIQueries
        Set(ByVal value As DIQueries)
            _DbQuery = value
        End Set
    End Property

    Public WriteOnly Property FileNameWithPath() As String
        Set(ByVal value As String)
            _FileNameWithPath = value
        End Set
    End Property

    Public WriteOnly Property PresentationType() As [Global].ReplicateType
        Set(ByVal value As [Global].ReplicateType)
            _PresentationType = value
        End Set
    End Property
End Class
