' Holds the working state of the calculation wizard form and builds the form through two
' constructors that differ only in whether a wizard type is stored. Each constructor calls
' InitializeComponent and then, only when the global gbRTL flag is True, switches the form to
' right-to-left layout. It does this by setting named splitters, grids and the operator toolbar
' directly, then walking nested panels to mirror RTL containers and right-align input controls.
' Several paths are fixed when the form is constructed, because they come from global folder
' settings and a timestamp taken at field initialisation. Dispose releases the designer component
' container before the base form is disposed.
#Region "Imports"

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Command
Imports GaltaRio.Lib.DI_LibDAL.DI_DataType
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.DatabaseObject
Imports GaltaRio.Lib.DI_LibDAL.DatabaseObjectProperty
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.Utility.Validation
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Language
Imports GaltaRio.UC.DI_UCRTLControl

Imports System.Windows.Forms
Imports XPCommonControls
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.ComponentModel

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Imports tempdao = GaltaRio.Lib.DI_LibDAL.DAL_ODBC_Engine

Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
#End Region

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Global Declarations"

    Private moStatusBar As ProgressStatus = New ProgressStatus

    ''' <summary>
    ''' Taken once per form instance, when fields initialise; hyphens replace time colons so the
    ''' value can sit in a file name, and MMM follows the current culture's month abbreviations.
    ''' </summary>
    Private msTimeStamp As String = Format(Date.Now, "yyyy-MMM-dd H-mm-ss")
    ''' <summary>
    ''' gsFldrAdaptation is joined with a leading backslash, so it is expected to lack a trailing
    ''' separator.
    ''' </summary>
    Private msLogFile As String = gsFldrAdaptation & "\Bin\templates\Log_Calculate.xls"
    Private msTempLogFile As String = ""

    Private msDEFile As String = gsFldrAdaptation & "\Bin\templates\DataEntry.xls"
    ''' <summary>
    ''' VB runs field initialisers in declaration order, so msTimeStamp must stay above this line.
    ''' gsFldrStock is joined without a separator, so it must end with one. Two forms created within
    ''' the same second get the same file name.
    ''' </summary>
    Private msTempDEFile As String = gsFldrStock & "Temp\DETemp (" & msTimeStamp & ").xls"
    Private msGalleryPath As String = gsFldrAdaptation & "\Gallery\Presentations"

    'Used with Go Button
    Private msPrevSelId As String = ""

    Private miSelNId As New ArrayList
    Private miSelNId2 As New ArrayList

    Private msIdentifierChar As New StringCollection

    ''' <summary>
    ''' Read once at construction, so later preference changes do not resize titles on an open form;
    ''' a preference size of 10 gives 16.
    ''' </summary>
    Private miTitleFontSize As Integer = goUserPreference.Language.FontSize + 6

    ''' <summary>
    ''' VB bounds are inclusive, so this is one row (index 0) by eight columns (0 to 7).
    ''' </summary>
    Private msDataArray(0, 7) As String

    'Used in Dimension weight tab to store Cols
    Private msClassification(6) As String

    ''' <summary>
    ''' A fixed en-US culture, independent of the machine's regional settings.
    ''' </summary>
    Private _OriginalCulture As New CultureInfo("en-US")

#End Region

#Region "Wizard Page Enum"
    ''' <summary>
    ''' Members take implicit values 0 to 8 in declaration order, TimePeriod being 0 and Results 8,
    ''' so reordering them changes every value after the change.
    ''' </summary>
    Enum WizardOptionPages As Integer
        TimePeriod
        Units
        Dimension
        Weight
        Conversion
        Formula
        CalculateCSV
        ImportCSV
        Results
    End Enum

#End Region

#Region "Form Constructor"
    Public Sub New(ByVal WizardType As WizardType)

        MyBase.New()

        ' Assigned before InitializeComponent, so the requested type is already stored while the
        ' designer controls are created.
        meWizardType = WizardType

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If gbRTL = True Then

            ' Inside this branch gbRTL is True, so each Mirrored assignment simply turns mirroring
            ' on.
            Me.Mirrored = gbRTL
            Me.pnlTop.Mirrored = gbRTL
            DI5_NavBar.diprop_RTL = gbRTL

            Splitter1.Mirrored = gbRTL
            Splitter2.Mirrored = gbRTL
            Splitter3.Mirrored = gbRTL
            Splitter4.Mirrored = gbRTL
            Splitter5.Mirrored = gbRTL
            Splitter6.Mirrored = gbRTL

            ' Grids, the formula frame and the toolbar get RightToLeft rather than Mirrored.
            dg3_2_Weight.RightToLeft = RightToLeft.Yes
            dg5_2_Conversion.RightToLeft = RightToLeft.Yes
            fra6_1_Formula.RightToLeft = RightToLeft.Yes

            tb6_1_Operator.RightToLeft = RightToLeft.Yes
            tb6_1_Operator.Mirrored = gbRTL

            ' c and its children are typed Object, so Controls, Mirrored and RightToLeft are
            ' late-bound here. Top-level RTL controls are not mirrored by this loop; only
            ' top-level RTLPanels are searched, and pnlTop is mirrored explicitly above.
            For Each c As Object In Me.Controls
                If TypeOf c Is RTLPanel Or TypeOf c Is RTLListView Or TypeOf c Is RTLTreeView Then
                    If TypeOf c Is RTLPanel Then
                        For Each c1 As Object In c.Controls
                            ' Below a top-level panel, every RTL panel, list view or tree view is
                            ' mirrored and its own children are searched.
                            If TypeOf c1 Is RTLPanel Or TypeOf c1 Is RTLListView Or TypeOf c1 Is RTLTreeView Then
                                c1.Mirrored = gbRTL
                                For Each c2 As Object In c1.Controls
                                    If TypeOf c2 Is RTLPanel Or TypeOf c2 Is RTLListView Or TypeOf c2 Is RTLTreeView Then
                                        c2.Mirrored = gbRTL
                                        For Each c3 As Object In c2.Controls
                                            If TypeOf c3 Is RTLPanel Or TypeOf c3 Is RTLListView Or TypeOf c3 Is RTLTreeView Then
                                                ' Fourth level down: controls here are mirrored but
                                                ' their children are not visited.
                                                c3.Mirrored = gbRTL
                                            Else
                                                If TypeOf c3 Is ComboBox Or TypeOf c3 Is TextBox Or TypeOf c3 Is NumericUpDown Then
                                                    c3.RightToLeft = RightToLeft.Yes
                                                End If
                                            End If
                                        Next
                                    Else
                                        If TypeOf c2 Is ComboBox Or TypeOf c2 Is TextBox Or TypeOf c2 Is NumericUpDown Then
                                            c2.RightToLeft = RightToLeft.Yes
                                        End If
                                    End If
                                Next
                            Else
                                If TypeOf c1 Is ComboBox Or TypeOf c1 Is TextBox Or TypeOf c1 Is NumericUpDown Then
                                    c1.RightToLeft = RightToLeft.Yes
                                End If
                            End If
                        Next
                    Else
                        If TypeOf c Is ComboBox Or TypeOf c Is TextBox Or TypeOf c Is NumericUpDown Then
                            c.RightToLeft = RightToLeft.Yes
                        End If
                    End If
                Else
                    ' Top-level combo boxes, text boxes and numeric up-downs are aligned right to
                    ' left; other control types are left unchanged.
                    If TypeOf c Is ComboBox Or TypeOf c Is TextBox Or TypeOf c Is NumericUpDown Then
                        c.RightToLeft = RightToLeft.Yes
                    End If
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Same right-to-left setup as the wizard-type constructor, but meWizardType is not assigned
    ''' here.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If gbRTL = True Then

            Me.Mirrored = gbRTL
            Me.pnlTop.Mirrored = gbRTL
            DI5_NavBar.diprop_RTL = gbRTL

            Splitter1.Mirrored = gbRTL
            Splitter2.Mirrored = gbRTL
            Splitter3.Mirrored = gbRTL
            Splitter4.Mirrored = gbRTL
            Splitter5.Mirrored = gbRTL
            Splitter6.Mirrored = gbRTL

            dg3_2_Weight.RightToLeft = RightToLeft.Yes
            dg5_2_Conversion.RightToLeft = RightToLeft.Yes
            fra6_1_Formula.RightToLeft = RightToLeft.Yes

            tb6_1_Operator.RightToLeft = RightToLeft.Yes
            tb6_1_Operator.Mirrored = gbRTL

            ' Same four-level walk as in the other constructor; a change to one walk should be
            ' made in both.
            For Each c As Object In Me.Controls
                If TypeOf c Is RTLPanel Or TypeOf c Is RTLListView Or TypeOf c Is RTLTreeView Then
                    If TypeOf c Is RTLPanel Then
                        For Each c1 As Object In c.Controls
                            If TypeOf c1 Is RTLPanel Or TypeOf c1 Is RTLListView Or TypeOf c1 Is RTLTreeView Then
                                c1.Mirrored = gbRTL
                                For Each c2 As Object In c1.Controls
                                    If TypeOf c2 Is RTLPanel Or TypeOf c2 Is RTLListView Or TypeOf c2 Is RTLTreeView Then
                                        c2.Mirrored = gbRTL
                                        For Each c3 As Object In c2.Controls
                                            If TypeOf c3 Is RTLPanel Or TypeOf c3 Is RTLListView Or TypeOf c3 Is RTLTreeView Then
                                                c3.Mirrored = gbRTL
                                            Else
                                                If TypeOf c3 Is ComboBox Or TypeOf c3 Is TextBox Or TypeOf c3 Is NumericUpDown Then
                                                    c3.RightToLeft = RightToLeft.Yes
                                                End If
                                            End If
                                        Next
                                    Else
                                        If TypeOf c2 Is ComboBox Or TypeOf c2 Is TextBox Or TypeOf c2 Is NumericUpDown Then
                                            c2.RightToLeft = RightToLeft.Yes
                                        End If
                                    End If
                                Next
                            Else
                                If TypeOf c1 Is ComboBox Or TypeOf c1 Is TextBox Or TypeOf c1 Is NumericUpDown Then
                                    c1.RightToLeft = RightToLeft.Yes
                                End If
                            End If
                        Next
                    Else
                        If TypeOf c Is ComboBox Or TypeOf c Is TextBox Or TypeOf c Is NumericUpDown Then
                            c.RightToLeft = RightToLeft.Yes
                        End If
                    End If
                Else
                    If TypeOf c Is ComboBox Or TypeOf c Is TextBox Or TypeOf c Is NumericUpDown Then
                        c.RightToLeft = RightToLeft.Yes
                    End If
                End If

            Next
        End If

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing when the designer added no components to the container.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer


#End Region

End Class
