Imports System.Configuration
Imports NUnit.Framework

''' <summary>
''' Mono's settings provider saves a setting that still has its default value as empty, and the next
''' Reload (the start's My.Settings.Upgrade) reads it so; .NET keeps the default. Every setting of the
''' plug-in is set to its own value and saved once before the tests.
''' </summary>
<SetUpFixture>
Public Class MonoSettings

    <OneTimeSetUp>
    Public Sub SetEverySettingToItsValue()
        Dim settings As ApplicationSettingsBase = ConfigDbTests.SettingsObject()
        For Each p As SettingsProperty In settings.Properties
            settings(p.Name) = settings(p.Name)
        Next
        settings.Save()
    End Sub
End Class
