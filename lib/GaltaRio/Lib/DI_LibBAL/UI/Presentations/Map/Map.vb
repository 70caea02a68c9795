Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>
    ''' A map presentation: layers of shapes, the themes that show the data view on them, insets, custom
    ''' feature layers, texts and page settings. Saved as XML (the text of the "Selections" sheet of a
    ''' map workbook): the user preference and style template as XmlSerializer writes them, and the map's
    ''' own fields as a DataContractSerializer dictionary.
    ''' </summary>
    <Serializable()> _
    Partial Public Class Map
        Implements IXmlSerializable, IDisposable

        ''' <summary>Text alignment names used as language keys.</summary>
        Public Enum TextAlignment
            center = 0
        End Enum

        ''' <summary>
        ''' Raised by the Title and Subtitle setters, and only when the value really changes. The
        ''' delegate field behind this event is kept out of the saved state by GetStateFields, so
        ''' handlers are never written to XML.
        ''' </summary>
        Public Event MapTitleChanged(ByVal sender As Object, ByVal e As EventArgs)

#Region " Variables "

        ''' <summary>
        ''' The five NonSerialized fields are skipped by GetStateFields. The connection, queries and
        ''' view must be supplied again after loading. The preference and template are written by
        ''' WriteXml as XML elements of their own.
        ''' </summary>
        <NonSerialized()> Private moDIConnection As DIConnection
        <NonSerialized()> Private moDIQueries As DIQueries
        <NonSerialized()> Private moDIDataView As DIDataView
        <NonSerialized()> Private moUserPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        <NonSerialized()> Private moTemplateStyle As StyleTemplate

        ''' <summary>
        ''' Width and height default to 600 by 400. A saved state that has no entry for these fields
        ''' leaves the defaults in place, because ReadXml only assigns keys that are present.
        ''' </summary>
        Private miWidth As Integer = 600
        Private miHeight As Integer = 400
        ''' <summary>
        ''' Both extents are stored as RectangleF in degrees, with Y the north edge. The full extent
        ''' has no setter here, but it is still saved and restored as a state field.
        ''' </summary>
        Private moCurrentExtent As RectangleF
        Private moFullExtent As RectangleF
        ''' <summary>
        ''' The collections start out empty rather than Nothing. A map built with the parameterless
        ''' constructor, and then filled by ReadXml, therefore has usable collections even when the
        ''' saved state lacks them.
        ''' </summary>
        Private moThemes As New Themes
        Private moLayers As New Layers
        Private moInsets As New Insets
        Private moCFL As New List(Of CustomFeature)

        Private msTitle As String = ""
        Private msSubtitle As String = ""
        Private msDisclaimer As String = ""
        Private msScaleUnitText As String = ""
        Private msMissingValue As String = ""
        Private mbDisplayMapTitle As Boolean = True
        Private mbNorthSymbol As Boolean
        Private mbScale As Boolean
        Private mbFootnote As Boolean
        ''' <summary>
        ''' These four colours run from the lowest to the highest class of a new colour theme. By
        ''' default that is light yellow, yellow, orange, then red.
        ''' </summary>
        Private moFirstColor As Color = Color.LightYellow
        Private moSecondColor As Color = Color.Yellow
        Private moThirdColor As Color = Color.Orange
        Private moFourthColor As Color = Color.Red

        Private msTemplateStyleName As String = ""
        Private msPageSize As String = ""
        Private mbFitToPage As Boolean
        ''' <summary>
        ''' The orientation defaults to Landscape.
        ''' </summary>
        Private meOrientation As Table.Orientation = Table.Orientation.Landscape

        Private mbShowTimePeriods As Boolean
        Private mbShowAreaLevels As Boolean
        ''' <summary>
        ''' Disputed-boundary layers are shown by default.
        ''' </summary>
        Private mbShowDIBLayers As Boolean = True
        Private msSelectedThemeID As String = ""
        Private mbShowLabelWhereDataExists As Boolean
        Private mbShowLabelEffects As Boolean
        Private moLabelEffectSettings As LabelEffectSetting

        Private msMapFolder As String = ""
        Private msSpatialMapFolder As String = ""
        Private msDIBFolderPath As String = ""
        Private msImagePath As String = ""
        Private msCFLPath As String = ""

#End Region

#Region " New / Dispose "

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to create the map before calling
        ''' ReadXml. A map made this way has no connection, view or preference until they are set.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>A new map of the data view's selection.</summary>
        Public Sub New(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
            ' The view, connection and queries are held by reference. The map does not dispose of
            ' any of them.
            moDIDataView = dataView
            moDIConnection = dbConnection
            moDIQueries = dbQueries
            moUserPreference = userPreference
        End Sub

        ''' <summary>
        ''' Only the database objects are replaced here; the data view is left as it was. The
        ''' loading overloads call this right after deserializing, since the connection is never
        ''' saved.
        ''' </summary>
        Public Sub SetDBConnection(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            moDIConnection = dbConnection
            moDIQueries = dbQueries
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Each inset image is released and then set to Nothing. The IsNot Nothing check then
            ' makes a second call to Dispose harmless.
            For Each oInset As Inset In moInsets
                If oInset.InsetImage IsNot Nothing Then oInset.InsetImage.Dispose()
                oInset.InsetImage = Nothing
            Next
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property DIConnection() As DIConnection
            Get
                Return moDIConnection
            End Get
        End Property

        Public ReadOnly Property DIQueries() As DIQueries
            Get
                Return moDIQueries
            End Get
        End Property

        Public Property DIDataView() As DIDataView
            Get
                Return moDIDataView
            End Get
            Set(ByVal value As DIDataView)
                ' Setting a new view also clears moData, so nothing held in that field stays
                ' attached once the view is replaced.
                moDIDataView = value
                moData = Nothing
            End Set
        End Property

        ''' <summary>The preference, with the user's selection, the map was made from; saved with the map.</summary>
        Public ReadOnly Property UserPreference() As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
            Get
                Return moUserPreference
            End Get
        End Property

        ''' <summary>Width of the drawn map, in pixels.</summary>
        Public Property Width() As Integer
            Get
                Return miWidth
            End Get
            Set(ByVal value As Integer)
                miWidth = value
            End Set
        End Property

        ''' <summary>Height of the drawn map, in pixels.</summary>
        Public Property Height() As Integer
            Get
                Return miHeight
            End Get
            Set(ByVal value As Integer)
                miHeight = value
            End Set
        End Property

        ''' <summary>The part of the map shown: X the west longitude, Y the north latitude, Width and
        ''' Height in degrees (the south edge is Y - Height).</summary>
        Public Property CurrentExtent() As RectangleF
            Get
                Return moCurrentExtent
            End Get
            Set(ByVal value As RectangleF)
                moCurrentExtent = value
            End Set
        End Property

        ''' <summary>The extent of all layers, as CurrentExtent (Y the north edge).</summary>
        Public ReadOnly Property FullExtent() As RectangleF
            Get
                Return moFullExtent
            End Get
        End Property

        Public Property Themes() As Themes
            Get
                Return moThemes
            End Get
            Set(ByVal value As Themes)
                moThemes = value
            End Set
        End Property

        Public Property Layers() As Layers
            Get
                Return moLayers
            End Get
            Set(ByVal value As Layers)
                moLayers = value
            End Set
        End Property

        Public ReadOnly Property Insets() As Insets
            Get
                Return moInsets
            End Get
        End Property

        ''' <summary>The custom feature layers, drawn in list order.</summary>
        Public ReadOnly Property CFL() As List(Of CustomFeature)
            Get
                Return moCFL
            End Get
        End Property

        Public Property Title() As String
            Get
                Return msTitle
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to "". Setting Title to Nothing
                ' while it is "" therefore raises no event and stores nothing.
                If msTitle <> value Then
                    msTitle = value
                    RaiseEvent MapTitleChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property Subtitle() As String
            Get
                Return msSubtitle
            End Get
            Set(ByVal value As String)
                ' Subtitle raises the same MapTitleChanged event as Title. Listeners cannot tell
                ' from the event alone which of the two changed.
                If msSubtitle <> value Then
                    msSubtitle = value
                    RaiseEvent MapTitleChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property Disclaimer() As String
            Get
                Return msDisclaimer
            End Get
            Set(ByVal value As String)
                msDisclaimer = value
            End Set
        End Property

        ''' <summary>Unit shown on the scale bar ("km").</summary>
        Public Property ScaleUnitText() As String
            Get
                Return msScaleUnitText
            End Get
            Set(ByVal value As String)
                msScaleUnitText = value
            End Set
        End Property

        ''' <summary>Caption of the missing-value legend.</summary>
        Public Property MissingValue() As String
            Get
                Return msMissingValue
            End Get
            Set(ByVal value As String)
                msMissingValue = value
            End Set
        End Property

        Public Property DisplayMapTitle() As Boolean
            Get
                Return mbDisplayMapTitle
            End Get
            Set(ByVal value As Boolean)
                mbDisplayMapTitle = value
            End Set
        End Property

        Public Property NorthSymbol() As Boolean
            Get
                Return mbNorthSymbol
            End Get
            Set(ByVal value As Boolean)
                mbNorthSymbol = value
            End Set
        End Property

        ''' <summary>Whether the scale bar is drawn.</summary>
        Public Property Scale() As Boolean
            Get
                Return mbScale
            End Get
            Set(ByVal value As Boolean)
                mbScale = value
            End Set
        End Property

        Public Property Footnote() As Boolean
            Get
                Return mbFootnote
            End Get
            Set(ByVal value As Boolean)
                mbFootnote = value
            End Set
        End Property

        ''' <summary>Colour of the lowest class of a new colour theme.</summary>
        Public Property FirstColor() As Color
            Get
                Return moFirstColor
            End Get
            Set(ByVal value As Color)
                moFirstColor = value
            End Set
        End Property

        Public Property SecondColor() As Color
            Get
                Return moSecondColor
            End Get
            Set(ByVal value As Color)
                moSecondColor = value
            End Set
        End Property

        Public Property ThirdColor() As Color
            Get
                Return moThirdColor
            End Get
            Set(ByVal value As Color)
                moThirdColor = value
            End Set
        End Property

        ''' <summary>Colour of the highest class of a new colour theme.</summary>
        Public Property FourthColor() As Color
            Get
                Return moFourthColor
            End Get
            Set(ByVal value As Color)
                moFourthColor = value
            End Set
        End Property

        Public Property TemplateStyle() As StyleTemplate
            Get
                Return moTemplateStyle
            End Get
            Set(ByVal value As StyleTemplate)
                moTemplateStyle = value
            End Set
        End Property

        Public Property TemplateStyleName() As String
            Get
                Return msTemplateStyleName
            End Get
            Set(ByVal value As String)
                msTemplateStyleName = value
            End Set
        End Property

        Public Property PageSize() As String
            Get
                Return msPageSize
            End Get
            Set(ByVal value As String)
                msPageSize = value
            End Set
        End Property

        Public Property FitToPage() As Boolean
            Get
                Return mbFitToPage
            End Get
            Set(ByVal value As Boolean)
                mbFitToPage = value
            End Set
        End Property

        Public Property Orientation() As Table.Orientation
            Get
                Return meOrientation
            End Get
            Set(ByVal value As Table.Orientation)
                meOrientation = value
            End Set
        End Property

        ''' <summary>Whether the themes follow the chosen time period rather than the most recent data.</summary>
        Public Property ShowTimePeriods() As Boolean
            Get
                Return mbShowTimePeriods
            End Get
            Set(ByVal value As Boolean)
                mbShowTimePeriods = value
            End Set
        End Property

        ''' <summary>Whether the themes follow the chosen area level rather than every level.</summary>
        Public Property ShowAreaLevels() As Boolean
            Get
                Return mbShowAreaLevels
            End Get
            Set(ByVal value As Boolean)
                mbShowAreaLevels = value
            End Set
        End Property

        ''' <summary>Whether the disputed-boundary layers are drawn.</summary>
        Public Property ShowDIBLayers() As Boolean
            Get
                Return mbShowDIBLayers
            End Get
            Set(ByVal value As Boolean)
                mbShowDIBLayers = value
            End Set
        End Property

        Public ReadOnly Property ContainsDIBLayers() As Boolean
            Get
                ' This is True as soon as any one layer is marked IsDIB, whatever ShowDIBLayers
                ' says. An empty layer list gives False.
                Return moLayers.Exists(Function(oLayer) oLayer.IsDIB)
            End Get
        End Property

        Public Property SelectedThemeID() As String
            Get
                Return msSelectedThemeID
            End Get
            Set(ByVal value As String)
                msSelectedThemeID = value
            End Set
        End Property

        ''' <summary>Whether labels are drawn only for areas that have data in the active theme.</summary>
        Public Property ShowLabelWhereDataExists() As Boolean
            Get
                Return mbShowLabelWhereDataExists
            End Get
            Set(ByVal value As Boolean)
                mbShowLabelWhereDataExists = value
            End Set
        End Property

        Public Property ShowLabelEffects() As Boolean
            Get
                Return mbShowLabelEffects
            End Get
            Set(ByVal value As Boolean)
                mbShowLabelEffects = value
            End Set
        End Property

        Public Property LabelEffectSettings() As LabelEffectSetting
            Get
                Return moLabelEffectSettings
            End Get
            Set(ByVal value As LabelEffectSetting)
                moLabelEffectSettings = value
            End Set
        End Property

        ''' <summary>Folder of the shapefiles extracted from the database the map is opened with.</summary>
        Public Property MapFolder() As String
            Get
                Return msMapFolder
            End Get
            Set(ByVal value As String)
                msMapFolder = value
            End Set
        End Property

        ''' <summary>Folder of the shapefiles extracted from the database the map was made with.</summary>
        Public Property SpatialMapFolder() As String
            Get
                Return msSpatialMapFolder
            End Get
            Set(ByVal value As String)
                msSpatialMapFolder = value
            End Set
        End Property

        ''' <summary>Folder of the disputed-boundary layers and their settings files.</summary>
        Public Property DIBFolderPath() As String
            Get
                Return msDIBFolderPath
            End Get
            Set(ByVal value As String)
                msDIBFolderPath = value
            End Set
        End Property

        ''' <summary>Working folder for images, as given to Initialize.</summary>
        Public ReadOnly Property ImagePath() As String
            Get
                Return msImagePath
            End Get
        End Property

        ''' <summary>Folder of the custom feature layer (.dif) files, as given to Initialize.</summary>
        Public ReadOnly Property CFLPath() As String
            Get
                Return msCFLPath
            End Get
        End Property

#End Region

#Region " Load / Save "

        ''' <summary>The map saved in the file; Nothing when it cannot be read.</summary>
        Public Shared Function Load(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal serializedFileName As String, ByVal maskFolder As String) As Map
            ' Any failure returns Nothing instead of throwing. That covers a missing file,
            ' unreadable XML, or a failure while building the data view. The language file is
            ' passed as an empty string.
            Dim oMap As Map
            Try
                oMap = LoadFromSerializeText(dbConnection, dbQueries, File.ReadAllText(serializedFileName), maskFolder, String.Empty)
            Catch ex As Exception
                Return Nothing
            End Try
            Return oMap
        End Function

        ''' <summary>The map in the text written by InsertSelectionSheet (XmlSerializer).</summary>
        Public Shared Function LoadFromSerializeText(ByVal serializedText As String) As Map
            Using oReader As New StringReader(serializedText)
                ' Map implements IXmlSerializable, so XmlSerializer creates it with the
                ' parameterless constructor and hands the element to ReadXml. The result has the
                ' saved preference, template and state, but no database objects.
                Return CType(New XmlSerializer(GetType(Map)).Deserialize(oReader), Map)
            End Using
        End Function

        Public Shared Function LoadFromSerializeText(ByVal serializedText As String, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As Map
            Dim oMap As Map = LoadFromSerializeText(serializedText)
            ' The connection and queries are NonSerialized and are not in the XML, so they are
            ' attached here. Callers that use the single-argument overload must do this
            ' themselves.
            oMap.SetDBConnection(dbConnection, dbQueries)
            Return oMap
        End Function

        ''' <summary>The map, connected to the database, with a data view of its own saved selection.</summary>
        Public Shared Function LoadFromSerializeText(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal serializedText As String, ByVal maskFolder As String, ByVal languageFile As String) As Map
            Dim oMap As Map = LoadFromSerializeText(serializedText, dbConnection, dbQueries)
            ' The view is rebuilt from the preference that was restored from the XML, so the map
            ' shows its own saved selection. Going through the DIDataView setter also clears
            ' moData.
            oMap.DIDataView = New DIDataView(oMap.UserPreference, dbConnection, dbQueries, maskFolder, String.Empty)
            Return oMap
        End Function

        Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
            ' Returning Nothing follows the IXmlSerializable convention; the element layout is
            ' defined only by WriteXml and ReadXml.
            Return Nothing
        End Function

        Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
            ' The preference is serialized with its runtime type. ReadXml, however, recognises the
            ' element through a serializer for the UserPreference type itself. A preference is
            ' written only when one is set, so a map without one simply has no such element.
            If moUserPreference IsNot Nothing Then Call New XmlSerializer(moUserPreference.GetType()).Serialize(writer, moUserPreference)
            ' The template element is written only when a template is set. Its position between
            ' the preference and the state dictionary does not matter for reading, because ReadXml
            ' identifies each child by whether a serializer accepts it.
            If moTemplateStyle IsNot Nothing Then Call New XmlSerializer(GetType(StyleTemplate)).Serialize(writer, moTemplateStyle)
            ' The state is keyed by the private field name, for example "miWidth" mapping to 600.
            ' If a field is renamed, maps saved earlier keep their value under the old key, and
            ' the renamed field falls back to its initializer on load.
            Dim oState As New Dictionary(Of String, Object)
            For Each oField As FieldInfo In GetStateFields()
                oState.Add(oField.Name, oField.GetValue(Me))
            Next
            ' The dictionary is written last, as the one child element that neither XmlSerializer
            ' recognises.
            MapUtility.CreateSerializer(oState.GetType()).WriteObject(writer, oState)
        End Sub

        Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
            Dim oPreferenceSerializer As New XmlSerializer(GetType(Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference))
            Dim oTemplateSerializer As New XmlSerializer(GetType(StyleTemplate))
            Dim oState As Dictionary(Of String, Object) = Nothing
            ' The empty flag must be read before ReadStartElement. On an empty element,
            ' ReadStartElement consumes the whole element, and calling ReadEndElement afterwards
            ' would fail.
            Dim bEmpty As Boolean = reader.IsEmptyElement
            reader.ReadStartElement()
            If bEmpty Then Exit Sub
            ' MoveToContent skips whitespace and comments. The loop stops when it reaches the
            ' closing tag of the map, leaving that tag for ReadEndElement.
            Do While reader.MoveToContent() = XmlNodeType.Element
                ' CanDeserialize tests whether the current element is one this serializer's root
                ' type can read. The preference is tried first, then the template. Any other
                ' element is taken to be the state dictionary, so an unknown element would be
                ' passed to that reader.
                If oPreferenceSerializer.CanDeserialize(reader) Then
                    moUserPreference = CType(oPreferenceSerializer.Deserialize(reader), Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
                ElseIf oTemplateSerializer.CanDeserialize(reader) Then
                    moTemplateStyle = CType(oTemplateSerializer.Deserialize(reader), StyleTemplate)
                Else
                    ' If several unrecognised elements appear, each one is read as a dictionary
                    ' and only the last is kept.
                    oState = CType(MapUtility.CreateSerializer(GetType(Dictionary(Of String, Object))).ReadObject(reader), Dictionary(Of String, Object))
                End If
            Loop
            reader.ReadEndElement()
            ' With no state element, every field keeps the value from its initializer. For
            ' example, ShowDIBLayers stays True.
            If oState Is Nothing Then Exit Sub
            For Each oField As FieldInfo In GetStateFields()
                ' A key that is missing or holds Nothing leaves the field untouched, so an absent
                ' value never overwrites a default with Nothing. Keys that match no field are
                ' ignored. Each stored value must be assignable to the field's type, or SetValue
                ' throws.
                If oState.ContainsKey(oField.Name) AndAlso oState(oField.Name) IsNot Nothing Then oField.SetValue(Me, oState(oField.Name))
            Next
        End Sub

        ''' <summary>The fields saved as the map's state: all but the database objects, the preference,
        ''' the template and event handlers.</summary>
        Private Function GetStateFields() As List(Of FieldInfo)
            Dim oFields As New List(Of FieldInfo)
            ' The field list is taken from the Map type at run time, so fields declared in other
            ' parts of this partial class are saved too. The order reflection returns does not
            ' matter, because values are matched by name.
            For Each oField As FieldInfo In GetType(Map).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                ' This filter is what keeps the NonSerialized database, view, preference and
                ' template fields, and the event's delegate field, out of the state. Any new field
                ' is saved automatically unless it is marked NonSerialized or has a delegate type.
                If Not oField.IsNotSerialized AndAlso Not GetType([Delegate]).IsAssignableFrom(oField.FieldType) Then oFields.Add(oField)
            Next
            Return oFields
        End Function

#End Region

    End Class

End Namespace
