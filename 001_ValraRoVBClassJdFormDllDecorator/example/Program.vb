''' <summary>
''' Shows a MyForm in the theme named on the command line, Test1 when none is named.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim name As String = If(args.Length > 0, args(0), "Test1")
        Dim theme As MyFormDecoratorSettings
        If Not [Enum].TryParse(name, theme) OrElse Not [Enum].IsDefined(GetType(MyFormDecoratorSettings), theme) Then
            MessageBox.Show(name & " is not a theme: use Test1 to Test20.", "Skins")
            Return
        End If
        Skins.CurrentDecorator = theme
        Dim form As New MyForm()
        form.Text = "Theme " & name
        Skins.SetDecorator(form)
        Application.Run(form)
    End Sub

End Module
