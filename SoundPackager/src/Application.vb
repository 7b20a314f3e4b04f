''' <summary>
''' Extends the Visual Basic application framework so the program runs as a single instance with
''' visual styles and shuts down when its main form closes. The constructor stores the instance in
''' ModMain.App. A second launch raises StartupNextInstance, which passes that launch's command line
''' to ProcessCommandLine. Exit closes Windows Forms and then ends the process with End, so no code
''' after the call runs. An unhandled exception is written through ModMain.DebugWrite, with its
''' message, source, stack and any inner exception. A TaskDialog then shows an error that points to
''' the DebugOutputPath file.
''' </summary>
Class Application
    Inherits Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    Public Shared Shadows Sub [Exit]()
        System.Windows.Forms.Application.Exit()
        End
    End Sub


    Public Shadows Property MainForm() As System.Windows.Forms.Form
        Set(ByVal value As System.Windows.Forms.Form)
            MyBase.MainForm = value
        End Set
        Get
            Return MyBase.MainForm
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = True
        Me.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        ModMain.App = Me
    End Sub

    Protected Overrides Sub OnRun()
        MyBase.OnRun()

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = New Global.Sound_Packager.Forms.Main()
    End Sub

    Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles MyBase.StartupNextInstance
        ProcessCommandLine(ModMain.App, e.CommandLine)
    End Sub

    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        Dim uEx As New System.Text.StringBuilder

        uEx.Append("Unhandled Exception").Append(vbCrLf)
        uEx.Append("Exception Message: ").Append(e.Exception.Message).Append(vbCrLf)
        uEx.Append("Exception Source: ").Append(e.Exception.Source).Append(vbCrLf)
        uEx.Append("Exception Stack: ").Append(e.Exception.StackTrace).Append(vbCrLf)
        uEx.Append("Exception Raw: ").Append(e.Exception.ToString).Append(vbCrLf)

        If Not e.Exception.InnerException Is Nothing Then
            uEx.Append(vbCrLf)
            uEx.Append("Inner Exception").Append(vbCrLf)
            uEx.Append("Inner Exception Message: ").Append(e.Exception.InnerException.Message).Append(vbCrLf)
            uEx.Append("Inner Exception Source: ").Append(e.Exception.InnerException.Source).Append(vbCrLf)
            uEx.Append("Inner Exception Stack: ").Append(e.Exception.InnerException.StackTrace).Append(vbCrLf)
            uEx.Append("Inner Exception Raw: ").Append(e.Exception.InnerException.ToString).Append(vbCrLf)
        End If

        uEx.Append(vbCrLf)

        'Show a dialog with the unhandled exception info
        ModMain.DebugWrite(uEx.ToString)

        Dim Dialog As New Jalmetro.Builder.TaskDialog

        With Dialog
            .Title = "SoundPackager"
            .Instruction = My.Resources.UnhandledExceptionText

            uEx = New System.Text.StringBuilder
            uEx.Append(My.Resources.GeneratedErrorNotHandledText).Append(vbCrLf)
            uEx.Append(vbCrLf)
            uEx.Append(My.Resources.ReportErrorSupportText).Append(vbCrLf)
            uEx.Append(My.Resources.AttachDebugFileText).Append(vbCrLf)
            uEx.Append(ModMain.Config.DebugOutputPath)

            .Message = uEx.ToString

            .Icon = Jalmetro.Builder.TaskDialog.TaskIcon.Error
            .Buttons = New String() {My.Resources.OkText}
            .CloseButton = True
            .MinimizeButton = False
            .ShowCopyMessage = True
            .Show()
        End With

    End Sub
End Class
