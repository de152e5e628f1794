' Stand-in for the wrapper of the MessageBoxEx library (a message box with buttons of one's own),
' which no registry here serves: a small message box of its own.

Namespace UtilityClasses.MessageBoxExLib

    ''' <summary>
    ''' Message box with custom buttons. Buttons added with AddButton are shown, in the order added,
    ''' by the next Show in place of the standard buttons, and then dropped.
    ''' </summary>
    Public Class MessageBoxExWrapper

        Private Class CustomButton
            Public Text As String
            Public Result As DialogResult
            Public IsCancel As Boolean
        End Class

        Private Shared ReadOnly _buttons As New List(Of CustomButton)

        ''' <summary>
        ''' Adds a button for the next Show. The cancel button answers the Esc key and has the
        ''' focus.
        ''' </summary>
        Public Shared Sub AddButton(ByVal text As String, ByVal result As DialogResult, ByVal isCancel As Boolean)
            Dim button As New CustomButton()
            button.Text = text
            button.Result = result
            button.IsCancel = isCancel
            _buttons.Add(button)
        End Sub

        ''' <summary>
        ''' Shows the message with the added buttons, or with the standard buttons when none were
        ''' added, and returns the result of the button clicked.
        ''' </summary>
        Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            If _buttons.Count = 0 Then
                Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
            End If

            Using dialog As New Form()
                dialog.Text = caption
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.MinimizeBox = False
                dialog.MaximizeBox = False
                dialog.ShowInTaskbar = False
                dialog.AutoSize = True
                dialog.AutoSizeMode = AutoSizeMode.GrowAndShrink

                Dim layout As New TableLayoutPanel()
                layout.AutoSize = True
                layout.ColumnCount = 2
                layout.Padding = New Padding(10)

                Dim picture As New PictureBox()
                picture.Size = New Size(32, 32)
                picture.Image = GetIconImage(icon)
                layout.Controls.Add(picture, 0, 0)

                Dim message As New Label()
                message.Text = text
                message.AutoSize = True
                message.MaximumSize = New Size(420, 0)
                layout.Controls.Add(message, 1, 0)

                Dim buttonRow As New FlowLayoutPanel()
                buttonRow.AutoSize = True
                buttonRow.WrapContents = False
                Dim focused As Button = Nothing
                For Each custom As CustomButton In _buttons
                    Dim button As New Button()
                    button.Text = custom.Text
                    button.DialogResult = custom.Result
                    button.AutoSize = True
                    buttonRow.Controls.Add(button)
                    If custom.IsCancel Then
                        dialog.CancelButton = button
                        focused = button
                    End If
                Next
                _buttons.Clear()
                layout.Controls.Add(buttonRow, 1, 1)

                dialog.Controls.Add(layout)
                If focused IsNot Nothing Then dialog.ActiveControl = focused
                Return dialog.ShowDialog(owner)
            End Using
        End Function

        Private Shared Function GetIconImage(ByVal icon As MessageBoxIcon) As Image
            Select Case icon
                Case MessageBoxIcon.Error
                    Return SystemIcons.Error.ToBitmap()
                Case MessageBoxIcon.Warning
                    Return SystemIcons.Warning.ToBitmap()
                Case MessageBoxIcon.Question
                    Return SystemIcons.Question.ToBitmap()
                Case MessageBoxIcon.Information
                    Return SystemIcons.Information.ToBitmap()
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
