Imports Jalmetro
Imports Jalmetro.Zip
Imports Jalmetro.Encryption
Imports System.IO
Imports Jalmetro.Builder
Imports System.Security.Cryptography
Imports System.Xml

''' <summary>
''' Manages sound packages stored as AES-encrypted zip archives. Loading decrypts and unzips a
''' .soundpack into a folder under the temp data root, parses its TripleDES-encrypted
''' SoundPackage.data XML into a SoundPackage with groups and sounds, and records an MD5 hash so an
''' unchanged archive is not extracted again. Saving writes the XML back into that folder, rezips
''' it, encrypts the zip over the package file and refreshes the hash. Applying copies the .wav
''' files into a live folder and writes scheme keys under HKCU AppEvents\Schemes, and removal and
''' the Windows-default reset undo them. All paths and the package list come from ModMain.Config,
''' and GetPackagePath ties each package to its temp folder by SystemName, so a package must be
''' loaded before it is saved, copied or applied.
''' </summary>
Public Class PackageManager

#Region " Declarations "

    ''' <summary>
    ''' Receives the package just loaded and the expected total, which is the .soundpack file count
    ''' plus one for the built-in default package, so a caller can show progress; packages that fail
    ''' to load produce no call.
    ''' </summary>
    Public Delegate Sub LoadPackageCallback(ByVal Package As SoundPackage, ByVal PackageCount As Integer)

    ''' <summary>
    ''' Passed unchanged to each SystemSoundGroup.Apply in ApplyPackage; what each value changes is
    ''' decided there.
    ''' </summary>
    Public Enum ApplyPackageType
        Enhanced
        Normal
    End Enum

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Replaces every space with an underscore and leaves all other characters alone, e.g. "My
    ''' Chimes" gives "My_Chimes"; a null name throws.
    ''' </summary>
    Public Shared Function FormatSystemName(ByVal PackageName As String) As String

        Return PackageName.Replace(" ", "_")

    End Function

    ''' <summary>
    ''' Builds a pattern from the file stem, so "Chimes.soundpack" searches for "Chimes.*" and finds
    ''' both the "Chimes.original" copy made by LoadPackages or CopyPackage and the tick-stamped
    ''' copies made by SavePackage. Replace removes every occurrence of the extension text in the
    ''' name, not only the trailing one.
    ''' </summary>
    Public Shared Function GetBackupFiles(ByVal package As SoundPackage) As FileInfo()

        Dim backupDir As DirectoryInfo
        Dim package_file As New FileInfo(package.FilePath)

        backupDir = New DirectoryInfo(ModMain.Config.PackageBackupPath)
        Return backupDir.GetFiles(package_file.Name.Replace(package_file.Extension, String.Empty) & ".*")

    End Function

    ''' <summary>
    ''' Returns Nothing when the file is missing, extraction fails, the package has no SystemName or
    ''' its folder would fall outside the temp data root; otherwise returns the package with
    ''' metadata, preview icon and sound groups filled in. Restore treats PackageFile as a backup
    ''' copy: it always re-extracts and places the content into the folder of the matching live
    ''' package.
    ''' </summary>
    Public Shared Function LoadPackage(ByVal PackageFile As FileInfo, _
        Optional ByVal Restore As Boolean = False) As SoundPackage

        If (PackageFile Is Nothing OrElse Not PackageFile.Exists) Then Return Nothing
        Dim sysSound As SystemSound, sysSoundGroup As SystemSoundGroup
        Dim package As SoundPackage = New SoundPackage(), soundNodes As XmlNodeList
        Dim groupNodes As List(Of XmlNode), iconPath As String, regKey As Microsoft.Win32.RegistryKey
        Dim xmlDoc As XmlManager, hash As String, tempHash As PackageHash, packageDir As String
        Dim hashMatch As Boolean
        Dim packageRegPath As String, xmlText As String
        Dim originalDir As String
        packageDir = String.Empty
        ' A stored hash equal to the archive's current hash means the temp folder from an earlier
        ' load or save still matches this file, so extraction is skipped and that folder is
        ' reused.
        hash = GetPackageHash(PackageFile.FullName)
        tempHash = GetTempHash(PackageFile.Name)
        hashMatch = hash.Equals(tempHash.Hash)
        ' A restore always extracts, since the backup being restored is a different file from the
        ' one the stored hash describes.
        If (Restore) Then hashMatch = False
        If (Not hashMatch) Then
            packageDir = ExtractPackage(PackageFile.FullName)
        Else
            packageDir = tempHash.DataPath
        End If
        ' ExtractPackage returns String.Empty on any failure, and a hash record without a path
        ' gives an empty or missing DataPath, so both end the load here.
        If (packageDir Is Nothing OrElse packageDir.Equals(String.Empty)) Then Return Nothing
        ' A backup such as "Chimes.original" is redirected to "Chimes.soundpack" in
        ' MyPackagesPath, so the returned package's FileName, FilePath and the stored hash all
        ' refer to the live package file.
        If (Restore) Then PackageFile = New FileInfo(ModMain.Config.MyPackagesPath & PackageFile.Name.Replace(PackageFile.Extension, ".soundpack"))
        ' The data file holds encrypted text, so it must be decrypted before XmlManager can parse
        ' it; the same key pair encrypts it again in the save methods.
        xmlText = LoadXmlFromDataFile(packageDir)
        'we now need to decrypt the package data file
        xmlText = TripleDESEncrypt.DecryptString(xmlText, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        xmlDoc = New XmlManager(xmlText, XmlManager.XML_TYPE.XML_STRING)
        package.FileName = PackageFile.Name
        package.FilePath = PackageFile.FullName
        package.Name = xmlDoc.Item("SoundPackage/name", "", False)
        package.Author = xmlDoc.Item("SoundPackage/author", "", False)
        package.Copyright = xmlDoc.Item("SoundPackage/copyright", "", False)
        package.Version = xmlDoc.Item("SoundPackage/version", "", False)
        package.Email = xmlDoc.Item("SoundPackage/email", "", False)
        package.Website = xmlDoc.Item("SoundPackage/website", "", False)
        package.PreviewIconFilename = xmlDoc.Item("SoundPackage/preview/icon", "", False)
        package.PreviewSound = xmlDoc.Item("SoundPackage/preview/sound", "", False)
        package.Notes = xmlDoc.Item("SoundPackage/notes", "", False)
        'Allow copy should really NEVER be false unless the packager
        'is specifically stating that it be false for the sensible
        'reason
        Dim allowCopy As String = xmlDoc.Item("SoundPackage/allowcopy", "", False)
        ' An empty node leaves AllowCopy at the SoundPackage default; any other text goes through
        ' Boolean.TryParse, which accepts "True" or "false" in any case and sets AllowCopy to
        ' False for text such as "yes".
        If (Not String.IsNullOrEmpty(allowCopy)) Then Boolean.TryParse(allowCopy, package.AllowCopy)
        Dim password As String = xmlDoc.Item("SoundPackage/password", "", False)
        ' The password is encrypted a second time inside the already decrypted XML, and
        ' SavePackageXml writes it the same way; an empty node leaves Password untouched.
        If (Not String.IsNullOrEmpty(password)) Then
            'we really only want to decrpyt this here if we have to set the password
            package.Password = Jalmetro.Encryption.TripleDESEncrypt.DecryptString(password, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")

        End If
        ' GetPackagePath, the scheme registry keys and the live folder are all named from
        ' SystemName, so a package without one cannot be used.
        If (package.SystemName.Equals(String.Empty)) Then Return Nothing
        ' Rejects a SystemName that, joined to the temp data root, resolves outside that root or
        ' to the root itself, e.g. one containing "..\"; IsInsideFolder explains the check.
        If (Not PackageManager.IsInsideFolder(ModMain.Config.PackageTempDataPath, ModMain.Config.PackageTempDataPath & package.SystemName)) Then Return Nothing
        Dim dirInfo As New DirectoryInfo(packageDir)
        ' Kept so the GUID-named extraction folder can be removed after its content has moved to
        ' the SystemName folder.
        originalDir = packageDir

        ' A fresh extraction sits in a GUID-named folder; packageDir is re-pointed to the sibling
        ' folder named by SystemName. Any old folder of that name is emptied, and removed unless
        ' restoring, because a restore moves files into it one by one instead of renaming.
        If (Not hashMatch) Then
            packageDir = packageDir.Replace(dirInfo.Name, package.SystemName)
            'move extracted data folder to new folder if package isnt system folder.
            If (Directory.Exists(packageDir)) Then
                Try
                    PackageManager.DeleteFiles(packageDir)
                    If (Not Restore) Then Directory.Delete(packageDir, True)
                Catch ex As System.IO.IOException
                End Try
            End If
        End If
        ' Only top-level files are moved on restore; on a normal fresh load the whole GUID folder
        ' is renamed. On a hash match dirInfo already is the stored folder, so nothing moves.
        If (Restore) Then
            For Each f As FileInfo In dirInfo.GetFiles()
                f.MoveTo(packageDir & "\" & f.Name)
            Next
        Else
            If (dirInfo.Exists And Not hashMatch) Then
                dirInfo.MoveTo(packageDir)
            End If
        End If

        dirInfo = Nothing
        ' After a rename the GUID folder no longer exists, so this mainly clears what a restore
        ' leaves behind. IOExceptions here and above are swallowed so a locked file does not stop
        ' the load.
        If (Directory.Exists(originalDir) And Not hashMatch) Then
            Try
                PackageManager.DeleteFiles(originalDir)
                Directory.Delete(originalDir, True)
            Catch ex As System.IO.IOException
            End Try
        End If
        'store this hash for future reference
        PackageManager.StoreTempHash(PackageFile.FullName, packageDir)
        'first thing we do is find the icon filename
        iconPath = xmlDoc.Item("SoundPackage/preview/icon", "", False)
        ' The icon name comes from the package XML, so it is resolved against the package folder
        ' and must stay inside it; a name such as "..\x.png" is ignored and PreviewIcon stays
        ' unset.
        If (iconPath IsNot Nothing AndAlso Not iconPath.Equals(String.Empty)) Then

            iconPath = packageDir & "\" & iconPath
            If (PackageManager.IsInsideFolder(packageDir, iconPath) AndAlso File.Exists(iconPath)) Then
                package.PreviewIcon = Jalmetro.Drawing.Graphics.CreateThumbnail(iconPath, SoundPackage.PreviewIconWidth, SoundPackage.PreviewIconHeight)
            End If

        End If

        'if we have a null list, no sound groups
        groupNodes = xmlDoc.List("SoundPackage/groups/group")
        ' A package without a groups list is still valid and returns with metadata only.
        If (groupNodes Is Nothing) Then Return package

        'get the current scheme name key
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes\Apps")
        ' The key's Name includes the hive, e.g. "HKEY_CURRENT_USER\AppEvents\Schemes\Apps";
        ' stripping the hive leaves the relative path every group key is built on.
        packageRegPath = regKey.Name.Replace("HKEY_CURRENT_USER\", String.Empty)
        regKey.Close()

        Dim systemGroupName As String, systemKeyName As String, soundName As String
        ' Each <group> is named by its name attribute, or by its zero-based position when the
        ' attribute is missing or empty, e.g. the third unnamed group becomes "2" with key
        ' "AppEvents\Schemes\Apps\2".
        For t = 0 To groupNodes.Count - 1
            With groupNodes(t)

                systemGroupName = String.Empty
                If (.Attributes IsNot Nothing AndAlso .Attributes.Count > 0 AndAlso .Attributes("name") IsNot Nothing) Then
                    systemGroupName = .Attributes("name").Value
                End If
                If (systemGroupName Is Nothing OrElse systemGroupName.Equals(String.Empty)) Then
                    systemGroupName = t.ToString

                End If
                systemKeyName = packageRegPath & "\" & systemGroupName
                sysSoundGroup = New SystemSoundGroup(systemKeyName, systemGroupName, systemGroupName, package.SystemName)
                soundNodes = .SelectNodes("sound")
                ' A group without any <sound> children is not added to the package. Sounds without
                ' a name attribute are skipped, so a group whose sounds are all unnamed is still
                ' added, with no sounds.
                If (soundNodes IsNot Nothing AndAlso soundNodes.Count <> 0) Then
                    For v = 0 To soundNodes.Count - 1
                        With soundNodes(v)
                            'get the specific sound
                            soundName = String.Empty
                            If (.Attributes IsNot Nothing AndAlso .Attributes.Count > 0 AndAlso .Attributes("name") IsNot Nothing) Then
                                soundName = .Attributes("name").Value
                            End If
                            If (soundName Is Nothing) Then
                                Continue For
                            ElseIf (soundName.Equals(String.Empty)) Then
                                Continue For
                            End If
                            ' The sound element's text is the file used for this event in the
                            ' package's scheme; the attribute only names the event.
                            sysSound = New SystemSound(systemKeyName, soundName, sysSoundGroup)
                            sysSound.SchemeSound = .InnerText
                            sysSoundGroup.Sounds.Add(sysSound)
                        End With
                    Next
                    package.SoundGroups.Add(sysSoundGroup)
                End If
            End With
        Next

        Return package

    End Function

    ''' <summary>
    ''' Adds the built-in Windows default package first; it has no file behind it, is flagged
    ''' SystemPackage and cannot be copied. The user's package folder is created when missing, and
    ''' only its top-level .soundpack files are loaded, so files moved to its "Removed" subfolder
    ''' stay out.
    ''' </summary>
    Public Shared Sub LoadPackages(ByVal Callback As PackageManager.LoadPackageCallback)

        Dim package As SoundPackage, defaultPackage As New SoundPackage()
        Dim packageDir As DirectoryInfo, packageFiles As FileInfo()

        defaultPackage.AllowCopy = False
        defaultPackage.Author = "Microsoft Corporation"
        defaultPackage.Name = "Windows Default"
        defaultPackage.SystemPackage = True
        ModMain.Config.Packages.Add(defaultPackage)

        packageDir = New DirectoryInfo(ModMain.Config.MyPackagesPath)
        If (Not packageDir.Exists) Then packageDir.Create()
        packageFiles = packageDir.GetFiles("*.soundpack")
        Callback.Invoke(defaultPackage, packageFiles.Length + 1)

        For Each pack As FileInfo In packageFiles

            If (pack Is Nothing) Then Continue For
            If (Not pack.Exists) Then Continue For
            ' Keeps only files whose extension is exactly .soundpack in any letter case.
            If (pack.Extension.ToLower = ".soundpack") Then

                package = PackageManager.LoadPackage(pack, False)
                ' On first sight each package file is copied to the backup folder as
                ' "Name.original"; it is never overwritten, so it keeps the earliest copy, and it
                ' is made even when the load fails.
                Dim fileName As String = ModMain.Config.PackageBackupPath & pack.Name.Replace(pack.Extension, ".original")
                If (Not File.Exists(fileName)) Then
                    pack.CopyTo(fileName)
                End If
                If (package IsNot Nothing) Then
                    ModMain.Config.Packages.Add(package)
                    Callback.Invoke(package, packageFiles.Length + 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clones the package, gives it a name whose temp folder does not exist yet, copies the
    ''' source's top-level temp files into that folder, then saves it as a new .soundpack, adds it
    ''' to the config list and makes its ".original" backup.
    ''' </summary>
    Public Shared Function CopyPackage(ByVal Package As SoundPackage) As SoundPackage

        Dim newPackage As SoundPackage
        Dim packageDir As DirectoryInfo, files As FileInfo(), oldPackagePath As String, newPackagePath As String
        Dim sourceFile As FileInfo, newDir As DirectoryInfo, counter As Integer

        newPackage = CType(Package.Clone(), SoundPackage)
        newPackage.Name = "Copy of " & Package.Name
        oldPackagePath = PackageManager.GetPackagePath(Package)
        newPackagePath = PackageManager.GetPackagePath(newPackage) & Package.FileName
        newDir = New DirectoryInfo(PackageManager.GetPackagePath(newPackage))
        counter = 1
        ' Tries "Copy(1) of X", "Copy(2) of X" and so on, rebuilding the folder path after each
        ' rename; the loop only ends because GetPackagePath changes as the name changes.
        While newDir.Exists
            newPackage.Name = "Copy(" & counter & ") of " & Package.Name
            newPackagePath = PackageManager.GetPackagePath(newPackage)
            newDir = New DirectoryInfo(newPackagePath)
            counter += 1
        End While


        packageDir = New DirectoryInfo(oldPackagePath)
        ' Only top-level files of the source folder are copied; subfolders are not.
        files = packageDir.GetFiles

        If (Not newDir.Exists) Then newDir.Create()
        For q = 0 To files.Length - 1
            sourceFile = files(q)
            sourceFile.CopyTo(newDir.FullName & sourceFile.Name, True)
            sourceFile = Nothing
        Next

        'releasing resources
        packageDir = Nothing

        'save new package, create and place backup
        'that way the newly created package becomes the
        'backup to this copy
        newPackage.FileName = newPackage.Name & ".soundpack"
        ' The new package file goes straight into MyPackagesPath under its new name; Backup is
        ' False because no earlier file exists to back up, and SoundsOnly is False so the new name
        ' and all metadata reach the XML.
        newPackage.FilePath = ModMain.Config.MyPackagesPath & newPackage.FileName
        PackageManager.SavePackage(newPackage, True, False)
        'add it to the config so it shows up instantly on
        'the users home screen
        ModMain.Config.Packages.Add(newPackage)

        'now we need to copy the backup file
        'that way there is only one original file
        Dim currFile As FileInfo, backupName As String

        ' The freshly saved copy becomes its own ".original", so restoring the copy returns to
        ' this state rather than to the source package's backup.
        currFile = New FileInfo(newPackage.FilePath)
        backupName = ModMain.Config.PackageBackupPath & currFile.Name.Replace(currFile.Extension, ".original")
        If (Not File.Exists(backupName)) Then
            currFile.CopyTo(backupName)
        End If

        Return newPackage

    End Function

    ''' <summary>
    ''' Order matters: back up the old package file, rewrite SoundPackage.data in the temp folder,
    ''' zip the folder into an archive inside it, encrypt that archive over Package.FilePath, delete
    ''' the plain archive, then store the new hash so the next load reuses this folder.
    ''' </summary>
    Public Shared Sub SavePackage(ByVal Package As SoundPackage, _
        Optional ByVal Backup As Boolean = True, _
        Optional ByVal SoundsOnly As Boolean = False)

        Dim packagePath As String = CType(PackageManager.GetPackagePath(Package), String)
        Dim archivePath As String = packagePath & Package.FileName, packageDir As DirectoryInfo
        Dim zip As FastZip, currFile As FileInfo, backupName As String

        'get the package physical installation path
        packageDir = New DirectoryInfo(packagePath)
        currFile = New FileInfo(Package.FilePath)
        ' The backup is named by the stem plus the current tick count, e.g. "Chimes.<ticks>", so
        ' saves never overwrite each other and GetBackupFiles finds them all with "Chimes.*".
        If (Backup AndAlso File.Exists(currFile.FullName)) Then
            backupName = ModMain.Config.PackageBackupPath & currFile.Name.Replace(currFile.Extension, "." & DateTime.Now.Ticks)
            currFile.CopyTo(backupName, True)
        End If
        'write the new xml manager with the current package object
        If (SoundsOnly) Then
            ' SoundsOnly rewrites only group and sound nodes and leaves name, author, password and
            ' the other metadata in the data file as they are.
            PackageManager.SavePackageSoundsXml(Package)
        Else
            PackageManager.SavePackageXml(Package)
        End If

        ' This check comes after the XML write, which itself reads and writes inside this folder.
        If (Not packageDir.Exists) Then
            ModMain.ErrorMessage(My.Resources.SavePackageErrorText, My.Resources.ErrorSavingPackageText)
            Return
        End If

        Dim workingDir As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(packagePath)
        zip = New FastZip()
        ' The archive is written into the folder being zipped, so the filter's two patterns are
        ' needed: one matches the .soundpack archive itself, the other the
        ' SoundPackage.data.backup copies the XML writers leave beside the data file.
        zip.CreateZip(archivePath, packagePath, True, "-\.soundpack$;-\.backup", String.Empty)
        'the package folder may be deleted later, so it must not stay the working folder
        Directory.SetCurrentDirectory(workingDir)

        'we now need to encrypt the file
        Dim packageFile As New FileInfo(archivePath), buffer As Byte()
        ' The whole plain archive is read into memory; the array bound is length minus one, and
        ' CInt caps the size at what an Integer can hold.
        buffer = New Byte(CInt(packageFile.Length - 1)) {}
        Using fs As New FileStream(archivePath, FileMode.Open, FileAccess.Read)
            fs.Read(buffer, 0, buffer.Length)
        End Using

        Dim encrypted As Byte()
        ' The same AES key pair is used by ExtractPackage to decrypt, so these values must stay in
        ' step.
        encrypted = AesEncrypt.Encrypt(buffer, "<AES_KEY>", "<AES_IV>")

        ' The old package file is removed first and then rewritten from scratch with the encrypted
        ' bytes.
        If (File.Exists(Package.FilePath)) Then File.Delete(Package.FilePath)

        Using fs As New FileStream(Package.FilePath, FileMode.Create, FileAccess.Write)
            fs.Write(encrypted, 0, encrypted.Length)
        End Using

        'release lock on file now, so we can delete it
        packageFile.Delete()
        packageFile = Nothing

        ' Records the hash of the file just written together with the temp folder, so LoadPackage
        ' finds a match and skips extraction next time.
        PackageManager.StoreTempHash(currFile.FullName, packagePath)

    End Sub

    ''' <summary>
    ''' Returns the raw, still encrypted text of SoundPackage.data. LoadPackage passes a folder
    ''' without a trailing separator, while the save methods pass GetPackagePath, which ends in one;
    ''' the doubled separator that follows is still accepted as a path.
    ''' </summary>
    Private Shared Function LoadXmlFromDataFile(ByVal PackagePath As String) As String

        Dim dataPath As String, data As String = String.Empty
        dataPath = PackagePath & "\" & "SoundPackage.data"
        Using fs As New FileStream(dataPath, FileMode.Open, FileAccess.Read)
            Using sr As New StreamReader(fs)
                data = sr.ReadToEnd()
            End Using
        End Using
        Return data

    End Function

    ''' <summary>
    ''' Like SavePackageXml but only merges groups and sounds into the existing data file, leaving
    ''' every metadata node untouched.
    ''' </summary>
    Private Shared Sub SavePackageSoundsXml(ByVal Package As SoundPackage)

        'This method only invokes if weve saved a spackage
        'and the user has selected the own sound scheme
        'the condition that weve done this carries with it
        'the condition that we already have generated an xml data file for the package
        Dim currFile As FileInfo, xmlPath As String
        Dim xml As XmlManager, packagePath As String = PackageManager.GetPackagePath(Package)
        Dim groupNode As XmlNode, groupNameParts() As String, soundNameParts() As String
        Dim xPath As String, xmlText As String
        'grab the current SoundPackage's SoundPackage/xml data file
        xmlText = PackageManager.LoadXmlFromDataFile(packagePath)
        'we now need to decrypt the package data file
        xmlText = TripleDESEncrypt.DecryptString(xmlText, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        xml = New XmlManager(xmlText, XmlManager.XML_TYPE.XML_STRING)
        'we now have to loop through the package construct it's groups
        For s As Integer = 0 To Package.SoundGroups.Count - 1

            With Package.SoundGroups(s)

                ' An apostrophe cannot appear inside a single-quoted XPath literal, so such names
                ' become a concat call. "Bob's" splits into "Bob" and "s" and yields concat('Bob',
                ' "'", 's'); names without an apostrophe are simply quoted.
                xPath = .SystemName
                If (xPath.Contains("'")) Then
                    groupNameParts = xPath.Split("'"c)
                    xPath = "'"
                    For y As Integer = 0 To groupNameParts.Length - 1
                        xPath &= groupNameParts(y) & "'"
                        If (y <> groupNameParts.Length - 1) Then
                            xPath &= ", ""'"", '"
                        End If
                    Next
                    xPath = "SoundPackage/groups//group[@name=concat(" & xPath & ")]"
                Else
                    xPath = "SoundPackage/groups//group[@name='" & xPath & "']"
                End If
                'now we have to see if there's a group in this particular
                'soundpackage
                groupNode = xml.SelectNode(xPath)
                ' A group the file lacks is appended under SoundPackage/groups with its name
                ' attribute set to SystemName, so the next save finds it by the same lookup.
                If (groupNode Is Nothing) Then
                    'doesnt exist lets create it then
                    groupNode = xml.CreateReturnNode("group", "SoundPackage/groups", "")
                    xml.CreateAttributeOnNode("name", groupNode, .SystemName)
                End If
            End With
            'we now have the group or we've created it
            'if it's been created, means there wasnt even one sound
            'add to it, so be careful about this,
            'we may have to scrute implmenting this
            'then we need to update or create the sound that we want
            For sn As Integer = 0 To Package.SoundGroups(s).Sounds.Count - 1

                With Package.SoundGroups(s).Sounds(sn)
                    ' Sound names get the same apostrophe handling as group names. The lookup
                    ' spans the whole document, so the first <sound> with this name in any group
                    ' is the one updated, and a new node is appended to groupNode only when none
                    ' exists anywhere.
                    xPath = .Name
                    If (xPath.Contains("'")) Then
                        soundNameParts = xPath.Split("'"c)
                        xPath = "'"
                        For y As Integer = 0 To soundNameParts.Length - 1
                            xPath &= soundNameParts(y) & "'"
                            If (y <> soundNameParts.Length - 1) Then
                                xPath &= ", ""'"", '"
                            End If
                        Next
                        xPath = "//sound[@name=concat(" & xPath & ")]"
                    Else
                        xPath = "//sound[@name='" & xPath & "']"
                    End If
                    Dim sndNode As XmlNode = xml.SelectNode(xPath)
                    ' A new sound element gets its name attribute and text; the text is then set
                    ' again below for both new and existing nodes.
                    If (sndNode Is Nothing) Then
                        'create it then, since we don't have one, no changes would be made
                        Dim xn As XmlNode, att As XmlAttribute
                        xn = xml.XmlDoc.CreateNode(XmlNodeType.Element, "sound", String.Empty)
                        att = xml.XmlDoc.CreateAttribute("name")
                        att.Value = .Name
                        xn.Attributes.Append(att)
                        xn.InnerText = .SchemeSound
                        groupNode.AppendChild(xn)
                        sndNode = xn
                    End If
                    'no matter what, set new value
                    sndNode.InnerText = .SchemeSound

                End With

            Next

        Next
        'creation of the new file

        xmlPath = packagePath & "SoundPackage.data"
        ' The previous data file is kept as SoundPackage.data.backup, overwritten on every save
        ' and excluded from the archive by SavePackage's zip filter.
        currFile = New FileInfo(xmlPath)
        If (currFile.Exists) Then
            currFile.CopyTo(currFile.FullName & ".backup", True)
        End If
        currFile = Nothing
        'we now need to encrypt some data
        'retrieve the xmlText
        xmlText = TripleDESEncrypt.EncryptString(xml.Xml, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        ' FileMode.Create truncates the old file, so the new encrypted text replaces it
        ' completely.
        Using fs As New FileStream(xmlPath, FileMode.Create, FileAccess.Write)
            'write to the file
            Using sw As New StreamWriter(fs)
                sw.Write(xmlText)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Writes every metadata field, makes sure the allowcopy and password nodes exist, then merges
    ''' groups and sounds. Nodes are only added or updated, never removed, so groups and sounds
    ''' absent from the package stay in the file.
    ''' </summary>
    Private Shared Sub SavePackageXml(ByVal Package As SoundPackage)

        Dim currFile As FileInfo, xmlPath As String
        Dim xml As XmlManager, packagePath As String = PackageManager.GetPackagePath(Package)
        Dim groupNode As XmlNode, groupNameParts() As String, soundNameParts() As String
        Dim xPath As String, xmlText As String
        'grab the current SoundPackage's SoundPackage/xml data file
        xmlText = PackageManager.LoadXmlFromDataFile(packagePath)
        'we now need to decrypt the package data file
        xmlText = TripleDESEncrypt.DecryptString(xmlText, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        xml = New XmlManager(xmlText, XmlManager.XML_TYPE.XML_STRING)
        xml.Item("SoundPackage/name", "", False) = Package.Name
        xml.Item("SoundPackage/author", "", False) = Package.Author
        xml.Item("SoundPackage/copyright", "", False) = Package.Copyright
        xml.Item("SoundPackage/version", "", False) = Package.Version
        xml.Item("SoundPackage/email", "", False) = Package.Email
        xml.Item("SoundPackage/website", "", False) = Package.Website
        xml.Item("SoundPackage/preview/icon", "", False) = Package.PreviewIconFilename
        xml.Item("SoundPackage/preview/sound", "", False) = Package.PreviewSound
        xml.Item("SoundPackage/notes", "", False) = Package.Notes
        ' Data files that predate allowcopy and password lack those nodes, so they are created
        ' here before being set.
        PackageManager.VerifyPackageXml(xml)
        xml.Item("SoundPackage/allowcopy", "", False) = Package.AllowCopy.ToString()
        If (Not String.IsNullOrEmpty(Package.Password)) Then
            ' The password is encrypted on its own before the whole XML is encrypted again;
            ' LoadPackage undoes both layers. An empty password writes an empty node, which
            ' LoadPackage reads as no password.
            xml.Item("SoundPackage/password", "", False) = Jalmetro.Encryption.TripleDESEncrypt.EncryptString(Package.Password, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        Else
            xml.Item("SoundPackage/password", "", False) = String.Empty
        End If
        'we now have to loop through the package construct it's groups
        For s As Integer = 0 To Package.SoundGroups.Count - 1

            With Package.SoundGroups(s)

                xPath = .SystemName
                If (xPath.Contains("'")) Then
                    groupNameParts = xPath.Split("'"c)
                    xPath = "'"
                    For y As Integer = 0 To groupNameParts.Length - 1
                        xPath &= groupNameParts(y) & "'"
                        If (y <> groupNameParts.Length - 1) Then
                            xPath &= ", ""'"", '"
                        End If
                    Next
                    xPath = "SoundPackage/groups//group[@name=concat(" & xPath & ")]"
                Else
                    xPath = "SoundPackage/groups//group[@name='" & xPath & "']"
                End If
                'now we have to see if there's a group in this particular
                'soundpackage
                groupNode = xml.SelectNode(xPath)
                If (groupNode Is Nothing) Then
                    'doesnt exist lets create it then
                    groupNode = xml.CreateReturnNode("group", "SoundPackage/groups", "")
                    xml.CreateAttributeOnNode("name", groupNode, .SystemName)
                End If
            End With
            'we now have the group or we've created it
            'if it's been created, means there wasnt even one sound
            'add to it, so be careful about this,
            'we may have to scrute implmenting this
            'then we need to update or create the sound that we want
            For sn As Integer = 0 To Package.SoundGroups(s).Sounds.Count - 1

                With Package.SoundGroups(s).Sounds(sn)
                    xPath = .Name
                    If (xPath.Contains("'")) Then
                        soundNameParts = xPath.Split("'"c)
                        xPath = "'"
                        For y As Integer = 0 To soundNameParts.Length - 1
                            xPath &= soundNameParts(y) & "'"
                            If (y <> soundNameParts.Length - 1) Then
                                xPath &= ", ""'"", '"
                            End If
                        Next
                        xPath = "//sound[@name=concat(" & xPath & ")]"
                    Else
                        xPath = "//sound[@name='" & xPath & "']"
                    End If
                    Dim sndNode As XmlNode = xml.SelectNode(xPath)
                    If (sndNode Is Nothing) Then
                        'create it then, since we don't have one, no changes would be made
                        Dim xn As XmlNode, att As XmlAttribute
                        xn = xml.XmlDoc.CreateNode(XmlNodeType.Element, "sound", String.Empty)
                        att = xml.XmlDoc.CreateAttribute("name")
                        att.Value = .Name
                        xn.Attributes.Append(att)
                        xn.InnerText = .SchemeSound
                        groupNode.AppendChild(xn)
                        sndNode = xn
                    End If
                    'no matter what, set new value
                    sndNode.InnerText = .SchemeSound

                End With

            Next

        Next
        'creation of the new file
        xmlPath = packagePath & "SoundPackage.data"
        currFile = New FileInfo(xmlPath)
        If (currFile.Exists) Then
            currFile.CopyTo(currFile.FullName & ".backup", True)
        End If
        currFile = Nothing
        'we now need to encrypt some data
        'retrieve the xmlText
        xmlText = TripleDESEncrypt.EncryptString(xml.Xml, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        Using fs As New FileStream(xmlPath, FileMode.Create, FileAccess.Write)
            'write to the file
            Using sw As New StreamWriter(fs)
                sw.Write(xmlText)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Creates each node empty, and only when it is missing, so repeated saves never add
    ''' duplicates.
    ''' </summary>
    Private Shared Sub VerifyPackageXml(ByRef PackageXml As XmlManager)
        ' Add check for the new nodes (older SPKs may not have this setup.
        If Not PackageXml.NodeExists("SoundPackage/allowcopy") Then
            PackageXml.CreateNode("allowcopy", "SoundPackage", "")
        End If
        If Not PackageXml.NodeExists("SoundPackage/password") Then
            PackageXml.CreateNode("password", "SoundPackage", "")
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the live folder from the package's temp folder, registers the scheme's display
    ''' name, lets each group apply its sounds, then makes this scheme the selected one and records
    ''' it in the config. A copy failure returns before any registry change, leaving a partly filled
    ''' live folder.
    ''' </summary>
    Public Shared Sub ApplyPackage(ByVal Package As SoundPackage, ByVal applyType As PackageManager.ApplyPackageType)

        'first we need to get the temp package data
        Dim tempWavDir As DirectoryInfo, tempWavFiles As FileInfo()
        Dim tempPackagePath As String = ModMain.Config.PackageTempDataPath & Package.SystemName
        tempWavDir = New DirectoryInfo(tempPackagePath)
        'we need to kill any other directory.
        'so we going to see if the live date directory
        'even exists. if it does, destroy it.
        Dim livePackageDirPath As String = ModMain.Config.PackageLiveDataPath & Package.SystemName
        Dim liveDir As New DirectoryInfo(livePackageDirPath)
        ' The live folder is removed recursively and recreated so no .wav from an earlier apply
        ' survives.
        If (liveDir.Exists) Then
            liveDir.Delete(True)
        End If
        liveDir.Create()
        'get the wav files we'll be working with.
        tempWavFiles = tempWavDir.GetFiles("*.wav")
        'we've moved all the temp data, now lets copy 
        'it to the actual live data!
        Try

            For e1 As Integer = 0 To tempWavFiles.Length - 1
                ' Only top-level *.wav files are copied, overwriting any of the same name.
                tempWavFiles(e1).CopyTo(liveDir.FullName & "\" & tempWavFiles(e1).Name, True)
            Next
        Catch e As IO.IOException
            ModMain.ErrorMessage(My.Resources.ApplyPackageText, My.Resources.ErrorApplyingPackageText & Package.Name & " SoundPackage.")
            Return
        End Try

        Dim regKey As Microsoft.Win32.RegistryKey

        'this key we dont want in an array, we want in an
        'actual microsoft.win32.registry key obj
        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("AppEvents\Schemes\Names\" & Package.SystemName)
        ' The default value of AppEvents\Schemes\Names\<SystemName> holds the display name shown
        ' for the scheme.
        regKey.SetValue("", Package.Name)
        regKey.Close()

        'we now need to assign the sound package
        'this is gonna take some time because it's not like 
        'normal routines of apply to a set of textfields
        'and having those changes available everywhere
        'need to make sure we check for the preview sound set

        'now we have to loop through the package construct it's groups
        For s As Integer = 0 To Package.SoundGroups.Count - 1
            Package.SoundGroups.Item(s).Apply(applyType)
        Next

        ' The selected scheme name is written only after every group has applied, and
        ' GetAppliedPackage and RemovePackage read this same value.
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes", True)
        regKey.SetValue(Nothing, Package.SystemName)
        regKey.Close()
        regKey = Nothing

        ModMain.Config.CurrentAppliedPackage = Package

    End Sub

    ''' <summary>
    ''' Returns the loaded package whose SystemName matches the selected scheme name exactly,
    ''' including case, or Nothing when none matches.
    ''' </summary>
    Public Shared Function GetAppliedPackage() As SoundPackage

        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes", True)
        Dim schemeName As String = regKey.GetValue(Nothing, String.Empty)
        regKey.Close()
        ' GetValue already returns the given empty default for a missing value; this guard covers
        ' the value being present but null.
        If (schemeName Is Nothing) Then schemeName = String.Empty
        For c As Integer = 0 To ModMain.Config.Packages.Count - 1
            With ModMain.Config.Packages.Item(c)
                If (.SystemName.Equals(schemeName)) Then Return ModMain.Config.Packages(c)
            End With
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Deselects the scheme when it is the selected one, deletes its Names key, lets each group
    ''' remove itself, deletes the temp and live folders, then deletes the package file or moves it
    ''' into a "Removed" subfolder. Folder errors are only logged; only a failure with the package
    ''' file returns False and keeps the package in the config list, while its hash file is deleted
    ''' either way.
    ''' </summary>
    Public Shared Function RemovePackage(ByVal Package As SoundPackage, ByVal Delete As Boolean) As Boolean

        Dim removed As Boolean = True, regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes", True)
        If (regKey Is Nothing) Then
            ModMain.ErrorMessage(My.Resources.RemovePackageText, My.Resources.ErrorRemovingPackageText, TaskDialog.TaskIcon.ShieldError)
            Return False
        End If
        Dim schemeName As String = regKey.GetValue(Nothing, String.Empty)
        If (schemeName Is Nothing) Then schemeName = String.Empty

        ' Compared without case, so a selected scheme differing only in letter case is still
        ' cleared.
        If (schemeName.ToLower().Equals(Package.SystemName.ToLower())) Then
            regKey.SetValue(Nothing, String.Empty)
        End If
        regKey.Close()
        regKey = Nothing

        'delete the key REGARDLESS if we are uninstalling the package or not.
        Dim key As String = "AppEvents\Schemes\Names\" & Package.SystemName
        ' CreateSubKey opens or creates the key, so DeleteSubKeyTree always has a key to delete
        ' and does not throw when the package never registered one.
        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
        If (regKey IsNot Nothing) Then
            regKey.Close()
            regKey = Nothing
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(key)
        End If
        For s As Integer = 0 To Package.SoundGroups.Count - 1
            Package.SoundGroups.Item(s).Remove()
        Next

        Dim packagePath As String, packageDir As DirectoryInfo, files As FileInfo()
        Dim f As FileInfo
        packagePath = PackageManager.GetPackagePath(Package)

        Try
            'dont bother with this if the path doesnt exist
            If (Directory.Exists(packagePath)) Then

                packageDir = New DirectoryInfo(packagePath)
                files = packageDir.GetFiles()

                ' Any failure jumps to the catch, leaving the remaining files and the folder in
                ' place.
                For e As Integer = 0 To files.Length - 1

                    f = files(e)
                    f.Delete()
                    f = Nothing

                Next

                packageDir.Delete(True)
                packageDir = Nothing

            End If

        Catch ex As Exception
            ModMain.DebugWrite("Sound Packager encountered an error while removing temporary files." & ControlChars.NewLine & ControlChars.NewLine & "Sound Packager will attempt to continue removing the package.")
        End Try
        Dim livePath As String, liveDir As DirectoryInfo
        livePath = ModMain.Config.PackageLiveDataPath & Package.SystemName
        Try
            liveDir = New DirectoryInfo(livePath)
            If (liveDir.Exists) Then
                liveDir.Delete(True)
            End If
            liveDir = Nothing
        Catch ex As Exception
            ModMain.DebugWrite("Sound Packager encountered an error while removing sound files." & ControlChars.NewLine & ControlChars.NewLine & "Sound Packager will attempt to continue removing the package.")
        End Try
        Dim packageFilePath As String, packageFile As FileInfo

        packageFilePath = ModMain.Config.MyPackagesPath & Package.FileName
        packageFile = New FileInfo(packageFilePath)

        'yes we can optimize this, but ill waste precious CPU ticks
        'to keep true to either/or and dont delete or move
        Try
            If (Delete) Then
                If (packageFile.Exists) Then
                    packageFile.Delete()
                End If
            Else
                If (packageFile.Exists) Then
                    'lets get the removed path
                    Dim removedFolder As String = ModMain.Config.MyPackagesPath & "Removed" & "\"
                    If (Not System.IO.Directory.Exists(removedFolder)) Then
                        System.IO.Directory.CreateDirectory(removedFolder)
                    End If
                    packageFile.MoveTo(removedFolder & packageFile.Name)
                End If
            End If
        Catch ex As Exception
            ErrorMessage(My.Resources.RemovePackageText, My.Resources.ErrorRemovingPackageText & ControlChars.NewLine & ControlChars.NewLine & My.Resources.ContinueRemovingPackageText, TaskDialog.TaskIcon.ShieldError)
            removed = False
        End Try
        If (removed) Then
            'remove the package from the config so it doesn't show back up
            For Each pack As SoundPackage In ModMain.Config.Packages
                ' Matches by reference, not by name, and exits as soon as the item is removed, so
                ' the loop never continues over the changed list.
                If (Package Is pack) Then
                    ModMain.Config.Packages.Remove(pack)
                    Exit For
                End If
            Next
        End If
        ' Built with the same lowercase-and-replace expression as StoreTempHash and GetTempHash,
        ' so all three agree on the file name; once it is deleted, a later load extracts again.
        Dim hashFile As New FileInfo(ModMain.Config.PackageHashPath & packageFile.Name.ToLower().Replace(packageFile.Extension, ".hash"))
        Try
            If (hashFile.Exists) Then
                hashFile.Delete()
            End If
        Catch ex As IO.IOException
        End Try

        Return removed

    End Function


    ''' <summary>
    ''' Has no As clause, so the result is typed Object. The path ends with a separator, e.g.
    ''' SystemName "My_Chimes" gives the temp root plus "My_Chimes\", which is why callers append a
    ''' file name directly.
    ''' </summary>
    Public Shared Function GetPackagePath(ByVal Package As SoundPackage)

        Return ModMain.Config.PackageTempDataPath & Package.SystemName & "\"

    End Function

    ''' <summary>
    ''' Resolves the temp folder of whichever package the config currently marks as selected.
    ''' </summary>
    Public Shared Function GetCurrentPackagePath()

        Return PackageManager.GetPackagePath(ModMain.Config.CurrentSelectedPackage)

    End Function

    ''' <summary>
    ''' Selects the ".Default" scheme, then for every event of every app under Schemes\Apps copies
    ''' the event's .Default sound into its .Current value. A missing top-level or app key shows an
    ''' error with a different resource line appended (Line1 to Line4) and stops, possibly after
    ''' some apps were already reset.
    ''' </summary>
    Public Shared Sub SetWindowsDefault(Optional ByVal PlaySound As Boolean = True)

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim errorMsg As String = My.Resources.CannotContinueSettingWindowsDefaultsText & ControlChars.NewLine & _
            ControlChars.NewLine & My.Resources.PleaseIncludeFollowingText & ControlChars.NewLine & _
            ControlChars.NewLine

        'we have to reset all of the registry shit to .Default
        'this function isnt very big at all.
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes", True)
        If (regKey Is Nothing) Then
            Debug.WriteLine("(regKey is nothing)")
            PackageManager.SetDefaultError(errorMsg & My.Resources.Line1Text)
            Return
        End If
        regKey.SetValue(Nothing, ".Default")
        regKey.Close()
        regKey = Nothing
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes\Apps", True)
        If (regKey Is Nothing) Then
            Debug.WriteLine("(regKey2 is nothing)")
            PackageManager.SetDefaultError(errorMsg & My.Resources.Line2Text)
            Return
        End If
        'we now need to loop through each of the keys under this key
        Dim appNames() As String, name As String, nameKey As Microsoft.Win32.RegistryKey
        Dim defaultKey As Microsoft.Win32.RegistryKey, currentKey As Microsoft.Win32.RegistryKey
        Dim defaultSound As String
        appNames = regKey.GetSubKeyNames()
        regKey.Close()
        If (appNames Is Nothing OrElse appNames.Length = 0) Then
            Debug.WriteLine("(appNames is nothing)")
            PackageManager.SetDefaultError(errorMsg & My.Resources.Line3Text)
            Return
        End If
        For a As Integer = 0 To appNames.Length - 1
            name = appNames(a)
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes\Apps\" & name, True)
            If (regKey Is Nothing) Then
                Debug.WriteLine("(regKey3 is nothing)")
                PackageManager.SetDefaultError(errorMsg & My.Resources.Line4Text)
                Return
            End If
            Dim actionKeys() As String
            actionKeys = regKey.GetSubKeyNames()

            ' Apps without event subkeys are skipped, not treated as errors.
            If (actionKeys Is Nothing OrElse actionKeys.Length = 0) Then
                regKey.Close()
                Continue For
            End If

            For b As Integer = 0 To actionKeys.Length - 1
                nameKey = regKey.OpenSubKey(actionKeys(b), True)
                If (nameKey Is Nothing) Then

                    Continue For

                End If

                defaultKey = nameKey.OpenSubKey(".Default")
                currentKey = nameKey.OpenSubKey(".Current", True)

                ' An event without a .Current key is skipped; the .Default key is closed first so
                ' it is not left open.
                If (currentKey Is Nothing) Then
                    If (defaultKey IsNot Nothing) Then defaultKey.Close()
                    nameKey.Close()
                    Continue For

                End If

                defaultSound = String.Empty
                If (defaultKey IsNot Nothing) Then
                    defaultSound = CType(defaultKey.GetValue(Nothing), String)
                End If
                ' A missing .Default key or value gives Nothing; it becomes an empty string so
                ' .Current is written as an empty String value, which means no sound for that
                ' event.
                If (defaultSound Is Nothing) Then
                    defaultSound = String.Empty
                End If
                currentKey.SetValue(Nothing, defaultSound, Microsoft.Win32.RegistryValueKind.String)
                currentKey.Close()
                If (defaultKey IsNot Nothing) Then
                    defaultKey.Close()
                End If
                'stupid memory leaks, defaultkey doesnt decrement
                'correctly
                nameKey.Close()
            Next
            regKey.Close()
        Next

        If (PlaySound) Then PackageManager.PlayWindowsLogonSound()

    End Sub

    ''' <summary>
    ''' Shows the SetWindowsDefault failure in a task dialog with one OK button; ShowCopyMessage
    ''' lets the user copy the message, which includes the resource line naming the step that
    ''' failed.
    ''' </summary>
    Private Shared Sub SetDefaultError(ByVal Message As String)
        Dim td As New TaskDialog
        td.Title = "SoundPackager"
        td.Instruction = My.Resources.RestoreWindowsDefaultErrorText
        td.Message = Message
        td.Icon = TaskDialog.TaskIcon.ShieldError
        td.Buttons = New String() {My.Resources.OkText}
        td.CloseButton = True
        td.MinimizeButton = False
        td.ShowCopyMessage = True
        td.Show()

    End Sub

    ''' <summary>
    ''' Clears the selected scheme name, the same value SetWindowsDefault sets to ".Default", then
    ''' has each system sound group clear its current sounds through ClearCurrent.
    ''' </summary>
    Public Shared Sub DisableAllSounds()

        Dim regKey As Microsoft.Win32.RegistryKey

        'same as Set THE Default, so we can always
        'revert to it. We are just going to set it
        'to nothing
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes", True)
        If (regKey Is Nothing) Then
            ModMain.ErrorMessage(My.Resources.DisableAllSoundsText, My.Resources.ErrorDisablingAllSoundsText, TaskDialog.TaskIcon.ShieldError)
            Return
        End If
        regKey.SetValue(Nothing, String.Empty)
        regKey.Close()
        regKey = Nothing

        'no more tracking needed, we dont need any
        'functionality like going to bed and having the
        'previous config to load.
        For i As Integer = 0 To ModMain.Config.SystemSoundGroups.Count - 1
            ModMain.Config.SystemSoundGroups(i).ClearCurrent()
        Next

    End Sub

    ''' <summary>
    ''' Deletes only the top-level files of the folder and keeps subfolders; a missing folder is a
    ''' no-op, and the first IOException silently stops the loop, leaving the rest.
    ''' </summary>
    Public Shared Sub DeleteFiles(ByVal DirectoryPath As String)
        'this function does not affect folders in the current package.
        Dim fileDir As DirectoryInfo, files As FileInfo()
        Try
            fileDir = New DirectoryInfo(DirectoryPath)
            If (Not fileDir.Exists) Then Return
            files = fileDir.GetFiles()
            For Each file As FileInfo In files
                file.Delete()
            Next
        Catch e As IOException
        End Try

    End Sub

    ''' <summary>
    ''' Shows an error message instead of throwing when the file is missing or playback fails.
    ''' </summary>
    Public Shared Sub PlaySound(ByVal FilePath As String)


        Dim soundFile As New FileInfo(FilePath)
        If (Not soundFile.Exists) Then
            ModMain.ErrorMessage(My.Resources.SoundErrorText, String.Format(My.Resources.FileDoesNotExistFormatText, soundFile.Name))
            Return
        End If

        Try
            Jalmetro.Os.Audio.PlayWav(FilePath, False)
        Catch ex As Exception
            ModMain.ErrorMessage(My.Resources.SoundErrorText, String.Format(My.Resources.WindowsCannotPlayFileFormatText, soundFile.Name))
        End Try

    End Sub

    ''' <summary>
    ''' Plays the file stored as the .Default value of the WindowsLogon event; a missing key, an
    ''' empty value or a playback error each fall back to a beep.
    ''' </summary>
    Public Shared Sub PlayWindowsLogonSound()

        Dim key As Microsoft.Win32.RegistryKey, file As String
        key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("AppEvents\Schemes\Apps\.Default\WindowsLogon\.Default")
        If (key Is Nothing) Then Beep() : Return
        file = CStr(key.GetValue(Nothing, String.Empty))
        If (String.IsNullOrEmpty(file)) Then Beep() : Return

        Try
            Jalmetro.Os.Audio.PlayWav(file, False)
        Catch ex As Exception
            Beep()
        End Try

    End Sub

    ''' <summary>
    ''' Hashes the full file with MD5 and returns 24 Base64 characters for the 16-byte digest; the
    ''' value only detects whether the package file changed since its folder was extracted. A
    ''' missing file throws.
    ''' </summary>
    Public Shared Function GetPackageHash(ByVal PackagePath As String) As String

        Using stream As Stream = New FileStream(PackagePath, FileMode.Open, FileAccess.Read), md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
            Dim hash As Byte()
            hash = md5.ComputeHash(stream)
            Return Convert.ToBase64String(hash)
        End Using

    End Function

    ''' <summary>
    ''' The hash file is named from the lowercased file name with its extension swapped, e.g.
    ''' "Chimes.soundpack" gives "chimes.hash". The template resource is written first and then
    ''' filled in, so the XML nodes exist before Item sets them.
    ''' </summary>
    Public Shared Sub StoreTempHash(ByVal PackagePath As String, ByVal PackageTempDataPath As String)

        Dim packageFile As New FileInfo(PackagePath)
        Dim tempHash As FileInfo, hash As String
        tempHash = New FileInfo(packageFile.Name.ToLower().Replace(packageFile.Extension, ".hash"))
        hash = PackageManager.GetPackageHash(PackagePath)
        'write a new hash
        Using fs As New FileStream(ModMain.Config.PackageHashPath & tempHash.Name, FileMode.Create, FileAccess.Write)
            Using sw As New StreamWriter(fs)
                sw.Write(My.Resources.HashTemplate)
            End Using
        End Using
        Dim xml As New XmlManager(ModMain.Config.PackageHashPath & tempHash.Name, XmlManager.XML_TYPE.XML_FILE)
        ' If the written template cannot be opened as XML, the file is left holding only the
        ' template.
        If (Not xml.XmlOpen OrElse xml.XmlError) Then
            xml = Nothing
            packageFile = Nothing
            tempHash = Nothing
            Return
        End If
        'fill with values
        xml.Item("SoundPack/hash", "", False) = hash
        xml.Item("SoundPack/path", "", False) = PackageTempDataPath
        xml.Save(False)
        xml = Nothing
        tempHash = Nothing
        packageFile = Nothing

    End Sub

    ''' <summary>
    ''' Returns a PackageHash with unset fields when the hash file is missing or unreadable. A
    ''' Base64 MD5 value is never empty, so an unset Hash never equals it and LoadPackage extracts
    ''' afresh.
    ''' </summary>
    Public Shared Function GetTempHash(ByVal PackageFileName As String) As PackageHash

        Dim package As New FileInfo(PackageFileName)
        Dim hashFile As New FileInfo(ModMain.Config.PackageHashPath & package.Name.ToLower().Replace(package.Extension, ".hash"))
        Dim packageHash As New PackageHash
        If (Not hashFile.Exists) Then
            Return packageHash
        End If
        Dim xml As New XmlManager(hashFile.FullName, XmlManager.XML_TYPE.XML_FILE)
        If (Not xml.XmlOpen OrElse xml.XmlError) Then
            xml = Nothing
            hashFile = Nothing
            package = Nothing
            Return packageHash

        End If
        packageHash.Hash = xml.Item("SoundPack/hash", "", False)
        packageHash.DataPath = xml.Item("SoundPack/path", "", False)
        xml = Nothing
        hashFile = Nothing
        package = Nothing
        Return packageHash

    End Function

    ''' <summary>
    ''' Copies each all-users .soundpack into the user's folder unless its name is already listed as
    ''' installed, then records it, so a package the user deleted is not copied back. A failure on
    ''' one file is logged and the rest continue; the config is saved once at the end.
    ''' </summary>
    Public Shared Sub CopyDefaultPackages()

        Dim myPackages As New DirectoryInfo(ModMain.Config.MyPackagesPath)
        Dim allPackages As New DirectoryInfo(ModMain.Config.AllUsersPackagesPath)
        Dim packages As FileInfo() = allPackages.GetFiles("*.soundpack")

        For Each pack As FileInfo In packages
            Try
                If (Not ModMain.Config.InstalledPackages.Contains(pack.Name)) Then
                    pack.CopyTo(ModMain.Config.MyPackagesPath & pack.Name, True)
                    ModMain.Config.AddInstalledPackage(pack.Name)
                End If
            Catch ex As Exception
                ModMain.DebugWrite("PackageManager.CopyDefaultPackages - Could Not Copy " & pack.Name & ControlChars.NewLine & ControlChars.NewLine & ex.Message)
            End Try
        Next

        ModMain.Config.Save()

    End Sub

    ''' <summary>
    ''' Compares without case and has no As clause, so it returns a boxed Boolean. It is True only
    ''' for the listed events in the ".default" group and for "navigating" in "explorer"; e.g.
    ''' ("Explorer", "Navigating") gives True, while (".Default", "Navigating") gives False.
    ''' </summary>
    Public Shared Function IsEnhancedSound(ByVal soundGroup As SystemSoundGroup, ByVal soundKeyName As String)

        Dim groupName As String = soundGroup.SystemName.ToLower()
        If Not groupName.Equals(".default") AndAlso Not groupName.Equals("explorer") Then
            Return False
        End If

        Dim soundKeys() As String = New String() {".default", "ccselect", "close", "minimize", "maximize", "restoreup", "restoredown", "open", "menupopup"}
        Dim explorerKeys() As String = New String() {"navigating"}

        soundKeyName = soundKeyName.ToLower()
        If groupName.Equals(".default") Then
            For i As Integer = 0 To soundKeys.Length - 1
                If soundKeyName.Equals(soundKeys(i)) Then
                    Return True
                End If
            Next
        End If

        If groupName.Equals("explorer") Then
            For i As Integer = 0 To explorerKeys.Length - 1
                If soundKeyName.Equals(explorerKeys(i)) Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Both paths are made absolute, and exactly one separator is appended to the base so
    ''' "C:\Temp\Pack" does not count as containing "C:\Temp\Package2". The target must be strictly
    ''' longer, so the base itself is rejected, the match ignores case, an empty base means the
    ''' current directory, and any path error returns False.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal BaseDir As String, ByVal TargetPath As String) As Boolean

        Try
            Dim basePath As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(BaseDir), ".", BaseDir))
            basePath = basePath.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim fullPath As String = System.IO.Path.GetFullPath(TargetPath)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each extraction gets a new GUID-named folder under the temp data root. The whole file is
    ''' read, AES-decrypted, written beside that folder as "&lt;guid&gt;.soundpack", unzipped into
    ''' the folder, then the temporary zip is deleted. Any exception returns String.Empty, which
    ''' LoadPackage treats as failure.
    ''' </summary>
    Private Shared Function ExtractPackage(ByVal Path As String) As String

        Dim packageFile As New FileInfo(Path)
        Dim tempPackageDir As String = Config.PackageTempDataPath & Guid.NewGuid().ToString()
        Dim tempPackagePath As String = tempPackageDir & ".soundpack"

        Try
            Dim tempPackage As New DirectoryInfo(tempPackageDir)
            If (tempPackage.Exists) Then
                tempPackage.Delete(True)
            End If
            Dim buffer As Byte()
            Using fs As New FileStream(Path, FileMode.Open, FileAccess.Read)
                ReDim buffer(CInt(fs.Length - 1L))
                fs.Read(buffer, 0, CInt(fs.Length))
            End Using
            'now for the dirty work
            Dim decrypted() As Byte = AesEncrypt.Decrypt(buffer, "<AES_KEY>", "<AES_IV>")
            Using fs As New FileStream(tempPackagePath, FileMode.Create, FileAccess.Write)
                ' Decryption must happen before unzipping, because the package file on disk holds
                ' only the encrypted archive.
                fs.Write(decrypted, 0, buffer.Length)
            End Using
            Dim zip As New FastZip()

            zip.ExtractZip(tempPackagePath, tempPackageDir, FastZip.Overwrite.Always, Nothing, String.Empty, String.Empty, True)
            'if we've successfully unzipped it, delete the soundpack file
            If (File.Exists(tempPackagePath)) Then
                File.Delete(tempPackagePath)
            End If

            ' The caller receives the GUID folder; LoadPackage then renames or merges it into the
            ' folder named by SystemName.
            Return tempPackageDir

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

#End Region

End Class
