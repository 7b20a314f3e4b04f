<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts the program's parts in a profile of its own (test.sh gives the run its own
''' HOME and ALLUSERSPROFILE): no settings, packages or backups, the seeded sound scheme of
''' stubs/RegistrySeed, and a new AppConfig and Application, as Sub Main makes them.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected Shared ReadOnly Home As String = Environment.GetEnvironmentVariable("HOME")
    Protected Shared ReadOnly AllUsersPackages As String = Environment.GetEnvironmentVariable("ALLUSERSPROFILE") & "/Documents/Jalmetro/SoundPackager/"
    Protected Shared ReadOnly Media As String = Home & "/Media/"
    Protected Shared ReadOnly Opened As String = Environment.GetEnvironmentVariable("SOUNDPACKAGER_OPENED")
    Protected Main As Forms.Main

    Protected Sub New()
        ' Mono's file dialog may open on the desktop folder and stops to say when there is none.
        Directory.CreateDirectory(Home & "/Desktop")
        For Each Folder As String In New String() {Home & "/.config/Jalmetro", Home & "/Jalmetro", Environment.GetEnvironmentVariable("ALLUSERSPROFILE")}
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Next
        For Each Left As String In Directory.GetFiles(Home, "*.soundpack").Concat({Opened})
            File.Delete(Left)
        Next
        Registry.CurrentUser.DeleteSubKeyTree("AppEvents", False)
        RegistrySeed.RegistrySeed.Seed(Media)
        Sound_Packager.My.MySettings.Default.Reset()
        Start()
    End Sub

    ''' <summary>
    ''' What Sub Main does before the window opens; after OpenMain, a restart of the program.
    ''' </summary>
    Protected Sub Start()
        If Main IsNot Nothing Then Main.Close()
        ModMain.Config = New AppConfig()
        Dim StartApp As New Sound_Packager.Application()
    End Sub

    ''' <summary>
    ''' Opens the main window as the program does, answers the Nag that the first idle moment
    ''' shows, and waits until the list has loaded.
    ''' </summary>
    Protected Function OpenMain(Optional ByVal NagButton As String = "&Continue") As Forms.Main
        Main = New Forms.Main()
        ModMain.App.MainForm = Main
        Dim NagAnswered As Boolean
        Answer(NagButton, Sub(f) NagAnswered = True)
        Main.Show()
        ' What the message loop of Application.Run does once the window has shown.
        System.Windows.Forms.Application.RaiseIdle(EventArgs.Empty)
        WaitFor(Function() NagAnswered AndAlso Not Main._PanelProgress.Visible)
        Return Main
    End Function

    Protected Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Deadline As Date = Date.Now.AddSeconds(30)
        Do Until Condition()
            If Date.Now > Deadline Then Throw New TimeoutException(String.Join(",", System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & ":" & f.Visible & ":" & f.Text)))
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Answers the next file dialog with the given file.</summary>
    Protected Shared Sub AnswerFile(ByVal FileName As String)
        Answer("Open", Sub(f)
                           ' Mono's dialog fills its folder view after it shows; an Open before
                           ' that leaves the dialog hanging.
                           For Settle As Integer = 1 To 20
                               System.Windows.Forms.Application.DoEvents()
                               Threading.Thread.Sleep(10)
                           Next
                           FindControl(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                       End Sub)
    End Sub

    ''' <summary>Clicks the list item at Index, at a point given from the item's bounds.</summary>
    Protected Sub ClickItem(ByVal Index As Integer, ByVal At As Func(Of Rectangle, Point))
        Main.ListPackages.SelectedIndex = Index
        Dim Location As Point = At(Main.ListPackages.GetItemRectangle(Index))
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.ListPackages, New Object() {New MouseEventArgs(MouseButtons.Left, 1, Location.X, Location.Y, 0)})
    End Sub

    ''' <summary>The edit icon of an item, drawn 8 px from its right edge.</summary>
    Protected Shared Function EditIcon(ByVal Bounds As Rectangle) As Point
        Return New Point(Bounds.Width - 16, Bounds.Y + 10)
    End Function

    Protected Function IndexOf(ByVal Name As String) As Integer
        Return ListedNames().IndexOf(Name)
    End Function

    ' Mono's registry gives key names in lower case, so events are matched ignoring case.
    Protected Shared Sub SelectEvent(ByVal Editor As Forms.Package, ByVal Name As String)
        Editor._Tabs.SelectedIndex = 1
        Editor._TreeSounds.SelectedNode = Editor._TreeSounds.Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of SoundListChildItem)()).First(Function(i) i.Sound.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
    End Sub

    Protected Shared Sub ChooseSound(ByVal Editor As Forms.Package, ByVal Name As String, ByVal FileName As String)
        SelectEvent(Editor, Name)
        AnswerFile(FileName)
        Editor._ButtonSoundFile.PerformClick()
    End Sub

    Protected Shared Function Current(ByVal EventKey As String) As String
        Return CStr(Registry.GetValue("HKEY_CURRENT_USER\AppEvents\Schemes\Apps\" & EventKey & "\.Current", "", Nothing))
    End Function

    ''' <summary>The texts of a form's labels, joined, to read what a dialog says.</summary>
    Protected Shared Function Texts(ByVal Parent As Control) As String
        Return String.Join("|", Parent.Controls.Cast(Of Control)().Select(Function(c) If(TypeOf c Is Label, c.Text, Texts(c))).Where(Function(t) t.Length > 0))
    End Function

    ''' <summary>Waits until the desktop's opener (stubs/bin/xdg-open) was given the address.</summary>
    Protected Shared Sub WaitForOpened(ByVal Address As String)
        WaitFor(Function() File.Exists(Opened) AndAlso File.ReadAllText(Opened).Contains(Address))
    End Sub

    Protected Sub ClickLeftbar(ByVal Text As String)
        Click(FindControl(Of Control)(Main._PanelLeftbar, Function(c) c.Text = Text))
    End Sub

    Protected Function ListedNames() As List(Of String)
        Return Main.ListPackages.Items.Cast(Of ListPackagesItem)().Select(Function(i) i.SoundPack.Name).ToList()
    End Function

    ''' <summary>
    ''' Makes a package through New Package and the editor, which Edit may fill before OK.
    ''' </summary>
    Protected Function CreatePackage(ByVal Name As String, Optional ByVal Edit As Action(Of Forms.Package) = Nothing) As SoundPackage
        Answer("&Add", Sub(f) CType(f, Forms.NewPackage)._TextName.Text = Name)
        Answer("&OK", Sub(f) If Edit IsNot Nothing Then Edit(CType(f, Forms.Package)))
        LastError = Nothing
        ClickLeftbar("New Package")
        If LastError IsNot Nothing Then Throw LastError
        Return Config.CurrentSelectedPackage
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ForgetAnswers()
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

End Class
