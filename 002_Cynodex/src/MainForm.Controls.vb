' Builds and swaps the main form's per-section interface at run time, along with a routine that
' keeps copies of an identifier consistent across several registry locations. Every section shares
' one fixed set of control fields, such as lblMain1 to lblMain8, cmbMain1 to cmbMain3, lstMain1,
' txtMain1 to txtMain3 and chkMain1 to chkMain4. Switching sections always goes through SetForm:
' it first lets the outgoing section's builder tear itself down, then empties every slot, records
' the new style in m_CurrentFormStyle and calls the incoming builder. The small Build helpers each
' create one styled control, hand it back through a ByRef field, add it to the form and register
' its tooltip with MainToolTips. EnsureIDData reads the same value from four registry places,
' discards copies that fail a pattern, and rewrites all four from the highest-priority copy that
' survives.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Form Styles and Set Form "

    ''' <summary>
    ''' The order matters here. SetControls(False) runs while m_CurrentFormStyle still holds the
    ''' outgoing style, so the old section's builder is the one told to hide. ClearControls then
    ''' empties every slot before the new style is stored and its builder is called with True. Only
    ''' System_Information shows "Please wait ..." while it is built, and DoEvents lets that text
    ''' paint first. The section caption is the enum name with underscores turned into spaces, so
    ''' Period_Predictions shows as "Period Predictions"; Uninitialised shows a blank caption.
    ''' </summary>
    Private Sub SetForm(ByVal MainFormStyle As MainFormStyles)
        Me.SetControls(False)
        Me.ClearControls()
        MainToolTips.SetToolTip(Me.picLogo, "")
        m_CurrentFormStyle = MainFormStyle
        lblSection.Text = IIf(m_CurrentFormStyle = MainFormStyles.System_Information, "Please wait ...", "").ToString
        Application.DoEvents()
        Me.SetControls(True)
        lblSection.Text = IIf(m_CurrentFormStyle = MainFormStyles.Uninitialised, "", Replace(m_CurrentFormStyle.ToString, "_", " ")).ToString
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Dispatches on the stored style to that section's builder and passes Show through unchanged.
    ''' Uninitialised and any style not listed here call nothing, so with those styles both teardown
    ''' and build do nothing.
    ''' </summary>
    Private Sub SetControls(ByVal Show As Boolean)
        Select Case m_CurrentFormStyle
            Case MainFormStyles.Biorhythm_Predictions
                Me.BuildBiorhythms(Show)
            Case MainFormStyles.Compatibility
                Me.BuildCompatibility(Show)
            Case MainFormStyles.Data_Entry
                Me.BuildDataEntry(Show)
            Case MainFormStyles.Data_Report
                Me.BuildDataReport(Show)
            Case MainFormStyles.Disclaimer
                Me.BuildDisclaimer(Show)
            Case MainFormStyles.Extras
                Me.BuildExtras(Show)
            Case MainFormStyles.Fertility_Predictions
                Me.BuildFertility(Show)
            Case MainFormStyles.Logs
                Me.BuildLog(Show)
            Case MainFormStyles.Options
                Me.BuildOptions(Show)
            Case MainFormStyles.Period_Predictions
                Me.BuildPeriods(Show)
            Case MainFormStyles.Predictions
                Me.BuildPredictions(Show)
            Case MainFormStyles.Registration
                Me.BuildRegistration(Show)
            Case MainFormStyles.Software
                Me.BuildSoftware(Show)
            Case MainFormStyles.System_Information
                Me.BuildSystemInformation(Show)
            Case MainFormStyles.User_Information
                Me.BuildUserInformation(Show)
            Case MainFormStyles.Welcome
                Me.BuildWelcome(Show)
        End Select
    End Sub

    ''' <summary>
    ''' Takes every shared slot control off the form and sets its field to Nothing, so the next
    ''' builder starts from empty slots and stale references cannot point at controls that are no
    ''' longer shown. Empty slots are skipped, so calling this twice in a row is harmless.
    ''' </summary>
    Private Sub ClearControls()

        If Not lblMain1 Is Nothing Then
            Me.Controls.Remove(lblMain1)
            lblMain1 = Nothing
        End If
        If Not lblMain2 Is Nothing Then
            Me.Controls.Remove(lblMain2)
            lblMain2 = Nothing
        End If
        If Not lblMain3 Is Nothing Then
            Me.Controls.Remove(lblMain3)
            lblMain3 = Nothing
        End If
        If Not lblMain4 Is Nothing Then
            Me.Controls.Remove(lblMain4)
            lblMain4 = Nothing
        End If
        If Not lblMain5 Is Nothing Then
            Me.Controls.Remove(lblMain5)
            lblMain5 = Nothing
        End If
        If Not lblMain6 Is Nothing Then
            Me.Controls.Remove(lblMain6)
            lblMain6 = Nothing
        End If
        If Not lblMain7 Is Nothing Then
            Me.Controls.Remove(lblMain7)
            lblMain7 = Nothing
        End If
        If Not lblMain8 Is Nothing Then
            Me.Controls.Remove(lblMain8)
            lblMain8 = Nothing
        End If
        If Not cmbMain1 Is Nothing Then
            Me.Controls.Remove(cmbMain1)
            cmbMain1 = Nothing
        End If
        If Not cmbMain2 Is Nothing Then
            Me.Controls.Remove(cmbMain2)
            cmbMain2 = Nothing
        End If
        If Not cmbMain3 Is Nothing Then
            Me.Controls.Remove(cmbMain3)
            cmbMain3 = Nothing
        End If
        If Not lstMain1 Is Nothing Then
            Me.Controls.Remove(lstMain1)
            lstMain1 = Nothing
        End If
        If Not txtMain1 Is Nothing Then
            Me.Controls.Remove(txtMain1)
            txtMain1 = Nothing
        End If
        If Not txtMain2 Is Nothing Then
            Me.Controls.Remove(txtMain2)
            txtMain2 = Nothing
        End If
        If Not txtMain3 Is Nothing Then
            Me.Controls.Remove(txtMain3)
            txtMain3 = Nothing
        End If
        If Not chkMain1 Is Nothing Then
            Me.Controls.Remove(chkMain1)
            chkMain1 = Nothing
        End If
        If Not chkMain2 Is Nothing Then
            Me.Controls.Remove(chkMain2)
            chkMain2 = Nothing
        End If
        If Not chkMain3 Is Nothing Then
            Me.Controls.Remove(chkMain3)
            chkMain3 = Nothing
        End If
        If Not chkMain4 Is Nothing Then
            Me.Controls.Remove(chkMain4)
            chkMain4 = Nothing
        End If

    End Sub

#End Region

#Region " Labels and Text Boxes "

    ''' <summary>
    ''' MyLabel is ByRef, so the caller's field, for example lblMain3, ends up holding the new
    ''' label. A LabelSize of exactly (0, 0) turns on AutoSize and the label fits its text; any
    ''' other size, even one with a zero height, is applied as a fixed size. The label joins
    ''' Me.Controls before it is styled, and every call creates its own Tahoma font at FontSize.
    ''' </summary>
    Private Sub BuildLabel(ByRef MyLabel As Label, _
                           ByVal LabelName As String, _
                           ByVal LabelSize As Size, _
                           ByVal LabelLocation As Point, _
                           ByVal ForeColour As Color, _
                           ByVal BackColour As Color, _
                           ByVal LabelText As String, _
                           ByVal FontSize As Single, _
                           ByVal TextAlign As ContentAlignment, _
                           ByVal ToolTipText As String, _
                           ByVal LabelCursor As Cursor)
        MyLabel = New Label
        Me.Controls.Add(MyLabel)
        With MyLabel
            .Name = LabelName
            If LabelSize.Height = 0 And LabelSize.Width = 0 Then
                .AutoSize = True
            Else
                .AutoSize = False
                .Size = LabelSize
            End If
            .Location = LabelLocation
            .Font = New Font("Tahoma", FontSize, FontStyle.Regular)
            .Text = LabelText
            .TextAlign = TextAlign
            .BackColor = BackColour
            .ForeColor = ForeColour
            .BorderStyle = BorderStyle.None
            .Cursor = LabelCursor
        End With
        MainToolTips.SetToolTip(MyLabel, ToolTipText)
    End Sub

    ''' <summary>
    ''' Lays out one to five link labels in a row at y = 70 between x = 12 and x = 410. The first is
    ''' left-aligned at 12, the last is right-aligned so its right edge sits at 410, and the ones
    ''' between are centred on fixed points. Example with three names: a middle label 61 pixels wide
    ''' gets Left = 211 - 30.5, which converts to 180 by banker's rounding. Each Exit Sub ends the
    ''' layout once the last link is placed. Names and ToolTips must each have at least as many
    ''' entries as Names.Length.
    ''' </summary>
    Private Sub BuildSectionLinks(ByVal Names() As String, ByVal ToolTips() As String)
        Dim Count As Integer = Names.Length
        Me.BuildLabel(lblMain1, "lbl" & Names(0), New Size(0, 0), New Point(12, 70), MyColourLink, Color.Transparent, Names(0), 8, ContentAlignment.MiddleCenter, ToolTips(0), Cursors.Hand)
        Select Case Count
            ' With two links the second is pushed left by its own width, so its right edge lands
            ' on 410.
            Case 2 : Me.BuildLabel(lblMain2, "lbl" & Names(1), New Size(0, 0), New Point(410, 70), MyColourLink, Color.Transparent, Names(1), 8, ContentAlignment.MiddleCenter, ToolTips(1), Cursors.Hand) : lblMain2.Left = 410 - lblMain2.Width : Exit Sub
            Case 3 : Me.BuildLabel(lblMain2, "lbl" & Names(1), New Size(0, 0), New Point(211, 70), MyColourLink, Color.Transparent, Names(1), 8, ContentAlignment.MiddleCenter, ToolTips(1), Cursors.Hand) : lblMain2.Left = 211 - (lblMain2.Width / 2)
            Case 4 : Me.BuildLabel(lblMain2, "lbl" & Names(1), New Size(0, 0), New Point(160, 70), MyColourLink, Color.Transparent, Names(1), 8, ContentAlignment.MiddleCenter, ToolTips(1), Cursors.Hand) : lblMain2.Left = 160 - (lblMain2.Width / 2)
            Case 5 : Me.BuildLabel(lblMain2, "lbl" & Names(1), New Size(0, 0), New Point(111, 70), MyColourLink, Color.Transparent, Names(1), 8, ContentAlignment.MiddleCenter, ToolTips(1), Cursors.Hand) : lblMain2.Left = 111 - (lblMain2.Width / 2)
        End Select
        ' The second Select places the third link: as the right-hand end with three names, or
        ' centred at 262 (four names) or 211 (five names).
        Select Case Count
            Case 3 : Me.BuildLabel(lblMain3, "lbl" & Names(2), New Size(0, 0), New Point(410, 70), MyColourLink, Color.Transparent, Names(2), 8, ContentAlignment.MiddleCenter, ToolTips(2), Cursors.Hand) : lblMain3.Left = 410 - lblMain3.Width : Exit Sub
            Case 4 : Me.BuildLabel(lblMain3, "lbl" & Names(2), New Size(0, 0), New Point(262, 70), MyColourLink, Color.Transparent, Names(2), 8, ContentAlignment.MiddleCenter, ToolTips(2), Cursors.Hand) : lblMain3.Left = 262 - (lblMain3.Width / 2)
            Case 5 : Me.BuildLabel(lblMain3, "lbl" & Names(2), New Size(0, 0), New Point(211, 70), MyColourLink, Color.Transparent, Names(2), 8, ContentAlignment.MiddleCenter, ToolTips(2), Cursors.Hand) : lblMain3.Left = 211 - (lblMain3.Width / 2)
        End Select
        ' With four names the fourth link is the right-hand end; with five it is centred at 311
        ' and the code falls through to the fifth.
        Select Case Count
            Case 4 : Me.BuildLabel(lblMain4, "lbl" & Names(3), New Size(0, 0), New Point(410, 70), MyColourLink, Color.Transparent, Names(3), 8, ContentAlignment.MiddleCenter, ToolTips(3), Cursors.Hand) : lblMain4.Left = 410 - lblMain4.Width : Exit Sub
            Case 5 : Me.BuildLabel(lblMain4, "lbl" & Names(3), New Size(0, 0), New Point(311, 70), MyColourLink, Color.Transparent, Names(3), 8, ContentAlignment.MiddleCenter, ToolTips(3), Cursors.Hand) : lblMain4.Left = 311 - (lblMain4.Width / 2)
        End Select
        ' Only five names reach this line. The label is built at 411, then moved so its right edge
        ' lines up at 410 like the other right-hand links.
        Me.BuildLabel(lblMain5, "lbl" & Names(4), New Size(0, 0), New Point(411, 70), MyColourLink, Color.Transparent, Names(4), 8, ContentAlignment.MiddleCenter, ToolTips(4), Cursors.Hand) : lblMain5.Left = 410 - lblMain5.Width
    End Sub

    ''' <summary>
    ''' Places the section footer at (12, 220) in the title colour. It is autosized because the size
    ''' passed is (0, 0), and it has no tooltip.
    ''' </summary>
    Private Sub BuildSectionFooterLabel(ByRef MyLabel As Label, ByVal LabelText As String)
        Me.BuildLabel(MyLabel, _
                      "lblFooter", _
                      New Size(0, 0), _
                      New Point(12, 220), _
                      MyColourTitle, _
                      Color.Transparent, _
                      LabelText, _
                      8, _
                      ContentAlignment.TopLeft, _
                      "", _
                      Cursors.Default)
    End Sub

    ''' <summary>
    ''' Shorthand for an 8-point label in the information colour with a transparent back and the
    ''' default cursor; alignment and size come from the caller.
    ''' </summary>
    Private Sub BuildInfoLabel(ByRef MyLabel As Label, _
                               ByVal LabelName As String, _
                               ByVal LabelSize As Size, _
                               ByVal LabelLocation As Point, _
                               ByVal LabelText As String, _
                               ByVal TextAlign As ContentAlignment, _
                               ByVal ToolTipText As String)
        BuildLabel(MyLabel, _
                   LabelName, _
                   LabelSize, _
                   LabelLocation, _
                   MyColourInformation, _
                   Color.Transparent, _
                   LabelText, _
                   8, _
                   TextAlign, _
                   ToolTipText, _
                   Cursors.Default)
    End Sub

    ''' <summary>
    ''' Passing a nonzero width with zero height turns AutoSize off in BuildLabel, and the
    ''' MinimumSize set afterwards then raises the height to 16. The image sits at the middle left
    ''' while the text is aligned middle right. The six leading spaces keep short text clear of the
    ''' image. A LabelWidth of 0 makes the label autosize instead.
    ''' </summary>
    Private Sub BuildImageLabel(ByRef MyLabel As Label, _
                               ByVal LabelName As String, _
                               ByVal LabelWidth As Integer, _
                               ByVal LabelImage As Image, _
                               ByVal LabelLocation As Point, _
                               ByVal LabelText As String, _
                               ByVal ToolTipText As String)
        Me.BuildLabel(MyLabel, _
                   LabelName, _
                   New Size(LabelWidth, 0), _
                   LabelLocation, _
                   MyColourLink, _
                   Color.Transparent, _
                        "      " & LabelText, _
                   8, _
                   ContentAlignment.MiddleRight, _
                   ToolTipText, _
                   Cursors.Hand)
        MyLabel.MinimumSize = New Size(0, 16)
        MyLabel.Image = LabelImage
        MyLabel.ImageAlign = ContentAlignment.MiddleLeft
    End Sub

    ''' <summary>
    ''' Shorthand for a centred 8-point label in the title colour, with no tooltip and the default
    ''' cursor.
    ''' </summary>
    Private Sub BuildTitleLabel(ByRef MyLabel As Label, _
                                ByVal LabelName As String, _
                                ByVal LabelSize As Size, _
                                ByVal LabelLocation As Point, _
                                ByVal LabelText As String)
        BuildLabel(MyLabel, _
                      LabelName, _
                      LabelSize, _
                      LabelLocation, _
                      MyColourTitle, _
                      Color.Transparent, _
                      LabelText, _
                      8, _
                      ContentAlignment.MiddleCenter, _
                      "", _
                      Cursors.Default)
    End Sub

    ''' <summary>
    ''' An autosized, centred 8-point label in the link colour with a hand cursor, so it looks
    ''' clickable; click handling is attached elsewhere.
    ''' </summary>
    Private Sub BuildLinkLabel(ByRef MyLabel As Label, _
                               ByVal LabelName As String, _
                               ByVal LabelLocation As Point, _
                               ByVal LabelText As String, _
                               ByVal ToolTipText As String)
        BuildLabel(MyLabel, _
                   LabelName, _
                   New Size(0, 0), _
                   LabelLocation, _
                   MyColourLink, _
                   Color.Transparent, _
                   LabelText, _
                   8, _
                   ContentAlignment.MiddleCenter, _
                   ToolTipText, _
                   Cursors.Hand)
    End Sub

    ''' <summary>
    ''' A fixed 120 by 28 label in 10 point with the colours reversed: the text takes the background
    ''' colour and the fill takes the information colour, so it reads as a solid button. Its name is
    ''' empty.
    ''' </summary>
    Private Sub BuildButtonLabel(ByRef MyLabel As Label, _
                               ByVal XY As Point, _
                               ByVal Text As String, _
                               ByVal ToolTipText As String)

        Me.BuildLabel(MyLabel, _
                               "", _
                               New Size(120, 28), _
                               XY, _
                               MyColourBackground, _
                               MyColourInformation, _
                               Text, _
                               10, _
                               ContentAlignment.MiddleCenter, _
                               ToolTipText, _
                               Cursors.Hand)
    End Sub

    ''' <summary>
    ''' An autosized 10-point label in the link colour, aligned middle left, with no tooltip.
    ''' </summary>
    Private Sub BuildSplashLabel(ByRef MyLabel As Label, _
                                 ByVal LabelName As String, _
                                 ByVal LabelLocation As Point, _
                                 ByVal LabelText As String)
        BuildLabel(MyLabel, _
                   LabelName, _
                   New Size(0, 0), _
                   LabelLocation, _
                   MyColourLink, _
                   Color.Transparent, _
                   LabelText, _
                   10, _
                   ContentAlignment.MiddleLeft, _
                   "", _
                   Cursors.Default)
    End Sub

    ''' <summary>
    ''' Unlike the label helpers, this one styles the box fully and only then adds it to the form.
    ''' AutoSize is off so the fixed 180 by 18 size holds whatever the font. The borderless box uses
    ''' the form's background colour and shows centred text.
    ''' </summary>
    Private Sub BuildTextBox(ByRef MyTextBox As TextBox, _
                             ByVal TextBoxLocation As Point, _
                             ByVal Text As String, _
                             ByVal ToolTipText As String)
        MyTextBox = New TextBox
        With MyTextBox
            .Font = MyStandardFont
            .TextAlign = HorizontalAlignment.Center
            .Text = Text
            .AutoSize = False
            .Size = New Size(180, 18)
            .Location = TextBoxLocation
            .BackColor = MyColourBackground
            .ForeColor = MyColourLink
            .BorderStyle = BorderStyle.None
        End With
        MainToolTips.SetToolTip(MyTextBox, ToolTipText)
        Me.Controls.Add(MyTextBox)
    End Sub

#End Region

#Region " Build Controls "

    ''' <summary>
    ''' DropDownList limits the user to the supplied items. Sorted stays False so item indices keep
    ''' matching the order of ComboItems. If ComboItems is Nothing the list is left empty. A
    ''' ComboSelectedIndex of -1 or less leaves nothing selected, while an index at or beyond the
    ''' item count makes SelectedIndex throw ArgumentOutOfRangeException. The tooltip is set to
    ''' empty text.
    ''' </summary>
    Private Sub BuildCombo(ByRef MyCombo As ComboBox, _
                           ByVal ComboSize As Size, _
                           ByVal ComboLocation As Point, _
                           ByVal ComboBackColour As Color, _
                           ByVal ComboItems() As String, _
                           ByVal ComboSelectedIndex As Integer)
        MyCombo = New ComboBox
        With MyCombo
            .Size = ComboSize
            .Font = MyStandardFont
            .Location = ComboLocation
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            If Not ComboItems Is Nothing Then : .Items.AddRange(ComboItems) : End If
            .Sorted = False
            .ForeColor = MyColourLink
            .BackColor = MyColourBackground
            .FlatStyle = FlatStyle.Flat
            If ComboSelectedIndex > -1 Then : .SelectedIndex = ComboSelectedIndex : End If
        End With
        MainToolTips.SetToolTip(MyCombo, "")
        Me.Controls.Add(MyCombo)
    End Sub

    ''' <summary>
    ''' IntegralHeight is off so the box keeps the exact height in MySize rather than snapping to
    ''' whole rows. If MyItems is Nothing the box starts empty.
    ''' </summary>
    Private Sub BuildListBox(ByRef MyListBox As ListBox, _
                             ByVal MyName As String, _
                             ByVal MySize As Size, _
                             ByVal MyLocation As Point, _
                             ByVal MyItems() As String, _
                             ByVal MyToolTipText As String, _
                             ByVal MyCursor As Cursor)
        MyListBox = New ListBox
        Me.Controls.Add(MyListBox)
        With MyListBox
            .Name = MyName
            .AutoSize = False
            .IntegralHeight = False
            .Size = MySize
            .Font = MyStandardFont
            .Location = MyLocation
            .BackColor = MyColourBackground
            .ForeColor = MyColourInformation
            .BorderStyle = BorderStyle.None
            .Cursor = MyCursor
            If Not MyItems Is Nothing Then
                .Items.AddRange(MyItems)
            End If
        End With
        MainToolTips.SetToolTip(MyListBox, MyToolTipText)
    End Sub

    ''' <summary>
    ''' Autosized so the box always fits its caption; it has a hand cursor and uses the link colour
    ''' for its text.
    ''' </summary>
    Private Sub BuildCheckBox(ByRef MyCheckBox As CheckBox, _
                              ByVal MyName As String, _
                              ByVal MyText As String, _
                              ByVal MyLocation As Point, _
                              ByVal MyToolTipText As String)
        MyCheckBox = New CheckBox
        Me.Controls.Add(MyCheckBox)
        With MyCheckBox
            .AutoSize = True
            .Name = MyName
            .Text = MyText
            .Font = MyStandardFont
            .Location = MyLocation
            .Cursor = Cursors.Hand
            .ForeColor = MyColourLink
        End With
        MainToolTips.SetToolTip(MyCheckBox, MyToolTipText)
    End Sub

#End Region

#Region " Drag Form "

    ''' <summary>
    ''' Pressing a mouse button on the logo hands off to Drag; the sender and the event arguments
    ''' are not used.
    ''' </summary>
    Private Sub DragFormAboutTheScreen(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picLogo.MouseDown
        Drag()
    End Sub

#End Region

#Region " Set Form Toolbar and Show First Visit "

    ''' <summary>
    ''' Shown in place of a section the first time the user opens it. For the five styles listed, it
    ''' puts that section's first-visit text in lblMain1 and sets the matching persisted flag, and
    ''' the settings are saved at the end. The footer in lblMain2 tells the user to click the
    ''' flower; for Welcome it reads "... Cynodex main menu please click the flower ...".
    ''' </summary>
    Private Sub ShowFirstVisitInformation()
        Dim TypeOfSection As String = String.Empty
        Select Case m_CurrentFormStyle
            Case MainFormStyles.Biorhythm_Predictions : TypeOfSection = " Biorhythm Predictions " : Me.BuildInfoLabel(lblMain1, "lblInfo", New Size(400, 148), New Point(12, 70), My.Resources.ENGFirstBiorhythms, ContentAlignment.TopLeft, "") : My.PersistantSettings.FirstBiorhythm = True
            Case MainFormStyles.Fertility_Predictions : TypeOfSection = " Fertility Predictions " : Me.BuildInfoLabel(lblMain1, "lblInfo", New Size(400, 148), New Point(12, 70), My.Resources.ENGFirstFertility, ContentAlignment.TopLeft, "") : My.PersistantSettings.FirstFertility = True
            Case MainFormStyles.Welcome : TypeOfSection = " Main Menu " : Me.BuildInfoLabel(lblMain1, "lblInfo", New Size(400, 148), New Point(12, 70), My.Resources.ENGFirstMain, ContentAlignment.TopLeft, "") : My.PersistantSettings.FirstMain = True
            Case MainFormStyles.Period_Predictions : TypeOfSection = " Period Predictions " : Me.BuildInfoLabel(lblMain1, "lblInfo", New Size(400, 148), New Point(12, 70), My.Resources.ENGFirstPeriods, ContentAlignment.TopLeft, "") : My.PersistantSettings.FirstPeriods = True
            Case MainFormStyles.User_Information : TypeOfSection = " User Information " : Me.BuildInfoLabel(lblMain1, "lblInfo", New Size(400, 148), New Point(12, 70), My.Resources.ENGFirstUserInformation, ContentAlignment.TopLeft, "") : My.PersistantSettings.FirstUserInformation = True
        End Select
        MainToolTips.SetToolTip(Me.picFlower, TypeOfSection)
        Me.BuildSectionFooterLabel(lblMain2, " To continue on to Cynodex" & TypeOfSection.ToLower & "please click the flower ...")
        ' Resetting to Uninitialised means the next SetForm teardown calls no section builder;
        ' ClearControls then removes these two labels through the usual slots.
        m_CurrentFormStyle = MainFormStyles.Uninitialised
        My.PersistantSettings.Save()
    End Sub

#End Region

#Region " ID Data "

    ''' <summary>Ensures Licence, Name and Statistics Value Names Match</summary>
    ''' <param name="ValueName">ValueName of Licence, Name or Statistics </param>
    ''' <remarks>
    ''' Locates and creates valuenames of licence or registered user name where they do not exist.<br/>
    ''' Also ensures that the valuenames have data and if one valuename contains invalid data,<br/>
    ''' the data of another valuename is used to replace it.
    ''' </remarks>
    Private Sub EnsureIDData(ByVal ValueName As String, ByVal Filter As String)

        Dim Value0 As String ' HKCU ... Cynodex ... <ValueName>
        Dim Value1 As String ' HKCU ... Microsoft ... Backup ... <ValueName>
        Dim Value2 As String ' HKCU ... Classes ... .cynodex ... "Open<?>Document"

        ' Both reads fall back to an empty string when the value name is missing under the key.
        ' Value1 and Value2 are stored passed through ReverseString and come back through it here,
        ' so all comparisons below work on the decoded form.
        Value0 = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", _
                                               ValueName, _
                                               "").ToString
        Value1 = ReverseString(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Backup\Licence", _
                                                             ValueName, _
                                                             "").ToString)

        ' ValueName picks the value name under .cynodex: "ID" gives OpenHTMLDocument, "Key" gives
        ' OpenRTFDocument, and any other name gives OpenHTMDocument.
        Dim OpenWhat As String = IIf(ValueName = "ID", _
                                     "OpenHTMLDocument", _
                                     IIf(ValueName = "Key", _
                                         "OpenRTFDocument", _
                                         "OpenHTMDocument")).ToString

        Value2 = ReverseString(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\.cynodex", _
                                                             OpenWhat, _
                                                             "").ToString)

        Dim Value3 As String ' HKCU ... Microsoft ... Atomic ... Statistics ... DeltaSOMETHING

        ' Like OpenWhat, the name of the fourth copy follows ValueName: "ID" uses DeltaX, "Key"
        ' uses DeltaY and any other name uses DeltaZ.
        Dim DeltaSOMETHING As String = IIf(ValueName = "ID", _
                                           "DeltaX", _
                                           IIf(ValueName = "Key", _
                                               "DeltaY", _
                                               "DeltaZ")).ToString

        Value3 = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Atomic\Statistics", _
                                               DeltaSOMETHING, _
                                               "").ToString

        ' One fixed Value0 is treated as empty. For "ID" this leads on to a newly created
        ' identifier below.
        If Value0 = "4678375603931724" Then : Value0 = "" : End If
        ' Every copy that fails the Like pattern in Filter is blanked, so only copies that match
        ' can be chosen as the source below.
        If Not Value0 Like Filter Then : Value0 = "" : End If

        If Not Value1 Like Filter Then : Value1 = "" : End If

        If Not Value2 Like Filter Then : Value2 = "" : End If

        Dim DeltaXYZ As Long

        ' For "ID" the fourth copy is held as a hexadecimal number and converted to decimal text,
        ' so a stored "1F" becomes "31". It is not checked against Filter. Any other name stores
        ' this copy through ReverseString and checks it like the rest.
        If Value3 > "" Then
            If ValueName = "ID" Then
                DeltaXYZ = Long.Parse(Value3, Globalization.NumberStyles.HexNumber)
                Value3 = DeltaXYZ.ToString
            Else
                Value3 = ReverseString(Value3)
                If Not Value3 Like Filter Then
                    ' Remove it
                    Value3 = ""
                End If
            End If
        End If

        ' An "ID" with no usable main copy always gets a fresh value from CreateID, and that value
        ' overrides any backups. Otherwise the first non-empty copy in the order Value3, Value2,
        ' Value1, Value0 is copied into the other three. If all four are empty, nothing is
        ' written.
        If Value0 = "" And ValueName = "ID" Then
            Value0 = CreateID()
            Equalise(Value0, Value1, Value2, Value3)
        ElseIf Value3 > "" Then
            Equalise(Value3, Value2, Value1, Value0)
        ElseIf Value2 > "" Then
            Equalise(Value2, Value3, Value1, Value0)
        ElseIf Value1 > "" Then
            Equalise(Value1, Value3, Value2, Value0)
        ElseIf Value0 > "" Then
            Equalise(Value0, Value3, Value2, Value1)
        Else
            Exit Sub
        End If

        ' Turns Value3 back into its stored form. For "ID", CLng needs decimal text here; it then
        ' writes lower-case hex, so 31 is written as "1f".
        If ValueName = "ID" Then
            Value3 = Convert.ToString(CLng(Value3), 16)
        Else
            Value3 = ReverseString(Value3)
        End If

        ' All four locations are rewritten every time, each in its own stored encoding, so after
        ' any successful call the four copies agree.
        With My.Computer.Registry
            .SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", ValueName, Value0)
            .SetValue("HKEY_CURRENT_USER\Software\Microsoft\Backup\Licence", ValueName, ReverseString(Value1))
            .SetValue("HKEY_CURRENT_USER\Software\Classes\.cynodex", OpenWhat, ReverseString(Value2))
            .SetValue("HKEY_CURRENT_USER\Software\Microsoft\Atomic\Statistics", DeltaSOMETHING, Value3)
        End With

    End Sub

    ''' <summary>
    ''' The three ByRef arguments take on the caller's variables. EqualTo is ByVal, so the source
    ''' variable is read once and left as it is, while the other three receive its text.
    ''' </summary>
    Private Sub Equalise(ByVal EqualTo As String, ByRef ValA As String, ByRef ValB As String, ByRef ValC As String)
        ValA = EqualTo
        ValB = EqualTo
        ValC = EqualTo
    End Sub

#End Region

End Class
