Imports Solrato.ExceptionManagement
Imports Solrato.LogManagement
Imports Solrato.ConfigurationManagement
Imports Solrato.Windows
Imports Solrato.Windows.Forms


Imports System.IO
Imports System.Security
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.InteropServices
Imports log4net.Core
Imports System.Text

Namespace ExceptionManagement

    ''' <summary> 
    ''' This class implements a generic Message Box mechanism. 
    ''' This mimics the Win32 MessageBox() function. 
    ''' </summary> 
    Partial Friend Class ExceptionDialogBox

#Region " Class Members "
#Region " Windows API Constants "
        ''' <summary> 
        ''' The MB_ICONASTERISK constant. 
        ''' This value corresponds to the Win32 API's MB_ICONASTERISK constant. 
        ''' Check out the online help for more information about this constant. 
        ''' </summary>
        Private Const _MB_ICONASTERISK As Integer = &H40

        ''' <summary> 
        ''' The MB_ICONEXCLAMATION constant. 
        ''' This value corresponds to the Win32 API's MB_ICONEXCLAMATION constant. 
        ''' Check out the online help for more information about this constant. 
        ''' </summary>
        Private Const _MB_ICONEXCLAMATION As Integer = &H30

        ''' <summary> 
        ''' The MB_ICONHAND constant. 
        ''' This value corresponds to the Win32 API's MB_ICONHAND constant. 
        ''' Check out the online help for more information about this constant. 
        ''' </summary>
        Private Const _MB_ICONHAND As Integer = &H10

        ''' <summary> 
        ''' The MB_ICONQUESTION constant. 
        ''' This value corresponds to the Win32 API's MB_ICONQUESTION constant. 
        ''' Check out the online help for more information about this constant. 
        ''' </summary>
        Private Const _MB_ICONQUESTION As Integer = &H20

        ''' <summary> 
        ''' The MB_OK constant. 
        ''' This value corresponds to the Win32 API's MB_OK constant. 
        ''' Check out the online help for more information about this constant. 
        ''' </summary>
        Private Const _MB_OK As Integer = &H0
#End Region
        ''' <summary>
        ''' Some graphic properties of the dialog box
        ''' </summary>
        Private Const _MARGINAL As Integer = 10
        ''' <summary>
        ''' Layout spacing in pixels. Buttons are at least 80 x 24 and sit 6 apart, 15 below the
        ''' text or icon.
        ''' </summary>
        Private Const _MARGINAL_ABOVE_BUTTONS As Integer = 15
        Private Const _DEFAULT_BUTTON_WIDTH As Integer = 80
        Private Const _DEFAULT_BUTTON_HEIGHT As Integer = 24

        Private Const _BUTTON_INTERIOR_X_MARGINAL As Integer = 2
        Private Const _BUTTON_INTERIOR_Y_MARGINAL As Integer = 1
        Private Const _BUTTON_MARGINAL As Integer = 6

        ''' <summary>
        ''' Resource bundle keys used to look up message caption and text.
        ''' </summary>
        Private Const _EXCEPTION_MESSAGE As String = "EXCEPTION_MESSAGE"
        Private Const _EXCEPTION_CAPTION As String = "EXCEPTION_CAPTION"

        ''' <summary>
        ''' Used to look-up the message caption if caption property is not set.
        ''' </summary>
        Private Const _MESSAGE_CAPTION As String = "Solrato.Windows.Forms/MessageDialogBox.Caption"
#End Region

#Region " Class Methods "

        ''' <summary>
        ''' A static shortcut method for creating an instance and showing the message to the user
        ''' </summary>
        ''' <param name="owner"></param>
        ''' <param name="exception"></param>
        ''' <param name="message"></param>
        ''' <param name="detailedMessage"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function MessageBox(ByVal owner As Form, _
                                                    ByVal exception As Exception, _
                                                    ByVal message As ExceptionMessage, _
                                                    ByVal detailedMessage As ExceptionMessage) As DialogResult
            ' Identical to ShowDialog. Both are modal and always return DialogResult.OK, whichever
            ' button closes the box.
            Using box As New ExceptionDialogBox
                Return box.ShowMessageBox(owner, exception, message, detailedMessage)
            End Using
        End Function
        ''' <summary> 
        ''' Displays a MessageDialogBox with the specified text that also includes a 
        ''' caption and icon. 
        ''' </summary>
        Public Overloads Shared Function ShowDialog(ByVal owner As Form, _
                                                    ByVal exception As Exception, _
                                                    ByVal message As ExceptionMessage, _
                                                    ByVal detailedMessage As ExceptionMessage) As DialogResult
            Using box As New ExceptionDialogBox
                Return box.ShowMessageBox(owner, exception, message, detailedMessage)
            End Using
        End Function

        ''' <summary> 
        ''' Displays a MessageDialogBox with the specified text that also includes a 
        ''' caption and icon. 
        ''' </summary>
        Public Overloads Shared Sub Show(ByVal owner As Form, _
                                                    ByVal exception As Exception, _
                                                    ByVal message As ExceptionMessage, _
                                                    ByVal detailedMessage As ExceptionMessage)
            Dim box As New ExceptionDialogBox
            ' Returns as soon as the form is shown. The form stays open until the user closes it.
            box.ShowNonModalMessageBox(owner, exception, message, detailedMessage)
        End Sub

#End Region

#Region " Windows API Declarations "
        ''' <summary> 
        ''' The Windows message beep. 
        ''' 
        ''' The MessageBeep function plays a waveform sound. The waveform sound 
        ''' for each sound type is identified by an entry in the registry. The 
        ''' following table shows the registry subkey and name of each sound type. 
        ''' 
        ''' 
        ''' This value corresponds to the Win32 API's MessageBeep(). 
        ''' Check out the online help for more information about this. 
        ''' </summary>
        Private Declare Function MessageBeep Lib "user32" ( _
            ByVal wType As Integer) As Integer
#End Region

#Region " Class Interface "
        ''' <summary>
        ''' A shared logger for this type, created once per application domain.
        ''' </summary>
        Private Shared _log As log4net.ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary> 
        ''' Default constructor that provides the default conversion. 
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub


#End Region

#Region " Class Implementation "
#Region " Member Variables "
        ''' <summary>
        ''' The text that is displayed to the user.
        ''' </summary>
        Private _messageText As String
        ''' <summary>
        ''' The rectangle that the text will draw in.  
        ''' </summary>
        ''' <remarks>
        ''' This rectangle will not be equal to the actual rectangle displayed as 
        ''' it fails to take the word wrap into account.  It can, though, be used
        ''' as a starting point.
        ''' </remarks>
        Private _messageRectangle As Rectangle
        ''' <summary> 
        ''' The graphic format that will be used for displaying the message. 
        ''' </summary>
        Private _messageStringFormat As StringFormat

        ''' <summary> 
        ''' The set of buttons that will be displayed on this message box. 
        ''' </summary>
        Private _buttonArray() As Button

        ''' <summary> 
        ''' The reply that will be provided to the calling form. 
        ''' </summary>
        Private _clickedButtonReply As Integer = -1

        ''' <summary>
        ''' The index of the default close button
        ''' </summary>
        Private _closeButtonIndex As Integer = 1

        ''' <summary>
        ''' The form size.
        ''' </summary>
        Private _formSize As Size

        ''' <summary>
        ''' The message containing detailed information.
        ''' </summary>
        Private _detailedMessage As ExceptionMessage
#End Region

#Region " Setup Methods "
        ''' <summary>
        ''' Depending on the Log4Net Level set the proper icon in the dialogbox and sound
        ''' </summary>
        ''' <remarks>
        ''' Sets up the default icon for this message box  
        ''' This method looks at the screenIcon and, as appropriate, 
        ''' loads up the standard icons.  It also plays the standard 
        ''' sounds for the messagebox.  The screenIcon is mapped as defined by log4net,
        ''' that is, 
        ''' FATAL=MB_ICONEXCLAMATION
        ''' ERROR=MB_ICONHAND
        ''' INFO =MB_ICONASTERISK
        ''' </remarks>
        Private Sub SetupIcon(ByVal source As Exception)
            'Initializes the parameters 
            _iconPictureBox.Visible = True
            ' Every branch below sets this, so MessageBeep always gets one of the three icon
            ' constants.
            Dim soundConstant As Integer

            ' Only SolratoException carries a Level. Any other exception gets the error icon and
            ' sound.
            If TypeOf source Is SolratoException Then
                Dim customException As SolratoException = CType(source, SolratoException)

                ' log4net.level no properties defined but has been implemented in a number of constants
                ' This is to compare them with the local level instance of log4net
                If (customException.Level.Equals(Level.Info)) Then
                    _iconPictureBox.Image = SystemIcons.Information.ToBitmap()
                    soundConstant = _MB_ICONASTERISK

                ElseIf (customException.Level.Equals(Level.Error)) Then
                    _iconPictureBox.Image = SystemIcons.Error.ToBitmap()
                    soundConstant = _MB_ICONHAND

                ElseIf (customException.Level.Equals(Level.Fatal)) Then
                    _iconPictureBox.Image = SystemIcons.Exclamation.ToBitmap()
                    soundConstant = _MB_ICONEXCLAMATION

                Else
                    ' Error icon is also default 
                    _iconPictureBox.Image = SystemIcons.Error.ToBitmap()
                    soundConstant = _MB_ICONHAND

                End If

            Else
                'default
                _iconPictureBox.Image = SystemIcons.Error.ToBitmap()
                soundConstant = _MB_ICONHAND
            End If


            ' Looks like we are ready for the main show - we need the icon in the 
            ' upper left corner.
            _iconPictureBox.Location = New Point(_MARGINAL, _MARGINAL)

            ' It's time to play some sounds. 
            MessageBeep(soundConstant)
        End Sub


        ''' <summary> 
        ''' Calculates information for the window this message box is attempting 
        ''' to create. 
        ''' </summary>
        ''' <remarks>
        ''' Depending on the 
        ''' icon chosen, this method also tries to squeeze the text box to the 
        ''' side of the icons.  It tries to not be too invasive on the available 
        ''' space but does compute a good location for the icon and text. 
        ''' </remarks>
        ''' <param name="message">The message that will be displayed.</param> 
        ''' 
        Private Sub CalculateTextLayout(ByVal message As ExceptionMessage)
            ' A missing Message leaves the text as Nothing. An appended Measure then starts with
            ' two line feeds. Example: Message "A" & vbCrLf & "B" with Measure "Retry" gives "A" &
            ' vbLf & "B" & vbLf & vbLf & "Retry".
            If message.Message IsNot Nothing Then
                'Only keep \n and not \r\n for better word wrap calculation
                Me._messageText = message.Message.Replace(Microsoft.VisualBasic.vbCrLf, vbLf)
            End If
            If message.Measure IsNot Nothing Then
                Me._messageText += vbLf & vbLf & message.Measure.Replace(vbCrLf, vbLf)
            End If


            ' If an icon is involved, put it to the left of the text at the set 
            ' margin. 
            Dim marginalRightOfIcon As Integer
            ' SetupIcon always assigns an Image before this runs from Initialize. The Nothing
            ' branch covers use without an icon.
            If _iconPictureBox.Image Is Nothing Then
                _messageRectangle.Location = New Point(_MARGINAL, _MARGINAL)
                marginalRightOfIcon = 0
            Else
                _messageRectangle.Location = _iconPictureBox.Location
                _messageRectangle.Offset(_iconPictureBox.Width + _MARGINAL, 0)
                ' Left edge of the text area. Example: icon at Left 10 and 32 wide gives 10 + 32 +
                ' 10 = 52.
                marginalRightOfIcon = _iconPictureBox.Left + _iconPictureBox.Width + _MARGINAL
            End If

            ' Right now we don't know how big the text string is.  We will use 
            ' this graphic to compute that. 
            Dim maximumSize As New Size(0, 0)

            ' Setup some basic information about how the string will draw.  We want
            ' to clear the client area by default. 
            _messageStringFormat = New StringFormat(StringFormatFlags.NoWrap)
            If RightToLeft = RightToLeft.Yes Then
                _messageStringFormat.FormatFlags = _
                    _messageStringFormat.FormatFlags Or _
                    StringFormatFlags.DirectionRightToLeft
            End If

            ' Create the measuring graphic, setting where we will draw this 
            ' string. 
            Dim measureGraphic As Graphics = CreateGraphics()
            ' First measure with NoWrap, giving the single-line width and one line of height per
            ' line feed.
            Dim sz As SizeF = measureGraphic.MeasureString( _
               _messageText, Font, New PointF(0, 0), _messageStringFormat)

            ' Looks like we need a bit more room.  Add some space for rounding. 
            _messageRectangle.Size = New Size( _
                CType(Math.Ceiling(sz.Width), Integer), _
                CType(Math.Ceiling(sz.Height), Integer))

            ' At this point we have the optimal size for this message.  However, 
            ' rarely is it worth keeping it all on one line.  Therefore, we will 
            ' break the rectangle using a simple heuristic.  If this 
            ' message is going to be too long (ie, it will require a significant 
            ' vertical space,) create a different rectangle and have DrawText 
            ' resize that for us. 
            If (_messageRectangle.Size.Width + marginalRightOfIcon) > _
               SystemInformation.WorkingArea.Size.Width * 3 / 5 Then

                ' Since we will be wrapping the text, we want the standard
                ' formatting. 
                _messageStringFormat = New StringFormat()
                If RightToLeft = RightToLeft.Yes Then
                    _messageStringFormat.FormatFlags = _
                        _messageStringFormat.FormatFlags Or _
                        StringFormatFlags.DirectionRightToLeft
                End If

                ' Calculate a better rectangle. 
                sz = measureGraphic.MeasureString(_messageText, Font, _
                    CType( _
                    SystemInformation.WorkingArea.Size.Width * 3 / 5, _
                    Integer) - marginalRightOfIcon, _
                   _messageStringFormat)
                ' The width is now at most the limit and the height covers every wrapped line.
                ' Buttons and window size are derived from this rectangle.
                _messageRectangle.Size = New Size( _
                    CType(Math.Ceiling(sz.Width), Integer), _
                    CType(Math.Ceiling(sz.Height), Integer))
            End If

            ' Clean up the last of our resources. 
            measureGraphic.Dispose()
        End Sub



        ''' <summary>
        ''' Labels are separated by "|", one button per label in order. An empty string still yields
        ''' one button with an empty label. Button_Click dispatches on these exact label texts.
        ''' </summary>
        Private Sub CreateButtons(ByVal buttons As String)

            Dim measureString As SizeF
            Dim measureGraphic As Graphics

            ' Create a series of buttons.  First try to compute how big 
            ' this message is going to be. 
            Dim buttonStringArray As String() = buttons.Split("|".ToCharArray())

            ' Find out how long the dialog needs to be. 
            Dim neededWidth As Integer = 0
            ' The upper bound gives one slot per label, e.g. "Save Details|Close" gives indices 0
            ' and 1.
            _buttonArray = New Button(buttonStringArray.GetUpperBound(0)) {}

            ' Setup some basic information about how the string will draw.  We want
            ' to clear the client area by default. 
            Dim buttonStringFormat As New StringFormat(StringFormatFlags.NoWrap)
            If RightToLeft = RightToLeft.Yes Then
                buttonStringFormat.FormatFlags = _
                    buttonStringFormat.FormatFlags Or _
                    StringFormatFlags.DirectionRightToLeft
            End If

            ' Create the measuring graphic. 
            measureGraphic = CreateGraphics()

            For buttonIndex = 0 To buttonStringArray.GetUpperBound(0)

                ' Create the button first. 
                Dim pb As New Button
                _buttonArray(buttonIndex) = pb
                pb.Text = buttonStringArray(buttonIndex)

                ' Provisional tab order. SetDefaultButton reassigns TabIndex afterwards.
                pb.TabIndex = buttonIndex
                pb.Tag = buttonIndex

                ' Some name on the button.  This could work for automation testers
                ' under some names. 
                pb.Name = "Button" + buttonIndex.ToString()

                ' We need to find out how big this is going to be. 
                measureString = measureGraphic.MeasureString( _
                    buttonStringArray(buttonIndex), Font, New PointF(0, 0), buttonStringFormat)
                Dim buttonSize As Size = Size.Ceiling(measureString)

                ' Make the button a little bigger to fit the text. 
                buttonSize.Width += SystemInformation.Border3DSize.Width * 2 + 4
                ' Padding for the 3D border around the measured text. The Math.Max below keeps
                ' each button at least 80 x 24.
                buttonSize.Height += SystemInformation.Border3DSize.Height * 2 + 2

                ' Make it a reasonable size. 
                pb.Size = New Size( _
                      Math.Max(_DEFAULT_BUTTON_WIDTH, buttonSize.Width), _
                      Math.Max(_DEFAULT_BUTTON_HEIGHT, buttonSize.Height))

                ' Keep track of our space as we calculate this. 
                neededWidth += pb.Size.Width + _BUTTON_MARGINAL

                ' Handle if a user clicks on this button. 
                AddHandler pb.Click, AddressOf Button_Click
            Next

            ' We had one more margin than we needed.  Fix that little error. 
            neededWidth -= _BUTTON_MARGINAL

            ' Clean up our graphics. 
            measureGraphic.Dispose()

            ' Start drawing at the correct margin. 
            Dim nextLocation As New Point( _
              _MARGINAL, _
              Math.Max(_iconPictureBox.Location.Y + _iconPictureBox.Height, _
                        _messageRectangle.Bottom) + _MARGINAL_ABOVE_BUTTONS)

            ' If we have no image, drop the margin. 
            If _iconPictureBox.Image Is Nothing Then
                ' Without an icon, only the text bottom counts.
                nextLocation.Y = _messageRectangle.Bottom + _MARGINAL_ABOVE_BUTTONS
            End If

            ' The message is assumed to be taking up the most space.  If we are 
            ' here, we need space.  Make this assumption so when we go to draw
            ' to the right it will be pretty. 
            If neededWidth < _messageRectangle.Right - _MARGINAL Then
                nextLocation.X += (_messageRectangle.Right - _MARGINAL) _
                              \ 2 - neededWidth \ 2
            End If

            ' OK.  Hopefully we have created the buttons and nicely sized them.  
            ' Simply space them out and parent them. 
            For Each pb As Button In _buttonArray
                ' Buttons are laid out left to right in label order, all on the same row.
                pb.Location = nextLocation
                nextLocation.X += _BUTTON_MARGINAL + pb.Size.Width
            Next

            ' Add the controls. 
            Controls.AddRange(_buttonArray)
        End Sub

        ''' <summary> 
        ''' Configures this dialog. 
        ''' </summary>
        Private Sub Initialize(ByVal source As Exception, ByVal message As ExceptionMessage, ByVal detailedMessage As ExceptionMessage)
            ' Without a caption, the configured default for the dialog caption key is used, with
            ' the product name passed as the default value.
            If message.Caption IsNot Nothing Then
                Text = message.Caption
            Else
                Text = ConfigurationManager.Instance.GetDefaultSetting(_MESSAGE_CAPTION, Application.ProductName)
            End If

            Me._detailedMessage = detailedMessage

            ' Order matters. CalculateTextLayout reads the icon's Image, Location and Width that
            ' SetupIcon sets. CreateButtons then places the row under the final text rectangle.
            SetupIcon(source)

            CalculateTextLayout(message)

            ' If the icon is larger than the height of the text, move 
            ' the text down to optimal location. 
            If _iconPictureBox.Image IsNot Nothing Then
                ' Vertically centres the smaller of icon and text against the other. Example: icon
                ' 32 high and text 13 high move the text down by 16 - 6 = 10.
                If _iconPictureBox.Height > _messageRectangle.Height Then
                    _messageRectangle.Offset(0, _iconPictureBox.Height \ 2 - _
                           _messageRectangle.Height \ 2)
                Else
                    _iconPictureBox.Top += _messageRectangle.Height \ 2 - _
                           _iconPictureBox.Height \ 2
                End If
            End If

            ' Every value handled here must create buttons, because the lines below index
            ' _buttonArray(0). The index given to SetDefaultButton is always the Close button. In
            ' the detail modes the toggle is index 0, which Button_Click renames.
            Select Case ExceptionManager.Instance.ShowDetailedMessage
                Case ShowDetailedMessage.no
                    CreateButtons("Save Details|Close")
                    SetDefaultButton(1)
                Case ShowDetailedMessage.yes
                    CreateButtons("Show Details|Save Details|Close")
                    SetDefaultButton(2)
                Case ShowDetailedMessage.always
                    CreateButtons("Hide Details|Save Details|Close")
                    SetDefaultButton(2)
            End Select

            ' We have enough space to create the buttons. 
            Dim windowSize As New Size(_messageRectangle.Right + _MARGINAL, _
                _buttonArray(0).Top + _buttonArray(0).Height + _MARGINAL)

            ' Last check - make sure the buttons will fit in this 
            ' window. 
            Dim lastButton As Button = _buttonArray(_buttonArray.GetUpperBound(0))
            windowSize.Width = Math.Max(windowSize.Width, lastButton.Left + _
                       lastButton.Width + _MARGINAL)
            ' _formSize is kept so HideDetails can restore this exact size.
            ClientSize = windowSize
            Me._formSize = windowSize

            ' Must run after ClientSize is set, because the text box takes its width from it. The
            ' box sits below the button row, outside the client area, until ShowDetails enlarges
            ' the form.
            SetupDetails(detailedMessage)

            If ExceptionManager.Instance.ShowDetailedMessage = ShowDetailedMessage.always Then
                'Show the details right away
                ShowDetails()
            End If
        End Sub

        Private Sub ShowDetails()
            ' Adds 300 to the outer height, enough for the 290 px text box plus the 10 px gap
            ' above it. The button labels alternate, so this runs once per show.
            Me.Height += 300
        End Sub

        Private Sub HideDetails()
            ' Restores the saved client size instead of subtracting 300, so repeated toggles do
            ' not drift.
            Me.ClientSize = Me._formSize
        End Sub

        Private Sub SaveDetails()
            Try
                Dim saveDialog As New SaveFileDialog

                ' Configure before display
                With saveDialog
                    .AddExtension = True
                    .CheckPathExists = True
                    .DefaultExt = "txt"
                    ' hh is the 12-hour clock with no AM/PM marker. Saves at the same clock time
                    ' in the morning and afternoon propose the same name, and OverwritePrompt then
                    ' asks before replacing.
                    .FileName = "Exception " + Now.ToString("dd-MMM-yyyy hhmmss") + ".txt"
                    .Filter = "Text file (*.txt)|*.txt"
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    .OverwritePrompt = True
                    .Title = "Save exception"

                    ' Display dialog
                    If (CloseableCommonDialog.ShowCommonDialog(Me, saveDialog) <> DialogResult.OK) Then
                        Exit Sub
                    End If
                    ' Open stream
                    Dim sw As StreamWriter
                    ' Only the detailed message text is written. Any failure inside this Try is
                    ' caught and reported to the user in a message box.
                    sw = File.CreateText(.FileName)

                    ' Write and close
                    sw.Write(Me._detailedMessage.Message)
                    sw.Close()
                End With
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(Me, ex.Message, Me.Text, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Private Sub SetupDetails(ByVal detailedMessage As ExceptionMessage)
            Dim detailsTextBox As New TextBox()
            detailsTextBox.ReadOnly = True
            detailsTextBox.ScrollBars = ScrollBars.Both
            detailsTextBox.Multiline = True

            detailsTextBox.Left = 5
            ' Placed one margin below the button row, initially outside the visible client area.
            detailsTextBox.Top = _buttonArray(0).Top + _buttonArray(0).Height + _MARGINAL
            ' Left 5 plus width minus 10 leaves a 5 px gap on each side.
            detailsTextBox.Width = Me.ClientSize.Width - _MARGINAL
            detailsTextBox.Height = 290

            detailsTextBox.Text = detailedMessage.Message

            Me.Controls.Add(detailsTextBox)
        End Sub


        ''' <summary> 
        ''' Where all the work is handled.  This routine shows the modal 
        ''' dialog.  It also enters the message loop. 
        ''' </summary>
        ''' <param name="owner">The parent form this is displayed over.</param> 
        ''' <param name="exception">The Solrato/Standard exception.</param> 
        ''' <param name="message">The message that will be displayed.</param> 
        ''' <returns>Always DialogResult.OK.</returns> 
        Protected Function ShowMessageBox(ByVal owner As Form, _
              ByVal exception As Exception, ByVal message As ExceptionMessage, _
              ByVal detailedMessage As ExceptionMessage) As DialogResult
            Dim caption As String
            Dim strBuffer As New System.Text.StringBuilder

            Try

                ' All of the initialization occurs here. 
                Initialize(exception, message, detailedMessage)

                ' Display the modal window.  If we have a parent form, make it 
                ' modal to that form.  (This is to be desired as we don't want 
                ' the user moving the window around if possible.) 
                If owner IsNot Nothing Then
                    ' Blocks until Button_Click sets DialogResult and closes the form.
                    ShowDialog(owner)
                Else
                    ShowDialog()
                End If

            Catch ex As Exception

                ' Something is very very wrong.  Display some message to determine
                ' what is going on. 
                If Me.Text IsNot Nothing Then
                    ' Fallback report used when building or showing the dialog throws. It is
                    ' logged, then shown in a plain MessageBox.
                    caption = Me.Text
                Else
                    caption = System.Windows.Forms.Application.ProductName
                End If

                ' Indicate that the exception management has failed to display an exception
                ExceptionManager.Instance.LogException(ex)

                strBuffer.Append("An '" & ex.GetType().FullName & " exception :" & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf)
                strBuffer.Append(" has ocurred during the exception management of exception: " & vbCrLf)
                strBuffer.Append("------------------------------------------------------------------------------------" & vbCrLf)
                strBuffer.Append(detailedMessage.Message)
                strBuffer.Append(vbCrLf)
                strBuffer.Append(exception.StackTrace)

                System.Windows.Forms.MessageBox.Show(owner, strBuffer.ToString(), caption, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return DialogResult.OK
            End Try

            ' The result is OK whichever button the user pressed.
            Return DialogResult.OK
        End Function

        ''' <summary> 
        ''' Where all the work is handled.  This routine shows the modeless exceptiondialogbox 
        ''' </summary>
        ''' <param name="owner">The parent form this is displayed over.</param> 
        ''' <param name="exception">The Solrato/Standard exception.</param> 
        ''' <param name="message">The message that will be displayed.</param> 
        Protected Sub ShowNonModalMessageBox(ByVal owner As Form, _
              ByVal exception As Exception, ByVal message As ExceptionMessage, _
              ByVal detailedMessage As ExceptionMessage)
            Dim caption As String
            Dim strBuffer As New System.Text.StringBuilder

            Try
                ' All of the initialization occurs here. 
                Initialize(exception, message, detailedMessage)

                '' Display the modeless window.  If we have a parent form, display it 
                '' over that form.  
                If owner IsNot Nothing Then
                    ' Show returns at once, so this method ends while the dialog is still open.
                    Show(owner)
                Else
                    Show()
                End If

            Catch ex As Exception

                ' Something is very very wrong.  Display some message to determine
                ' what is going on. 
                If Me.Text IsNot Nothing Then
                    caption = Me.Text
                Else
                    caption = System.Windows.Forms.Application.ProductName
                End If

                ' Indicate that the exception management has failed to display an exception
                ExceptionManager.Instance.LogException(ex)

                strBuffer.Append("An '" & ex.GetType().FullName & " exception :" & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf)
                strBuffer.Append(" has ocurred during the exception management of exception: " & vbCrLf)
                strBuffer.Append("------------------------------------------------------------------------------------" & vbCrLf)
                strBuffer.Append(detailedMessage.Message)
                strBuffer.Append(vbCrLf)
                strBuffer.Append(exception.StackTrace)

                System.Windows.Forms.MessageBox.Show(owner, strBuffer.ToString(), caption, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End Try

        End Sub

        Private Sub SetDefaultButton(ByVal defaultButtonIndex As Integer)
            ' Tab order starts at the default button and wraps forward. Example: three buttons
            ' with default 2 give TabIndex 0, 1, 2 to buttons 2, 0, 1. Enter triggers the default
            ' button, which is Close.
            For buttonCount = 0 To _buttonArray.GetUpperBound(0)
                ' Only take the modulus of this entry.  We assume that the 
                ' button array is a series of buttons.  We want the
                ' default button set to 0.  Take the default button and count 
                ' BACKWARDS while buttonCount is less than the number of buttons. 
                _buttonArray((defaultButtonIndex + buttonCount) Mod (_buttonArray.Length)).TabIndex = _
                    buttonCount
            Next

            ' We do not want to see a selected state. 
            Me.AcceptButton = _buttonArray(defaultButtonIndex)
        End Sub
#End Region

#Region " Event Handlers "
        ''' <summary> 
        ''' This handles the painting of the individual bands and the final 
        ''' text that is painted. 
        ''' </summary>
        ''' <param name="e">The painting event arguments.</param> 
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Draw the text is the correct area.  Some of this code came from 
            ' OnPaintBackground 
            e.Graphics.DrawString(_messageText, Font, SystemBrushes.ControlText, _
                              _messageRectangle, _messageStringFormat)
        End Sub

        ''' <summary> 
        ''' This handles the condition when a user actually clicks on a button 
        ''' in this dialog. 
        ''' </summary>
        ''' <param name="sender">The button that received this event.</param> 
        ''' <param name="e">The arguments for this click event.</param> 
        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Dispatch is by label text, so labels here must match those passed to CreateButtons.
            ' The toggle is assumed to be button 0.
            Dim pb As Button = CType(sender, Button)
            If pb.Text.Equals("Show Details") Then
                ShowDetails()
                Me._buttonArray(0).Text = "Hide Details"
            ElseIf pb.Text.Equals("Hide Details") Then
                HideDetails()
                Me._buttonArray(0).Text = "Show Details"
            ElseIf pb.Text.Equals("Save Details") Then
                SaveDetails()
            Else
                ' Every other label, including Close, closes the dialog with OK.
                Me.DialogResult = DialogResult.OK
                Close()
            End If
        End Sub

#End Region

#End Region

    End Class

End Namespace
