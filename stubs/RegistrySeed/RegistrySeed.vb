' Stand-in for the Windows sound scheme that a Windows user's registry holds and that
' SoundPackager reads and writes (AppConfig.LoadSystemSoundGroups, SystemSound,
' SystemSoundGroup, PackageManager): HKCU\AppEvents\Schemes with the Apps and Names trees, and
' a .wav file for every event. Mono keeps HKCU in files under ~/.mono/registry, which start
' empty, so this writes a small scheme there through Microsoft.Win32.Registry, and writes the
' .wav files (a short tone, each event its own pitch) into a media folder.
Imports System.IO
Imports Microsoft.Win32

Public Module RegistrySeed

    Private Const SchemesPath As String = "AppEvents\Schemes"

    ' Group key name, group display name, then pairs of event key name and event display name.
    Private ReadOnly Groups As String()() = {
        New String() {".Default", "Windows",
            ".Default", "Default Beep",
            "Close", "Close Program",
            "Open", "Open Program",
            "Minimize", "Minimize",
            "Maximize", "Maximize",
            "MenuPopup", "Menu Popup",
            "RestoreUp", "Restore Up",
            "RestoreDown", "Restore Down",
            "SystemAsterisk", "Asterisk",
            "WindowsLogon", "Windows Logon"},
        New String() {"Explorer", "Windows Explorer",
            "Navigating", "Start Navigation",
            "EmptyRecycleBin", "Empty Recycle Bin"}}

    ''' <summary>
    ''' Seeds only when HKCU\AppEvents\Schemes is missing, so a user's scheme is kept between
    ''' starts. args(0) is the folder for the .wav files.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: RegistrySeed MEDIA_FOLDER")
            Return 2
        End If

        Using existing As RegistryKey = Registry.CurrentUser.OpenSubKey(SchemesPath)
            If existing IsNot Nothing Then Return 0
        End Using

        Seed(args(0))
        Console.WriteLine("RegistrySeed: seeded HKCU\" & SchemesPath & " with sounds in " & Path.GetFullPath(args(0)))
        Return 0
    End Function

    ''' <summary>
    ''' Writes the .wav files into MediaFolder (created if missing) and the scheme tree into
    ''' HKCU, overwriting the values it sets and leaving any other keys alone.
    ''' </summary>
    Public Sub Seed(ByVal MediaFolder As String)
        Dim folder As String = Path.GetFullPath(MediaFolder)
        Directory.CreateDirectory(folder)

        Using schemes As RegistryKey = Registry.CurrentUser.CreateSubKey(SchemesPath)
            schemes.SetValue("", ".Default")

            Dim tone As Integer = 0
            For Each grp As String() In Groups
                Using groupKey As RegistryKey = schemes.CreateSubKey("Apps\" & grp(0))
                    groupKey.SetValue("", grp(1))
                    For i As Integer = 2 To grp.Length - 1 Step 2
                        Dim wav As String = Path.Combine(folder, grp(i + 1) & ".wav")
                        ' Semitone steps up from A4 (440 Hz) give every event its own pitch.
                        WriteTone(wav, 440.0 * Math.Pow(2.0, tone / 12.0))
                        tone += 1

                        Using eventKey As RegistryKey = groupKey.CreateSubKey(grp(i))
                            eventKey.SetValue("", grp(i + 1))
                            For Each sub_ As String In New String() {".Current", ".Default"}
                                Using soundKey As RegistryKey = eventKey.CreateSubKey(sub_)
                                    soundKey.SetValue("", wav)
                                End Using
                            Next
                        End Using
                    Next
                End Using
            Next

            Using names As RegistryKey = schemes.CreateSubKey("Names\.Default")
                names.SetValue("", "Windows Default")
            End Using
            Using names As RegistryKey = schemes.CreateSubKey("Names\.None")
                names.SetValue("", "No Sounds")
            End Using
            schemes.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' A 0.15 s, 16-bit mono PCM tone at 22050 Hz with a short fade at each end (about 6.6 KB).
    ''' </summary>
    Private Sub WriteTone(ByVal fileName As String, ByVal frequency As Double)
        Const SampleRate As Integer = 22050
        Const Samples As Integer = SampleRate * 15 \ 100
        Const Fade As Integer = SampleRate \ 100
        Const DataSize As Integer = Samples * 2

        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            w.Write(36 + DataSize)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVE"))
            w.Write(Text.Encoding.ASCII.GetBytes("fmt "))
            w.Write(16)                  ' fmt chunk size
            w.Write(CShort(1))           ' PCM
            w.Write(CShort(1))           ' mono
            w.Write(SampleRate)
            w.Write(SampleRate * 2)      ' bytes per second
            w.Write(CShort(2))           ' block align
            w.Write(CShort(16))          ' bits per sample
            w.Write(Text.Encoding.ASCII.GetBytes("data"))
            w.Write(DataSize)
            For n As Integer = 0 To Samples - 1
                Dim envelope As Double = Math.Min(1.0, Math.Min(n, Samples - 1 - n) / CDbl(Fade))
                w.Write(CShort(Math.Round(12000.0 * envelope * Math.Sin(2.0 * Math.PI * frequency * n / SampleRate))))
            Next
        End Using
    End Sub

End Module
