' Builds and holds the program's settings. The constructor works out the per-user and all-users
' folder paths and creates those folders. It then opens SoundPackager.xml, adds any missing
' settings nodes with defaults, reads the settings into fields and loads the Windows system sound
' groups from the registry. Every later read and write goes through _XmlMan, so VerifyFile must
' run before any other step. Setting MyPackagesPath, or calling Save, writes mypackagespath,
' ranfirst and applyedit back to the XML file.
#Region " Imports "

Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports Jalmetro
Imports System.Collections.Generic

#End Region

Partial Friend Class AppConfig

#Region " Win32 Functions "

    Private Declare Ansi Function WriteProfileSection Lib "kernel32" Alias "WriteProfileSectionA" (ByVal lpAppName As String, _
            ByVal lpString As String) As Integer

    Private Declare Ansi Function WriteProfileString Lib "kernel32" Alias "WriteProfileStringA" (ByVal lpszSection As String, ByVal lpszKeyName As String, ByVal lpszString As String) As Integer

    Private Declare Ansi Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer) As Integer

#End Region

#Region " Declarations "

    ''' <summary>
    ''' The Password form compares its typed text with this package's Password.
    ''' </summary>
    Private _CurrentSelectedPackage As SoundPackage

    Private _ApplicationPath As String = String.Empty
    Private _PackageTempDataPath As String = String.Empty
    Private _PackageBackupPath As String = String.Empty
    Private _PackageLiveDataPath As String = String.Empty
    Private _DebugOutputPath As String = String.Empty
    Private _MyPackagesPath As String = String.Empty
    Private _ActiveSchemeName As String = String.Empty
    Private _StartupFocusedPackage As String = String.Empty
    Private _PackageHashPath As String = String.Empty
    Private _AllUsersPackagesPath As String = String.Empty

    ''' <summary>
    ''' Starts empty, and nothing in this class fills it; callers get this same list through
    ''' Packages.
    ''' </summary>
    Private _Packages As New List(Of SoundPackage)
    Private _SoundGroups As New SoundGroupCollection

    ''' <summary>
    ''' Holds the ranfirst setting. LoadSettings keeps it False in memory for the whole first
    ''' session, even though the file already says 1.
    ''' </summary>
    Private _RanFirst As Boolean
    Private _CurrentAppliedPackage As SoundPackage
    ''' <summary>
    ''' True only when the std node was already in the file before VerifySettings ran, so False
    ''' means std was created during this start.
    ''' </summary>
    Private _TrialConfigSet As Boolean = False
    ''' <summary>
    ''' Raw std text, which VerifySettings writes as Date.Now.Ticks, a count of 100-nanosecond
    ''' intervals.
    ''' </summary>
    Private _XmlTrialStartDate As String = String.Empty
    Private _TrialStartDate As Date
    Private _TrialEndDate As Date
    Private _TrialExpired As Boolean = False
    Private _ApplyOnEdit As Boolean = True

    ''' <summary>
    ''' The backslashes at both ends let the constant sit between a special-folder path, which has
    ''' no trailing separator, and a subfolder or file name.
    ''' </summary>
    Private Const _JalmetroFilePath As String = "\Jalmetro\SoundPackager\"
    ''' <summary>
    ''' LoadSettings replaces this list with the values of the settings/installed/package nodes, so
    ''' the empty initial list is dropped.
    ''' </summary>
    Private _InstalledPackages As New List(Of String)
    Private _XmlMan As XmlManager

    Private _ComputerInfo As New Microsoft.VisualBasic.Devices.ComputerInfo

#End Region

#Region " Class Construction "

    ''' <summary>
    ''' Every path is built by plain concatenation and ends with a backslash, except the debug file
    ''' and ApplicationPath. For example, the temp path is %APPDATA%\Jalmetro\SoundPackager\Temp
    ''' Packages\.
    ''' </summary>
    Sub New()
        _PackageTempDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _JalmetroFilePath & "Temp Packages\"
        _PackageHashPath = _PackageTempDataPath & "Hash\"
        _PackageLiveDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _JalmetroFilePath & "Packages\"
        _MyPackagesPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & _JalmetroFilePath
        _AllUsersPackagesPath = Environment.GetEnvironmentVariable("ALLUSERSPROFILE") & "\Documents" & _JalmetroFilePath
        _DebugOutputPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _JalmetroFilePath & "SoundPackager.debug"
        _ApplicationPath = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        _PackageBackupPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _JalmetroFilePath & "Backups\"

        ' Only this first folder creation ignores an IOException; the CreateDirectory calls below
        ' are not guarded, so their errors leave the constructor.
        Try
            Dim di As New DirectoryInfo(_PackageTempDataPath)
            If Not di.Exists Then
                di.Create()
            End If
        Catch io As IOException
        End Try

        If Not IO.Directory.Exists(_PackageLiveDataPath) Then
            IO.Directory.CreateDirectory(_PackageLiveDataPath)
        End If

        If Not IO.Directory.Exists(_MyPackagesPath) Then
            IO.Directory.CreateDirectory(_MyPackagesPath)
        End If

        If Not IO.Directory.Exists(_PackageBackupPath) Then
            IO.Directory.CreateDirectory(_PackageBackupPath)
        End If

        ' The hash folder sits inside the temp folder, and CreateDirectory also creates any
        ' missing parent folders.
        If Not IO.Directory.Exists(_PackageHashPath) Then
            IO.Directory.CreateDirectory(_PackageHashPath)
        End If

        If Not IO.Directory.Exists(_AllUsersPackagesPath) Then
            IO.Directory.CreateDirectory(_AllUsersPackagesPath)
        End If

        ' The order matters. VerifyFile creates _XmlMan, VerifySettings makes sure every node that
        ' LoadSettings reads exists, and only then are the values loaded.
        VerifyFile()
        VerifySettings()
        LoadSettings()
        LoadTrialData()
        LoadSystemSoundGroups()
    End Sub

    Private Sub VerifyFile()
        ' The settings file lives in the same AppData\Jalmetro\SoundPackager folder as the temp,
        ' live package and backup folders.
        Dim fi As New System.IO.FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _JalmetroFilePath & "SoundPackager.xml")
        If Not fi.Directory.Exists Then fi.Directory.Create()
        If Not fi.Exists Then
            ' The new file holds only the SoundPackager root and an empty packages node;
            ' VerifySettings adds the settings branch afterwards.
            Dim sw As StreamWriter = fi.CreateText()
            'Write out the bare bones xml file
            sw.WriteLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            sw.WriteLine("<SoundPackager>")
            sw.WriteLine("<packages>")
            sw.WriteLine("</packages>")
            sw.WriteLine("</SoundPackager>")

            sw.Close()
            sw.Dispose()
        End If

        _XmlMan = New XmlManager(fi.FullName, XmlManager.XML_TYPE.XML_FILE)

        If _XmlMan.XmlError Then
            ModMain.ErrorMessage(My.Resources.ConfigurationErrorText, My.Resources.LoadingConfigErrorText & vbCrLf & vbCrLf & My.Resources.SoundPackagerWillNowCloseText)
            ' The program's own Exit ends the process, so the broken file is neither read nor
            ' saved.
            Application.Exit()
        End If
    End Sub

    Private Sub VerifySettings()
        ' Each node is created only when it is missing, so values already stored are kept. The
        ' settings node comes first because every later node is created under it.
        If Not _XmlMan.NodeExists("SoundPackager/settings") Then _XmlMan.CreateReturnNode("settings", "SoundPackager", "")
        If Not _XmlMan.NodeExists("SoundPackager/settings/mypackagespath") Then _XmlMan.CreateReturnNode("mypackagespath", "SoundPackager/settings", "")
        If Not _XmlMan.NodeExists("SoundPackager/settings/ranfirst") Then _XmlMan.CreateNode("ranfirst", "SoundPackager/settings", "0")
        ' A stored std is never overwritten here, so it keeps the ticks from the first start.
        If Not _XmlMan.NodeExists("SoundPackager/settings/std") Then
            _TrialConfigSet = False
            _XmlMan.CreateNode("std", "SoundPackager/settings", Date.Now.Ticks.ToString)
        Else
            _TrialConfigSet = True
        End If
        If Not _XmlMan.NodeExists("SoundPackager/settings/installed") Then _XmlMan.CreateNode("installed", "SoundPackager/settings", "")
        If Not _XmlMan.NodeExists("SoundPackager/settings/applyedit") Then _XmlMan.CreateNode("applyedit", "SoundPackager/settings", "1")

        ' Saves at once so the defaults added above are on disk before LoadSettings reads them.
        _XmlMan.Save(True)
    End Sub

    Private Sub LoadSettings()
        ' A stored path is used only if that folder exists now; otherwise the Documents default
        ' set in the constructor stays in place.
        Dim v As String = _XmlMan.Item("SoundPackager/settings/mypackagespath", "", False)

        If Not String.IsNullOrEmpty(v) Then
            If IO.Directory.Exists(v) Then
                _MyPackagesPath = v
            End If
        End If

        Dim ApplyOnEditString As String = _XmlMan.Item("SoundPackager/settings/applyedit", "", False)
        Dim ApplyOnEditInt As Integer
        ' TryParse leaves 0 when it fails, so an empty or non-numeric value turns into False.
        Int32.TryParse(ApplyOnEditString, ApplyOnEditInt)

        ' Same parse as ranfirst below, and read before its first-run save, which writes it back.
        ' VerifySettings seeds applyedit with "1", so a fresh file gives True.
        _ApplyOnEdit = ApplyOnEditInt

        Dim RanFirstValue As String = _XmlMan.Item("SoundPackager/settings/ranfirst", "", False)
        Dim RanFirstValueInt As Integer

        Int32.TryParse(RanFirstValue, RanFirstValueInt)

        ' Integer to Boolean: any nonzero value is True. For example "1" gives True, while "0" or
        ' "x" gives False.
        _RanFirst = RanFirstValueInt

        ' On first run, 1 is written to the file so the next start reads True. The field is then
        ' set back to False, so RanFirst still reports a first run for the rest of this session.
        If Not _RanFirst Then
            _RanFirst = True
            SaveSettings()
            _RanFirst = False
        End If

        _XmlTrialStartDate = _XmlMan.Item("SoundPackager/settings/std", "", False)
        ' Each settings/installed/package node becomes one entry in this list.
        _InstalledPackages = _XmlMan.ListValues("SoundPackager/settings/installed/package")

    End Sub

    Public Sub Save()
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Writes three of the in-memory values into their nodes and saves the whole file. Trial fields
    ''' and StartupFocusedPackage are not written here.
    ''' </summary>
    Private Sub SaveSettings()
        _XmlMan.Item("SoundPackager/settings/mypackagespath", "", False) = _MyPackagesPath
        ' Convert.ToInt32 turns True into 1 and False into 0, the same form LoadSettings parses
        ' back.
        _XmlMan.Item("SoundPackager/settings/ranfirst", "", False) = Convert.ToInt32(_RanFirst)
        _XmlMan.Item("SoundPackager/settings/applyedit", "", False) = Convert.ToInt32(ApplyOnEdit)
        _XmlMan.Save(True)
    End Sub

    Private Sub LoadSystemSoundGroups()
        ' The unnamed default value of AppEvents\Schemes holds the active scheme name.
        Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("AppEvents\Schemes")
        _ActiveSchemeName = CType(rk.GetValue(""), String)

        rk.Close()

        Dim CurrKey As String = "AppEvents\Schemes\Apps"
        Dim CurrKeyReadOnly As RegistryKey = Registry.CurrentUser.OpenSubKey(CurrKey)

        ' Each subkey under Apps becomes one SystemSoundGroup, built from the full key path with
        ' the subkey name as its SystemName.
        Dim AppValues() As String = CurrKeyReadOnly.GetSubKeyNames()
        For I As Integer = 0 To AppValues.Length - 1
            Dim KeyPath As String = CurrKey & "\" & AppValues(I)
            Dim AppName As String = AppValues(I)

            Dim sg As New SystemSoundGroup(KeyPath, String.Empty)
            sg.SystemName = AppName
            sg.LoadSounds(True)

            ' Groups whose Name is still empty after LoadSounds are left out of the collection.
            If Not String.IsNullOrEmpty(sg.Name) Then _SoundGroups.Add(sg)
        Next

        CurrKeyReadOnly.Close()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Add an installed package to the collection
    ''' </summary>
    Friend Sub AddInstalledPackage(ByVal Filename As String)
        ' There is no duplicate check, so adding the same filename twice stores it twice, both in
        ' the list and in the XML. The new node reaches disk at the next _XmlMan.Save.
        _InstalledPackages.Add(Filename)


        _XmlMan.CreateNode("package", "SoundPackager/settings/installed", Filename)
    End Sub

#End Region

#Region " Properties "

    Public Property CurrentSelectedPackage() As SoundPackage
        Get
            Return _CurrentSelectedPackage
        End Get
        Set(ByVal value As SoundPackage)
            _CurrentSelectedPackage = value
        End Set
    End Property

    Public ReadOnly Property ApplicationPath() As String
        Get
            Return _ApplicationPath
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so changes made by callers affect this configuration directly.
    ''' </summary>
    Public ReadOnly Property Packages() As List(Of SoundPackage)
        Get
            Return _Packages
        End Get
    End Property

    Public ReadOnly Property SystemSoundGroups() As SoundGroupCollection
        Get
            Return _SoundGroups
        End Get
    End Property

    Public ReadOnly Property PackageTempDataPath() As String
        Get
            Return _PackageTempDataPath
        End Get
    End Property

    Public ReadOnly Property PackageLiveDataPath() As String
        Get
            Return _PackageLiveDataPath
        End Get
    End Property

    Public Property MyPackagesPath() As String
        Get
            Return _MyPackagesPath
        End Get
        Set(ByVal value As String)
            ' Adds a trailing backslash if missing and saves right away; for example "D:\Sounds"
            ' is stored as "D:\Sounds\".
            _MyPackagesPath = value
            If Not _MyPackagesPath.EndsWith("\") Then _MyPackagesPath &= "\"

            SaveSettings()
        End Set
    End Property

    Public ReadOnly Property DebugOutputPath() As String
        Get
            Return _DebugOutputPath
        End Get
    End Property

    Public ReadOnly Property WindowsDefaultLabel() As String
        Get
            Return My.Resources.WindowsDefaultText
        End Get
    End Property

    Public ReadOnly Property NoSoundLabel() As String
        Get
            Return My.Resources.NoSoundText
        End Get
    End Property

    Public Property StartupFocusedPackage() As String
        Get
            Return _StartupFocusedPackage
        End Get
        Set(ByVal value As String)
            _StartupFocusedPackage = value
        End Set
    End Property

    Enum Os
        Windows2000
        WindowsXP
        Vista
    End Enum

    ''' <summary>
    ''' Maps the OS version: 5.0 gives Windows2000, 5.1 gives WindowsXP and any 6.x gives Vista.
    ''' Other versions, such as 5.2 or 10.0, reach End Get and return the enum default 0, which is
    ''' Windows2000.
    ''' </summary>
    Public ReadOnly Property SystemOs() As Os
        Get
            Dim v As System.Version = Environment.OSVersion.Version
            Select Case v.Major
                Case 5
                    Select Case v.Minor
                        Case 0
                            Return Os.Windows2000
                        Case 1
                            Return Os.WindowsXP
                    End Select
                Case 6
                    Return Os.Vista
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Used by the Password form, which calls SetSystemFont except on Vista.
    ''' </summary>
    Public ReadOnly Property SystemFontName() As String
        Get
            Select Case SystemOs
                Case Os.Windows2000, Os.WindowsXP
                    Return "Tahoma"

                Case Os.Vista
                    Return "Segoe UI"

                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The backup path for sound group files
    ''' </summary>
    Public Property PackageBackupPath() As String
        Get
            Return _PackageBackupPath
        End Get
        Set(ByVal value As String)
            _PackageBackupPath = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not save; the new value reaches the file at the next SaveSettings.
    ''' </summary>
    Public Property RanFirst() As Boolean
        Get
            Return _RanFirst
        End Get
        Set(ByVal value As Boolean)
            _RanFirst = value
        End Set
    End Property

    ''' <summary>
    ''' The path that contains the hash files
    ''' </summary>
    Public Property PackageHashPath() As String
        Get
            Return _PackageHashPath
        End Get
        Set(ByVal value As String)
            _PackageHashPath = value
        End Set
    End Property

    ''' <summary>
    ''' The all users packages path
    ''' </summary>
    ''' <remarks>The all users packages path</remarks>
    Public Property AllUsersPackagesPath() As String
        Get
            Return _AllUsersPackagesPath
        End Get
        Set(ByVal value As String)
            _AllUsersPackagesPath = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set the current applied package
    ''' </summary>
    Public Property CurrentAppliedPackage() As SoundPackage
        Get
            Return _CurrentAppliedPackage
        End Get
        Set(ByVal value As SoundPackage)
            _CurrentAppliedPackage = value
        End Set
    End Property

    Public Property TrialStartDate() As Date
        Get
            Return _TrialStartDate
        End Get
        Set(ByVal value As Date)
            _TrialStartDate = value
        End Set
    End Property

    Public Property TrialEndDate() As Date
        Get
            Return _TrialEndDate
        End Get
        Set(ByVal value As Date)
            _TrialEndDate = value
        End Set
    End Property

    Public Property TrialExpired() As Boolean
        Get
            Return _TrialExpired
        End Get
        Set(ByVal value As Boolean)
            _TrialExpired = value
        End Set
    End Property

    ''' <summary>
    ''' Get the list of all installed sound group packages
    ''' </summary>
    Public ReadOnly Property InstalledPackages() As List(Of String)
        Get
            Return _InstalledPackages
        End Get
    End Property

    ''' <summary>
    ''' Like RanFirst, the setter only changes memory; SaveSettings writes it as 1 or 0.
    ''' </summary>
    Public Property ApplyOnEdit() As Boolean
        Get
            Return _ApplyOnEdit
        End Get
        Set(ByVal value As Boolean)
            _ApplyOnEdit = value
        End Set
    End Property


#End Region

End Class
