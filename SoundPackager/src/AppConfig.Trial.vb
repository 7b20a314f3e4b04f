Partial Friend Class AppConfig

    Private Const _TrialDays As Integer = 30

    ''' <summary>
    ''' The trial starts at the ticks stored in settings/std, which VerifySettings writes on the
    ''' first run, and lasts 30 days. A value that is not a number counts as a trial long over.
    ''' </summary>
    Private Sub LoadTrialData()
        Dim StartTicks As Long
        Long.TryParse(_XmlTrialStartDate, StartTicks)
        _TrialStartDate = New Date(StartTicks)
        _TrialEndDate = _TrialStartDate.AddDays(_TrialDays)
        _TrialExpired = Date.Now >= _TrialEndDate
    End Sub

End Class
