Imports System.IO
Imports NUnit.Framework
Imports TORTERIO.Localization

<PluginFixture>
Public Class LocalizationTests
    <Test>
    Public Sub EnglishTextAndFallbackToGerman()
        Dim shipped As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "Apps", "RKV", "Ver", "ConfigDb", "Localization.json")
        ResourceManager.Initialize(New DataProviderJson(shipped), "en-GB", "de-AT")
        Assert.AreEqual("Plot functions", ResourceManager.Instance.GetResource("RKV.UCMain.L_RKVMain_Plot", Nothing))

        Dim temp As String = Path.GetTempFileName()
        Try
            File.WriteAllText(temp, "{""de-AT"": {""A"": ""Prüfen"", ""B"": ""b-de""}, ""en-GB"": {""B"": ""b-en""}}")
            ResourceManager.Initialize(New DataProviderJson(temp), "en-GB", "de-AT")
            Assert.AreEqual("Prüfen", ResourceManager.Instance.GetResource("A", Nothing))
            Assert.AreEqual("b-en", ResourceManager.Instance.GetResource("B", Nothing))
            Assert.AreEqual("Missing", ResourceManager.Instance.GetResource("Missing", Nothing))
        Finally
            File.Delete(temp)
        End Try
    End Sub
End Class
