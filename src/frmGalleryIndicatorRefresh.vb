' Shows a dialog where the user picks indicator, unit and subgroup combinations from a tree
' control, and returns the picks as a dictionary keyed by IUS NId. The caller sets DbConnection,
' DbQuery, FileNameWithPath and optionally PresentationType before showing the form, because Load
' uses them at once. Load builds the classification link bar from the user's preference bitmask
' and loads the tree with preferences read from the saved presentation file. It then creates an
' empty result dictionary. OK looks up names for the selected NIds, fills SelectedIndicator and
' closes, while Cancel closes without filling it.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL.Access
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCTreeControl

Public Class frmGalleryIndicatorRefresh

#Region " Private Member Variables "

    Private moUserPreference As UserPreference
    ''' <summary>
    ''' Result map from IUSNId to "indicator_{#}_unit_{#}_subgroup" text; created empty in Load and
    ''' filled only by the OK button.
    ''' </summary>
    Private _SelectedIndicator As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Expected to be set through the DbConnection property before the form loads; both the tree
    ''' load and the IUS lookup on OK read it.
    ''' </summary>
    Private _DbConnection As DIConnection = _DbConnection
    ''' <summary>
    ''' Supplies the query builders for the tree control and the IUS lookup; set through the DbQuery
    ''' property before loading.
    ''' </summary>
    Private _DbQuery As DIQueries = _DbQuery
    ''' <summary>
    ''' Presentation file whose saved preferences seed the tree; in Report mode its extension also
    ''' decides whether the auto-selector is shown.
    ''' </summary>
    Private _FileNameWithPath As String
    ''' <summary>
    ''' Defaults to Gallery; only the Report value changes behaviour in this form (see the extension
    ''' check in Load).
    ''' </summary>
    Private _PresentationType As [Global].ReplicateType = [Global].ReplicateType.Gallery

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Copies the adaptation's HTML colour strings into CommonUtility's shared colour settings
    ''' every time the form is activated, so controls painted with those shared settings follow the
    ''' current theme.
    ''' </summary>
    Private Sub frmGalleryIndicatorRefresh_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Apply Current Dataview, Area and Indicator UI elements color settings
        CommonUtility.SeparatorColor = goAdaptation.Graphics.SepratorColor
        CommonUtility.GradientBackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantBgColor)
        ' GradiantColor and GradiantTableColor each supply a pair; index 0 and 1 become the two
        ' ends of the gradient.
        CommonUtility.GradientBackColor1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0))
        CommonUtility.GradientBackColor2 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1))
        CommonUtility.GradientBackColorToolbar1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(0))
        CommonUtility.GradientBackColorToolbar2 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(1))

    End Sub

    ''' <summary>
    ''' Order matters: label texts are set first, then ShowClassifications positions the labels
    ''' using their current Width, and CustomizeScreen colours them before the tree is configured
    ''' and loaded.
    ''' </summary>
    Private Sub frmGalleryIndicatorRefresh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplyLanguageSettings()

        ShowClassifications()

        CustomizeScreen()
        moUserPreference = CType(goUserPreference.Clone, UserPreference)

        ' The tree's type, classification and direction are set before LoadTreeSelectionControl so
        ' the first load uses them; Sector is only a starting value.
        trvIndicatorSelectionControl.TreeType = TreeType.IUS
        trvIndicatorSelectionControl.IndicatorClassificationType = ICType.Sector
        trvIndicatorSelectionControl.IsRTL = gbRTL

        ' AndAlso means the extension is read only in Report mode; e.g. Report with "Data.XLS"
        ' lowercases to ".xls" and hides the auto-selector, while Gallery with the same file keeps
        ' it.
        If _PresentationType = [Global].ReplicateType.Report AndAlso Path.GetExtension(_FileNameWithPath).ToLower = ".xls" Then
            trvIndicatorSelectionControl.ShowAutoSelector = False
        End If

        trvIndicatorSelectionControl.HideIUSButtonOnly()

        ' The temp folder is the stock folder path with "Temp" appended, and the preferences come
        ' from the presentation file rather than directly from the global settings.
        trvIndicatorSelectionControl.LoadTreeSelectionControl(_DbConnection, _DbQuery, gsLanguageFilePath, gsFldrStock & "Temp", GetPresentationUserPrefrence())

        ' After loading, switch to the user's default classification and highlight its label; the
        ' enum is passed to an Integer parameter, so its numeric value must match the case numbers
        ' in HighlightClassification.
        trvIndicatorSelectionControl.IndicatorClassificationType = goUserPreference.Indicator.DefaultICType
        Call HighlightClassification(goUserPreference.Indicator.DefaultICType)
        ' Created last, so the dictionary exists even when Cancel is clicked, and any dictionary
        ' assigned to SelectedIndicator before Load is replaced.
        _SelectedIndicator = New Dictionary(Of Integer, String)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' With nothing selected the click does nothing and the dialog stays open.
        If trvIndicatorSelectionControl.SelectedNIds.Count > 0 Then

            Dim sb As New System.Text.StringBuilder

            Dim strIUSNIds As String = String.Empty

            ' Builds a comma list with a leading comma that Substring(1) then strips; e.g. NIds
            ' "12" and "7" give ",12,7" and then "12,7".
            For Each NId As String In trvIndicatorSelectionControl.SelectedNIds
                sb.Append("," & NId)
            Next
            If sb.Length > 0 Then
                strIUSNIds = sb.ToString.Substring(1)
            End If


            ' Execute
            Dim drIUS As IDataReader = _DbConnection.ExecuteReader( _
                        _DbQuery.IUS.GetIUS(FilterFieldType.NId, strIUSNIds, FieldSelection.Heavy))
            ' Each row becomes one entry whose value joins name, unit and subgroup with "_{#}_",
            ' e.g. "Population_{#}_Number_{#}_Total"; Dictionary.Add throws if an IUSNId is
            ' already present.
            While drIUS.Read

                _SelectedIndicator.Add(CInt(drIUS.Item("IUSNId")), drIUS.Item("Indicator_Name").ToString & "_{#}_" & drIUS.Item("Unit_Name").ToString & "_{#}_" & drIUS.Item("Subgroup_Val").ToString)

            End While
            ' The reader is closed before the form closes, once every row has been read.
            drIUS.Close()

            Me.Close()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Detects the presentation kind, deserializes the file and returns a clone of the preferences
    ''' stored in it; a graph keeps them inside its table presentation. Other kinds return the
    ''' global preference object itself, not a clone. Any exception returns a new UserPreference
    ''' built from the language file, so the tree always receives a preference object.
    ''' </summary>
    Private Function GetPresentationUserPrefrence() As UserPreference
        Try
            Dim checkPresentationType As Presentation.PresentationType = Presentation.GetPresentationType(_FileNameWithPath)
            ' The ShowExcel setting is passed through to the reader of the serialized text.
            Dim PresentationString As String = Presentation.GetSerializedPresentationText(_FileNameWithPath, checkPresentationType, goUserPreference.General.ShowExcel)
            Select Case checkPresentationType
                Case Presentation.PresentationType.Table
                    Dim oTablePresentation As Table.TablePresentation = Table.TablePresentation.LoadFromSerializeText(PresentationString)
                    Return CType(oTablePresentation.UserPreference.Clone, UserPreference)
                Case Presentation.PresentationType.Graph
                    Dim oGraphPresentation As Graph.GraphPresentation = Graph.GraphPresentation.LoadFromSerializeText(PresentationString)
                    Return CType(oGraphPresentation.TablePresentation.UserPreference.Clone, UserPreference)
                Case Presentation.PresentationType.Map
                    Dim oMapPresentation As Map.Map = Map.Map.LoadFromSerializeText(PresentationString)
                    Return CType(oMapPresentation.UserPreference.Clone, UserPreference)
                Case Else
                    Return goUserPreference
            End Select
        Catch ex As Exception
            Return New UserPreference(gsLanguageFilePath)
        End Try
    End Function

    ''' <summary>
    ''' Resets all seven labels to the plain link colour, then uses the clicked label's Tag as the
    ''' classification code for both the tree and the highlight. The Tag must convert to an integer
    ''' matching HighlightClassification's cases; e.g. Tag 3 selects and highlights lblTheme.
    ''' </summary>
    Public Sub Classification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSector.Click, lblGoal.Click, _
    lblCF.Click, lblTheme.Click, lblConvention.Click, lblInstitution.Click, lblSource.Click

        lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        trvIndicatorSelectionControl.IndicatorClassificationType = CType(CInt(CType(sender, System.Windows.Forms.Label).Tag), ICType)
        HighlightClassification(CInt(CType(sender, System.Windows.Forms.Label).Tag))

    End Sub
#End Region

#Region " Private Function "
    ''' <summary>
    ''' Applies the form font and localized label texts; separators get four spaces of text, and
    ''' ShowClassifications uses their width as the gap between links.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        CommonUtility.ApplyFont(Me)
        lblSector.Text = DILanguage.GetLanguageString("SECTOR")
        lblGoal.Text = DILanguage.GetLanguageString("GOAL")
        lblCF.Text = DILanguage.GetLanguageString("CF")
        lblTheme.Text = DILanguage.GetLanguageString("THEME")
        lblInstitution.Text = DILanguage.GetLanguageString("INSTITUTION")
        lblConvention.Text = DILanguage.GetLanguageString("CONVENTION")
        lblSource.Text = DILanguage.GetLanguageString("SOURCE")

        lblsepTheme.Text = "    "
        lblsepCF.Text = "    "
        lblsepConvention.Text = "    "
        lblsepGoal.Text = "    "
        lblsepInstitution.Text = "    "
        lblsepSource.Text = "    "

    End Sub

    ''' <summary>
    ''' The function CustomizeScreen allows to customise the controls displayed on Indicator Selction Control
    ''' </summary>
    ''' <remarks>
    ''' Set the goup panel height and gradient panel. 
    ''' </remarks>
    Private Sub CustomizeScreen()
        ' Fixed height 26 for the link strip, then a gradient background; all labels start in the
        ' unselected link colour so that a single highlight stands out.
        pnlClassification.Height = 26
        Call [Global].SetControlGradientEffect(Me.pnlClassification, [Global].GRAD_EffectFor.BACKGROUND, Nothing)
        lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

    End Sub
#End Region


    ''' <summary>
    ''' This sub routine allows to HighlightClassification
    ''' </summary>
    ''' <remarks>This function is responsible for HighlightClassification.</remarks>
    Public Sub HighlightClassification(ByVal iTag As Integer)
        ' Codes map 0 Sector, 1 Goal, 2 CF, 3 Theme, 4 Source, 5 Institution, 6 Convention; any
        ' other value changes nothing. Only the selected colour is applied here, so callers reset
        ' the other labels first.
        Select Case iTag
            Case 0
                lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 1
                lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 2
                lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 3
                lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 4
                lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 5
                lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 6
                lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
        End Select
    End Sub

    ''' <summary>
    ''' Works in two passes over the same bitmask, SelectedICType. The first pass hides everything,
    ''' then shows each label whose flag is set and shows its separator only when an earlier label
    ''' is already visible. The second pass lays out the selected labels from left to right,
    ''' starting at lblSector's right edge.
    ''' </summary>
    Friend Sub ShowClassifications()

        ' Layout is suspended while many Visible and Left values change and resumed at the end, so
        ' the panel is laid out once.
        Me.SuspendLayout()
        ' Despite the name, this becomes False as soon as any label is shown, meaning "no earlier
        ' label is visible yet".
        Dim blnSectorNotFound As Boolean = True

        ' Hide all labels and separators
        lblSector.Visible = False

        lblGoal.Visible = False
        lblsepGoal.Visible = False

        lblCF.Visible = False
        lblsepCF.Visible = False

        lblTheme.Visible = False
        lblsepTheme.Visible = False

        lblInstitution.Visible = False
        lblsepInstitution.Visible = False

        lblConvention.Visible = False
        lblsepConvention.Visible = False

        lblSource.Visible = False
        lblsepSource.Visible = False

        ' Show Sector
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Sector) = UserPreference.ICTypes.Sector Then
            lblSector.Visible = True
            blnSectorNotFound = False
        End If

        ' Show Goal
        lblsepGoal.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Goal) = UserPreference.ICTypes.Goal AndAlso _
            Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Goal) = UserPreference.ICTypes.Goal Then
            lblGoal.Visible = True
            blnSectorNotFound = False
        End If

        ' Show CF
        lblsepCF.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.ConceptualFramework) = UserPreference.ICTypes.ConceptualFramework _
            AndAlso Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.ConceptualFramework) = UserPreference.ICTypes.ConceptualFramework Then
            lblCF.Visible = True
            blnSectorNotFound = False
        End If

        ' Show Theme
        lblsepTheme.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Theme) = UserPreference.ICTypes.Theme _
            AndAlso Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Theme) = UserPreference.ICTypes.Theme Then
            lblTheme.Visible = True
            blnSectorNotFound = False
        End If

        ' Show Source
        lblsepSource.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.DefinitionSource) = UserPreference.ICTypes.DefinitionSource _
            AndAlso Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.DefinitionSource) = UserPreference.ICTypes.DefinitionSource Then
            lblSource.Visible = True
            blnSectorNotFound = False
        End If

        ' Show Institution
        lblsepInstitution.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Institution) = UserPreference.ICTypes.Institution _
            AndAlso Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Institution) = UserPreference.ICTypes.Institution Then
            lblInstitution.Visible = True
            blnSectorNotFound = False
        End If

        ' Show Convention
        lblsepConvention.Visible = IIf((CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Convention) = UserPreference.ICTypes.Convention _
            AndAlso Not blnSectorNotFound, True, False)
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Convention) = UserPreference.ICTypes.Convention Then
            lblConvention.Visible = True
            blnSectorNotFound = False
        End If

        ' Now order the text of labels and separator

        Dim oLabel As Windows.Forms.Label = lblSector
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Sector) = UserPreference.ICTypes.Sector Then
            lblSector.Visible = True
        End If

        ' In this pass every selected label's separator is set visible, overriding the first
        ' pass's choice for that separator.
        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Goal) = UserPreference.ICTypes.Goal Then
            lblsepGoal.Visible = True
            lblsepGoal.Left = oLabel.Left + oLabel.Width

            lblGoal.Visible = True
            lblGoal.Left = lblsepGoal.Left + lblsepGoal.Width

            oLabel = lblGoal
        End If

        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.ConceptualFramework) = UserPreference.ICTypes.ConceptualFramework Then
            lblsepCF.Visible = True
            lblsepCF.Left = oLabel.Left + oLabel.Width

            lblCF.Visible = True
            lblCF.Left = lblsepCF.Left + lblsepCF.Width

            oLabel = lblCF
        End If

        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Theme) = UserPreference.ICTypes.Theme Then
            lblsepTheme.Visible = True
            lblsepTheme.Left = oLabel.Left + oLabel.Width

            lblTheme.Visible = True
            lblTheme.Left = lblsepTheme.Left + lblsepTheme.Width

            oLabel = lblTheme
        End If

        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.DefinitionSource) = UserPreference.ICTypes.DefinitionSource Then
            lblsepSource.Visible = True
            lblsepSource.Left = oLabel.Left + oLabel.Width

            lblSource.Visible = True
            lblSource.Left = lblsepSource.Left + lblsepSource.Width

            oLabel = lblSource
        End If

        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Institution) = UserPreference.ICTypes.Institution Then
            lblsepInstitution.Visible = True
            lblsepInstitution.Left = oLabel.Left + oLabel.Width

            lblInstitution.Visible = True
            lblInstitution.Left = lblsepInstitution.Left + lblsepInstitution.Width

            oLabel = lblInstitution
        End If

        If (CType(goUserPreference.Indicator.SelectedICType, Integer) And UserPreference.ICTypes.Convention) = UserPreference.ICTypes.Convention Then
            lblsepConvention.Visible = True
            lblsepConvention.Left = oLabel.Left + oLabel.Width

            lblConvention.Visible = True
            lblConvention.Left = lblsepConvention.Left + lblsepConvention.Width

            oLabel = lblConvention
        End If
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' The caller reads this after the dialog closes; a value set before Load is replaced there.
    ''' </summary>
    Public Property SelectedIndicator() As Dictionary(Of Integer, String)
        Get
            Return _SelectedIndicator
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _SelectedIndicator = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only injection points; they must be set before the form is shown, because Load reads
    ''' them.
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

    ''' <summary>
    ''' Read by GetPresentationUserPrefrence and, in Report mode, by the extension check in Load; an
    ''' unreadable file falls back to default preferences.
    ''' </summary>
    Public WriteOnly Property FileNameWithPath() As String
        Set(ByVal value As String)
            _FileNameWithPath = value
        End Set
    End Property

    ''' <summary>
    ''' Optional; left unset it stays Gallery, and the auto-selector stays visible.
    ''' </summary>
    Public WriteOnly Property PresentationType() As [Global].ReplicateType
        Set(ByVal value As [Global].ReplicateType)
            _PresentationType = value
        End Set
    End Property
End Class
