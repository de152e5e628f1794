' Stand-in for the vendor's help and purchase menu library DSHelpMenu, which no registry here
' serves. Purchase reminders show their texts in a plain dialog and return the button clicked;
' no update is ever available; help, forum, support, newsletter and pricing links are shown to
' the user, not fetched.
Imports System.Globalization
Imports System.Threading

Namespace DSHelpMenu

    ''' <summary>
    ''' The button clicked in a purchase reminder. The program names each outcome in two ways;
    ''' both names of an outcome have the same value.
    ''' </summary>
    Public Enum DialogResults
        Cancel = 0
        CancelOperation = 0
        [Continue] = 1
        ContinueWithOperation = 1
        ' Buy now, then enter the serial key.
        BuyNowClick = 2
        Upgrade = 2
        ' Purchase by phone.
        BuyPhone = 3
        BuyNow = 3
    End Enum

    ''' <summary>
    ''' Texts of a purchase reminder.
    ''' </summary>
    Public Structure PurchaseReminderStrings
        Public DialogHeader As String
        Public LimitationString As String
        Public NoteString As String
        Public BuyNowDesc As String
        Public PurchaseByPhoneDesc As String
        Public EnterSerialNumberDesc As String
        Public EnterSerialNumberLinkText As String
        Public BtnContinueFreeTrial As String
    End Structure

    ''' <summary>
    ''' Colours of the reminder shown when the program closes.
    ''' </summary>
    Public Structure AppClosingPRColorInfo
        Public HeaderBackgroundColor As Color
        Public ContentAreaBackgroundColor As Color
    End Structure

    ''' <summary>
    ''' The help menu: help and web links, update check, about box and purchase reminders.
    ''' </summary>
    Public Class HelpMenu

        ' The site of the stand-in: its pages are named, never fetched.
        Private Const SiteAddress As String = "http://localhost/translator/"

        Private _culture As CultureInfo = Thread.CurrentThread.CurrentUICulture

        ''' <summary>
        ''' Shows the reminder's texts and returns the button the user clicks; closing the dialog
        ''' is Cancel.
        ''' </summary>
        Public Function ShowPurchaseReminder(ByVal strings As PurchaseReminderStrings) As DialogResults
            Dim buttons As New List(Of KeyValuePair(Of String, DialogResults))
            buttons.Add(New KeyValuePair(Of String, DialogResults)(TextOr(strings.EnterSerialNumberLinkText, "Buy now / enter serial key"), DialogResults.BuyNowClick))
            buttons.Add(New KeyValuePair(Of String, DialogResults)("Purchase by phone", DialogResults.BuyPhone))
            buttons.Add(New KeyValuePair(Of String, DialogResults)(TextOr(strings.BtnContinueFreeTrial, "Continue"), DialogResults.Continue))
            buttons.Add(New KeyValuePair(Of String, DialogResults)("Cancel", DialogResults.Cancel))

            Dim lines As New List(Of String)
            For Each line As String In New String() {strings.LimitationString, strings.NoteString, strings.BuyNowDesc, strings.PurchaseByPhoneDesc, strings.EnterSerialNumberDesc}
                If Not String.IsNullOrEmpty(line) Then lines.Add(line)
            Next
            lines.Add("Prices: " & GetPricingPageLink())

            Return ShowReminder(strings.DialogHeader, String.Join(Environment.NewLine & Environment.NewLine, lines.ToArray()), buttons, SystemColors.ControlDark, SystemColors.Control)
        End Function

        ''' <summary>
        ''' Reminds the user, as the program closes, that this copy is a trial.
        ''' </summary>
        Public Sub ShowAppClosingPurchaseReminder(ByVal colors As AppClosingPRColorInfo)
            Dim buttons As New List(Of KeyValuePair(Of String, DialogResults))
            buttons.Add(New KeyValuePair(Of String, DialogResults)("Close", DialogResults.Continue))
            ShowReminder(Application.ProductName, "You have used a trial copy of " & Application.ProductName & "." & Environment.NewLine & Environment.NewLine & "Prices: " & GetPricingPageLink(), buttons, colors.HeaderBackgroundColor, colors.ContentAreaBackgroundColor)
        End Sub

        Public Function GetPricingPageLink() As String
            Return SiteAddress & "pricing.htm"
        End Function

        Public Function IsUpdateAvailable() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Takes the current user-interface culture for the menu's dialogs.
        ''' </summary>
        Public Sub UpdateLocale()
            _culture = Thread.CurrentThread.CurrentUICulture
        End Sub

        ''' <summary>
        ''' The quick launch item of the File menu: a plain menu item.
        ''' </summary>
        Public Function GetLaunchToolStripMenuItem() As ToolStripMenuItem
            Return New ToolStripMenuItem("Quick launch")
        End Function

        Public Sub OpenOnlineResources()
            ShowLink("Online resources", SiteAddress & "resources.htm")
        End Sub

        Public Sub OpenSupportForums()
            ShowLink("Support forums", SiteAddress & "forums.htm")
        End Sub

        Public Sub OpenContactTechSupport()
            ShowLink("Technical support", SiteAddress & "support.htm")
        End Sub

        Public Sub OpenNewsLetter()
            ShowLink("Newsletter", SiteAddress & "newsletter.htm")
        End Sub

        Public Sub CheckForUpdate()
            ShowMessage(Nothing, "No update is available: " & Application.ProductName & " " & Application.ProductVersion & " is the latest version.", "Check for update")
        End Sub

        Public Sub ShowAboutDialog()
            ShowMessage(Nothing, Application.ProductName & Environment.NewLine & "Version " & Application.ProductVersion, "About " & Application.ProductName)
        End Sub

        ''' <summary>
        ''' Shows where the help of a topic is: the help folder and the topic's page.
        ''' </summary>
        Public Sub OpenHelp(ByVal folder As String, ByVal topic As String, ByVal owner As IWin32Window)
            ShowMessage(owner, "Help folder: " & folder & Environment.NewLine & "Help page: " & SiteAddress & "help/" & topic, "Help")
        End Sub

        Private Sub ShowLink(ByVal title As String, ByVal link As String)
            ShowMessage(Nothing, title & ": " & link, title)
        End Sub

        Private Sub ShowMessage(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String)
            Dim options As MessageBoxOptions = 0
            If _culture.TextInfo.IsRightToLeft Then options = MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading
            If owner Is Nothing Then
                MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, options)
            Else
                MessageBox.Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, options)
            End If
        End Sub

        Private Shared Function TextOr(ByVal text As String, ByVal defaultText As String) As String
            If String.IsNullOrEmpty(text) Then Return defaultText
            Return text
        End Function

        ''' <summary>
        ''' A plain dialog: a header, the text and a row of buttons. Returns the button clicked,
        ''' or Cancel when the dialog is closed.
        ''' </summary>
        Private Function ShowReminder(ByVal header As String, ByVal text As String, ByVal buttons As List(Of KeyValuePair(Of String, DialogResults)), ByVal headerColor As Color, ByVal contentColor As Color) As DialogResults
            Dim result As DialogResults = DialogResults.Cancel
            Using dialog As New Form()
                dialog.Text = header
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog
                dialog.StartPosition = FormStartPosition.CenterScreen
                dialog.MinimizeBox = False
                dialog.MaximizeBox = False
                dialog.ShowInTaskbar = False
                dialog.AutoSize = True
                dialog.AutoSizeMode = AutoSizeMode.GrowAndShrink
                dialog.BackColor = contentColor
                dialog.RightToLeft = If(_culture.TextInfo.IsRightToLeft, RightToLeft.Yes, RightToLeft.No)

                Dim layout As New FlowLayoutPanel()
                layout.FlowDirection = FlowDirection.TopDown
                layout.WrapContents = False
                layout.AutoSize = True
                layout.Padding = New Padding(10)

                Dim headerLabel As New Label()
                headerLabel.Text = header
                headerLabel.BackColor = headerColor
                headerLabel.Font = New Font(dialog.Font, FontStyle.Bold)
                headerLabel.AutoSize = True
                headerLabel.Padding = New Padding(6)
                layout.Controls.Add(headerLabel)

                Dim textLabel As New Label()
                textLabel.Text = text
                textLabel.AutoSize = True
                textLabel.MaximumSize = New Size(480, 0)
                textLabel.Padding = New Padding(6)
                layout.Controls.Add(textLabel)

                Dim buttonRow As New FlowLayoutPanel()
                buttonRow.AutoSize = True
                buttonRow.WrapContents = False
                For Each choice As KeyValuePair(Of String, DialogResults) In buttons
                    Dim button As New Button()
                    button.Text = choice.Key
                    button.AutoSize = True
                    button.Tag = choice.Value
                    AddHandler button.Click, Sub(sender As Object, e As EventArgs)
                                                 result = CType(CType(sender, Button).Tag, DialogResults)
                                                 dialog.Close()
                                             End Sub
                    buttonRow.Controls.Add(button)
                Next
                layout.Controls.Add(buttonRow)

                dialog.Controls.Add(layout)
                dialog.ShowDialog()
            End Using
            Return result
        End Function

    End Class

End Namespace
