''' <summary>
''' Tests Form1 and the program's startup with xUnit. The first test runs the assembly's entry point
''' and closes the first open form from an Application.Idle handler. It then checks the form's type,
''' title and visibility, and that the settings were saved on close. The other tests find controls
''' by name and compare the output fields, the clipboard and DecryptText results against fixed
''' expected strings for the input "geheim".
''' </summary>
Public Class Form1Tests

    Private Const Encrypted As String = "x/dR2uUcpF4="
    Private Const Hashed As String = "lzl5jGpWQb6n/unblRXhsAYepfTawJsjTwn6Cwg7LPM="

    <Fact>
    Public Sub StartOpensForm1AndSavesSettingsOnClosing()
        Dim program = GetType(Form1).Assembly
        ' The settings are reached by reflection through the Default instance, so the test can
        ' hook the same object the program saves.
        Dim settings = CType(program.GetType("GetEncryptedText.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Dim saved = False
        AddHandler settings.SettingsSaving, Sub(sender, e) saved = True
        Dim opened As Form = Nothing
        Dim wasVisible = False
        Dim closeOpened As EventHandler =
            Sub(sender, e)
                ' The null check makes only the first idle pass close a form. Closing it ends the
                ' message loop, so Invoke returns.
                If opened Is Nothing AndAlso Application.OpenForms.Count > 0 Then
                    opened = Application.OpenForms(0)
                    wasVisible = opened.Visible
                    opened.Close()
                End If
            End Sub
        AddHandler Application.Idle, closeOpened
        Try
            program.EntryPoint.Invoke(Nothing, {New String() {}})
        Finally
            ' Removing the handler in Finally keeps it from firing in later tests, even if the
            ' entry point throws.
            RemoveHandler Application.Idle, closeOpened
        End Try
        Assert.IsType(Of Form1)(opened)
        Assert.Equal("Encrypt text", opened.Text)
        Assert.True(wasVisible)
        Assert.True(saved)
    End Sub

    <Fact>
    Public Sub TypingShowsEncryptionAndHash()
        Using form As New Form1()
            form.Show()
            form.Controls("TextBox1").Text = "geheim"
            Assert.Equal(Encrypted, form.Controls("TextBox2").Text)
            Assert.Equal(Hashed, form.Controls("TextBox3").Text)
        End Using
    End Sub

    <Theory>
    <InlineData("Button1", "geheim", Encrypted)>
    <InlineData("Button2", "geheim", Hashed)>
    <InlineData("Button1", "", "")>
    <InlineData("Button2", "", "")>
    Public Sub ButtonCopiesItsFieldAndCloses(button As String, typed As String, expected As String)
        Using form As New Form1()
            form.Show()
            form.Controls("TextBox1").Text = typed
            DirectCast(form.Controls(button), Button).PerformClick()
            Assert.Equal(expected, Clipboard.GetText())
            ' A shown modeless form is disposed when it closes, so this confirms that the click
            ' closed the form.
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub DecryptTextGivesTextBackOrEmpty()
        Assert.Equal("geheim", Form1.DecryptText(Encrypted))
        Assert.Equal("", Form1.DecryptText("no Base64!"))
        ' "geheim12" is well-formed Base64 (eight characters), unlike the previous input. Both
        ' must still yield an empty string.
        Assert.Equal("", Form1.DecryptText("geheim12"))
    End Sub
End Class
