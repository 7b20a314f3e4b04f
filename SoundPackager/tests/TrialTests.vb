Public Class TrialTests
    Inherits ProgramTest

    ' Without an activation the Nag opens at start; Activate runs the helper, whose refusal
    ' is reported, Purchase opens the product page, and Continue closes the Nag.
    <Fact>
    Public Sub TheNagReportsTheRefusedActivationAndOpensThePurchasePage()
        Dim Reported As String = Nothing
        Answer("&Purchase")
        Answer("&Activate...")
        Answer("OK", Sub(f) Reported = Texts(f))
        OpenMain()

        Assert.Contains(Sound_Packager.My.Resources.ActivationError2Text, Reported)
        WaitForOpened(Sound_Packager.My.Resources.SoundPackagerProductPageUrl)
        Assert.True(Main._ButtonOpen.Enabled)
    End Sub

    ' The trial lasts 30 days from the start stored in the settings; once it has run out, Open,
    ' New Package and the list are disabled.
    <Theory>
    <InlineData(29, False)>
    <InlineData(31, True)>
    Public Sub ARunOutTrialDisablesThePackages(ByVal DaysAgo As Integer, ByVal Expired As Boolean)
        Dim Settings As String = Home & "/.config/Jalmetro/SoundPackager/SoundPackager.xml"
        Dim Xml As New Xml.XmlDocument
        Xml.Load(Settings)
        Xml.SelectSingleNode("SoundPackager/settings/std").InnerText = Date.Now.AddDays(-DaysAgo).Ticks.ToString()
        Xml.Save(Settings)
        Start()
        OpenMain()

        Assert.Equal(Expired, Config.TrialExpired)
        Assert.Equal(Not Expired, Main._ButtonOpen.Enabled)
        Assert.Equal(Not Expired, Main.ListPackages.Enabled)
        Assert.Equal(Not Expired, FindControl(Of Control)(Main._PanelLeftbar, Function(c) c.Text = "New Package").Enabled)
    End Sub

End Class
