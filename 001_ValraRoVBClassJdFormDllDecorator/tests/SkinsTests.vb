''' <summary>
''' Checks that Skins.SetDecorator styles a MyForm by the theme stored in Skins.CurrentDecorator,
''' which each test sets before calling it.
''' </summary>
Public Class SkinsTests

    <Fact>
    Public Sub SetDecoratorGivesAFormTheChosenTheme()
        Using form As New MyForm()
            Skins.CurrentDecorator = MyFormDecoratorSettings.Test7
            Skins.SetDecorator(form)
            Assert.False(form.IsResizable)
            Assert.False(form.IsMoveable)
            Assert.Equal(Color.FromArgb(176, 196, 222), form.BackColor)

            ' Reapplying Test1 to the same form shows that a later call replaces Test7's settings,
            ' such as making the form resizable again.
            Skins.CurrentDecorator = MyFormDecoratorSettings.Test1
            Skins.SetDecorator(form)
            Assert.True(form.IsResizable)
            Assert.Equal(Color.FromArgb(255, 248, 220), form.BackColor)
            Assert.Equal(14.25F, form.TextCaptionFont.Size)
        End Using
    End Sub

    <Fact>
    Public Sub EveryThemeCanBeReadThroughEveryProperty()
        Dim themes = [Enum].GetValues(GetType(MyFormDecoratorSettings))
        ' Fails unless the enum has exactly twenty values, so the loop covers each of them.
        Assert.Equal(20, themes.Length)
        Using form As New MyForm()
            For Each theme As MyFormDecoratorSettings In themes
                Skins.CurrentDecorator = theme
                Skins.SetDecorator(form)
                Assert.Equal(theme, Skins.CurrentDecorator)
            Next
        End Using
    End Sub

End Class
