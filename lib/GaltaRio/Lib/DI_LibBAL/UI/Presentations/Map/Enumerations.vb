Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>Kind of map theme. The callers name one kind in several ways; those names share a value.</summary>
    Public Enum ThemeType
        Color = 0
        BaseTheme = 0
        Simple = 0
        Standard = 0
        ValueMapping = 0
        DefaultLevel = 0
        BoundaryLayer = 0
        DataS = 0
        Hatch = 1
        HatchTheme = 1
        Thematic = 1
        Range = 1
        PatternMapping = 1
        Symbol = 2
        AdvMapTheme = 2
        SymbolMapping = 2
        Label = 3
        LabelTheme = 3
        Labeling = 3
        SizeMapping = 3
        DotDensity = 4
        Dot = 4
        DotTheme = 4
        Chart = 5
        ChartTheme = 5
        ChartMapping = 5
    End Enum

    ''' <summary>Chart drawn by a chart theme. The value indexes the Pie, Bar, Line list of the theme dialog.</summary>
    Public Enum ChartType
        Pie = 0
        PyramidChart = 0
        SimplePie = 0
        Bar = 1
        Column = 1
        PieChart = 1
        SimpleBar = 1
        Line = 2
        BarChart = 2
        MultibarChart = 2
    End Enum

    ''' <summary>What the series of a chart theme stand for: its subgroups, or the sources of one subgroup.
    ''' The "series by" list offers cht_Series_Times and cht_Series_Areas; "Time" switches back to the
    ''' subgroups. The order makes Enum.GetName give Subgroup and Source, the names the list shows.</summary>
    Public Enum ChartSeriesType
        Time = 0
        cht_Series_Times = 0
        Subgroup = 0
        Source = 1
        cht_Series_Areas = 1
    End Enum

    ''' <summary>Layer and shape kinds. 1, 3 and 5 are the shapefile codes of point, polyline and polygon
    ''' (base layers); 0, 2 and 4 feature layers; 6, 7 and 8 layers added from a file; 9 buffers.</summary>
    Public Enum ShapeType
        Unknown = 0
        PointFeature = 0
        Label = 0
        moeImagePoint = 0
        Point = 1
        PointLayer = 1
        moePoint = 1
        PolyLineFeature = 2
        LineFeature = 2
        DIB = 2
        moeImagePolygon = 2
        Polyline = 3
        Line = 3
        moeLine = 3
        PolygonFeature = 4
        Rectangle = 4
        moeText = 4
        Polygon = 5
        AdminArea = 5
        Box = 5
        moePolygon = 5
        PointCustom = 6
        Point3d = 6
        Text = 6
        Country = 6
        moeRectangle = 6
        PolyLineCustom = 7
        Line3d = 7
        Region = 7
        moeOvelLine = 7
        PolygonCustom = 8
        Polygon3d = 8
        RoundEdgeBox = 8
        StarChart = 8
        moeArrow = 8
        PolygonBuffer = 9
        Circle = 9
    End Enum

    ''' <summary>Point marker; the value indexes the circle, square, triangle, cross, custom list.
    ''' Custom markers are a character of MarkerFont.</summary>
    Public Enum MarkerStyle
        Circle = 0
        Square = 1
        Rectangle = 2
        Cross = 3
        Custom = 4
        Symbol = 4
        WebdingsFont = 4
    End Enum

    ''' <summary>Polygon fill: a System.Drawing.Drawing2D.HatchStyle value (0 to 52), solid or none.</summary>
    Public Enum FillStyle
        Solid = 100
        SolidFill = 100
        Transparent = 101
    End Enum

    ''' <summary>Classification method; the value indexes the EQUALCOUNT, EQUALSIZE, CONTINUOUS, DISCONTINUOUS list.</summary>
    Public Enum BreakType
        EqualCount = 0
        EqualDistance = 1
        StdError = 2
        Custom = 3
    End Enum

    ''' <summary>Style of a buffer drawn by hand; Buffers draws a circle around each clicked point.</summary>
    Public Enum BufferStyle
        Buffers = 0
    End Enum

    Public Enum GoogleMapFileType
        KML = 0
        KMZ = 1
    End Enum

    ''' <summary>Where a layer comes from: the shapefiles extracted from the database, or a shapefile the user picks.</summary>
    Public Enum SourceType
        Spatial = 0
        File = 1
    End Enum

    Public Enum LabelEffect
        Shadow = 0
        Emboss = 1
        Halo = 2
    End Enum

    Public Enum LabelCase
        Normal = 0
        Upper = 1
        Lower = 2
        Proper = 3
    End Enum

End Namespace
