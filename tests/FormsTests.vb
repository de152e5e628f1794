''' <summary>
''' The smaller dialogs take their texts and layout from their form resources: each control lies
''' inside its parent, buttons and labels carry text, and no two controls of one parent overlap.
''' </summary>
Public Class FormsTests

    Private Shared Sub AssertPlacedAndLabelled(ByVal parent As Control)
        Dim children As Control() = parent.Controls.Cast(Of Control)().ToArray()
        Assert.NotEmpty(children)
        For i As Integer = 0 To children.Length - 1
            Dim child As Control = children(i)
            Assert.True(parent.ClientRectangle.Contains(child.Bounds), child.Name & " lies outside " & parent.Name)
            If TypeOf child Is ButtonBase OrElse TypeOf child Is Label Then
                Assert.False(String.IsNullOrEmpty(child.Text), child.Name & " has no text")
            End If
            For j As Integer = i + 1 To children.Length - 1
                Assert.False(child.Bounds.IntersectsWith(children(j).Bounds), child.Name & " overlaps " & children(j).Name)
            Next
            If TypeOf child Is Panel Then
                AssertPlacedAndLabelled(child)
            End If
        Next
    End Sub

    Private Shared Sub ShowAndAssertPlacedAndLabelled(ByVal form As Form)
        form.Show()
        Application.DoEvents()
        Assert.False(form.IsDisposed, form.Name & " was closed while showing")
        Assert.False(String.IsNullOrEmpty(form.Text), form.Name & " has no title")
        AssertPlacedAndLabelled(form)
    End Sub

    <Fact>
    Public Sub DialogsOpenWithTheirControlsPlacedAndLabelled()
        Using findForm As New FindTokensForm("Find", "Text to find:", "")
            ShowAndAssertPlacedAndLabelled(findForm)
        End Using
        Using languageForm As New SelectTranslationLanguageForm()
            ShowAndAssertPlacedAndLabelled(languageForm)
        End Using
    End Sub

    <Fact>
    Public Sub WaitFormShowsItsMessageAndBarInsideItsBorder()
        Using waitForm As New WaitForm("Loading the language list", False)
            ShowAndAssertPlacedAndLabelled(waitForm)
            Assert.Equal("Loading the language list", waitForm.lblMessage.Text)
            Assert.NotNull(DirectCast(waitForm.Controls("pbxBarLoader"), PictureBox).Image)
        End Using
    End Sub

    ''' <summary>
    ''' Its Load handler calls user32's GetSystemMenu, which Mono lacks, so the form is checked as
    ''' built, without showing it.
    ''' </summary>
    <Fact>
    Public Sub AbortTranslationFormIsLaidOutWithItsButtonsBelowTheQuestion()
        Using abortForm As New AbortTranslationForm()
            abortForm.DisplayProperty = "Stop translating?"
            AssertPlacedAndLabelled(abortForm)
            Assert.True(abortForm.Controls("pnlCommandArea").Top >= abortForm.Controls("lblDescription").Bottom)
        End Using
    End Sub

End Class
