' Stand-in for the Infragistics UltraGridLayout (a grid's DisplayLayout) with its group-by box,
' bands and card settings. Save and Load write and read the layout's settings, band 0's settings
' and its columns (visibility, width, position, caption, format, appearances) as an XML file.
Imports System.Globalization
Imports System.Reflection
Imports System.Xml

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridLayout

        Private ReadOnly moGrid As UltraGrid
        Private ReadOnly moChanged As Action
        Private ReadOnly moBag As SettingBag
        Private ReadOnly moOverride As UltraGridOverride
        Private ReadOnly moGroupByBox As GroupByBox
        Private ReadOnly moBands As BandsCollection

        ''' <summary>A layout of a grid, or of a combo (grid Nothing); changed runs after each change.</summary>
        Friend Sub New(ByVal grid As UltraGrid, ByVal changed As Action)
            moGrid = grid
            moChanged = changed
            moBag = New SettingBag(AddressOf OnChanged)
            moOverride = New UltraGridOverride(Me)
            moGroupByBox = New GroupByBox(AddressOf OnChanged)
            moBands = New BandsCollection(New UltraGridBand(Me))
        End Sub

        ''' <summary>The grid that shows this layout; Nothing for a combo's layout.</summary>
        Friend ReadOnly Property Grid() As UltraGrid
            Get
                Return moGrid
            End Get
        End Property

        Friend Sub OnChanged()
            moChanged()
        End Sub

        ''' <summary>A band setting if band 0 sets it, else the layout's, else the given default.</summary>
        Friend Function Resolve(Of T As Structure)(ByVal getter As Func(Of UltraGridOverride, T), ByVal defaultValue As T) As T
            Dim v As T = getter(moBands(0).Override)
            If Convert.ToInt32(v) <> 0 Then Return v
            v = getter(moOverride)
            If Convert.ToInt32(v) <> 0 Then Return v
            Return defaultValue
        End Function

        Public Property Appearance() As Appearance
            Get
                Return moBag.GetAppearance("Appearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("Appearance", value)
            End Set
        End Property

        Public Property AutoFitStyle() As AutoFitStyle
            Get
                Return moBag.GetValue("AutoFitStyle", AutoFitStyle.None)
            End Get
            Set(ByVal value As AutoFitStyle)
                moBag.SetValue("AutoFitStyle", value)
            End Set
        End Property

        Public Property BorderStyle() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyle", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyle", value)
            End Set
        End Property

        Public Property CaptionVisible() As DefaultableBoolean
            Get
                Return moBag.GetValue("CaptionVisible", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("CaptionVisible", value)
            End Set
        End Property

        Public Property MaxColScrollRegions() As Integer
            Get
                Return moBag.GetValue("MaxColScrollRegions", 0)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("MaxColScrollRegions", value)
            End Set
        End Property

        Public Property MaxRowScrollRegions() As Integer
            Get
                Return moBag.GetValue("MaxRowScrollRegions", 0)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("MaxRowScrollRegions", value)
            End Set
        End Property

        Public Property ScrollBounds() As ScrollBounds
            Get
                Return moBag.GetValue("ScrollBounds", ScrollBounds.Default)
            End Get
            Set(ByVal value As ScrollBounds)
                moBag.SetValue("ScrollBounds", value)
            End Set
        End Property

        Public Property ScrollStyle() As ScrollStyle
            Get
                Return moBag.GetValue("ScrollStyle", ScrollStyle.Default)
            End Get
            Set(ByVal value As ScrollStyle)
                moBag.SetValue("ScrollStyle", value)
            End Set
        End Property

        Public Property UseFixedHeaders() As Boolean
            Get
                Return moBag.GetValue("UseFixedHeaders", False)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("UseFixedHeaders", value)
            End Set
        End Property

        ''' <summary>Held only: the stand-in shows a child band whenever the bound table has a child relation.</summary>
        Public Property ViewStyle() As ViewStyle
            Get
                Return moBag.GetValue("ViewStyle", ViewStyle.Default)
            End Get
            Set(ByVal value As ViewStyle)
                moBag.SetValue("ViewStyle", value)
            End Set
        End Property

        Public Property ViewStyleBand() As ViewStyleBand
            Get
                Return moBag.GetValue("ViewStyleBand", ViewStyleBand.Default)
            End Get
            Set(ByVal value As ViewStyleBand)
                moBag.SetValue("ViewStyleBand", value)
            End Set
        End Property

        Public ReadOnly Property Override() As UltraGridOverride
            Get
                Return moOverride
            End Get
        End Property

        Public ReadOnly Property GroupByBox() As GroupByBox
            Get
                Return moGroupByBox
            End Get
        End Property

        Public ReadOnly Property Bands() As BandsCollection
            Get
                Return moBands
            End Get
        End Property

        Public ReadOnly Property Rows() As RowsCollection
            Get
                Return moGrid.Rows
            End Get
        End Property

        Public ReadOnly Property UIElement() As UIElement
            Get
                Return New UIElement(moGrid, Nothing)
            End Get
        End Property

#Region " Layout file "

        ''' <summary>
        ''' Writes an XML file that holds only the layout's own settings, band 0's settings and band
        ''' 0's columns. The Infragistics Save(String) writes its binary layout format and leaves
        ''' XML to SaveAsXml, so layout files from the real control and from this stub are not
        ''' interchangeable.
        ''' </summary>
        Public Sub Save(ByVal filename As String)
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("UltraGridLayout")
            doc.AppendChild(root)
            WriteSettings(root, Me)
            Dim band As XmlElement = doc.CreateElement("Band")
            root.AppendChild(band)
            WriteSettings(band, moBands(0))
            For Each column As UltraGridColumn In moBands(0).Columns
                Dim el As XmlElement = doc.CreateElement("Column")
                el.SetAttribute("Key", column.Key)
                band.AppendChild(el)
                WriteSettings(el, column)
            Next
            doc.Save(filename)
        End Sub

        ''' <summary>
        ''' Reads only the XML that this stub's Save writes. It applies band 0 and skips any saved
        ''' column whose key the band lacks. The Infragistics Load(String) reads its binary layout
        ''' format, so a file saved by the real control does not load here.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            Dim doc As New XmlDocument()
            doc.Load(filename)
            ReadSettings(doc.DocumentElement, Me)
            Dim band As XmlElement = doc.DocumentElement("Band")
            If band Is Nothing Then Return
            ReadSettings(band, moBands(0))
            ' Columns are read in the order of their saved positions, so moving each one to its
            ' position in turn gives back the saved order.
            Dim columns As New List(Of XmlElement)
            For Each el As XmlElement In band.GetElementsByTagName("Column")
                If moBands(0).Columns.Exists(el.GetAttribute("Key")) Then columns.Add(el)
            Next
            For Each el As XmlElement In columns.OrderBy(Function(c) SavedPosition(c))
                ReadSettings(el, moBands(0).Columns(el.GetAttribute("Key")))
            Next
        End Sub

        Private Shared Function SavedPosition(ByVal column As XmlElement) As Integer
            Dim position As XmlNode = column.SelectSingleNode("Header/VisiblePosition")
            If position Is Nothing Then Return Integer.MaxValue
            Return Integer.Parse(position.InnerText, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function IsSetting(ByVal type As Type) As Boolean
            Return type Is GetType(Appearance) OrElse type Is GetType(FontData) OrElse type Is GetType(UltraGridOverride) _
                OrElse type Is GetType(GroupByBox) OrElse type Is GetType(CardSettings) OrElse type Is GetType(UltraGridColumnHeader)
        End Function

        Private Shared Function IsValue(ByVal type As Type) As Boolean
            Return type.IsEnum OrElse type.IsPrimitive OrElse type Is GetType(String) OrElse type Is GetType(Color)
        End Function

        Private Shared Function SavedProperties(ByVal target As Object) As IEnumerable(Of PropertyInfo)
            ' The sort state is not part of a saved layout.
            Return target.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where( _
                Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0 AndAlso p.Name <> "SortIndicator" _
                    AndAlso ((IsValue(p.PropertyType) AndAlso p.CanWrite) OrElse IsSetting(p.PropertyType)))
        End Function

        Private Shared Sub WriteSettings(ByVal parent As XmlElement, ByVal target As Object)
            For Each p As PropertyInfo In SavedProperties(target)
                Dim el As XmlElement = parent.OwnerDocument.CreateElement(p.Name)
                parent.AppendChild(el)
                Dim value As Object = p.GetValue(target, Nothing)
                If IsSetting(p.PropertyType) Then
                    WriteSettings(el, value)
                ElseIf TypeOf value Is Color Then
                    If Not CType(value, Color).IsEmpty Then el.InnerText = CType(value, Color).ToArgb().ToString(CultureInfo.InvariantCulture)
                ElseIf value IsNot Nothing Then
                    el.InnerText = Convert.ToString(value, CultureInfo.InvariantCulture)
                End If
            Next
        End Sub

        Private Shared Sub ReadSettings(ByVal parent As XmlElement, ByVal target As Object)
            For Each p As PropertyInfo In SavedProperties(target)
                Dim el As XmlElement = parent(p.Name)
                If el Is Nothing Then Continue For
                Dim text As String = el.InnerText.Trim()
                If IsSetting(p.PropertyType) Then
                    ReadSettings(el, p.GetValue(target, Nothing))
                ElseIf p.PropertyType Is GetType(Color) Then
                    p.SetValue(target, If(text.Length = 0, Color.Empty, Color.FromArgb(Integer.Parse(text, CultureInfo.InvariantCulture))), Nothing)
                ElseIf p.PropertyType.IsEnum Then
                    p.SetValue(target, [Enum].Parse(p.PropertyType, text), Nothing)
                Else
                    p.SetValue(target, Convert.ChangeType(text, p.PropertyType, CultureInfo.InvariantCulture), Nothing)
                End If
            Next
        End Sub

#End Region

    End Class

    Public Class GroupByBox

        Private ReadOnly moBag As SettingBag

        Friend Sub New(ByVal changed As Action)
            moBag = New SettingBag(changed)
        End Sub

        Public Property Appearance() As Appearance
            Get
                Return moBag.GetAppearance("Appearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("Appearance", value)
            End Set
        End Property

        Public Property BandLabelAppearance() As Appearance
            Get
                Return moBag.GetAppearance("BandLabelAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("BandLabelAppearance", value)
            End Set
        End Property

        Public Property PromptAppearance() As Appearance
            Get
                Return moBag.GetAppearance("PromptAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("PromptAppearance", value)
            End Set
        End Property

        Public Property BorderStyle() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyle", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyle", value)
            End Set
        End Property

        Public Property Hidden() As Boolean
            Get
                Return moBag.GetValue("Hidden", False)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("Hidden", value)
            End Set
        End Property

        Public Property Prompt() As String
            Get
                Return moBag.GetValue("Prompt", "Drag a column header here to group by that column.")
            End Get
            Set(ByVal value As String)
                moBag.SetValue("Prompt", value)
            End Set
        End Property

    End Class

    Public Class BandsCollection

        Private ReadOnly moBands As New List(Of UltraGridBand)

        Friend Sub New(ByVal band As UltraGridBand)
            moBands.Add(band)
        End Sub

        ''' <summary>Band 1 holds the columns of the child table of the bound table's first relation.</summary>
        Friend Sub BindChild(ByVal table As DataTable)
            If table Is Nothing AndAlso moBands.Count = 1 Then Return
            If moBands.Count = 1 Then moBands.Add(New UltraGridBand(moBands(0).Layout))
            moBands(1).Bind(table)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                Return moBands(index)
            End Get
        End Property

    End Class

    ''' <summary>Card view settings; the stand-in shows rows, never cards, so they are held only.</summary>
    Public Class CardSettings

        Private ReadOnly moBag As SettingBag

        Friend Sub New(ByVal changed As Action)
            moBag = New SettingBag(changed)
        End Sub

        Public Sub Reset()
            moBag.Clear()
        End Sub

        Public Property CaptionField() As String
            Get
                Return moBag.GetValue("CaptionField", "")
            End Get
            Set(ByVal value As String)
                moBag.SetValue("CaptionField", value)
            End Set
        End Property

        Public Property LabelWidth() As Integer
            Get
                Return moBag.GetValue("LabelWidth", 0)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("LabelWidth", value)
            End Set
        End Property

        Public Property ShowCaption() As Boolean
            Get
                Return moBag.GetValue("ShowCaption", True)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("ShowCaption", value)
            End Set
        End Property

        Public Property Style() As CardStyle
            Get
                Return moBag.GetValue("Style", CardStyle.Default)
            End Get
            Set(ByVal value As CardStyle)
                moBag.SetValue("Style", value)
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return moBag.GetValue("Width", 0)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("Width", value)
            End Set
        End Property

    End Class

End Namespace
