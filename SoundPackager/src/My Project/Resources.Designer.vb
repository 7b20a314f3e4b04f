Option Strict On
Option Explicit On

' The project's strings and images, read from Resources.resx.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Sound_Packager.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ActivateSoundPackagerText() As String
            Get
                Return ResourceManager.GetString("ActivateSoundPackagerText")
            End Get
        End Property

        Friend ReadOnly Property ActivationError1Text() As String
            Get
                Return ResourceManager.GetString("ActivationError1Text")
            End Get
        End Property

        Friend ReadOnly Property ActivationError2Text() As String
            Get
                Return ResourceManager.GetString("ActivationError2Text")
            End Get
        End Property

        Friend ReadOnly Property ActivationError3Text() As String
            Get
                Return ResourceManager.GetString("ActivationError3Text")
            End Get
        End Property

        Friend ReadOnly Property ActivationError4Text() As String
            Get
                Return ResourceManager.GetString("ActivationError4Text")
            End Get
        End Property

        Friend ReadOnly Property ActivationErrorOccurredPlusErrMessageText() As String
            Get
                Return ResourceManager.GetString("ActivationErrorOccurredPlusErrMessageText")
            End Get
        End Property

        Friend ReadOnly Property ActivationErrorOccurredText() As String
            Get
                Return ResourceManager.GetString("ActivationErrorOccurredText")
            End Get
        End Property

        Friend ReadOnly Property AddSoundPackageText() As String
            Get
                Return ResourceManager.GetString("AddSoundPackageText")
            End Get
        End Property

        Friend ReadOnly Property AdvancedText() As String
            Get
                Return ResourceManager.GetString("AdvancedText")
            End Get
        End Property

        Friend ReadOnly Property ApplyDialogText() As String
            Get
                Return ResourceManager.GetString("ApplyDialogText")
            End Get
        End Property

        Friend ReadOnly Property ApplyEnhancedPackageText() As String
            Get
                Return ResourceManager.GetString("ApplyEnhancedPackageText")
            End Get
        End Property

        Friend ReadOnly Property ApplyNormalPackageText() As String
            Get
                Return ResourceManager.GetString("ApplyNormalPackageText")
            End Get
        End Property

        Friend ReadOnly Property ApplyPackageText() As String
            Get
                Return ResourceManager.GetString("ApplyPackageText")
            End Get
        End Property

        Friend ReadOnly Property AskContinueText() As String
            Get
                Return ResourceManager.GetString("AskContinueText")
            End Get
        End Property

        Friend ReadOnly Property AskReactivateCloseText() As String
            Get
                Return ResourceManager.GetString("AskReactivateCloseText")
            End Get
        End Property

        Friend ReadOnly Property AskReactiveText() As String
            Get
                Return ResourceManager.GetString("AskReactiveText")
            End Get
        End Property

        Friend ReadOnly Property AskRemoveAllBackupsText() As String
            Get
                Return ResourceManager.GetString("AskRemoveAllBackupsText")
            End Get
        End Property

        Friend ReadOnly Property AskRemoveBackupText() As String
            Get
                Return ResourceManager.GetString("AskRemoveBackupText")
            End Get
        End Property

        Friend ReadOnly Property AskRemovePackageFormat() As String
            Get
                Return ResourceManager.GetString("AskRemovePackageFormat")
            End Get
        End Property

        Friend ReadOnly Property AttachDebugFileText() As String
            Get
                Return ResourceManager.GetString("AttachDebugFileText")
            End Get
        End Property

        Friend ReadOnly Property AuthorDoesntAllowCopyingText() As String
            Get
                Return ResourceManager.GetString("AuthorDoesntAllowCopyingText")
            End Get
        End Property

        Friend ReadOnly Property CannotContinueSettingWindowsDefaultsText() As String
            Get
                Return ResourceManager.GetString("CannotContinueSettingWindowsDefaultsText")
            End Get
        End Property

        Friend ReadOnly Property CantUndoWarningText() As String
            Get
                Return ResourceManager.GetString("CantUndoWarningText")
            End Get
        End Property

        Friend ReadOnly Property ChooseAnActionText() As String
            Get
                Return ResourceManager.GetString("ChooseAnActionText")
            End Get
        End Property

        Friend ReadOnly Property ClickCancelTryAgainText() As String
            Get
                Return ResourceManager.GetString("ClickCancelTryAgainText")
            End Get
        End Property

        Friend ReadOnly Property ConfigurationErrorText() As String
            Get
                Return ResourceManager.GetString("ConfigurationErrorText")
            End Get
        End Property

        Friend ReadOnly Property ContinueRemovingPackageText() As String
            Get
                Return ResourceManager.GetString("ContinueRemovingPackageText")
            End Get
        End Property

        Friend ReadOnly Property CreateNewSoundPackageText() As String
            Get
                Return ResourceManager.GetString("CreateNewSoundPackageText")
            End Get
        End Property

        Friend ReadOnly Property DeletePackageText() As String
            Get
                Return ResourceManager.GetString("DeletePackageText")
            End Get
        End Property

        Friend ReadOnly Property DeploySoundPackageText() As String
            Get
                Return ResourceManager.GetString("DeploySoundPackageText")
            End Get
        End Property

        Friend ReadOnly Property DisableAllSoundsText() As String
            Get
                Return ResourceManager.GetString("DisableAllSoundsText")
            End Get
        End Property

        Friend ReadOnly Property DoNothingText() As String
            Get
                Return ResourceManager.GetString("DoNothingText")
            End Get
        End Property

        Friend ReadOnly Property DontApplyPackageText() As String
            Get
                Return ResourceManager.GetString("DontApplyPackageText")
            End Get
        End Property

        Friend ReadOnly Property DontRemoveAllText() As String
            Get
                Return ResourceManager.GetString("DontRemoveAllText")
            End Get
        End Property

        Friend ReadOnly Property DontRemoveBackupText() As String
            Get
                Return ResourceManager.GetString("DontRemoveBackupText")
            End Get
        End Property

        Friend ReadOnly Property DontRemovePackageText() As String
            Get
                Return ResourceManager.GetString("DontRemovePackageText")
            End Get
        End Property

        Friend ReadOnly Property DontRestoreBackupText() As String
            Get
                Return ResourceManager.GetString("DontRestoreBackupText")
            End Get
        End Property

        Friend ReadOnly Property EmailPackageAuthorText() As String
            Get
                Return ResourceManager.GetString("EmailPackageAuthorText")
            End Get
        End Property

        Friend ReadOnly Property EnterPackageNameText() As String
            Get
                Return ResourceManager.GetString("EnterPackageNameText")
            End Get
        End Property

        Friend ReadOnly Property ErrorApplyingPackageText() As String
            Get
                Return ResourceManager.GetString("ErrorApplyingPackageText")
            End Get
        End Property

        Friend ReadOnly Property ErrorCodeWasText() As String
            Get
                Return ResourceManager.GetString("ErrorCodeWasText")
            End Get
        End Property

        Friend ReadOnly Property ErrorDisablingAllSoundsText() As String
            Get
                Return ResourceManager.GetString("ErrorDisablingAllSoundsText")
            End Get
        End Property

        Friend ReadOnly Property ErrorRemovingPackageText() As String
            Get
                Return ResourceManager.GetString("ErrorRemovingPackageText")
            End Get
        End Property

        Friend ReadOnly Property ErrorSavingPackageText() As String
            Get
                Return ResourceManager.GetString("ErrorSavingPackageText")
            End Get
        End Property

        Friend ReadOnly Property FileDoesNotExistFormatText() As String
            Get
                Return ResourceManager.GetString("FileDoesNotExistFormatText")
            End Get
        End Property

        Friend ReadOnly Property GeneratedErrorNotHandledText() As String
            Get
                Return ResourceManager.GetString("GeneratedErrorNotHandledText")
            End Get
        End Property

        Friend ReadOnly Property HashTemplate() As String
            Get
                Return ResourceManager.GetString("HashTemplate")
            End Get
        End Property

        Friend ReadOnly Property ImportPackageError() As String
            Get
                Return ResourceManager.GetString("ImportPackageError")
            End Get
        End Property

        Friend ReadOnly Property ImportPermissionCheckText() As String
            Get
                Return ResourceManager.GetString("ImportPermissionCheckText")
            End Get
        End Property

        Friend ReadOnly Property ImportSoundPackageText() As String
            Get
                Return ResourceManager.GetString("ImportSoundPackageText")
            End Get
        End Property

        Friend ReadOnly Property InvalidDirectoryPathText() As String
            Get
                Return ResourceManager.GetString("InvalidDirectoryPathText")
            End Get
        End Property

        Friend ReadOnly Property InvalidPackageNameCharactersText() As String
            Get
                Return ResourceManager.GetString("InvalidPackageNameCharactersText")
            End Get
        End Property

        Friend ReadOnly Property InvalidPackageNameText() As String
            Get
                Return ResourceManager.GetString("InvalidPackageNameText")
            End Get
        End Property

        Friend ReadOnly Property InvalidPasswordText() As String
            Get
                Return ResourceManager.GetString("InvalidPasswordText")
            End Get
        End Property

        Friend ReadOnly Property Line1Text() As String
            Get
                Return ResourceManager.GetString("Line1Text")
            End Get
        End Property

        Friend ReadOnly Property Line2Text() As String
            Get
                Return ResourceManager.GetString("Line2Text")
            End Get
        End Property

        Friend ReadOnly Property Line3Text() As String
            Get
                Return ResourceManager.GetString("Line3Text")
            End Get
        End Property

        Friend ReadOnly Property Line4Text() As String
            Get
                Return ResourceManager.GetString("Line4Text")
            End Get
        End Property

        Friend ReadOnly Property LoadingConfigErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingConfigErrorText")
            End Get
        End Property

        Friend ReadOnly Property NewPackageText() As String
            Get
                Return ResourceManager.GetString("NewPackageText")
            End Get
        End Property

        Friend ReadOnly Property NoPackageSelectedText() As String
            Get
                Return ResourceManager.GetString("NoPackageSelectedText")
            End Get
        End Property

        Friend ReadOnly Property NoSoundText() As String
            Get
                Return ResourceManager.GetString("NoSoundText")
            End Get
        End Property

        Friend ReadOnly Property OkText() As String
            Get
                Return ResourceManager.GetString("OkText")
            End Get
        End Property

        Friend ReadOnly Property OriginalText() As String
            Get
                Return ResourceManager.GetString("OriginalText")
            End Get
        End Property

        Friend ReadOnly Property PackageNameAlreadyExistsText() As String
            Get
                Return ResourceManager.GetString("PackageNameAlreadyExistsText")
            End Get
        End Property

        Friend ReadOnly Property PackageNameCannotContainText() As String
            Get
                Return ResourceManager.GetString("PackageNameCannotContainText")
            End Get
        End Property

        Friend ReadOnly Property PackageTemplate() As String
            Get
                Return ResourceManager.GetString("PackageTemplate")
            End Get
        End Property

        Friend ReadOnly Property PasswordMismatchMessageText() As String
            Get
                Return ResourceManager.GetString("PasswordMismatchMessageText")
            End Get
        End Property

        Friend ReadOnly Property PleaseCorrectText() As String
            Get
                Return ResourceManager.GetString("PleaseCorrectText")
            End Get
        End Property

        Friend ReadOnly Property PleaseIncludeFollowingText() As String
            Get
                Return ResourceManager.GetString("PleaseIncludeFollowingText")
            End Get
        End Property

        Friend ReadOnly Property RemoveAllBackupsText() As String
            Get
                Return ResourceManager.GetString("RemoveAllBackupsText")
            End Get
        End Property

        Friend ReadOnly Property RemoveAllBackupsWarningText() As String
            Get
                Return ResourceManager.GetString("RemoveAllBackupsWarningText")
            End Get
        End Property

        Friend ReadOnly Property RemoveAllText() As String
            Get
                Return ResourceManager.GetString("RemoveAllText")
            End Get
        End Property

        Friend ReadOnly Property RemoveBackupText() As String
            Get
                Return ResourceManager.GetString("RemoveBackupText")
            End Get
        End Property

        Friend ReadOnly Property RemoveBackupWarningText() As String
            Get
                Return ResourceManager.GetString("RemoveBackupWarningText")
            End Get
        End Property

        Friend ReadOnly Property RemovePackageFromListText() As String
            Get
                Return ResourceManager.GetString("RemovePackageFromListText")
            End Get
        End Property

        Friend ReadOnly Property RemovePackageText() As String
            Get
                Return ResourceManager.GetString("RemovePackageText")
            End Get
        End Property

        Friend ReadOnly Property RemovePackageWarningText() As String
            Get
                Return ResourceManager.GetString("RemovePackageWarningText")
            End Get
        End Property

        Friend ReadOnly Property RemoveSelectedBackupText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedBackupText")
            End Get
        End Property

        Friend ReadOnly Property ReportErrorSupportText() As String
            Get
                Return ResourceManager.GetString("ReportErrorSupportText")
            End Get
        End Property

        Friend ReadOnly Property RestoreBackupText() As String
            Get
                Return ResourceManager.GetString("RestoreBackupText")
            End Get
        End Property

        Friend ReadOnly Property RestoreSelectedBackupText() As String
            Get
                Return ResourceManager.GetString("RestoreSelectedBackupText")
            End Get
        End Property

        Friend ReadOnly Property RestoreSystemSoundDefaultsText() As String
            Get
                Return ResourceManager.GetString("RestoreSystemSoundDefaultsText")
            End Get
        End Property

        Friend ReadOnly Property RestoreWarningText() As String
            Get
                Return ResourceManager.GetString("RestoreWarningText")
            End Get
        End Property

        Friend ReadOnly Property RestoreWindowsDefaultErrorText() As String
            Get
                Return ResourceManager.GetString("RestoreWindowsDefaultErrorText")
            End Get
        End Property

        Friend ReadOnly Property SavePackageErrorText() As String
            Get
                Return ResourceManager.GetString("SavePackageErrorText")
            End Get
        End Property

        Friend ReadOnly Property SelectReversionFileText() As String
            Get
                Return ResourceManager.GetString("SelectReversionFileText")
            End Get
        End Property

        Friend ReadOnly Property SelectSoundPackageDirectoryText() As String
            Get
                Return ResourceManager.GetString("SelectSoundPackageDirectoryText")
            End Get
        End Property

        Friend ReadOnly Property SoundErrorText() As String
            Get
                Return ResourceManager.GetString("SoundErrorText")
            End Get
        End Property

        Friend ReadOnly Property SoundPackageCantBeCopiedText() As String
            Get
                Return ResourceManager.GetString("SoundPackageCantBeCopiedText")
            End Get
        End Property

        Friend ReadOnly Property SoundPackagerGalleryUrl() As String
            Get
                Return ResourceManager.GetString("SoundPackagerGalleryUrl")
            End Get
        End Property

        Friend ReadOnly Property SoundPackagerProductPageUrl() As String
            Get
                Return ResourceManager.GetString("SoundPackagerProductPageUrl")
            End Get
        End Property

        Friend ReadOnly Property SoundPackagerWillNowCloseText() As String
            Get
                Return ResourceManager.GetString("SoundPackagerWillNowCloseText")
            End Get
        End Property

        Friend ReadOnly Property SoundPackagesFileFilter() As String
            Get
                Return ResourceManager.GetString("SoundPackagesFileFilter")
            End Get
        End Property

        Friend ReadOnly Property UnableChangePackagesDirectoryText() As String
            Get
                Return ResourceManager.GetString("UnableChangePackagesDirectoryText")
            End Get
        End Property

        Friend ReadOnly Property UnableStartEmailClientText() As String
            Get
                Return ResourceManager.GetString("UnableStartEmailClientText")
            End Get
        End Property

        Friend ReadOnly Property UnhandledExceptionText() As String
            Get
                Return ResourceManager.GetString("UnhandledExceptionText")
            End Get
        End Property

        Friend ReadOnly Property UseWindowsDefaultsText() As String
            Get
                Return ResourceManager.GetString("UseWindowsDefaultsText")
            End Get
        End Property

        Friend ReadOnly Property WindowsApplicationIDMismatchText() As String
            Get
                Return ResourceManager.GetString("WindowsApplicationIDMismatchText")
            End Get
        End Property

        Friend ReadOnly Property WindowsCannotPlayFileFormatText() As String
            Get
                Return ResourceManager.GetString("WindowsCannotPlayFileFormatText")
            End Get
        End Property

        Friend ReadOnly Property WindowsDefaultText() As String
            Get
                Return ResourceManager.GetString("WindowsDefaultText")
            End Get
        End Property

        Friend ReadOnly Property advancedbox96() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("advancedbox96"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property email24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("email24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property jalmetro_tag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("jalmetro_tag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property leftbar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("leftbar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property leftbar_button() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("leftbar_button"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property locked() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("locked"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property nag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("nag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property note24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("note24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property package() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("package"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property play() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("play"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property soundgroup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("soundgroup"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sp_logo_text() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sp_logo_text"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property speaker() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("speaker"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property web24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("web24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property windowsflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("windowsflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
