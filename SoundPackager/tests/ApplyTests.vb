''' <summary>
''' Checks what applying a package writes to the user's sound scheme in the registry and the live
''' data folder. Each test queues its dialog answers with Answer before the click that opens those
''' dialogs, in the order they will appear, then checks the result. The tests read registry values
''' two ways: SchemeValue reads the per-scheme value under an event's Chimes key, and Current reads
''' the event's .Current key.
''' </summary>
Public Class ApplyTests
    Inherits ProgramTest

    ''' <summary>
    ''' Makes the package Chimes, with Close set to Maximize.wav and WindowsLogon set to
    ''' Minimize.wav.
    ''' </summary>
    Private Function CreateChimes() As SoundPackage
        OpenMain()
        Return CreatePackage("Chimes", Sub(Editor)
                                           ChooseSound(Editor, "Close", Media & "Maximize.wav")
                                           ChooseSound(Editor, "WindowsLogon", Media & "Minimize.wav")
                                       End Sub)
    End Function

    Private Shared Function SchemeValue(ByVal EventKey As String) As String
        Return CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes\Apps\" & EventKey & "\Chimes", "", Nothing))
    End Function

    ' Enhanced copies the sounds to the live folder, writes the scheme and makes it current.
    <Fact>
    Public Sub EnhancedCopiesTheSoundsAndMakesTheSchemeCurrent()
        CreateChimes()
        ' The click below asks how to apply, so the answer must be queued first.
        Answer(Sound_Packager.My.Resources.ApplyEnhancedPackageText)
        Main._ButtonApply.PerformClick()

        ' The live copy keeps the file name chosen for Close, in a folder named after the package.
        Dim Live As String = Config.PackageLiveDataPath & "Chimes\Maximize.wav"
        Assert.True(File.Exists(Live))
        Assert.Equal(Live, SchemeValue(".Default\Close"))
        ' .Current points at the live copy, not at the file in Media.
        Assert.Equal(Live, Current(".Default\Close"))
        Assert.Equal("Chimes", CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes", "", Nothing)))
        Assert.Equal("Chimes", CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes\Names\Chimes", "", Nothing)))
    End Sub

    ' A scheme key without a value loads as no sound, which applies as an empty one.
    <Fact>
    Public Sub ASchemeKeyWithoutAValueAppliesAsNoSound()
        ' Creates the key with no value set; Close releases its handle before the group reads it.
        Registry.CurrentUser.CreateSubKey("AppEvents\Schemes\Apps\.Default\Close\Chimes").Close()
        Dim Group As New SystemSoundGroup("AppEvents\Schemes\Apps\.Default", ".Default", ".Default", "Chimes")
        Group.LoadSounds(True)
        Group.Apply(PackageManager.ApplyPackageType.Enhanced)

        Assert.Equal(String.Empty, SchemeValue(".Default\Close"))
        Assert.Equal(String.Empty, Current(".Default\Close"))
    End Sub

    ' With a package applied and the prompt on, the backup question comes first; a Normal apply
    ' leaves the enhanced events' .Current empty and sets the others.
    <Fact>
    Public Sub TheBackupQuestionComesFirstAndNormalLeavesEnhancedSoundsSilent()
        Dim Chimes As SoundPackage = CreateChimes()
        Answer(Sound_Packager.My.Resources.ApplyEnhancedPackageText)
        Main._ButtonApply.PerformClick()
        ' Counted after the first apply, so the backup made by the second apply shows as one more.
        Dim Backups As Integer = PackageManager.GetBackupFiles(Chimes).Length

        Answer("Backup Current SoundPackage")
        Answer(Sound_Packager.My.Resources.ApplyNormalPackageText)
        ' Clicks 40 px in from the item's right edge, a different point from EditIcon's 16.
        ClickItem(IndexOf("Chimes"), Function(b) New Point(b.Width - 40, b.Y + 10))

        Assert.Equal(Backups + 1, PackageManager.GetBackupFiles(Chimes).Length)
        Assert.True(Main._ButtonRestore.Enabled)
        Assert.Equal(String.Empty, Current(".Default\Close"))
        Assert.Equal(Config.PackageLiveDataPath & "Chimes\Maximize.wav", SchemeValue(".Default\Close"))
        Assert.Equal(Config.PackageLiveDataPath & "Chimes\Minimize.wav", Current(".Default\WindowsLogon"))
    End Sub

    ' Applying Windows Default offers the Windows defaults, all sounds off, or nothing.
    <Fact>
    Public Sub WindowsDefaultRestoresTheDefaultsOrTurnsAllSoundsOff()
        CreateChimes()
        Answer(Sound_Packager.My.Resources.ApplyEnhancedPackageText)
        Main._ButtonApply.PerformClick()
        Main.ListPackages.SelectedIndex = IndexOf("Windows Default")
        ' Refuses the backup, then picks the Windows Default choice.
        Dim ApplyWith = Sub(Choice As String)
                            Answer("Don't Backup")
                            Answer(Choice)
                            Main._ButtonApply.PerformClick()
                        End Sub

        ApplyWith(Sound_Packager.My.Resources.DoNothingText)
        Assert.Equal("Chimes", CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes", "", Nothing)))
        ApplyWith(Sound_Packager.My.Resources.DisableAllSoundsText)
        Assert.Equal(String.Empty, Current(".Default\Open"))
        Assert.Null(Config.CurrentAppliedPackage)
        ' After all sounds were turned off no package is applied, so only the choice is asked for.
        Answer(Sound_Packager.My.Resources.UseWindowsDefaultsText)
        Main._ButtonApply.PerformClick()
        ' The defaults are the seeded ones in Media.
        Assert.Equal(Media & "Open Program.wav", Current(".Default\Open"))
        Assert.Equal(".Default", CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes", "", Nothing)))
    End Sub

End Class
