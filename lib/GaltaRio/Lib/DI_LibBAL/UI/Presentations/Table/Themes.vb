Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>How the value ranges of a colour theme are cut. The order is the order of the wizard's list.</summary>
    Public Enum BreakTypes
        EqualRange = 0
        EqualDistChart = 1
        DefinePattern = 2
        DefineRange = 3
    End Enum

    ''' <summary>The colour themes of a table, one per indicator.</summary>
    Public Class Themes
        Inherits List(Of Theme)
    End Class

    ''' <summary>
    ''' Colour theme of one indicator: its data values cut into BreakCount ranges (legends), each
    ''' with a colour. Changing the break settings cuts the ranges again when the values are known.
    ''' </summary>
    Public Class Theme

        Private miBreakCount As Integer = 4
        Private meBreakType As BreakTypes = BreakTypes.EqualRange
        Private mdMinimum As Double
        Private mdMaximum As Double
        Private miDecimal As Integer = 2
        Private mbHighIsGood As Boolean = True
        Private moValues As List(Of Double)
        Private msColouring As String

        Public Property IndicatorNId As Integer
        Public Property IndicatorName As String

        ''' <summary>The colours the legends are shaded between (HTML), from the lowest range to the highest.</summary>
        Public Property Colors As New List(Of String)

        Public Property Legends As New Legends()

#Region "Break settings"

        Public Property BreakCount As Integer
            Get
                Return miBreakCount
            End Get
            Set(ByVal value As Integer)
                miBreakCount = value
                MakeLegends()
            End Set
        End Property

        Public Property BreakType As BreakTypes
            Get
                Return meBreakType
            End Get
            Set(ByVal value As BreakTypes)
                meBreakType = value
                MakeLegends()
            End Set
        End Property

        Public Property Minimum As Double
            Get
                Return mdMinimum
            End Get
            Set(ByVal value As Double)
                mdMinimum = value
                MakeLegends()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return mdMaximum
            End Get
            Set(ByVal value As Double)
                mdMaximum = value
                MakeLegends()
            End Set
        End Property

        Public Property [Decimal] As Integer
            Get
                Return miDecimal
            End Get
            Set(ByVal value As Integer)
                miDecimal = value
                MakeLegends()
            End Set
        End Property

        ''' <summary>When high values are good, the first colour goes to the highest range.</summary>
        Public Property HighIsGood As Boolean
            Get
                Return mbHighIsGood
            End Get
            Set(ByVal value As Boolean)
                mbHighIsGood = value
                MakeLegends()
            End Set
        End Property

#End Region

#Region "Legends"

        ''' <summary>Hands the theme its indicator's data values and cuts the legends from them.</summary>
        Friend Sub SetValues(ByVal values As List(Of Double), ByVal resetRange As Boolean)
            moValues = values
            moValues.Sort()
            If resetRange AndAlso moValues.Count > 0 Then
                mdMinimum = moValues(0)
                mdMaximum = moValues(moValues.Count - 1)
            End If
            MakeLegends()
        End Sub

        ''' <summary>Shades the legend colours evenly from the first legend's colour to the last one's.</summary>
        Public Sub SmoothRangeColor()
            If Legends.Count < 2 Then Exit Sub
            Dim oFirst As Color = Legends(0).Color
            Dim oLast As Color = Legends(Legends.Count - 1).Color
            For i As Integer = 0 To Legends.Count - 1
                Legends(i).Color = Blend(oFirst, oLast, i / (Legends.Count - 1))
            Next
        End Sub

        ''' <summary>
        ''' Cuts the ranges (DefineRange keeps the user's ranges) and counts the values in each;
        ''' captions already set are kept. The legends are coloured again only when the colours,
        ''' the number of ranges or high-is-good change, so a colour given to one legend (or loaded
        ''' with it) stays. Nothing happens until the values are known.
        ''' </summary>
        Private Sub MakeLegends()
            If moValues Is Nothing OrElse miBreakCount < 1 Then Exit Sub
            Dim sColouring As String = String.Join(",", Colors.ToArray()) & "|" & miBreakCount & "|" & mbHighIsGood
            Dim bRecolour As Boolean = sColouring <> msColouring AndAlso Not (msColouring Is Nothing AndAlso Legends.Count = miBreakCount)
            msColouring = sColouring
            Do While Legends.Count > miBreakCount
                Legends.RemoveAt(Legends.Count - 1)
            Loop
            Do While Legends.Count < miBreakCount
                Legends.Add(New Legend())
            Loop

            For i As Integer = 0 To miBreakCount - 1
                Select Case meBreakType
                    Case BreakTypes.EqualDistChart
                        ' Each range holds the same number of values.
                        If moValues.Count > 0 Then
                            Legends(i).RangeFrom = moValues(CInt(Math.Floor(i * moValues.Count / miBreakCount)))
                            Legends(i).RangeTo = moValues(Math.Max(0, CInt(Math.Floor((i + 1) * moValues.Count / miBreakCount)) - 1))
                        End If
                    Case BreakTypes.DefineRange
                    Case Else
                        Dim dStep As Double = (mdMaximum - mdMinimum) / miBreakCount
                        Legends(i).RangeFrom = Math.Round(mdMinimum + i * dStep, miDecimal)
                        Legends(i).RangeTo = Math.Round(mdMinimum + (i + 1) * dStep, miDecimal)
                End Select
                Dim oLegend As Legend = Legends(i)
                oLegend.Count = moValues.FindAll(Function(v) v >= oLegend.RangeFrom AndAlso v <= oLegend.RangeTo).Count
                If bRecolour AndAlso Colors.Count > 0 Then
                    Dim dPosition As Double = If(miBreakCount = 1, 0, i / (miBreakCount - 1))
                    If mbHighIsGood Then dPosition = 1 - dPosition
                    oLegend.Color = ColorAt(dPosition)
                End If
            Next
        End Sub

        ''' <summary>The colour at a position (0 to 1) along the theme colours.</summary>
        Private Function ColorAt(ByVal position As Double) As Color
            If Colors.Count = 1 Then Return ColorTranslator.FromHtml(Colors(0))
            Dim dScaled As Double = position * (Colors.Count - 1)
            Dim iLow As Integer = Math.Min(CInt(Math.Floor(dScaled)), Colors.Count - 2)
            Return Blend(ColorTranslator.FromHtml(Colors(iLow)), ColorTranslator.FromHtml(Colors(iLow + 1)), dScaled - iLow)
        End Function

        Private Shared Function Blend(ByVal first As Color, ByVal last As Color, ByVal share As Double) As Color
            Return Color.FromArgb(CInt(first.R + (CInt(last.R) - first.R) * share), CInt(first.G + (CInt(last.G) - first.G) * share), CInt(first.B + (CInt(last.B) - first.B) * share))
        End Function

#End Region

    End Class

    Public Class Legends
        Inherits List(Of Legend)
    End Class

    ''' <summary>One range of a colour theme.</summary>
    Public Class Legend

        Public Property Caption As String = String.Empty
        Public Property RangeFrom As Double
        Public Property RangeTo As Double

        ''' <summary>How many data values fall in the range.</summary>
        Public Property Count As Integer

        <XmlIgnore()>
        Public Property Color As Color = Color.White

        <XmlElement("Color")>
        Public Property ColorHtml As String
            Get
                Return FontSetting.ToHtml(Color)
            End Get
            Set(ByVal value As String)
                Color = ColorTranslator.FromHtml(value)
            End Set
        End Property

        ''' <summary>The range as shown to the user, e.g. "10 - 20".</summary>
        <XmlIgnore()>
        Public ReadOnly Property Range As String
            Get
                Return RangeFrom.ToString() & " - " & RangeTo.ToString()
            End Get
        End Property

    End Class

End Namespace
