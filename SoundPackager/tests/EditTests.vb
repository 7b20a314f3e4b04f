Public Class EditTests
    Inherits ProgramTest

    ''' <summary>
    ''' Fills the editor as a user would: details, icon, preview sound, a password, two events
    ''' from .wav files and one left to the Windows default.
    ''' </summary>
    Private Shared Sub FillEditor(ByVal Editor As Forms.Package)
        Dim Icon As String = Home & "/icon.png"
        Using Image As New Bitmap(32, 32)
            Image.Save(Icon, Imaging.ImageFormat.Png)
        End Using
        Editor._TextAuthor.Text = "Ann"
        Editor._TextPassword.Text = "secret"
        AnswerFile(Icon)
        Editor._ButtonIcon.PerformClick()
        AnswerFile(Media & "Asterisk.wav")
        Editor._ButtonPreviewSound.PerformClick()
        ChooseSound(Editor, "Close", Media & "Maximize.wav")
        ChooseSound(Editor, "Open", Media & "Minimize.wav")
        SelectEvent(Editor, "Navigating")
        Editor._ButtonSoundDefault.PerformClick()
    End Sub

    ' What the editor is given is saved in the package file; after a restart the password
    ' guards it, the editor shows the same values, and applying after editing writes its sounds.
    <Fact>
    Public Sub TheEditorSavesThePackageAndApplyFollows()
        OpenMain()
        Dim Made As SoundPackage = CreatePackage("Chimes", AddressOf FillEditor)
        Assert.NotNull(Made.PreviewIcon)
        Start()
        OpenMain()

        Dim Shown As String = Nothing
        Answer("&Continue", Sub(f) CType(f, Forms.Password)._TextPassword.Text = "secret")
        Answer("&OK", Sub(f)
                          Dim Editor As Forms.Package = CType(f, Forms.Package)
                          Shown = Editor._TextAuthor.Text & "|" & Editor._TextPreviewSound.Text & "|" & String.Join(",", Editor._TreeSounds.Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)()).Select(Function(i) i.Text).Where(Function(t) Not t.EndsWith(Config.NoSoundLabel)).Select(Function(t) t.ToLower()).OrderBy(Function(t) t))
                      End Sub)
        Answer(Sound_Packager.My.Resources.ApplyEnhancedPackageText)
        ClickItem(IndexOf("Chimes"), AddressOf EditIcon)

        Assert.Equal("Ann|Asterisk.wav|close - maximize.wav,navigating - (windows default),open - minimize.wav", Shown)
        Dim Live As String = Config.PackageLiveDataPath & "Chimes"
        Assert.Equal(Live & "\Maximize.wav", Current(".Default\Close"))
        Assert.Equal(Media & "Start Navigation.wav", Current("Explorer\Navigating"))
        Assert.True(File.Exists(Home & "/.config/Jalmetro/SoundPackager/Packages/Chimes/Maximize.wav"))
        Assert.Equal("Chimes", CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes", "", Nothing)))
    End Sub

    ' A wrong password is refused and the editor stays closed.
    <Fact>
    Public Sub AWrongPasswordIsRefused()
        OpenMain()
        CreatePackage("Chimes", Sub(Editor) Editor._TextPassword.Text = "secret")
        Dim Refused As String = Nothing
        Answer("&Continue", Sub(f) CType(f, Forms.Password)._TextPassword.Text = "Secret")
        Answer("OK", Sub(f) Refused = Texts(f))
        Answer("Cancel")
        ClickItem(IndexOf("Chimes"), AddressOf EditIcon)

        Assert.Contains(Sound_Packager.My.Resources.InvalidPasswordText, Refused)
        Assert.False(System.Windows.Forms.Application.OpenForms.OfType(Of Forms.Package)().Any())
    End Sub

End Class
