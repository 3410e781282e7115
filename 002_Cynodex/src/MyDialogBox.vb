Imports System.Windows.Forms

'*********************************************************************************************
' PURPOSE : Custom DialogBox form. Can display messages based on the built in MessageBox.
'*********************************************************************************************
''' <summary>
''' Only one button set is visible at a time. Each Show call hides all buttons, then shows the set
''' requested.
''' </summary>
Public Class MyDialogBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The minimum height is enforced only in SetForm, so the busy notice's 77 pixel height is not
    ''' raised to it.
    ''' </summary>
    Private Const mMinimumHeight As Integer = 115
    Private Const mMinimumWidth As Integer = 200
    Private m_CallingForm As Form = Nothing     ' The "Owner" form, from which the MsgBox is called.

    ''' <summary>
    ''' Position is read only in SetForm, so it must be set before a Show call to take effect on
    ''' that call.
    ''' </summary>
    Private m_Position As DialogBoxPositions = DialogBoxPositions.CentreOwner    ' Defines where the DialogBox appears, must be set.

    Public Enum DialogBoxIcons
        None = 0
        Information = 1
        Question = 2
        Exclaimation = 3
        Critical = 4
    End Enum

    Public Enum DialogBoxPositions
        CentreScreen = 0
        CentreOwner = 1
        TopLeftOwner = 2
        TopRightOwner = 3
        BottomLeftOwner = 4
        BottomRightOwner = 5
    End Enum

    '******************************************************************************************************************
    ' METHOD: New
    ' PURPOSE : Constructor - Used only to allow the owner form to specify itself to the Dialogbox.
    '******************************************************************************************************************
    Public Sub New(ByVal CallingForm As Form)

        ' Call System generated code
        Me.InitializeComponent()

        ' Set Essential Variables for Forms implementation
        Me.Visible = False
        ' The calling form is kept both as the position reference and as the place where the
        ' answer is written.
        m_CallingForm = CallingForm

    End Sub


    '******************************************************************************************************************
    ' METHOD: ShowMessage
    ' PURPOSE: Show the Dialog box with the specified parameters. All parameters required.
    '******************************************************************************************************************
    Public Sub ShowMessage(ByVal MyPrompt As String, ByVal MyButtons As MessageBoxButtons, ByVal MyIcon As DialogBoxIcons)

        ' Set DialogBox parameters
        Call SetMessage(MyPrompt)
        Call SetIcon(MyIcon)
        ' The title comes from the calling form, so a calling form must have been given, through
        ' New or SetCallingForm, before any Show call, or this throws.
        Call SetForm(m_CallingForm.ProductName)
        ' Order matters here. SetMessage must run first so the auto-sized label has its final
        ' size, and SetButtons must run after SetForm because buttons are placed at Height - 62.
        Call SetButtons(MyButtons)

        ' And show it
        Me.ShowDialog()

    End Sub
    ' Else use a title anyhow other than the name of the invoking form.
    Public Sub ShowMessage(ByVal MyPrompt As String, ByVal MyButtons As MessageBoxButtons, ByVal MyIcon As DialogBoxIcons, ByVal MyTitle As String)

        ' Set DialogBox parameters
        Call SetMessage(MyPrompt)
        Call SetIcon(MyIcon)
        Call SetForm(MyTitle)
        Call SetButtons(MyButtons)

        ' And show it
        Me.ShowDialog()

    End Sub

    '******************************************************************************************************************
    ' METHOD: ShowCriticalMessage
    ' PURPOSE : Show a serious or critical error
    '******************************************************************************************************************
    Public Sub ShowCriticalMessage(ByVal MyPrompt As String)
        Call SetMessage(MyPrompt)
        Call SetIcon(DialogBoxIcons.Critical)
        Call SetForm(m_CallingForm.ProductName)
        Call SetButtons(MessageBoxButtons.OK)
        Me.ShowDialog()
    End Sub

    '******************************************************************************************************************
    ' METHOD: ShowInformationMessage
    ' PURPOSE : Show a non error Information message to the user
    '******************************************************************************************************************
    Public Sub ShowInformationMessage(ByVal MyPrompt As String)
        Call SetMessage(MyPrompt)
        Call SetIcon(DialogBoxIcons.Information)
        Call SetForm(m_CallingForm.ProductName)
        Call SetButtons(MessageBoxButtons.OK)
        Me.ShowDialog()
    End Sub

    '******************************************************************************************************************
    ' METHOD: ShowQuestionMessage
    ' PURPOSE : Show a Question To The User
    '******************************************************************************************************************
    Public Sub ShowQuestionMessage(ByVal MyPrompt As String)
        Call SetMessage(MyPrompt)
        Call SetIcon(DialogBoxIcons.Question)
        Call SetForm(m_CallingForm.ProductName)
        Call SetButtons(MessageBoxButtons.YesNo)
        Me.ShowDialog()
    End Sub

    '******************************************************************************************************************
    ' METHOD: ShowBusyMessage
    ' PURPOSE : Show a message to tell the user or system that something is going on but we
    '           aint sure how long it will take.
    '******************************************************************************************************************
    Public Sub ShowBusyMessage(ByVal MyPrompt As String)
        With Me
            Call HideButtons()
            ' The owner is dropped from TopMost so that it cannot cover this dialog while the
            ' dialog is open.
            m_CallingForm.TopMost = False
            .TopMost = True
            .lblMessage.Text = MyPrompt
            .picIcon.Image = My.Resources.DialogBoxInformation
            ' The busy notice puts the icon to the right of the label. For example, a 200 pixel
            ' label at left 59 gives an icon left of 269 and a form width of 339.
            .picIcon.Left = Me.lblMessage.Left + Me.lblMessage.Width + 10
            .Width = Me.picIcon.Left + 70
            ' The icon is 32 high, so the form is 77 high including its title bar.
            .Height = Me.picIcon.Height + 45    ' Make form tall enough to not touch icon
            ' The busy notice always centres on the owner and ignores the position set through
            ' SetDialogBoxPosition.
            .Left = CType(m_CallingForm.Left + m_CallingForm.Width / 2 - Me.Width / 2, Integer)
            .Top = CType(m_CallingForm.Top + m_CallingForm.Height / 2 - Me.Height / 2, Integer)
            .Text = "Please Wait ..."
            ' Show is non-modal, so the caller keeps running and must close this form itself when
            ' the work ends.
            .Show()
        End With
        ' This lets the non-modal form paint before the caller starts work that may block the
        ' message loop.
        Application.DoEvents()
    End Sub


    '******************************************************************************************************************
    ' METHOD: SetMessage
    ' PURPOSE : Set the Alert Message in the form
    '******************************************************************************************************************
    Private Sub SetMessage(ByVal MyMessage As String)
        ' Just set the text for the label.
        lblMessage.Text = MyMessage
    End Sub

    '******************************************************************************************************************
    ' METHOD: SetIcon
    ' PURPOSE : Set the Icon Type used in the form.
    '******************************************************************************************************************
    Private Sub SetIcon(ByVal MyIcon As DialogBoxIcons)
        ' Shown again after a message with no icon. None hides it, the other cases set the image.
        picIcon.Visible = True
        Select Case MyIcon
            Case DialogBoxIcons.None
                picIcon.Visible = False
            Case DialogBoxIcons.Information
                picIcon.Image = My.Resources.DialogBoxInformation
            Case DialogBoxIcons.Critical
                picIcon.Image = My.Resources.DialogBoxCritical
            Case DialogBoxIcons.Question
                picIcon.Image = My.Resources.DialogBoxQuestion
            Case DialogBoxIcons.Exclaimation
                picIcon.Image = My.Resources.DialogBoxExclaimation
        End Select
        Application.DoEvents()
    End Sub

    '*********************************************************************************************
    ' METHOD: SetForm
    ' PURPOSE : Set the form and finalise its state before showing
    '*********************************************************************************************
    Private Sub SetForm(ByVal MyTitle As String)

        ' No answer until a button gives one, so a dialog closed otherwise answers None.
        m_CallingForm.DialogResult = DialogResult.None

        ' Set the DialogBox to be active.
        m_CallingForm.TopMost = False
        Me.TopMost = True

        ' Position the Message
        Me.lblMessage.Top = picIcon.Top
        ' Kludge for message and icon placement. Label does not seem to be
        ' centering and position of the bottom of the lable does not seem to
        ' match up
        If lblMessage.Height < 20 Then
            ' Move the message down when only 1 line of message
            Me.lblMessage.Top += 6
        End If

        ' Adjust DialogBox size to suit
        Me.Width = Me.lblMessage.Left + Me.lblMessage.Width + 20
        ' For example, a two-line label at top 9 with height 26 gives 35. The icon bottom is 9 +
        ' 32 = 41, which is larger, so 41 is used. Adding 60 gives 101, and the minimum check
        ' then raises this to 115, before the position is worked out from it.
        Me.Height = Me.lblMessage.Top + Me.lblMessage.Height
        ' Make form tall enough to not touch icon
        If Me.Height < Me.picIcon.Top + Me.picIcon.Height Then
            Me.Height = Me.picIcon.Top + Me.picIcon.Height
        End If
        Me.Height += 60

        ' Verify Minumum Size
        If Me.Height < mMinimumHeight Then
            Me.Height = mMinimumHeight
        End If

        ' Set message Title
        Me.Text = MyTitle

        ' Assign position in relation to the owner form and screen
        Select Case m_Position
            Case DialogBoxPositions.CentreScreen
                ' My.Computer.Screen is the primary screen, so on multi-monitor setups this
                ' centres on the primary display only.
                Me.Left = CType((My.Computer.Screen.Bounds.Width / 2 - Me.Width / 2), Integer)
                Me.Top = CType((My.Computer.Screen.Bounds.Height / 2 - Me.Height / 2), Integer)

            Case DialogBoxPositions.CentreOwner
                Me.Left = CType((m_CallingForm.Left + m_CallingForm.Width / 2 - Me.Width / 2), Integer)
                Me.Top = CType((m_CallingForm.Top + m_CallingForm.Height / 2 - Me.Height / 2), Integer)

            Case DialogBoxPositions.TopLeftOwner
                Me.Location = m_CallingForm.Location

            Case DialogBoxPositions.TopRightOwner
                Me.Top = m_CallingForm.Top
                Me.Left = m_CallingForm.Left + m_CallingForm.Width - Me.Width

            Case DialogBoxPositions.BottomLeftOwner
                Me.Left = m_CallingForm.Left
                Me.Top = m_CallingForm.Top + m_CallingForm.Height - Me.Height

            Case DialogBoxPositions.BottomRightOwner
                Me.Top = m_CallingForm.Top + m_CallingForm.Height - Me.Height
                Me.Left = m_CallingForm.Left + m_CallingForm.Width - Me.Width
        End Select
    End Sub


    '*********************************************************************************************
    ' METHOD: SetButtons
    ' PURPOSE : Set the Dialog Boxes Buttons
    '*********************************************************************************************
    Private Sub SetButtons(ByVal MyButtons As MessageBoxButtons)
        ' Set the appropriate buttons
        Call HideButtons()
        Select Case MyButtons
            Case MessageBoxButtons.AbortRetryIgnore
                Me.butIgnore.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butIgnore.Width
                ' The rightmost button's right edge lines up with the label's right edge. Each
                ' further button sits 70 pixels left of it, which is the 63 pixel width plus a 7
                ' pixel gap.
                Me.butIgnore.Top = Me.Height - 62
                Me.butIgnore.Visible = True
                Me.butRetry.Left = Me.butIgnore.Left - 70
                Me.butRetry.Top = Me.Height - 62
                Me.butRetry.Visible = True
                Me.butAbort.Left = Me.butRetry.Left - 70
                Me.butAbort.Top = Me.Height - 62
                Me.butAbort.Visible = True
            Case MessageBoxButtons.OK
                Me.butOK.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butOK.Width
                Me.butOK.Top = Me.Height - 62
                Me.butOK.Visible = True
            Case MessageBoxButtons.OKCancel
                Me.butOK.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butOK.Width
                Me.butOK.Top = Me.Height - 62
                Me.butOK.Visible = True
                Me.butCancel.Left = Me.butOK.Left - 70
                Me.butCancel.Top = Me.Height - 62
                Me.butCancel.Visible = True
            Case MessageBoxButtons.RetryCancel
                Me.butRetry.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butRetry.Width
                Me.butRetry.Top = Me.Height - 62
                Me.butRetry.Visible = True
                Me.butCancel.Left = Me.butRetry.Left - 70
                Me.butCancel.Top = Me.Height - 62
                Me.butCancel.Visible = True
            Case MessageBoxButtons.YesNo
                Me.butYes.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butYes.Width
                Me.butYes.Top = Me.Height - 62
                Me.butYes.Visible = True
                Me.butNo.Left = Me.butYes.Left - 70
                Me.butNo.Top = Me.Height - 62
                Me.butNo.Visible = True
            Case MessageBoxButtons.YesNoCancel
                Me.butYes.Left = Me.lblMessage.Left + Me.lblMessage.Width - Me.butYes.Width
                Me.butYes.Top = Me.Height - 62
                Me.butYes.Visible = True
                Me.butNo.Left = Me.butYes.Left - 70
                Me.butNo.Top = Me.Height - 62
                Me.butNo.Visible = True
                Me.butCancel.Left = Me.butNo.Left - 70
                Me.butCancel.Top = Me.Height - 62
                Me.butCancel.Visible = True
        End Select
    End Sub

    '*********************************************************************************************
    ' METHOD: ButtonClicked
    ' PURPOSE : Handles all Events for Dialog Buttons
    '*********************************************************************************************
    Public Sub ButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) _
           Handles butAbort.Click, butCancel.Click, butIgnore.Click, _
                   butNo.Click, butOK.Click, butRetry.Click, butYes.Click

        Dim MyButton As Button
        Dim ButtonPressed As String

        MyButton = CType(sender, System.Windows.Forms.Button)
        ' The answer is chosen by the button's Name, so renaming a button in the designer silently
        ' stops its click from setting any result, because there is no Case Else.
        ButtonPressed = MyButton.Name

        Select Case ButtonPressed
            Case "butAbort"
                ' The result goes to the calling form's DialogResult, not this dialog's, so the
                ' caller reads m_CallingForm.DialogResult after the Show call returns.
                m_CallingForm.DialogResult = DialogResult.Abort
            Case "butCancel"
                m_CallingForm.DialogResult = DialogResult.Cancel
            Case "butIgnore"
                m_CallingForm.DialogResult = DialogResult.Ignore
            Case "butNo"
                m_CallingForm.DialogResult = DialogResult.No
            Case "butOK"
                m_CallingForm.DialogResult = DialogResult.OK
            Case "butRetry"
                m_CallingForm.DialogResult = DialogResult.Retry
            Case "butYes"
                m_CallingForm.DialogResult = DialogResult.Yes
        End Select

        ' This always makes the owner TopMost again, whatever its setting was before the dialog
        ' opened.
        m_CallingForm.TopMost = True
        Me.Close()
    End Sub

    '*********************************************************************************************
    ' METHOD: HideButtons
    ' PURPOSE : Make Dialog Boxes Buttons Invisible
    '*********************************************************************************************
    Private Sub HideButtons()
        butIgnore.Visible = False
        butRetry.Visible = False
        butAbort.Visible = False
        butOK.Visible = False
        butCancel.Visible = False
        butYes.Visible = False
        butNo.Visible = False
        ' This pumps messages so that hidden buttons disappear at once, even if the next step runs
        ' before the form is shown.
        Application.DoEvents()
    End Sub

    '******************************************************************************************************************
    ' SET PROPERTIES
    '******************************************************************************************************************
    ' PROPERTY: SetCallingForm
    ' PURPOSE : Sets the form that Calls this DialogBox as the owner
    '******************************************************************************************************************
    Public WriteOnly Property SetCallingForm() As Form
        Set(ByVal value As Form)
            ' This replaces the form given to New. Both the positioning and the result target
            ' switch to the new form.
            m_CallingForm = value
        End Set
    End Property

    '******************************************************************************************************************
    ' PROPERTY: SetDialogBoxPosition
    ' PURPOSE : Sets the postion the DialogBox appears in, based on its owning form
    '******************************************************************************************************************
    Public WriteOnly Property SetDialogBoxPosition() As DialogBoxPositions
        Set(ByVal Value As DialogBoxPositions)
            m_Position = Value
        End Set
    End Property

End Class
