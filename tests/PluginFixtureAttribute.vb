Imports System.IO
Imports System.Reflection
Imports NUnit.Framework

''' <summary>
''' TestFixture of a class that uses the plug-in. The plug-in is not copied beside the tests: the
''' build lays it out in Apps/RKV/Ver/bin, and it is loaded from "Apps\RKV\Ver\bin\TORTERIO.dll", as
''' the host example does, so that the start finds its folders by cutting the path at "\"
''' (MONO_IOMAP=all). NUnit makes this attribute before it looks at the class's methods, so the
''' loader is in place before the plug-in is first asked for.
''' </summary>
Public Class PluginFixtureAttribute
    Inherits TestFixtureAttribute

    Public Sub New()
        MyBase.New(New Object() {})
    End Sub

    Shared Sub New()
        Dim bin As String = Path.GetDirectoryName(GetType(PluginFixtureAttribute).Assembly.Location) & "/Apps\RKV\Ver\bin\"
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim f As String = bin & New AssemblyName(e.Name).Name & ".dll"
                Return If(File.Exists(f), Assembly.LoadFrom(f), Nothing)
            End Function
    End Sub
End Class
