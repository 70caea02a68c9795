Namespace GaltaRio.UC.DI_UCNavigationBarControl

    ''' <summary>
    ''' The step bar of a wizard: one button per step (diprop_SetForms) and the Back, Next,
    ''' Finish and Cancel buttons. Selecting a step, by a click or by setting
    ''' diprop_SelectedItem, raises DINav_FormSelection_Changed with the step's id.
    ''' </summary>
    Public Class DI5_NavigationBar
        Inherits UserControl

        ''' <summary>
        ''' The buttons of the bar. Callers name one button in several ways: those names share a value.
        ''' The table wizard says Back, Close and Forward for Previous, Next and Finish (on its last step
        ''' it enables Forward and disables Close, as it enables Finish and disables Next).
        ''' </summary>
        Public Enum ButtonType
            ''' <summary>
            ''' Aliases share the underlying value, so any name of a group reaches the same button.
            ''' Value 0 is the Back button.
            ''' </summary>
            Back = 0
            Previous = 0
            PreviousButton = 0
            cmdPrevious = 0
            diBk = 0
            ''' <summary>
            ''' Value 1 is the Next button. Close shares it, so DisableButton(ButtonType.Close)
            ''' disables Next.
            ''' </summary>
            [Next] = 1
            NextButton = 1
            cmdNext = 1
            btnNext = 1
            diNxt = 1
            Close = 1
            ''' <summary>
            ''' Value 2 is the Finish button, named also by Save, ViewReportButton and Forward.
            ''' </summary>
            Finish = 2
            Save = 2
            btnFinish = 2
            cmdFinish = 2
            diFin = 2
            ViewReportButton = 2
            Forward = 2
            ''' <summary>
            ''' Goto has no button of its own. SetButtonEnabled treats it as the panel of step
            ''' buttons.
            ''' </summary>
            [Goto] = 3
            Cancel = 4
        End Enum

        ''' <summary>
        ''' The argument is the step id from column 0 of diprop_SetForms, not its caption.
        ''' </summary>
        Public Event DINav_FormSelection_Changed(ByVal sFormName As String)
        Public Event DINav_Next_Clicked()
        Public Event DINav_Previous_Clicked()
        Public Event DINav_Finish_Clicked()
        Public Event DINav_Cancel_Clicked()

        ''' <summary>
        ''' Holds the step buttons. BuildSteps clears them and makes them again.
        ''' </summary>
        Private ReadOnly pnlSteps As New FlowLayoutPanel
        Private ReadOnly pnlButtons As New FlowLayoutPanel
        ''' <summary>
        ''' Keys are the values 0, 1, 2 and 4, one for each of the four buttons made in the
        ''' constructor.
        ''' </summary>
        Private ReadOnly moButtons As New Dictionary(Of ButtonType, Button)
        Private ReadOnly tipSteps As New ToolTip
        ''' <summary>
        ''' The array is kept by reference. Changing its cells later does not rebuild the buttons
        ''' until diprop_SetForms is set again.
        ''' </summary>
        Private msForms As String(,)
        ''' <summary>
        ''' Kept apart from the buttons, so BuildSteps can highlight the same step again on the new
        ''' buttons.
        ''' </summary>
        Private moSelectedItem As Object
        ''' <summary>
        ''' Used as a minimum width only; AutoSize can still make a button wider.
        ''' </summary>
        Private miButtonWidthMin As Integer = 64
        Private mbRTL As Boolean

        Public Sub New()
            pnlButtons.Dock = DockStyle.Right
            pnlButtons.AutoSize = True
            pnlButtons.WrapContents = False
            pnlSteps.Dock = DockStyle.Fill
            pnlSteps.WrapContents = False
            Me.Controls.Add(pnlSteps)
            Me.Controls.Add(pnlButtons)
            ' The Tag stores each button's type, so the one handler NavigationButton_Click can
            ' tell the buttons apart.
            For Each eType As ButtonType In New ButtonType() {ButtonType.Back, ButtonType.Next, ButtonType.Finish, ButtonType.Cancel}
                Dim btn As New Button
                btn.Tag = eType
                btn.AutoSize = True
                AddHandler btn.Click, AddressOf NavigationButton_Click
                moButtons.Add(eType, btn)
                pnlButtons.Controls.Add(btn)
            Next
            ' The captions are set after the loop, because these setters look up their buttons in
            ' moButtons.
            diprop_BackText = "Back"
            diprop_NextText = "Next"
            diprop_FinishText = "Finish"
            diprop_CancelText = "Cancel"
            ApplyButtonWidth()
        End Sub

#Region " Properties "

        Public Property diprop_BackText() As String
            Get
                Return moButtons(ButtonType.Back).Text
            End Get
            Set(ByVal value As String)
                moButtons(ButtonType.Back).Text = value
            End Set
        End Property

        Public Property diprop_NextText() As String
            Get
                Return moButtons(ButtonType.Next).Text
            End Get
            Set(ByVal value As String)
                moButtons(ButtonType.Next).Text = value
            End Set
        End Property

        Public Property diprop_FinishText() As String
            Get
                Return moButtons(ButtonType.Finish).Text
            End Get
            Set(ByVal value As String)
                moButtons(ButtonType.Finish).Text = value
            End Set
        End Property

        Public Property diprop_CancelText() As String
            Get
                Return moButtons(ButtonType.Cancel).Text
            End Get
            Set(ByVal value As String)
                moButtons(ButtonType.Cancel).Text = value
            End Set
        End Property

        ''' <summary>Tool tip of the step buttons ("go to").</summary>
        Public Property diprop_GotoText As String = String.Empty

        Public Property diprop_ButtonWidthMin() As Integer
            Get
                Return miButtonWidthMin
            End Get
            Set(ByVal value As Integer)
                ' The new minimum is applied to the buttons at once.
                miButtonWidthMin = value
                ApplyButtonWidth()
            End Set
        End Property

        Public Property diprop_RTL() As Boolean
            Get
                Return mbRTL
            End Get
            Set(ByVal value As Boolean)
                ' Mirrors the flow of both panels and moves the button panel to the left edge.
                mbRTL = value
                Me.RightToLeft = If(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
                pnlSteps.FlowDirection = If(value, FlowDirection.RightToLeft, FlowDirection.LeftToRight)
                pnlButtons.FlowDirection = pnlSteps.FlowDirection
                pnlButtons.Dock = If(value, DockStyle.Left, DockStyle.Right)
            End Set
        End Property

        Public Property diprop_ShowtoolTip() As Boolean
            Get
                Return tipSteps.Active
            End Get
            Set(ByVal value As Boolean)
                ' Switches every tooltip set on the step buttons on or off at once.
                tipSteps.Active = value
            End Set
        End Property

        ''' <summary>The steps: row i holds the step id (column 0) and its caption (column 1).</summary>
        Public Property diprop_SetForms() As String(,)
            Get
                Return msForms
            End Get
            Set(ByVal value As String(,))
                msForms = value
                ' Setting Nothing only removes the step buttons.
                BuildSteps()
            End Set
        End Property

        ''' <summary>The selected step id; setting it raises DINav_FormSelection_Changed.</summary>
        Public Property diprop_SelectedItem() As Object
            Get
                Return moSelectedItem
            End Get
            Set(ByVal value As Object)
                ' The value is stored before the Nothing check. Setting Nothing forgets the step
                ' but raises no event and leaves the old highlight.
                moSelectedItem = value
                If value Is Nothing Then Exit Property
                ' Convert.ToString lets a non-string id compare with the text Tags. For example,
                ' the Integer 3 is compared as "3".
                Dim sStep As String = Convert.ToString(value)
                ShowSelectedStep(sStep)
                ' The event is raised even when the same step is chosen again, such as a click on
                ' the already selected step.
                RaiseEvent DINav_FormSelection_Changed(sStep)
            End Set
        End Property

#End Region

        Public Sub EnableButton(ByVal button As ButtonType)
            SetButtonEnabled(button, True)
        End Sub

        Public Sub DisableButton(ByVal button As ButtonType)
            SetButtonEnabled(button, False)
        End Sub

        Private Sub SetButtonEnabled(ByVal button As ButtonType, ByVal enabled As Boolean)
            ' Goto turns the whole step panel on or off, and with it every step button.
            If button = ButtonType.Goto Then
                pnlSteps.Enabled = enabled
            ElseIf moButtons.ContainsKey(button) Then
                moButtons(button).Enabled = enabled
            End If
        End Sub

        Private Sub ApplyButtonWidth()
            For Each btn As Button In moButtons.Values
                ' A height of 0 sets no minimum height.
                btn.MinimumSize = New Size(miButtonWidthMin, 0)
            Next
        End Sub

        Private Sub BuildSteps()
            pnlSteps.Controls.Clear()
            If msForms Is Nothing Then Exit Sub
            ' GetUpperBound(0) is the last row index. A 3×2 array gives steps 0, 1 and 2.
            For iRow As Integer = 0 To msForms.GetUpperBound(0)
                Dim btnStep As New Button
                btnStep.FlatStyle = FlatStyle.Flat
                btnStep.AutoSize = True
                btnStep.Tag = msForms(iRow, 0)
                ' With a single column, GetUpperBound(1) is 0, and the id doubles as the caption.
                btnStep.Text = If(msForms.GetUpperBound(1) >= 1, msForms(iRow, 1), msForms(iRow, 0))
                ' The tooltip text is built now, so changing diprop_GotoText later affects only
                ' the next build. With the default empty text, it reads " " followed by the
                ' caption.
                tipSteps.SetToolTip(btnStep, diprop_GotoText & " " & btnStep.Text)
                AddHandler btnStep.Click, AddressOf StepButton_Click
                pnlSteps.Controls.Add(btnStep)
            Next
            ' Highlights the stored step again without raising the event.
            If moSelectedItem IsNot Nothing Then ShowSelectedStep(Convert.ToString(moSelectedItem))
        End Sub

        Private Sub ShowSelectedStep(ByVal stepId As String)
            For Each btnStep As Control In pnlSteps.Controls
                ' If no Tag matches, every step button is shown regular.
                Dim bSelected As Boolean = (CStr(btnStep.Tag) = stepId)
                ' A new Font is built from the bar's Font on each call, bold for the chosen step
                ' only.
                btnStep.Font = New Font(Me.Font, If(bSelected, FontStyle.Bold, FontStyle.Regular))
                btnStep.BackColor = If(bSelected, Common.CommonUtility.GradientBackColor2, Color.Transparent)
            Next
        End Sub

        Private Sub StepButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Goes through the property, so a click and code share one highlight and event path.
            diprop_SelectedItem = CStr(CType(sender, Control).Tag)
        End Sub

        Private Sub NavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' A case for Back matches the value 0, so the Tag's type is matched by value whatever
            ' alias is used.
            Select Case CType(CType(sender, Button).Tag, ButtonType)
                Case ButtonType.Back : RaiseEvent DINav_Previous_Clicked()
                Case ButtonType.Next : RaiseEvent DINav_Next_Clicked()
                Case ButtonType.Finish : RaiseEvent DINav_Finish_Clicked()
                Case ButtonType.Cancel : RaiseEvent DINav_Cancel_Clicked()
            End Select
        End Sub

    End Class

End Namespace
