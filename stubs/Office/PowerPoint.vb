' Stand-in for PowerPoint automation (Microsoft.Office.Interop.PowerPoint,
' "PowerPoint.Application"): a host that holds presentations, their slides and the pictures
' pasted onto them, and saves a presentation as an Office Open XML slide show (the package
' written by hand with System.IO.Compression), which it also reads back. There is no
' PowerPoint window: Visible, Caption, the command bars and the window state are kept as given.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpWindowState
        ppWindowNormal = 1
        ppWindowMaximized = 3
    End Enum

    Public Enum PpSlideLayout
        ppLayoutBlank = 12
    End Enum

    Public Enum PpSaveAsFileType
        ppSaveAsPresentation = 1
    End Enum

    Public Enum PpAlertLevel
        ppAlertsNone = 1
        ppAlertsAll = 2
    End Enum

    <ComVisible(True), ProgId("PowerPoint.Application")>
    Public Class Application

        Private ReadOnly moPresentations As Presentations
        Private ReadOnly moWindow As DocumentWindow
        Private ReadOnly moCommandBars As New Dictionary(Of String, CommandBar)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            moPresentations = New Presentations(Me)
            moWindow = New DocumentWindow(Me)
        End Sub

        ''' <summary>The object model version this stand-in follows (Office 2007).</summary>
        Public ReadOnly Property Version As String
            Get
                Return "12.0"
            End Get
        End Property

        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public Property Caption As String = "Microsoft PowerPoint"
        Public Property WindowState As PpWindowState = PpWindowState.ppWindowNormal
        Public Property DisplayAlerts As PpAlertLevel = PpAlertLevel.ppAlertsAll

        Public ReadOnly Property CommandBars(ByVal name As String) As CommandBar
            Get
                ' Any name gives a command bar here, made on first use and kept after that;
                ' PowerPoint raises an error for a name it has no command bar for.
                If Not moCommandBars.ContainsKey(name) Then moCommandBars.Add(name, New CommandBar())
                Return moCommandBars(name)
            End Get
        End Property

        Public ReadOnly Property Presentations As Presentations
            Get
                Return moPresentations
            End Get
        End Property

        ''' <summary>The presentation added or opened last and still open.</summary>
        Public ReadOnly Property ActivePresentation As Presentation
            Get
                ' PowerPoint raises a COM error when no presentation is active; this stub throws
                ' InvalidOperationException.
                If moPresentations.List.Count = 0 Then Throw New InvalidOperationException("No presentation is open.")
                Return moPresentations.List(moPresentations.List.Count - 1)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                Return moWindow
            End Get
        End Property

        ''' <summary>
        ''' Open presentations are dropped without saving or prompting, and this object stays usable
        ''' afterwards, whereas PowerPoint itself quits.
        ''' </summary>
        Public Sub Quit()
            moPresentations.List.Clear()
        End Sub

    End Class

    Public Class CommandBar
        Public Property Visible As Boolean = True
    End Class

    Public Class Presentations
        Implements IEnumerable

        Private ReadOnly moApplication As Application
        Friend ReadOnly List As New List(Of Presentation)()

        Friend Sub New(ByVal application As Application)
            moApplication = application
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>
        ''' WithWindow is ignored here; in PowerPoint, msoFalse adds the presentation without a
        ''' window.
        ''' </summary>
        Public Function Add(Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim loPresentation As New Presentation(moApplication)
            List.Add(loPresentation)
            Return loPresentation
        End Function

        ''' <summary>Opens a slide show saved by this stand-in: its slides and their pictures.</summary>
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional ByVal Untitled As MsoTriState = MsoTriState.msoFalse, Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            ' ReadOnly, Untitled and WithWindow are ignored: Save still writes back to FileName,
            ' and FullName is set even for an untitled open, unlike PowerPoint.
            Dim loPresentation As New Presentation(moApplication)
            loPresentation.Load(FileName)
            List.Add(loPresentation)
            Return loPresentation
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Presentation)(List).GetEnumerator()
        End Function

    End Class

    Public Class Presentation

        ' A 4:3 slide, in points.
        Friend Const SLIDE_WIDTH As Single = 720
        Friend Const SLIDE_HEIGHT As Single = 540
        Private Const EMU_PER_POINT As Integer = 12700

        Private ReadOnly moApplication As Application
        Private ReadOnly moSlides As Slides
        Private msFullName As String = String.Empty

        Friend Sub New(ByVal application As Application)
            moApplication = application
            moSlides = New Slides(Me)
        End Sub

        Friend ReadOnly Property Application As Application
            Get
                Return moApplication
            End Get
        End Property

        Public ReadOnly Property Slides As Slides
            Get
                Return moSlides
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return msFullName
            End Get
        End Property

        ''' <summary>
        ''' FileFormat is ignored, and an Office Open XML package is always written whatever format
        ''' is asked for, unlike PowerPoint.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsPresentation)
            msFullName = Path.GetFullPath(FileName)
            Save()
        End Sub

        Public Sub Save()
            If msFullName = String.Empty Then Throw New InvalidOperationException("The presentation has no file name; use SaveAs.")
            Write(msFullName)
        End Sub

        Public Sub Close()
            moApplication.Presentations.List.Remove(Me)
        End Sub

#Region " File "

        Private Shared Sub AddPart(ByVal zip As ZipArchive, ByVal name As String, ByVal xml As String)
            Using loWriter As New StreamWriter(zip.CreateEntry(name).Open(), New UTF8Encoding(False))
                loWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & xml)
            End Using
        End Sub

        Private Shared Function Relationships(ByVal ParamArray items As String()) As String
            Return "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" & String.Concat(items) & "</Relationships>"
        End Function

        Private Shared Function Relationship(ByVal id As String, ByVal type As String, ByVal target As String) As String
            Return String.Format("<Relationship Id=""{0}"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/{1}"" Target=""{2}""/>", id, type, target)
        End Function

        ''' <summary>
        ''' Writes the package: presentation, one master, one blank layout, a theme, and a slide
        ''' for each slide holding its pictures.
        ''' </summary>
        Private Sub Write(ByVal filename As String)
            Const NS As String = "xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"" xmlns:p=""http://schemas.openxmlformats.org/presentationml/2006/main"""
            Const EMPTY_TREE As String = "<p:cSld><p:spTree><p:nvGrpSpPr><p:cNvPr id=""1"" name=""""/><p:cNvGrpSpPr/><p:nvPr/></p:nvGrpSpPr><p:grpSpPr/>{0}</p:spTree></p:cSld>"
            Dim lsSlideSize As String = String.Format("<p:sldSz cx=""{0}"" cy=""{1}""/><p:notesSz cx=""{1}"" cy=""{0}""/>", CInt(SLIDE_WIDTH * EMU_PER_POINT), CInt(SLIDE_HEIGHT * EMU_PER_POINT))

            Using loStream As New FileStream(filename, FileMode.Create), loZip As New ZipArchive(loStream, ZipArchiveMode.Create)
                Dim loTypes As New StringBuilder()
                loTypes.Append("<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Default Extension=""png"" ContentType=""image/png""/>")
                loTypes.Append("<Override PartName=""/ppt/presentation.xml"" ContentType=""application/vnd.openxmlformats-officedocument.presentationml.presentation.main+xml""/>")
                loTypes.Append("<Override PartName=""/ppt/slideMasters/slideMaster1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.presentationml.slideMaster+xml""/>")
                loTypes.Append("<Override PartName=""/ppt/slideLayouts/slideLayout1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.presentationml.slideLayout+xml""/>")
                loTypes.Append("<Override PartName=""/ppt/theme/theme1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.theme+xml""/>")

                Dim loSlideIds As New StringBuilder()
                Dim loSlideRels As New StringBuilder()
                Dim liPicture As Integer = 0
                For i As Integer = 1 To moSlides.Count
                    loTypes.AppendFormat("<Override PartName=""/ppt/slides/slide{0}.xml"" ContentType=""application/vnd.openxmlformats-officedocument.presentationml.slide+xml""/>", i)
                    loSlideIds.AppendFormat("<p:sldId id=""{0}"" r:id=""rIdS{1}""/>", 255 + i, i)
                    loSlideRels.Append(Relationship("rIdS" & i, "slide", "slides/slide" & i & ".xml"))
                    Dim loPictures As New StringBuilder()
                    Dim loRels As New StringBuilder(Relationship("rIdL", "slideLayout", "../slideLayouts/slideLayout1.xml"))
                    Dim liShape As Integer = 1
                    For Each loShape As Shape In moSlides(i).Shapes.List
                        liPicture += 1
                        liShape += 1
                        Using loEntry As Stream = loZip.CreateEntry("ppt/media/image" & liPicture & ".png").Open()
                            loEntry.Write(loShape.PictureData, 0, loShape.PictureData.Length)
                        End Using
                        loRels.Append(Relationship("rIdP" & liShape, "image", "../media/image" & liPicture & ".png"))
                        loPictures.AppendFormat("<p:pic><p:nvPicPr><p:cNvPr id=""{0}"" name=""Picture {0}""/><p:cNvPicPr/><p:nvPr/></p:nvPicPr><p:blipFill><a:blip r:embed=""rIdP{0}""/><a:stretch><a:fillRect/></a:stretch></p:blipFill><p:spPr><a:xfrm><a:off x=""{1}"" y=""{2}""/><a:ext cx=""{3}"" cy=""{4}""/></a:xfrm><a:prstGeom prst=""rect""><a:avLst/></a:prstGeom></p:spPr></p:pic>",
                            liShape, CLng(loShape.Left * EMU_PER_POINT), CLng(loShape.Top * EMU_PER_POINT), CLng(loShape.Width * EMU_PER_POINT), CLng(loShape.Height * EMU_PER_POINT))
                    Next
                    AddPart(loZip, "ppt/slides/slide" & i & ".xml", "<p:sld " & NS & ">" & String.Format(EMPTY_TREE, loPictures) & "</p:sld>")
                    AddPart(loZip, "ppt/slides/_rels/slide" & i & ".xml.rels", Relationships(loRels.ToString()))
                Next
                loTypes.Append("</Types>")
                AddPart(loZip, "[Content_Types].xml", loTypes.ToString())
                AddPart(loZip, "_rels/.rels", Relationships(Relationship("rId1", "officeDocument", "ppt/presentation.xml")))

                AddPart(loZip, "ppt/presentation.xml", "<p:presentation " & NS & "><p:sldMasterIdLst><p:sldMasterId id=""2147483648"" r:id=""rIdM""/></p:sldMasterIdLst>" &
                    If(moSlides.Count > 0, "<p:sldIdLst>" & loSlideIds.ToString() & "</p:sldIdLst>", "") & lsSlideSize & "</p:presentation>")
                AddPart(loZip, "ppt/_rels/presentation.xml.rels", Relationships(Relationship("rIdM", "slideMaster", "slideMasters/slideMaster1.xml"), Relationship("rIdT", "theme", "theme/theme1.xml"), loSlideRels.ToString()))
                AddPart(loZip, "ppt/slideMasters/slideMaster1.xml", "<p:sldMaster " & NS & ">" & String.Format(EMPTY_TREE, "") &
                    "<p:clrMap bg1=""lt1"" tx1=""dk1"" bg2=""lt2"" tx2=""dk2"" accent1=""accent1"" accent2=""accent2"" accent3=""accent3"" accent4=""accent4"" accent5=""accent5"" accent6=""accent6"" hlink=""hlink"" folHlink=""folHlink""/><p:sldLayoutIdLst><p:sldLayoutId id=""2147483649"" r:id=""rIdL""/></p:sldLayoutIdLst></p:sldMaster>")
                AddPart(loZip, "ppt/slideMasters/_rels/slideMaster1.xml.rels", Relationships(Relationship("rIdL", "slideLayout", "../slideLayouts/slideLayout1.xml"), Relationship("rIdT", "theme", "../theme/theme1.xml")))
                AddPart(loZip, "ppt/slideLayouts/slideLayout1.xml", "<p:sldLayout " & NS & " type=""blank"">" & String.Format(EMPTY_TREE, "") & "</p:sldLayout>")
                AddPart(loZip, "ppt/slideLayouts/_rels/slideLayout1.xml.rels", Relationships(Relationship("rIdM", "slideMaster", "../slideMasters/slideMaster1.xml")))
                AddPart(loZip, "ppt/theme/theme1.xml", ThemeXml())
            End Using
        End Sub

        ''' <summary>A plain theme: black on white, Office-like accents, Arial.</summary>
        Private Shared Function ThemeXml() As String
            Dim loColors As New StringBuilder()
            For Each lsColor As String() In New String()() {New String() {"dk1", "000000"}, New String() {"lt1", "FFFFFF"}, New String() {"dk2", "1F497D"}, New String() {"lt2", "EEECE1"},
                                                              New String() {"accent1", "4F81BD"}, New String() {"accent2", "C0504D"}, New String() {"accent3", "9BBB59"}, New String() {"accent4", "8064A2"},
                                                              New String() {"accent5", "4BACC6"}, New String() {"accent6", "F79646"}, New String() {"hlink", "0000FF"}, New String() {"folHlink", "800080"}}
                loColors.AppendFormat("<a:{0}><a:srgbClr val=""{1}""/></a:{0}>", lsColor(0), lsColor(1))
            Next
            Const FONTS As String = "<a:latin typeface=""Arial""/><a:ea typeface=""""/><a:cs typeface=""""/>"
            Const FILL As String = "<a:solidFill><a:schemeClr val=""phClr""/></a:solidFill>"
            Const LINE As String = "<a:ln w=""9525""><a:solidFill><a:schemeClr val=""phClr""/></a:solidFill></a:ln>"
            Return "<a:theme xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" name=""Plain""><a:themeElements><a:clrScheme name=""Plain"">" & loColors.ToString() & "</a:clrScheme>" &
                "<a:fontScheme name=""Plain""><a:majorFont>" & FONTS & "</a:majorFont><a:minorFont>" & FONTS & "</a:minorFont></a:fontScheme>" &
                "<a:fmtScheme name=""Plain""><a:fillStyleLst>" & FILL & FILL & FILL & "</a:fillStyleLst><a:lnStyleLst>" & LINE & LINE & LINE & "</a:lnStyleLst>" &
                "<a:effectStyleLst><a:effectStyle><a:effectLst/></a:effectStyle><a:effectStyle><a:effectLst/></a:effectStyle><a:effectStyle><a:effectLst/></a:effectStyle></a:effectStyleLst>" &
                "<a:bgFillStyleLst>" & FILL & FILL & FILL & "</a:bgFillStyleLst></a:fmtScheme></a:themeElements></a:theme>"
        End Function

        ''' <summary>Reads the slides and pictures back from a package written by Write.</summary>
        Friend Sub Load(ByVal filename As String)
            Dim loP As XNamespace = "http://schemas.openxmlformats.org/presentationml/2006/main"
            Dim loA As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/main"
            Dim loR As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
            Dim loRel As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"
            msFullName = Path.GetFullPath(filename)
            Using loZip As ZipFile_ = ZipFile_.Open(filename)
                Dim loPresentationRels As XDocument = loZip.Xml("ppt/_rels/presentation.xml.rels")
                For Each loId As XElement In loZip.Xml("ppt/presentation.xml").Descendants(loP + "sldId")
                    Dim lsTarget As String = loPresentationRels.Root.Elements(loRel + "Relationship").First(Function(x) x.@Id = loId.Attribute(loR + "id").Value).@Target
                    Dim loSlide As Slide = moSlides.Add(moSlides.Count + 1, PpSlideLayout.ppLayoutBlank)
                    Dim loSlideRels As XDocument = loZip.Xml("ppt/slides/_rels/" & Path.GetFileName(lsTarget) & ".rels")
                    For Each loPicture As XElement In loZip.Xml("ppt/" & lsTarget).Descendants(loP + "pic")
                        Dim lsEmbed As String = loPicture.Descendants(loA + "blip").First().Attribute(loR + "embed").Value
                        Dim lsImage As String = loSlideRels.Root.Elements(loRel + "Relationship").First(Function(x) x.@Id = lsEmbed).@Target
                        Dim loShape As New Shape(loSlide, loZip.Bytes("ppt/media/" & Path.GetFileName(lsImage)))
                        Dim loOff As XElement = loPicture.Descendants(loA + "off").First()
                        Dim loExt As XElement = loPicture.Descendants(loA + "ext").First()
                        loShape.Left = CSng(CLng(loOff.@x) / EMU_PER_POINT)
                        loShape.Top = CSng(CLng(loOff.@y) / EMU_PER_POINT)
                        loShape.Width = CSng(CLng(loExt.@cx) / EMU_PER_POINT)
                        loShape.Height = CSng(CLng(loExt.@cy) / EMU_PER_POINT)
                        loSlide.Shapes.List.Add(loShape)
                    Next
                Next
            End Using
        End Sub

        ''' <summary>A zip package opened for reading its parts.</summary>
        Private Class ZipFile_
            Implements IDisposable

            Private ReadOnly moZip As ZipArchive

            Private Sub New(ByVal zip As ZipArchive)
                moZip = zip
            End Sub

            Public Shared Function Open(ByVal filename As String) As ZipFile_
                Return New ZipFile_(New ZipArchive(New FileStream(filename, FileMode.Open, FileAccess.Read), ZipArchiveMode.Read))
            End Function

            Public Function Xml(ByVal name As String) As XDocument
                Using loStream As Stream = moZip.GetEntry(name).Open()
                    Return XDocument.Load(loStream)
                End Using
            End Function

            Public Function Bytes(ByVal name As String) As Byte()
                Using loStream As Stream = moZip.GetEntry(name).Open(), loCopy As New MemoryStream()
                    loStream.CopyTo(loCopy)
                    Return loCopy.ToArray()
                End Using
            End Function

            Public Sub Dispose() Implements IDisposable.Dispose
                moZip.Dispose()
            End Sub
        End Class

#End Region

    End Class

    Public Class Slides

        Private ReadOnly moPresentation As Presentation
        Friend ReadOnly List As New List(Of Slide)()

        Friend Sub New(ByVal presentation As Presentation)
            moPresentation = presentation
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The slide at a position counted from 1.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Slide
            Get
                Return List(Index - 1)
            End Get
        End Property

        ''' <summary>Inserts an empty slide at a position counted from 1.</summary>
        Public Function Add(ByVal Index As Integer, ByVal Layout As PpSlideLayout) As Slide
            ' Layout is ignored, so every slide here is blank.
            Dim loSlide As New Slide(moPresentation)
            ' An index out of range is clamped into the list rather than rejected as PowerPoint
            ' does. For example, Add(9, …) on two slides appends as the third slide.
            List.Insert(Math.Min(Math.Max(Index - 1, 0), List.Count), loSlide)
            Return loSlide
        End Function

    End Class

    Public Class Slide

        Friend ReadOnly Presentation As Presentation
        Private ReadOnly moShapes As New Shapes()

        Friend Sub New(ByVal presentation As Presentation)
            Me.Presentation = presentation
        End Sub

        Public ReadOnly Property Shapes As Shapes
            Get
                Return moShapes
            End Get
        End Property

    End Class

    Public Class Shapes

        Friend ReadOnly List As New List(Of Shape)()

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The shape at a position counted from 1.</summary>
        Public Function Item(ByVal Index As Object) As Shape
            ' Only a position is accepted. A shape name, which PowerPoint also takes, fails the
            ' CInt conversion here.
            Return List(CInt(Index) - 1)
        End Function

    End Class

    ''' <summary>A picture on a slide, placed in points.</summary>
    Public Class Shape

        Private ReadOnly moSlide As Slide
        Friend ReadOnly PictureData As Byte()

        Friend Sub New(ByVal slide As Slide, ByVal pictureData As Byte())
            moSlide = slide
            Me.PictureData = pictureData
        End Sub

        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single

        Public Sub [Select]()
            moSlide.Presentation.Application.ActiveWindow.SelectedShape = Me
        End Sub

    End Class

    ''' <summary>The active window: the slide it shows and what is selected on it.</summary>
    Public Class DocumentWindow

        Private ReadOnly moApplication As Application
        Private ReadOnly moView As View
        Private ReadOnly moSelection As Selection

        Friend Sub New(ByVal application As Application)
            moApplication = application
            moView = New View(Me)
            moSelection = New Selection(Me)
        End Sub

        ''' <summary>The slide shown, counted from 1.</summary>
        Friend Property SlideIndex As Integer = 1

        Friend Property SelectedShape As Shape

        Friend ReadOnly Property CurrentSlide As Slide
            Get
                Dim loSlides As Slides = moApplication.ActivePresentation.Slides
                If loSlides.Count = 0 Then Throw New InvalidOperationException("The presentation has no slide.")
                Return loSlides(Math.Min(Math.Max(SlideIndex, 1), loSlides.Count))
            End Get
        End Property

        Public ReadOnly Property View As View
            Get
                Return moView
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return moSelection
            End Get
        End Property

    End Class

    Public Class View

        Private ReadOnly moWindow As DocumentWindow

        Friend Sub New(ByVal window As DocumentWindow)
            moWindow = window
        End Sub

        Public Sub GotoSlide(ByVal Index As Integer)
            ' Any index is stored without a check, and CurrentSlide later clamps it to an existing
            ' slide; PowerPoint raises an error for a slide that does not exist.
            moWindow.SlideIndex = Index
        End Sub

        ''' <summary>
        ''' Puts the clipboard's picture on the shown slide, at its size (shrunk to fit the
        ''' slide) and centred, and selects it.
        ''' </summary>
        Public Sub Paste()
            ' Only a picture on the clipboard can be pasted. It is always stored as PNG, unlike
            ' PowerPoint, which also pastes text and other content in its own format.
            Dim loImage As Image = ClipboardPicture.GetImage()
            If loImage Is Nothing Then Throw New InvalidOperationException("The clipboard holds no picture.")
            Dim loData As Byte()
            Using loStream As New MemoryStream()
                loImage.Save(loStream, Imaging.ImageFormat.Png)
                loData = loStream.ToArray()
            End Using
            Dim loSlide As Slide = moWindow.CurrentSlide
            Dim loShape As New Shape(loSlide, loData)
            Dim lfDpi As Single = If(loImage.HorizontalResolution > 0, loImage.HorizontalResolution, 96)
            Dim lfWidth As Single = loImage.Width * 72 / lfDpi, lfHeight As Single = loImage.Height * 72 / lfDpi
            Dim lfScale As Single = Math.Min(1, Math.Min(Presentation.SLIDE_WIDTH / lfWidth, Presentation.SLIDE_HEIGHT / lfHeight))
            loShape.Width = lfWidth * lfScale
            loShape.Height = lfHeight * lfScale
            loShape.Left = (Presentation.SLIDE_WIDTH - loShape.Width) / 2
            loShape.Top = (Presentation.SLIDE_HEIGHT - loShape.Height) / 2
            loSlide.Shapes.List.Add(loShape)
            moWindow.SelectedShape = loShape
        End Sub

    End Class

    Public Class Selection

        Private ReadOnly moWindow As DocumentWindow

        Friend Sub New(ByVal window As DocumentWindow)
            moWindow = window
        End Sub

        ''' <summary>
        ''' A single Slide is returned where PowerPoint gives a SlideRange collection.
        ''' </summary>
        Public ReadOnly Property SlideRange As Slide
            Get
                Return moWindow.CurrentSlide
            End Get
        End Property

        ''' <summary>
        ''' A single Shape is returned where PowerPoint gives a ShapeRange collection, and only the
        ''' shape last pasted or selected is tracked.
        ''' </summary>
        Public ReadOnly Property ShapeRange As Shape
            Get
                If moWindow.SelectedShape Is Nothing Then Throw New InvalidOperationException("No shape is selected.")
                Return moWindow.SelectedShape
            End Get
        End Property

    End Class

End Namespace
