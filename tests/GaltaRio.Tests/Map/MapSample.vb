Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports MapEngine = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map

Namespace Map

    ''' <summary>Maps of the sample database, made as the data view's map preview makes them (new Map of a
    ''' data view, Initialize over the spatial-map folder), and the drawing transform.</summary>
    Friend Module MapSample

        Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "GaltaRioMapTests")

        ''' <summary>A map of the IUS (comma list) over every area and period of the sample, 400 x 300 pixels.</summary>
        Friend Function NewMap(Optional ByVal iusNIds As String = "1,2,3") As MapEngine
            Program.Start()
            Dim oPreference As New UserPreference(Path.Combine([Global].gsFldrAdaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = "1,2,3,4,5,6,7,8,9,10,11,12"
            oPreference.UserSelection.TimePeriodNIds = "1,2,3,4,5"
            Dim oView As New DIDataView(oPreference, [Global].goDIConnection, [Global].goDIQueries, "", "")
            Dim oMap As New MapEngine(oView, [Global].goDIConnection, [Global].goDIQueries, oPreference)
            oMap.Width = 400
            oMap.Height = 300
            oMap.Initialize(Path.Combine(Folder, "Temp"), Path.Combine(Folder, "SpatialMaps"), Path.Combine(Folder, "CFL"), False)
            Return oMap
        End Function

        ''' <summary>The pixel of the drawn map where a map point falls.</summary>
        Friend Function ToPixel(ByVal map As MapEngine, ByVal point As PointF) As Point
            Dim fMatrix() As Single = map.TransMatrix
            Return New Point(CInt(fMatrix(0) * point.X + fMatrix(4)), CInt(fMatrix(3) * point.Y + fMatrix(5)))
        End Function

        ''' <summary>The map drawn on a white bitmap of its size.</summary>
        Friend Function Draw(ByVal map As MapEngine) As Bitmap
            Dim oImage As New Bitmap(map.Width, map.Height)
            Using g As Graphics = Graphics.FromImage(oImage)
                g.Clear(Color.White)
                map.DrawMap("", g)
            End Using
            Return oImage
        End Function

        ''' <summary>Runs a private member of the map window, as its event wiring does.</summary>
        Friend Function CallForm(ByVal form As frmMap, ByVal name As String, ParamArray args() As Object) As Object
            Return GetType(frmMap).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(form, args)
        End Function

    End Module

End Namespace
