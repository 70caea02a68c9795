' Declares the state and lifecycle of a data form built on a right-to-left aware base form. Its
' fields hold processing flags, a saved grid layout path, comment filter settings and a cached
' table presentation with its workbook and XML cache names. The constructor builds the designer
' controls and then applies mirroring, and Dispose releases the designer component container.
#Region " Imports "

Imports System
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.IO
Imports System.Data
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports SpreadsheetGear
Imports SpreadsheetGear.Shapes

Imports Infragistics.Win.UltraWinGrid
Imports GaltaRio.UC.DI_UCFormatGrid.UltraWinGrid.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Elements
Imports GaltaRio.Lib.DI_LibDAL.SqlHelper
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.Common
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibSpreadsheet
Imports GaltaRio.Lib.DI_LibBAL.Bibliography
Imports GaltaRio.Lib.DI_LibBAL.CustomGISProperties
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.Lib.DI_LibSdmx
Imports GaltaRio.Lib.DI_LibSdmx.SDMXApi

#End Region

Partial Public Class frmData
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region " Declarations "

	Private PREVIEW_PANEL_HEIGHT As Integer = 180
	Private mbProcessing As Boolean
	Private mbFormLoaded As Boolean = False
	Private miGroupingColumnCount As Integer
	Private mbFullDataViewGenerated As Boolean
	Private msPageDataNIds As String = String.Empty
	Private msColumnClicked As String = String.Empty
	Private moImageDic As New Dictionary(Of String, Image)
	''' <summary>
	''' Combined during field initialization, which runs before the constructor body, so
	''' gsFldrFileTemplates must already be set when the form is created.
	''' </summary>
	Private msMaskFolder As String = System.IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask")
	''To save the last selected datagrid layout
	Private msDXPrefFilePath As String = String.Empty

	Private mdtComments As DataTable

	'To handle frmComments functionality here
	Private miComments_FilterCondition As Integer = 0
	Private mbComments_IsDataView As Boolean = True
	Private mbComments_WithComments As Boolean = False

	'Come from Analysis window 
	Private msComments_ClassificationNId As String = "-1"
	Private msComments_NotesNId As String = "-1"
	Private msComments_ProfileNId As String = "-1"

#Region "Table 6.0"

	''' <summary>
	''' The nested Combine yields Temp\Cache under gsFldrStock, the folder that holds the Table.xls
	''' and Table.xml caches.
	''' </summary>
	Dim msFldrCache As String = IO.Path.Combine(gsFldrStock, IO.Path.Combine("Temp", "Cache"))

	Dim TablePresentation As TablePresentation
	Dim ExcelFileName As String = String.Empty
	Private Const TableCache As String = "Table.xls"
	''' <summary>
	''' This XML file is a second cache alongside the Table.xls workbook.
	''' </summary>
	Private Const SERIALIZE_TABLE_CACHE As String = "Table.xml" 'XML cache
	Private TempTablePresentation As TablePresentation
	Private DataSplitterDistance As Integer = 500
	Private MesureResizeDataGrid As Boolean = True
	Private RegenrateGraphAfterTableGeneration As Boolean = True
#End Region

#End Region

	Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Set after InitializeComponent so that the controls already exist when the layout is
		' mirrored for right-to-left languages.
		Mirrored = DILanguage.IsRTL

		'Add any initialization after the InitializeComponent() call

	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Managed components are released only on an explicit dispose, but the base Dispose runs
		' in both cases.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region " Windows Form Designer generated code "

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

#End Region

End Class
