Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace Reports

    ''' <summary>
    ''' Reports and presentations for the reports tests, made on the program's open database with
    ''' the calls the table window makes: infant mortality total (IUS 4) in the sample's twelve
    ''' areas, as a table presentation
    ''' ("... - Table.xls", with its thumbnail) or as a standard report (the serialized table with its
    ''' report layout, as frmTable1 saves it after the layout wizard).
    ''' </summary>
    Friend Module Report

        Public ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))

        Public Function NewFolder() As String
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sFolder)
            Return sFolder
        End Function

        Private Function NewTable(ByVal connection As DIConnection) As TablePresentation
            Dim oQueries As New DIQueries("UT_", "_en")
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.Database.SelectedConnectionDetail = connection.ConnectionStringParameters
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = "4"
            oPreference.UserSelection.AreaNIds = "1,2,3,4,5,6,7,8,9,10,11,12"
            oPreference.UserSelection.UpdateGIdsFromNIds(connection, oQueries)
            Return New TablePresentation(New DIDataView(oPreference, connection, oQueries, "", ""), connection, oQueries, oPreference, Path.Combine(Adaptation, "Language", "DI_English [en].xml"))
        End Function

        ''' <summary>A standard report reading the primary area level and the levels included.</summary>
        Public Sub WriteStandardReport(ByVal file As String, ByVal primaryLevel As String, ByVal levels As String)
            Dim oTable As TablePresentation = NewTable(DI_UserInterface.Global.goDIConnection)
            oTable.TableReport.ReportFileName = Path.GetFileName(file)
            oTable.TableReport.ReportCategory = "Health"
            oTable.TableReport.ReportDescription = "Infant mortality by area"
            oTable.TableReport.AreaSelection.PrimaryAreaLevel = primaryLevel
            oTable.TableReport.AreaSelection.SecondryAreaLevels = levels
            oTable.Save(file, True)
        End Sub

        ''' <summary>A standard report over the IUS (comma list) without recommended sources: its settings dialog has a Source step.</summary>
        Public Sub WriteReportWithoutRecommendedSources(ByVal file As String, ByVal iusNIds As String)
            WriteStandardReport(file, "1", "1,2")
            Dim oReport As TablePresentation = TablePresentation.Load(file)
            oReport.TableReport.SourceSelection.UseRecommendedSources = False
            oReport.UserPreference.UserSelection.IndicatorNIds = iusNIds
            oReport.UserPreference.UserSelection.UpdateGIdsFromNIds(DI_UserInterface.Global.goDIConnection, DI_UserInterface.Global.goDIQueries)
            oReport.Save(file, True)
        End Sub

        ''' <summary>Writes "&lt;name&gt; - Table.xls" and its thumbnail "&lt;name&gt; - Table.jpg" into the folder.</summary>
        Public Function WritePresentation(ByVal folder As String, ByVal name As String) As String
            NewTable(DI_UserInterface.Global.goDIConnection).GeneratePresentation(folder, name & " - Table.xls")
            Using oThumbnail As New Bitmap(75, 75)
                oThumbnail.Save(Path.Combine(folder, name & " - Table.jpg"), Imaging.ImageFormat.Jpeg)
            End Using
            Return Path.Combine(folder, name & " - Table.xls")
        End Function

        ''' <summary>An advanced report: a workbook holding one picture named after the presentation.</summary>
        Public Function WriteAdvancedReport(ByVal file As String, ByVal presentation As String) As String
            Dim oBook As IWorkbook = Factory.GetWorkbook()
            oBook.Worksheets(0).Shapes.AddPicture(Path.ChangeExtension(presentation, ".jpg"), 50, 50, 100, 80)
            oBook.Worksheets(0).Shapes(0).Name = presentation
            oBook.SaveAs(file, FileFormat.Excel8)
            Return file
        End Function

        ''' <summary>The list inside a list control of the reports dialogs.</summary>
        Public Function ListOf(ByVal control As Control) As ListView
            Return control.Controls.OfType(Of ListView)().Single()
        End Function

    End Module

End Namespace
