Imports Jalmetro.Builder

''' <summary>
''' The program's start, and the helpers that every form shares.
''' </summary>
Module ModMain

    Friend App As Application
    Friend Config As AppConfig

    <STAThread()> _
    Public Sub Main(ByVal Args() As String)
        Config = New AppConfig()
        ' The constructor stores itself in App.
        Dim StartApp As New Application()
        ProcessCommandLine(App, Args)
        App.Run(Args)
    End Sub

    ''' <summary>
    ''' A .soundpack named on the command line is copied into the packages folder and selected: at
    ''' start through Config.StartupFocusedPackage, in the running window by reloading its list.
    ''' </summary>
    Public Sub ProcessCommandLine(ByVal App As Application, ByVal CommandLine As IEnumerable(Of String))
        For Each Argument As String In CommandLine
            Dim Source As New IO.FileInfo(Argument)
            If Not Source.Exists OrElse Not Source.Extension.ToLower.Equals(".soundpack") Then Continue For
            Dim Target As New IO.FileInfo(Config.MyPackagesPath & Source.Name)
            If Not Target.FullName.Equals(Source.FullName) Then Source.CopyTo(Target.FullName, True)
            Config.StartupFocusedPackage = Target.FullName
            Dim MainForm As Forms.Main = TryCast(App.MainForm, Forms.Main)
            If MainForm IsNot Nothing Then
                MainForm.Invoke(New MethodInvoker(Sub()
                                                      MainForm.ListPackages.Items.Clear()
                                                      Config.Packages.Clear()
                                                      MainForm.LoadThemes()
                                                  End Sub))
            End If
            Exit For
        Next
    End Sub

    Public Sub DebugWrite(ByVal Text As String)
        IO.File.AppendAllText(Config.DebugOutputPath, DateTime.Now & vbCrLf & Text & vbCrLf)
    End Sub

    Public Sub ErrorMessage(ByVal Title As String, ByVal Message As String, Optional ByVal Icon As TaskDialog.TaskIcon = TaskDialog.TaskIcon.Error)
        Dim Dialog As New TaskDialog
        Dialog.Title = "SoundPackager"
        Dialog.Instruction = Title
        Dialog.Message = Message
        Dialog.Icon = Icon
        Dialog.Buttons = New String() {My.Resources.OkText}
        Dialog.Show()
    End Sub

    ''' <summary>
    ''' Opens the address with the desktop's browser or mail program. Mono's shell-execute finds no
    ''' program for an address, so there it goes to the desktop's opener, xdg-open.
    ''' </summary>
    Public Sub OpenWebsite(ByVal Url As String)
        Try
            Process.Start(Url)
        Catch ex As System.ComponentModel.Win32Exception
            Process.Start("xdg-open", """" & Url & """")
        End Try
    End Sub

    Public Sub SetSystemFont(ByVal Form As Form)
        Form.Font = New Font(Config.SystemFontName, Form.Font.Size, Form.Font.Style, Form.Font.Unit)
    End Sub

End Module
