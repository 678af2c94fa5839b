<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PageScraperForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents means any handler with a Handles clause for a control is
    ''' attached and detached automatically whenever that field is assigned. These fields stay
    ''' Nothing until InitializeComponent runs in the constructor.
    ''' </summary>
    Friend WithEvents MainBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents CategoryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveTitlesButton As System.Windows.Forms.Button
    Friend WithEvents LoadProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents CrawlButton As System.Windows.Forms.Button
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents PageCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents DeleteComparisonListCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SecondTabPage As System.Windows.Forms.TabPage
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents DelayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BatchProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents ClickPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SubmitButton As System.Windows.Forms.Button
    ''' <summary>
    ''' Form already exposes a CancelButton property. Shadows hides it inside this class, so
    ''' Me.CancelButton here means this Button field rather than the form's IButtonControl.
    ''' Assigning the field therefore does not make Esc press this button.
    ''' </summary>
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents SupportLink As System.Windows.Forms.LinkLabel
    Friend WithEvents HomeLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AboutLink As System.Windows.Forms.LinkLabel
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents BannerPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents StatusMessageLabel As System.Windows.Forms.Label
    Friend WithEvents TaskProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SkipButton As System.Windows.Forms.Button
    Friend WithEvents ContactLink As System.Windows.Forms.LinkLabel
    Friend WithEvents LoadingPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ErrorPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents DurationLabel As System.Windows.Forms.Label
    Friend WithEvents DocsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents AuthorLabel As System.Windows.Forms.Label
    Friend WithEvents _pathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _browseButton As System.Windows.Forms.Button
    Friend WithEvents _proxyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _portTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _historyListBox As System.Windows.Forms.ListBox
    Friend WithEvents _pageCountLabel As System.Windows.Forms.Label
    Friend WithEvents _offsetLabel As System.Windows.Forms.Label
    Friend WithEvents _urlLabel As System.Windows.Forms.Label
    Friend WithEvents _clearButton As System.Windows.Forms.Button
    Friend WithEvents _userTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _anchorIdLabel As System.Windows.Forms.Label
    Friend WithEvents _categoryLabel As System.Windows.Forms.Label
    Friend WithEvents _forumLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _autoSaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _statusPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _pauseButton As System.Windows.Forms.Button
    Friend WithEvents _resumeButton As System.Windows.Forms.Button
    Friend WithEvents _label18 As System.Windows.Forms.Label
    Friend WithEvents _textBox9 As System.Windows.Forms.TextBox
    Friend WithEvents _label19 As System.Windows.Forms.Label
    Friend WithEvents _textBox10 As System.Windows.Forms.TextBox
    Friend WithEvents _label20 As System.Windows.Forms.Label
    Friend WithEvents _textBox11 As System.Windows.Forms.TextBox
    Friend WithEvents _logRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents _verboseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _pollTimer As System.Windows.Forms.Timer
    Friend WithEvents _pictureBox49 As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox50 As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox51 As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox52 As System.Windows.Forms.PictureBox
    Friend WithEvents _thirdBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents _fourthBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents _actionButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _fadeInTimer As System.Windows.Forms.Timer
    Friend WithEvents _fadeOutTimer As System.Windows.Forms.Timer
    Friend WithEvents CrawlTimer As System.Windows.Forms.Timer
    Friend WithEvents OffsetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AnchorIdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ScriptBrowser As System.Windows.Forms.WebBrowser

    ''' <summary>
    ''' A Short that starts at 0, shared by whatever code in the class reads or changes it.
    ''' </summary>
    Private _state As Short = 0
    ''' <summary>
    ''' At class level, Dim declares a Private field, so this behaves the same as the Private fields
    ''' around it.
    ''' </summary>
    Dim _highlightColor As Color = Color.Black

    ''' <summary>
    ''' Starts at 0. Short only holds values up to 32767, and Visual Basic's default overflow
    ''' checking throws an OverflowException if it is incremented past that.
    ''' </summary>
    Dim _counter As Short
    Private _cursorPictureBox As PictureBox

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.MainBrowser = New System.Windows.Forms.WebBrowser()
        Me.ScriptBrowser = New System.Windows.Forms.WebBrowser()
        Me._categoryLabel = New System.Windows.Forms.Label()
        Me.CategoryTextBox = New System.Windows.Forms.TextBox()
        Me._urlLabel = New System.Windows.Forms.Label()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me._pageCountLabel = New System.Windows.Forms.Label()
        Me.PageCountTextBox = New System.Windows.Forms.TextBox()
        Me._offsetLabel = New System.Windows.Forms.Label()
        Me.OffsetTextBox = New System.Windows.Forms.TextBox()
        Me._anchorIdLabel = New System.Windows.Forms.Label()
        Me.AnchorIdTextBox = New System.Windows.Forms.TextBox()
        Me.DeleteComparisonListCheckBox = New System.Windows.Forms.CheckBox()
        Me.CrawlButton = New System.Windows.Forms.Button()
        Me.SaveTitlesButton = New System.Windows.Forms.Button()
        Me.TaskProgressBar = New System.Windows.Forms.ProgressBar()
        Me.StatusMessageLabel = New System.Windows.Forms.Label()
        Me.HomeLink = New System.Windows.Forms.LinkLabel()
        Me.LoadingPictureBox = New System.Windows.Forms.PictureBox()
        Me.ErrorPictureBox = New System.Windows.Forms.PictureBox()
        Me.CrawlTimer = New System.Windows.Forms.Timer(Me._components)
        Me.SuspendLayout()
        '
        'MainBrowser
        '
        Me.MainBrowser.Location = New System.Drawing.Point(12, 160)
        Me.MainBrowser.Name = "MainBrowser"
        Me.MainBrowser.Size = New System.Drawing.Size(560, 400)
        '
        'ScriptBrowser
        '
        Me.ScriptBrowser.Location = New System.Drawing.Point(584, 160)
        Me.ScriptBrowser.Name = "ScriptBrowser"
        Me.ScriptBrowser.Size = New System.Drawing.Size(200, 400)
        '
        '_categoryLabel
        '
        Me._categoryLabel.Location = New System.Drawing.Point(12, 15)
        Me._categoryLabel.Name = "_categoryLabel"
        Me._categoryLabel.Size = New System.Drawing.Size(90, 20)
        Me._categoryLabel.Text = "Kategorie"
        '
        'CategoryTextBox
        '
        Me.CategoryTextBox.Location = New System.Drawing.Point(110, 12)
        Me.CategoryTextBox.Name = "CategoryTextBox"
        Me.CategoryTextBox.Size = New System.Drawing.Size(200, 20)
        '
        '_urlLabel
        '
        Me._urlLabel.Location = New System.Drawing.Point(12, 41)
        Me._urlLabel.Name = "_urlLabel"
        Me._urlLabel.Size = New System.Drawing.Size(90, 20)
        Me._urlLabel.Text = "Adressen"
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Location = New System.Drawing.Point(110, 38)
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.Size = New System.Drawing.Size(462, 20)
        '
        '_pageCountLabel
        '
        Me._pageCountLabel.Location = New System.Drawing.Point(12, 67)
        Me._pageCountLabel.Name = "_pageCountLabel"
        Me._pageCountLabel.Size = New System.Drawing.Size(90, 20)
        Me._pageCountLabel.Text = "Anzahl"
        '
        'PageCountTextBox
        '
        Me.PageCountTextBox.Location = New System.Drawing.Point(110, 64)
        Me.PageCountTextBox.Name = "PageCountTextBox"
        Me.PageCountTextBox.Size = New System.Drawing.Size(60, 20)
        '
        '_offsetLabel
        '
        Me._offsetLabel.Location = New System.Drawing.Point(190, 67)
        Me._offsetLabel.Name = "_offsetLabel"
        Me._offsetLabel.Size = New System.Drawing.Size(60, 20)
        Me._offsetLabel.Text = "Offset"
        '
        'OffsetTextBox
        '
        Me.OffsetTextBox.Location = New System.Drawing.Point(250, 64)
        Me.OffsetTextBox.Name = "OffsetTextBox"
        Me.OffsetTextBox.Size = New System.Drawing.Size(60, 20)
        '
        '_anchorIdLabel
        '
        Me._anchorIdLabel.Location = New System.Drawing.Point(330, 67)
        Me._anchorIdLabel.Name = "_anchorIdLabel"
        Me._anchorIdLabel.Size = New System.Drawing.Size(60, 20)
        Me._anchorIdLabel.Text = "Anker-ID"
        '
        'AnchorIdTextBox
        '
        Me.AnchorIdTextBox.Location = New System.Drawing.Point(390, 64)
        Me.AnchorIdTextBox.Name = "AnchorIdTextBox"
        Me.AnchorIdTextBox.Size = New System.Drawing.Size(182, 20)
        '
        'DeleteComparisonListCheckBox
        '
        Me.DeleteComparisonListCheckBox.Location = New System.Drawing.Point(330, 12)
        Me.DeleteComparisonListCheckBox.Name = "DeleteComparisonListCheckBox"
        Me.DeleteComparisonListCheckBox.Size = New System.Drawing.Size(242, 20)
        Me.DeleteComparisonListCheckBox.Text = "Vergleichsliste löschen"
        '
        'CrawlButton
        '
        Me.CrawlButton.Location = New System.Drawing.Point(12, 94)
        Me.CrawlButton.Name = "CrawlButton"
        Me.CrawlButton.Size = New System.Drawing.Size(140, 25)
        Me.CrawlButton.Text = "Seiten abrufen"
        '
        'SaveTitlesButton
        '
        Me.SaveTitlesButton.Location = New System.Drawing.Point(160, 94)
        Me.SaveTitlesButton.Name = "SaveTitlesButton"
        Me.SaveTitlesButton.Size = New System.Drawing.Size(140, 25)
        Me.SaveTitlesButton.Text = "Titel speichern"
        '
        'TaskProgressBar
        '
        Me.TaskProgressBar.Location = New System.Drawing.Point(12, 128)
        Me.TaskProgressBar.Name = "TaskProgressBar"
        Me.TaskProgressBar.Size = New System.Drawing.Size(460, 20)
        '
        'StatusMessageLabel
        '
        Me.StatusMessageLabel.Location = New System.Drawing.Point(480, 131)
        Me.StatusMessageLabel.Name = "StatusMessageLabel"
        Me.StatusMessageLabel.Size = New System.Drawing.Size(92, 20)
        '
        'HomeLink
        '
        Me.HomeLink.Location = New System.Drawing.Point(320, 99)
        Me.HomeLink.Name = "HomeLink"
        Me.HomeLink.Size = New System.Drawing.Size(100, 20)
        Me.HomeLink.Text = "Startseite"
        '
        'LoadingPictureBox
        '
        Me.LoadingPictureBox.Location = New System.Drawing.Point(584, 12)
        Me.LoadingPictureBox.Name = "LoadingPictureBox"
        Me.LoadingPictureBox.Size = New System.Drawing.Size(64, 64)
        '
        'ErrorPictureBox
        '
        Me.ErrorPictureBox.Location = New System.Drawing.Point(656, 12)
        Me.ErrorPictureBox.Name = "ErrorPictureBox"
        Me.ErrorPictureBox.Size = New System.Drawing.Size(64, 64)
        '
        'PageScraperForm
        '
        Me.ClientSize = New System.Drawing.Size(796, 572)
        Me.Controls.Add(Me.MainBrowser)
        Me.Controls.Add(Me.ScriptBrowser)
        Me.Controls.Add(Me._categoryLabel)
        Me.Controls.Add(Me.CategoryTextBox)
        Me.Controls.Add(Me._urlLabel)
        Me.Controls.Add(Me.UrlTextBox)
        Me.Controls.Add(Me._pageCountLabel)
        Me.Controls.Add(Me.PageCountTextBox)
        Me.Controls.Add(Me._offsetLabel)
        Me.Controls.Add(Me.OffsetTextBox)
        Me.Controls.Add(Me._anchorIdLabel)
        Me.Controls.Add(Me.AnchorIdTextBox)
        Me.Controls.Add(Me.DeleteComparisonListCheckBox)
        Me.Controls.Add(Me.CrawlButton)
        Me.Controls.Add(Me.SaveTitlesButton)
        Me.Controls.Add(Me.TaskProgressBar)
        Me.Controls.Add(Me.StatusMessageLabel)
        Me.Controls.Add(Me.HomeLink)
        Me.Controls.Add(Me.LoadingPictureBox)
        Me.Controls.Add(Me.ErrorPictureBox)
        Me.Name = "PageScraperForm"
        Me.Text = "PageScraperForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Controls must not be touched before InitializeComponent returns. Until then every WithEvents
    ''' field above is still Nothing.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is necessary by the designer.
        InitializeComponent()

    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form disposal still runs even if disposing the component
        ' container throws. The container is released only on the explicit Dispose path (disposing
        ' True), not from the finalizer.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' mouse_event acts at the current cursor position. With these flags and no absolute flag, dx
    ''' and dy are relative moves. Flags combine with Or: MouseLeftDown Or MouseLeftUp gives
    ''' &amp;H6, a full left click in one call.
    ''' </summary>
    Declare Sub MouseEvent Lib "user32" Alias "mouse_event" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' Each button has a separate down flag and up flag. A click that sends only the down flag
    ''' leaves that button held until a matching up is sent.
    ''' </summary>
    Public Const MouseLeftDown As Integer = &H2
    Public Const MouseLeftUp As Integer = &H4
    Public Const MouseMiddleDown As Integer = &H20
    Public Const MouseMiddleUp As Integer = &H40
    Public Const MouseRightDown As Integer = &H8
    Public Const MouseRightUp As Integer = &H10
    ''' <summary>
    ''' Control already defines a MouseMove event. Because this constant shadows that name, the
    ''' event must be reached through MyBase.MouseMove inside this class.
    ''' </summary>
    Public Shadows Const MouseMove As Integer = &H1

    Private _outputFolder As String

    ''' <summary>
    ''' PostMessageA puts the message in the target window's queue and returns at once without
    ''' waiting for it to be handled. It can therefore return before the page has reacted to a
    ''' posted keystroke.
    ''' </summary>
    Private Declare Function PostMessageA _
    Lib "user32.dll" Alias _
        "PostMessageA" (ByVal hwnd As IntPtr, _
            ByVal wMsg As Integer, ByVal wParam As IntPtr, _
                ByVal lParam As IntPtr) As Integer

    ''' <summary>
    ''' A keystroke is posted as WmKeyDown followed by WmKeyUp, with the virtual-key code in wParam.
    ''' For example, VkTab in wParam acts as a Tab press, which moves focus to the next field.
    ''' </summary>
    Private Const WmKeyDown As Integer = &H100
    Private Const WmKeyUp As Integer = &H101
    Private Const VkTab As Integer = &H9
    Private Const WmSetText As Integer = &HC

    ''' <summary>
    ''' X and Y are screen coordinates, not coordinates inside this form. A control's position has
    ''' to be converted to screen space, for example with PointToScreen, before it is passed here.
    ''' Moving the cursor first and then calling MouseEvent with the down and up flags clicks at
    ''' that point.
    ''' </summary>
    Declare Function SetCursorPos Lib "user32" (ByVal X As Int32, ByVal Y As Int32) As Int32

    ''' <summary>
    ''' Returns nonzero when the Win32 call succeeds and zero when it fails.
    ''' </summary>
    Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As Coordinates) As Int32

End Class
