Namespace CustomControls
''' <summary>
''' Combo box that never passes WM_MOUSEWHEEL on, so scrolling over it leaves the selection
''' unchanged.
''' </summary>
Class WheellessComboBox
    Inherits ComboBox
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_MOUSEWHEEL As Int32 = &H20A
        If m.Msg <> WM_MOUSEWHEEL Then
            MyBase.WndProc(m)
        End If
    End Sub

End Class
End Namespace

Namespace UtilityClasses
''' <summary>
''' Number box limited to three characters, for example 0 to 999, in a 40 by 20 box.
''' </summary>
Public Class NumericTextBox
    ''' <summary>
    ''' The last text that held digits only or nothing, saved on each change and at a right-click,
    ''' restored when the text takes anything else. It starts empty.
    ''' </summary>
    Private sLastValidText As String = ""
    Public Sub New()
        InitializeComponent()
        Me.MaxLength = 3
        Dim tbrSize As New Size(40, 20)
        Me.Size = tbrSize
    End Sub

    Private Sub NumericTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '----------------------------------------------------------------
        'Purpose:   Validate key strokes.  
        '
        'Inputs:    
        '
        'Outputs:   
        '
        'Modified:  2006-04-12
        '
        'Comments:  Only number keys are accepted
        '----------------------------------------------------------------
        ttipForPort.RemoveAll()
        ' If Not the number follow go here
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            ' if it is not number from the numeric pad go here
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                ' Non-digit keys are blocked unless they are editing, navigation or modifier keys,
                ' or one of the listed shortcuts. Ctrl+V goes on to the clipboard check below.
                If e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Left AndAlso e.KeyCode <> Keys.Right _
                AndAlso e.KeyCode <> Keys.Delete AndAlso e.KeyCode <> Keys.Home AndAlso e.KeyCode <> Keys.End _
                AndAlso e.KeyCode <> Keys.Insert AndAlso e.KeyCode <> Keys.NumLock AndAlso e.KeyCode <> Keys.ControlKey _
                AndAlso e.KeyCode <> Keys.ShiftKey AndAlso e.KeyCode <> Keys.Menu AndAlso e.KeyCode <> Keys.Escape _
                AndAlso e.KeyCode <> Keys.Enter _
                AndAlso Not (e.KeyCode = Keys.C And e.Modifiers = Keys.Control) _
                AndAlso Not (e.KeyCode = Keys.V And e.Modifiers = Keys.Control) _
                AndAlso Not (e.KeyCode = Keys.X And e.Modifiers = Keys.Control) _
                AndAlso Not (e.KeyCode = Keys.Right And e.Modifiers = Keys.Control) _
                AndAlso Not (e.KeyCode = Keys.Left And e.Modifiers = Keys.Control) _
                AndAlso Not (e.KeyCode = Keys.Right And e.Modifiers = Keys.Shift) _
                AndAlso Not (e.KeyCode = Keys.Left And e.Modifiers = Keys.Shift) _
                AndAlso Not (e.KeyCode = Keys.End And e.Modifiers = Keys.Shift) _
                AndAlso Not (e.KeyCode = Keys.Home And e.Modifiers = Keys.Shift) _
                AndAlso Not (e.KeyCode = Keys.F4 And e.Modifiers = Keys.Alt) Then

                    ' Balloon appears above the box and stays for 5000 ms.
                    ttipForPort.Show(My.Resources.strWrongKey, Me, 3, -70, 5000)
                    e.SuppressKeyPress = True
                ElseIf (e.KeyCode = Keys.V AndAlso e.Modifiers = Keys.Control) Then
                    ' IsNumeric also accepts signs and decimal points, so such pastes get through
                    ' here and are checked again, for digits only, in NumericTextBox_TextChanged.
                    If Not IsNumeric(RetrieveClipboardText()) Then
                        ttipForPort.Show(My.Resources.strClipBoardWarning, Me, 3, -70, 5000)
                        e.SuppressKeyPress = True
                    End If
                End If
            End If
        End If
 
    End Sub
    Private Sub NumericTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        '----------------------------------------------------------------
        'Purpose:   Hide the tool tip.
        '
        'Inputs:    
        '
        'Outputs:   
        '
        'Modified: 2006-04-12
        '----------------------------------------------------------------
        ttipForPort.RemoveAll()

    End Sub


    ''' <summary>
    ''' A right-click opens the context menu. Its paste bypasses KeyDown, so the current text is
    ''' saved for NumericTextBox_TextChanged to restore.
    ''' </summary>
    Private Sub NumericTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
            sLastValidText = Me.Text
        End If
    End Sub
    Private Sub NumericTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Empty text is allowed, so clearing the box is never reverted.
        If String.Compare(Me.Text, "", False, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
            If Me.Text Like "*[!0-9]*" Then
                ttipForPort.RemoveAll()
                ttipForPort.Show(My.Resources.strWrongKey, Me, 3, -70, 5000)
                ' Setting Text raises TextChanged again with the restored value.
                Me.Text = sLastValidText
                ' Puts the caret at the end after the replacement.
                Me.SelectionStart = Me.Text.Length
            End If
        End If
        sLastValidText = Me.Text
    End Sub
    ''' <summary>
    ''' Returns an empty string when the clipboard holds no text.
    ''' </summary>
    Public Function RetrieveClipboardText() As String
        Dim dataObject As IDataObject
        dataObject = Clipboard.GetDataObject()
        With dataObject
            If .GetDataPresent(DataFormats.Text) Then
                Return CStr(.GetData(DataFormats.Text))
            Else
                Return ""
            End If
        End With
    End Function

End Class
End Namespace
