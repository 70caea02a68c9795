Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.UserPreference

    ''' <summary>
    ''' The user's settings (Pref.xml): general options, data view columns and limits, interface
    ''' language, the open database, classification types, map colours, chart type, sound, recent
    ''' items and the user selection. Saved and loaded with the XmlSerializer.
    ''' </summary>
    <Serializable()> _
    Public Class UserPreference

#Region " Enums "

        ''' <summary>
        ''' UserPreferenceAffected sets ForceRefresh when the data content changes. Full and
        ''' CompleteRefresh share the value 4, so no comparison can tell them apart.
        ''' </summary>
        Public Enum AffectedDataview
            None = 0
            OnlyDataView = 1
            ForceRefresh = 2
            OnlySelections = 3
            Full = 4
            CompleteRefresh = 4
            GraphMapview = 5
        End Enum

        ''' <summary>
        ''' Values equal the grid's horizontal alignment numbers.
        ''' </summary>
        Public Enum Alignment
            ''' <summary>
            ''' There is no zero member, so a zero Alignment matches no name. DataValueAlignment
            ''' therefore starts at Right explicitly.
            ''' </summary>
            Left = 1
            Center = 2
            Right = 3
        End Enum

        ''' <summary>
        ''' Members combine with Or into one number. CF and ConceptualFramework share 4, and Source
        ''' and DefinitionSource share 16, so there are seven distinct bits (1 to 64).
        ''' </summary>
        <Flags()> _
        Public Enum ICTypes
            Sector = 1
            Goal = 2
            CF = 4
            ConceptualFramework = 4
            Theme = 8
            Source = 16
            DefinitionSource = 16
            Institution = 32
            Convention = 64
        End Enum

#End Region

#Region " Events "

        ''' <summary>
        ''' The events are raised only by UserPreferenceAffected, after it compares these settings
        ''' with an earlier copy.
        ''' </summary>
        Public Event DataContentChangedEvent()
        Public Event DataLayoutChangedEvent()
        ''' <summary>
        ''' Raised twice per change, once for Table and once for Graph, so one handler can serve
        ''' both previews.
        ''' </summary>
        Public Event PreviewChangedEvent(ByVal presentationType As Presentation.PresentationType)
        Public Event IndicatorContentChangedEvent()
        Public Event TimePeriodContentChangedEvent()
        Public Event AreaContentChangedEvent()

#End Region

#Region " Constants "

        ''' <summary>
        ''' Matched against "&lt;name&gt;.xml" in the language folder. It is the starting
        ''' InterfaceLanguage and the first fallback of GetAvailableLanguage.
        ''' </summary>
        Friend Const DEFAULT_LANGUAGE As String = "DI_English [en]"
        ''' <summary>
        ''' Database file of the adaptation's Data folder that opens when none is selected.
        ''' </summary>
        Friend Const DEFAULT_DATABASE As String = "Sample.mdb"

#End Region

#Region " Properties "

        ''' <summary>
        ''' Each section starts as a new default object, so a fresh instance, or a file with no
        ''' element for a section, still gives a usable section. A setter replaces the whole section
        ''' object.
        ''' </summary>
        Private moGeneral As New GeneralPreference
        Public Property General() As GeneralPreference
            Get
                Return moGeneral
            End Get
            Set(ByVal value As GeneralPreference)
                moGeneral = value
            End Set
        End Property

        Private moDataView As New DataviewPreference
        Public Property DataView() As DataviewPreference
            Get
                Return moDataView
            End Get
            Set(ByVal value As DataviewPreference)
                moDataView = value
            End Set
        End Property

        Private moLanguage As New LanguagePreference
        Public Property Language() As LanguagePreference
            Get
                Return moLanguage
            End Get
            Set(ByVal value As LanguagePreference)
                moLanguage = value
            End Set
        End Property

        Private moDatabase As New DatabasePreference
        Public Property Database() As DatabasePreference
            Get
                Return moDatabase
            End Get
            Set(ByVal value As DatabasePreference)
                moDatabase = value
            End Set
        End Property

        Private moIndicator As New IndicatorPreference
        Public Property Indicator() As IndicatorPreference
            Get
                Return moIndicator
            End Get
            Set(ByVal value As IndicatorPreference)
                moIndicator = value
            End Set
        End Property

        Private moMapping As New MapPrefernce
        Public Property Mapping() As MapPrefernce
            Get
                Return moMapping
            End Get
            Set(ByVal value As MapPrefernce)
                moMapping = value
            End Set
        End Property

        Private moChart As New GraphPreference
        Public Property Chart() As GraphPreference
            Get
                Return moChart
            End Get
            Set(ByVal value As GraphPreference)
                moChart = value
            End Set
        End Property

        Private moSound As New SoundPreference
        Public Property Sound() As SoundPreference
            Get
                Return moSound
            End Get
            Set(ByVal value As SoundPreference)
                moSound = value
            End Set
        End Property

        Private moMRU As New MRUPreference
        Public Property MRU() As MRUPreference
            Get
                Return moMRU
            End Get
            Set(ByVal value As MRUPreference)
                moMRU = value
            End Set
        End Property

        ''' <summary>
        ''' UserSelection.ShowIUS is compared in both the content and the indicator checks of
        ''' UserPreferenceAffected.
        ''' </summary>
        Private moUserSelection As New DI_LibDAL.UserSelection.UserSelection
        Public Property UserSelection() As DI_LibDAL.UserSelection.UserSelection
            Get
                Return moUserSelection
            End Get
            Set(ByVal value As DI_LibDAL.UserSelection.UserSelection)
                moUserSelection = value
            End Set
        End Property

        ''' <summary>
        ''' In this class only UserPreferenceAffected assigns it, to ForceRefresh, and nothing here
        ''' resets it to None. As a public read/write property it is also written to Pref.xml.
        ''' </summary>
        Private meUserPreferenceChanged As AffectedDataview = AffectedDataview.None
        Public Property UserPreferenceChanged() As AffectedDataview
            Get
                Return meUserPreferenceChanged
            End Get
            Set(ByVal value As AffectedDataview)
                meUserPreferenceChanged = value
            End Set
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Empty settings, as the XmlSerializer and the designers need them.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Default settings; the interface language is the default language file of the given
        ''' folder, or the first language file found there, and the default database is the
        ''' adaptation's sample database.
        ''' </summary>
        Public Sub New(ByVal languageFolder As String)
            ' The language is resolved first because the data view below builds its language file
            ' path from it. For example, a folder without "DI_English [en].xml" but with
            ' "DI_French [fr].xml" gives the French name, and the captions are read from that
            ' file.
            Me.Language.InterfaceLanguage = GetAvailableLanguage(languageFolder, DEFAULT_LANGUAGE)
            Me.Database.DefaultDbInfo = DEFAULT_DATABASE
            ' Adds default map legend colours until there are four.
            Me.Mapping.SetDefaultLegendColors()
            ' Replaces the default DataviewPreference, which has no language file, with one whose
            ' column captions come from the chosen language file.
            Me.DataView = New DataviewPreference(Path.Combine(languageFolder, Me.Language.InterfaceLanguage & ".xml"))
        End Sub

#End Region

#Region " Load / Save / Clone "

        ''' <summary>
        ''' Built once on first use and then shared by Save, Load and Clone, so the cost of creating
        ''' an XmlSerializer for this type is paid only once.
        ''' </summary>
        Private Shared moSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If moSerializer Is Nothing Then
                    moSerializer = New XmlSerializer(GetType(UserPreference))
                End If
                Return moSerializer
            End Get
        End Property

        Public Sub Save(ByVal fileNameWPath As String)
            ' GetDirectoryName gives an empty string for a bare file name. The folder step is then
            ' skipped and the file is written relative to the current directory.
            Dim sFolder As String = Path.GetDirectoryName(fileNameWPath)
            If Not String.IsNullOrEmpty(sFolder) AndAlso Not Directory.Exists(sFolder) Then
                Directory.CreateDirectory(sFolder)
            End If
            ' False overwrites any existing file instead of appending to it.
            Using oWriter As New StreamWriter(fileNameWPath, False, System.Text.Encoding.UTF8)
                Serializer.Serialize(oWriter, Me)
            End Using
        End Sub

        ''' <summary>
        ''' Reads Pref.xml. An interface language whose file is missing from the language folder is
        ''' replaced by the default one, and the data view columns get their captions from it.
        ''' </summary>
        Public Shared Function Load(ByVal fileNameWPath As String, ByVal languageFolder As String) As UserPreference
            Dim oPreference As UserPreference
            ' A missing file makes StreamReader throw, and XML that is not a UserPreference makes
            ' Deserialize throw. Both errors reach the caller.
            Using oReader As New StreamReader(fileNameWPath)
                oPreference = CType(Serializer.Deserialize(oReader), UserPreference)
            End Using
            oPreference.Language.InterfaceLanguage = GetAvailableLanguage(languageFolder, oPreference.Language.InterfaceLanguage)
            ' A file written with fewer than four legend colours gets the missing defaults
            ' appended.
            oPreference.Mapping.SetDefaultLegendColors()
            ' LanguageFilePath is XmlIgnore, so it is always empty after deserializing and has to
            ' be set here before the fields are rebuilt.
            oPreference.DataView.LanguageFilePath = Path.Combine(languageFolder, oPreference.Language.InterfaceLanguage & ".xml")
            ' Rebuilds Fields from the deserialized SelectedFields ids, so the columns carry
            ' captions in the resolved language.
            oPreference.DataView.UpdateFields()
            Return oPreference
        End Function

        ''' <summary>
        ''' Deep copy made through the XmlSerializer; event handlers are not copied.
        ''' </summary>
        Public Function Clone() As Object
            Dim oCopy As UserPreference
            Using oStream As New MemoryStream
                ' The round trip copies every serialized member into new objects. XmlIgnore
                ' members and event handlers are not carried over.
                Serializer.Serialize(oStream, Me)
                ' Rewinds the stream. Without this, Deserialize would start reading at the end of
                ' what was just written.
                oStream.Position = 0
                oCopy = CType(Serializer.Deserialize(oStream), UserPreference)
            End Using
            ' Copied by hand because it is XmlIgnore. UpdateFields then gives the copy its own
            ' Fields, built from the same language file.
            oCopy.DataView.LanguageFilePath = Me.DataView.LanguageFilePath
            oCopy.DataView.UpdateFields()
            Return oCopy
        End Function

        ''' <summary>
        ''' Returns the language name if its file is in the folder, else the default language, else
        ''' the first language file of the folder.
        ''' </summary>
        Private Shared Function GetAvailableLanguage(ByVal languageFolder As String, ByVal languageName As String) As String
            ' Trace: with name "DI_French [fr]" and its file missing, the default file is chosen
            ' if it exists. Otherwise the name of the first .xml file in sorted order is used. If
            ' the folder does not exist, the given name is returned unchecked.
            Dim sLanguage As String = languageName
            If Not String.IsNullOrEmpty(languageFolder) AndAlso Directory.Exists(languageFolder) Then
                If String.IsNullOrEmpty(sLanguage) OrElse Not File.Exists(Path.Combine(languageFolder, sLanguage & ".xml")) Then
                    If File.Exists(Path.Combine(languageFolder, DEFAULT_LANGUAGE & ".xml")) Then
                        sLanguage = DEFAULT_LANGUAGE
                    Else
                        ' Any .xml file in the folder counts as a language file here.
                        Dim sFiles() As String = Directory.GetFiles(languageFolder, "*.xml")
                        If sFiles.Length > 0 Then
                            Array.Sort(sFiles)
                            sLanguage = Path.GetFileNameWithoutExtension(sFiles(0))
                        End If
                    End If
                End If
            End If
            ' Reached when the folder has no .xml files, or is missing, and no name was given.
            If String.IsNullOrEmpty(sLanguage) Then sLanguage = DEFAULT_LANGUAGE
            Return sLanguage
        End Function

#End Region

#Region " Change notification "

        ''' <summary>
        ''' Compares these settings with the ones they had before a change (the settings dialog
        ''' keeps a clone) and raises the events of what the change affects.
        ''' </summary>
        Public Sub UserPreferenceAffected(ByVal previousPreference As UserPreference)
            ' With no earlier settings there is nothing to compare, so no events are raised and
            ' UserPreferenceChanged is not touched.
            If previousPreference Is Nothing Then Return

            ' Each flag collects one kind of effect. The events are raised together at the end, so
            ' each event fires at most once per call, or twice for the previews.
            Dim bContent As Boolean = False
            Dim bLayout As Boolean = False
            Dim bPreview As Boolean = False
            Dim bIndicator As Boolean = False
            Dim bArea As Boolean = False
            Dim bTimePeriod As Boolean = False
            Dim oOld As DataviewPreference = previousPreference.DataView
            ' SelectedFields is read through its getter, which rebuilds the id list from
            ' Fields.Rows. Reordering the shown columns therefore counts as a content change.
            Dim oNew As DataviewPreference = Me.DataView

            ' columns shown in the data view and the data behind them
            If oOld.SelectedFields <> oNew.SelectedFields OrElse _
               Not String.Equals(oOld.ICFields, oNew.ICFields, StringComparison.OrdinalIgnoreCase) OrElse _
               Not String.Equals(oOld.MetadataIndicatorField, oNew.MetadataIndicatorField, StringComparison.OrdinalIgnoreCase) OrElse _
               Not String.Equals(oOld.MetadataAreaField, oNew.MetadataAreaField, StringComparison.OrdinalIgnoreCase) OrElse _
               Not String.Equals(oOld.MetadataSourceField, oNew.MetadataSourceField, StringComparison.OrdinalIgnoreCase) OrElse _
               oOld.ICSectorGIds <> oNew.ICSectorGIds OrElse oOld.ICGoalGIds <> oNew.ICGoalGIds OrElse _
               oOld.ICThemeGIds <> oNew.ICThemeGIds OrElse oOld.ICSourceGIds <> oNew.ICSourceGIds OrElse _
               oOld.ICInstitutionalGIds <> oNew.ICInstitutionalGIds OrElse oOld.ICConventionGIds <> oNew.ICConventionGIds OrElse _
               previousPreference.General.PageSize <> Me.General.PageSize OrElse _
               previousPreference.UserSelection.ShowIUS <> Me.UserSelection.ShowIUS Then
                ' Column choices, classification group ids, metadata fields, page size and ShowIUS
                ' change which data is fetched. The string fields are compared ignoring case, so
                ' "Area" and "AREA" do not count as a change.
                bContent = True
            End If

            ' look of the data view grid
            If oOld.DataValueAlignment <> oNew.DataValueAlignment OrElse _
               oOld.ShowDataviewAlternateColor <> oNew.ShowDataviewAlternateColor OrElse _
               oOld.DataviewAlternateColor <> oNew.DataviewAlternateColor OrElse _
               oOld.DecimalPrecision <> oNew.DecimalPrecision OrElse _
               oOld.AllowRowFiltering <> oNew.AllowRowFiltering OrElse _
               oOld.SortFields <> oNew.SortFields OrElse _
               previousPreference.General.ShowGlobalColor <> Me.General.ShowGlobalColor OrElse _
               previousPreference.General.GlobalColor <> Me.General.GlobalColor OrElse _
               previousPreference.General.ShowRecommendedSourceColor <> Me.General.ShowRecommendedSourceColor OrElse _
               previousPreference.General.RecommendedSourceColor <> Me.General.RecommendedSourceColor OrElse _
               previousPreference.General.ShowComments <> Me.General.ShowComments Then
                ' Alignment, colours, decimals, filtering, sort order and comments change only how
                ' the grid shows data that is already loaded.
                bLayout = True
            End If

            ' previews under the data view
            If oOld.ShowPreview <> oNew.ShowPreview OrElse oOld.PreviewHeight <> oNew.PreviewHeight OrElse _
               oOld.TablePreviewLimit <> oNew.TablePreviewLimit OrElse oOld.GraphPreviewLimit <> oNew.GraphPreviewLimit OrElse _
               previousPreference.Chart.ChartType <> Me.Chart.ChartType OrElse _
               previousPreference.General.ShowExcel <> Me.General.ShowExcel Then
                ' Preview limits, height, chart type and the Excel option affect only the table
                ' and graph previews.
                bPreview = True
            End If

            ' selection pages
            If previousPreference.Indicator.XMLSelectedICType <> Me.Indicator.XMLSelectedICType OrElse _
               previousPreference.Indicator.DefaultICType <> Me.Indicator.DefaultICType OrElse _
               previousPreference.Indicator.ShowIndicatorWithData <> Me.Indicator.ShowIndicatorWithData OrElse _
               previousPreference.UserSelection.ShowIUS <> Me.UserSelection.ShowIUS Then
                ' ShowIUS also sets bContent above, so toggling it refreshes both the data view
                ' and the indicator page.
                bIndicator = True
            End If
            If previousPreference.General.SortAreaTreeByAreaId <> Me.General.SortAreaTreeByAreaId OrElse _
               previousPreference.General.AreaDockHorizontal <> Me.General.AreaDockHorizontal Then
                ' Area tree order and docking touch only the area selection page.
                bArea = True
            End If
            If previousPreference.General.ShowGlobalColor <> Me.General.ShowGlobalColor OrElse _
               previousPreference.General.GlobalColor <> Me.General.GlobalColor Then
                ' The global colour sets bLayout above as well, so a colour change reaches the
                ' grid and both selection pages.
                bIndicator = True
                bArea = True
            End If

            ' a new language or font changes every caption and name shown
            If previousPreference.Language.InterfaceLanguage <> Me.Language.InterfaceLanguage OrElse _
               previousPreference.Language.FontName <> Me.Language.FontName OrElse _
               previousPreference.Language.FontSize <> Me.Language.FontSize OrElse _
               previousPreference.Language.FontStyle <> Me.Language.FontStyle Then
                ' The interface language or font changes every caption, so every page except the
                ' preview is flagged.
                bLayout = True
                bIndicator = True
                bArea = True
                bTimePeriod = True
            End If

            ' The content event comes before the layout event. When both flags are set, only
            ' DataContentChangedEvent is raised. For example, changing page size and alignment
            ' together raises just that one.
            If bContent Then
                ' Set before the event is raised, so handlers of DataContentChangedEvent already
                ' see ForceRefresh.
                Me.UserPreferenceChanged = AffectedDataview.ForceRefresh
                RaiseEvent DataContentChangedEvent()
            ElseIf bLayout Then
                RaiseEvent DataLayoutChangedEvent()
            End If
            ' Example: changing only the chart type raises PreviewChangedEvent for Table and then
            ' for Graph, and nothing else.
            If bPreview Then
                RaiseEvent PreviewChangedEvent(Presentation.PresentationType.Table)
                RaiseEvent PreviewChangedEvent(Presentation.PresentationType.Graph)
            End If
            ' The remaining events follow in a fixed order: indicator, time period, then area.
            If bIndicator Then RaiseEvent IndicatorContentChangedEvent()
            If bTimePeriod Then RaiseEvent TimePeriodContentChangedEvent()
            If bArea Then RaiseEvent AreaContentChangedEvent()
        End Sub

#End Region

#Region " Nested preference classes "

        ''' <summary>
        ''' PageSize is part of the content check. PageNumber is not checked, so changing it alone
        ''' raises no event.
        ''' </summary>
        <Serializable()> _
        Public Class GeneralPreference
            Public Property ClassicView As Boolean = False
            Public Property AdaptationPath As String = String.Empty
            Public Property LastGalleryLocation As String = String.Empty
            Public Property PageNumber As Integer = 1
            Public Property PageSize As Integer = 1000
            Public Property ShowExcel As Boolean = False
            Public Property ShowComments As Boolean = False
            Public Property ShowGlobalColor As Boolean = True
            Public Property GlobalColor As String = "#243E94"
            Public Property ShowRecommendedSourceColor As Boolean = True
            Public Property RecommendedSourceColor As String = "#D8E8FF"
            Public Property AreaDockHorizontal As Boolean = False
            Public Property IndicatorDockHorizontal As Boolean = False
            Public Property SourceDockHorizontal As Boolean = False
            Public Property SortAreaTreeByAreaId As Boolean = True
            Public Property ShowAutoSelectDialog As Boolean = False
            Public Property ShowPresentationSaveDialog As Boolean = True
        End Class

        ''' <summary>
        ''' Data view settings. Fields holds every data view column (All), the shown ones (Rows)
        ''' and the others (Columns); the file keeps only the ids of the shown ones.
        ''' </summary>
        <Serializable()> _
        Public Class DataviewPreference

            ''' <summary>
            ''' Data view column ids and the language keys of their captions, in default order.
            ''' The classification (CLS_) and metadata (MD_) ids stand for groups of columns.
            ''' </summary>
            Private Shared ReadOnly DataViewFieldIds() As String = {"TimePeriod", "Area_ID", "Area_Name", "Indicator_Name", "Data_Value", "Unit_Name", "Subgroup_Val", "IC_Name", _
                "CLS_SC_", "CLS_GL_", "CLS_TH_", "CLS_SR_", "CLS_IT_", "CLS_CN_", "MD_IND_", "MD_AREA_", "MD_SRC_"}
            ''' <summary>
            ''' Caption keys are parallel to DataViewFieldIds by index. Both hold 17 entries, and
            ''' UpdateFields reads key i for id i, so the two arrays must keep the same length and
            ''' order. IC_Name takes its caption from the key "SOURCE".
            ''' </summary>
            Private Shared ReadOnly DataViewFieldKeys() As String = {"TIMEPERIOD", "AREAID", "AREANAME", "INDICATOR", "DATAVALUE", "UNIT", "SUBGROUP", "SOURCE", _
                "SECTOR", "GOAL", "THEME", "SOURCE_CLASSIFICATION", "INSTITUTION", "CONVENTION", "METADATA_INDICATOR", "METADATA_AREA", "METADATA_SOURCE"}
            ''' <summary>
            ''' By default the first eight ids are shown, meaning every plain column and none of the
            ''' classification or metadata groups.
            ''' </summary>
            Private Const DEFAULT_SELECTED_FIELDS As String = "TimePeriod,Area_ID,Area_Name,Indicator_Name,Data_Value,Unit_Name,Subgroup_Val,IC_Name"

            Public Property SortFields As String = String.Empty
            Public Property ICFields As String = String.Empty
            Public Property ICSectorGIds As String = String.Empty
            Public Property ICGoalGIds As String = String.Empty
            Public Property ICThemeGIds As String = String.Empty
            Public Property ICSourceGIds As String = String.Empty
            Public Property ICInstitutionalGIds As String = String.Empty
            Public Property ICConventionGIds As String = String.Empty
            Public Property MetadataIndicatorField As String = String.Empty
            Public Property MetadataAreaField As String = String.Empty
            Public Property MetadataSourceField As String = String.Empty
            Public Property ShowPreview As Boolean = True
            Public Property PreviewHeight As Integer = 350
            Public Property TablePreviewLimit As Integer = 20000
            Public Property GraphPreviewLimit As Integer = 100
            Public Property TablePresentationLimit As Integer = 20000
            Public Property GraphPresentationLimit As Integer = 20000
            Public Property DIWizardTablePreviewLimit As Integer = 20000
            Public Property DIWizardGraphPreviewLimit As Integer = 10000
            Public Property ShowDataviewAlternateColor As Boolean = True
            Public Property DataviewAlternateColor As String = "#ECECFF"
            Public Property DataValueAlignment As Alignment = Alignment.Right
            Public Property AllowRowFiltering As Boolean = True
            Public Property DecimalPrecision As Integer = 2

            ''' <summary>
            ''' Starts at the default. On load the serializer overwrites it through the
            ''' SelectedFields setter.
            ''' </summary>
            Private msSelectedFields As String = DEFAULT_SELECTED_FIELDS
            ''' <summary>
            ''' Comma list of the shown column ids in their order; this is what Pref.xml keeps of
            ''' Fields.
            ''' </summary>
            Public Property SelectedFields() As String
                Get
                    ' Once Fields exists, the getter writes the current Rows order back into
                    ' msSelectedFields. Saving and comparing therefore see column edits made
                    ' through Fields.
                    If moFields IsNot Nothing Then
                        Dim sIds As New List(Of String)
                        For Each oField As TableGraph.Field In moFields.Rows
                            sIds.Add(oField.FieldID)
                        Next
                        msSelectedFields = String.Join(",", sIds.ToArray())
                    End If
                    Return msSelectedFields
                End Get
                Set(ByVal value As String)
                    ' Dropping moFields makes the next read of Fields rebuild from the new ids, so
                    ' the string and the Fields object cannot drift apart.
                    msSelectedFields = value
                    moFields = Nothing
                End Set
            End Property

            ''' <summary>
            ''' Not saved. Load, Clone and the language constructor set it before Fields is built.
            ''' </summary>
            Private msLanguageFilePath As String = String.Empty
            <XmlIgnore()> _
            Public Property LanguageFilePath() As String
                Get
                    Return msLanguageFilePath
                End Get
                Set(ByVal value As String)
                    msLanguageFilePath = value
                End Set
            End Property

            Private moFields As TableGraph.Fields
            <XmlIgnore()> _
            Public Property Fields() As TableGraph.Fields
                Get
                    ' Built lazily on first read, from the current ids and language file.
                    If moFields Is Nothing Then UpdateFields()
                    Return moFields
                End Get
                Set(ByVal value As TableGraph.Fields)
                    moFields = value
                End Set
            End Property

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Used by UserPreference.New(languageFolder). It builds Fields at once with captions
            ''' from the given file.
            ''' </summary>
            Public Sub New(ByVal languageFilePath As String)
                msLanguageFilePath = languageFilePath
                UpdateFields()
            End Sub

            ''' <summary>
            ''' Builds Fields from the column ids: every data view column in All, the selected ids
            ''' in Rows in their order, the others in Columns.
            ''' </summary>
            Friend Sub UpdateFields()
                ' A new Fields object is filled and swapped in only at the end.
                Dim oFields As New TableGraph.Fields
                Dim oLanguage As Xml.XmlDocument = DILanguage.ReadLanguageFile(msLanguageFilePath)
                For i As Integer = 0 To DataViewFieldIds.Length - 1
                    oFields.All.Add(New TableGraph.Field(DataViewFieldIds(i), DILanguage.GetLanguageString(oLanguage, DataViewFieldKeys(i))))
                Next
                For Each sId As String In DICommon.SplitString(msSelectedFields, ",")
                    ' Ids that are not data view columns are skipped. For example,
                    ' "Area_ID,Foo,Data_Value" gives Rows Area_ID, Data_Value.
                    If Array.IndexOf(DataViewFieldIds, sId) >= 0 Then
                        oFields.Rows.Add(oFields.All(sId))
                    End If
                Next
                ' Must be assigned before UpdateAvailableList. That method reads Me.Fields, which
                ' would otherwise still be Nothing and call UpdateFields again without end.
                moFields = oFields
                UpdateAvailableList()
            End Sub

            ''' <summary>
            ''' Puts every column that is not shown into Fields.Columns.
            ''' </summary>
            Public Sub UpdateAvailableList()
                ' Reads through the property, so it also works when called alone: Fields is built
                ' first if needed.
                Dim oFields As TableGraph.Fields = Me.Fields
                Dim sShown As New List(Of String)
                For Each oField As TableGraph.Field In oFields.Rows
                    sShown.Add(oField.FieldID)
                Next
                ' Columns is refilled from scratch in the default id order, not the order the user
                ' last saw. A column leaving Rows reappears at its default position.
                oFields.Columns.Clear()
                For Each sId As String In DataViewFieldIds
                    If Not sShown.Contains(sId) Then
                        oFields.Columns.Add(oFields.All(sId))
                    End If
                Next
            End Sub

            Public Function Clone() As Object
                ' MemberwiseClone copies the string settings but shares the moFields reference
                ' with the original.
                Dim oCopy As DataviewPreference = CType(Me.MemberwiseClone(), DataviewPreference)
                ' Reading SelectedFields on Me first writes the original's current Rows into the
                ' id list, so the copy starts from the columns actually shown.
                oCopy.msSelectedFields = Me.SelectedFields
                ' Cleared so the copy builds its own Fields below instead of editing the
                ' original's.
                oCopy.moFields = Nothing
                oCopy.UpdateFields()
                Return oCopy
            End Function
        End Class

        <Serializable()> _
        Public Class LanguagePreference
            ''' <summary>
            ''' The font and the language are compared in UserPreferenceAffected, and any change
            ''' there refreshes every caption.
            ''' </summary>
            Public Property FontName As String = "Arial"
            Public Property FontSize As Single = 8
            Public Property FontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
            Public Property InterfaceLanguage As String = DEFAULT_LANGUAGE

            ''' <summary>
            ''' Two-letter code of the interface language, from its name ("DI_English [en]" gives
            ''' "en").
            ''' </summary>
            <XmlIgnore()> _
            Public ReadOnly Property InterfaceLanguageCode() As String
                Get
                    Return DILanguage.GetLanguageCode(InterfaceLanguage)
                End Get
            End Property
        End Class

        <Serializable()> _
        Public Class DatabasePreference
            ''' <summary>
            ''' The selected connection is saved with the settings, next to the names of its
            ''' database and dataset.
            ''' </summary>
            Public Property SelectedConnectionDetail As DIConnectionDetails = Nothing
            Public Property SelectedDbInfo As String = String.Empty
            Public Property SelectedConnectionName As String = String.Empty
            Public Property SelectedDatasetName As String = String.Empty
            Public Property SelectedDatasetPrefix As String = String.Empty
            Public Property DatabaseLanguage As String = String.Empty
            ''' <summary>
            ''' Default SQL Server Express instance name, with its leading backslash.
            ''' </summary>
            Public Property SqlExpressInstanceName As String = "\sqlexpress"
            Public Property DefaultDbInfo As String = String.Empty
            ''' <summary>
            ''' One entry per saved server connection, each listing the datasets found on it.
            ''' </summary>
            Public Property OnlineDatabaseDetails As New List(Of OnlineConnectionDetail)

            ''' <summary>
            ''' A saved server connection and the datasets found on it.
            ''' </summary>
            <Serializable()> _
            Public Class OnlineConnectionDetail
                Public Property Connection As String = String.Empty
                Public Property DIConnectionDetails As DIConnectionDetails = Nothing
                Public Property OnlineDatasetInfo As New List(Of DatasetInfo)
            End Class

            <Serializable()> _
            Public Class DatasetInfo
                Public Property Prefix As String = String.Empty
                Public Property DatasetName As String = String.Empty
            End Class
        End Class

        <Serializable()> _
        Public Class IndicatorPreference
            ''' <summary>
            ''' Compared in UserPreferenceAffected, so changing it raises
            ''' IndicatorContentChangedEvent.
            ''' </summary>
            Public Property DefaultICType As ICType = ICType.Sector
            Public Property ShowIndicatorWithData As Boolean = False
            ''' <summary>
            ''' SelectedICType as a number, the form kept in the file.
            ''' </summary>
            Public Property XMLSelectedICType As Integer = 127

            ''' <summary>
            ''' SelectedICType has no field of its own and only converts XMLSelectedICType, so the
            ''' two cannot disagree. The default 127 is 1+2+4+8+16+32+64, which sets every distinct
            ''' flag.
            ''' </summary>
            <XmlIgnore()> _
            Public Property SelectedICType() As ICTypes
                Get
                    Return CType(XMLSelectedICType, ICTypes)
                End Get
                Set(ByVal value As ICTypes)
                    XMLSelectedICType = CInt(value)
                End Set
            End Property
        End Class

        <Serializable()> _
        Public Class MapPrefernce
            ''' <summary>
            ''' Four colours, from the lightest to the darkest.
            ''' </summary>
            Private Shared ReadOnly DefaultColors() As String = {"#FFFFC0", "#FFC080", "#FF8040", "#C04000"}

            ''' <summary>
            ''' Saved with the settings. Load tops the list up to four through
            ''' SetDefaultLegendColors.
            ''' </summary>
            Public Property DefaultLegendColors As New List(Of String)
            Public Property WorldWindPath As String = String.Empty
            Public Property GoogleEarthPath As String = String.Empty
            Public Property RecentMapFonts As New List(Of MapFont)
            Public Property RecentMapPictures As New List(Of MapPicture)

            ''' <summary>
            ''' Fills the legend colours up to the four the map legends need.
            ''' </summary>
            Friend Sub SetDefaultLegendColors()
                ' Guards against a list set to Nothing, for example by a caller, before entries
                ' are appended.
                If DefaultLegendColors Is Nothing Then DefaultLegendColors = New List(Of String)
                ' Only the missing tail is added. A file with two colours keeps them and gets
                ' DefaultColors(2) and (3), while a list of four or more is left alone.
                For i As Integer = DefaultLegendColors.Count To DefaultColors.Length - 1
                    DefaultLegendColors.Add(DefaultColors(i))
                Next
            End Sub

            <Serializable()> _
            Public Class MapFont
                Public Property FontName As String = String.Empty
                Public Property CharacterIndex As Integer
                Public Property FontColor As Integer
                Public Property FontSize As Integer

                ''' <summary>
                ''' The parameterless constructor lets the XmlSerializer create entries while
                ''' reading RecentMapFonts.
                ''' </summary>
                Public Sub New()
                End Sub

                Public Sub New(ByVal fontName As String, ByVal characterIndex As Integer, ByVal fontColor As Integer, ByVal fontSize As Integer)
                    Me.FontName = fontName
                    Me.CharacterIndex = characterIndex
                    Me.FontColor = fontColor
                    Me.FontSize = fontSize
                End Sub
            End Class

            <Serializable()> _
            Public Class MapPicture
                Public Property RecentPicture As String = String.Empty

                ''' <summary>
                ''' The parameterless constructor lets the XmlSerializer create entries while
                ''' reading RecentMapPictures.
                ''' </summary>
                Public Sub New()
                End Sub

                Public Sub New(ByVal recentPicture As String)
                    Me.RecentPicture = recentPicture
                End Sub
            End Class
        End Class

        ''' <summary>
        ''' ChartType holds Excel chart type numbers (51 = clustered column).
        ''' </summary>
        <Serializable()> _
        Public Class GraphPreference
            ''' <summary>
            ''' Compared in UserPreferenceAffected, so a new chart type refreshes both previews.
            ''' </summary>
            Public Property ChartType As Integer = 51
        End Class

        <Serializable()> _
        Public Class SoundPreference
            ''' <summary>
            ''' Sound starts muted. SoundFile stays empty until one is chosen.
            ''' </summary>
            Public Property Mute As Boolean = True
            Public Property SoundFile As String = String.Empty
        End Class

        <Serializable()> _
        Public Class MRUPreference
            ''' <summary>
            ''' Recently used databases and languages, kept as plain strings.
            ''' </summary>
            Public Property MRUDatabase As New List(Of String)
            Public Property MRULanguage As New List(Of String)
        End Class

#End Region

    End Class

End Namespace
