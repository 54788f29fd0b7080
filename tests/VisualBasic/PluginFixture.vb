Imports System.Collections.Concurrent
Imports System.Windows.Forms
Imports ChatClient

' The forms of the tests and of the plug-in share one display connection: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The plug-in program, started once in this process inside the chat client stand-in, as the
''' client's host starts it. Calls is every call the plug-in made to the client, one line each.
''' </summary>
Public Class PluginFixture
    Public ReadOnly Calls As New BlockingCollection(Of String)
    Public ReadOnly Form As MSCRM2011.frmCRM2011

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(IO.Path.GetTempPath(), "backend-tests-" & Guid.NewGuid.ToString("N")))
        Dim events As __clsWOPlugin_Event = Client.Instance
        AddHandler events.PluginConfigurationChange, Sub(ByRef name As String, ByRef setting As String) Calls.Add(setting)
        AddHandler events.PluginLoggedIn, Sub(ByRef name As String) Calls.Add("LoggedIn " & name)
        AddHandler events.PluginError, Sub(ByRef name As String, ByRef code As PluginError, ByRef text As String) Calls.Add("Error " & code.ToString)
        AddHandler events.ContactFromPlugin, Sub(ByRef contact As tpVisitorContact) Calls.Add("Contact " & contact.CRMType & " " & contact.CRMID & " " & contact.FriendlyName)
        AddHandler events.PluginSearchResult, Sub(ByRef text As String, ByRef type As String, ByRef found As tpVisitorContact()) Calls.Add("Found " & type & " " & String.Join(",", found.Select(Function(c) c.FriendlyName)))
        Program.StartPlugin(Client.Instance, PathOf(GetType(MSCRM2011.frmCRM2011)))
        Form = Application.OpenForms.OfType(Of MSCRM2011.frmCRM2011).Single
    End Sub

    ''' <summary>Where the type's program was built (test runs load a copy).</summary>
    Public Shared Function PathOf(ByVal Type As Type) As String
        Return New Uri(Type.Assembly.CodeBase).LocalPath
    End Function

    Public Function NextCall() As String
        Return MSDynamicsCRMTests.Take(Calls)
    End Function

    Public Sub Raise(ByVal Send As Action(Of __clsWOPlugin))
        Client.Instance.Raise(Send)
    End Sub

    ''' <summary>
    ''' Shows the configuration form at the client's request, then runs on the form's thread, as
    ''' its own clicks do.
    ''' </summary>
    Public Sub OnForm(ByVal Work As Action)
        Dim name As String = "MSCRM2011"
        Raise(Sub(sink) sink.ShowConfiguration(name))
        Assert.True(Form.Visible)
        Form.Invoke(Work)
    End Sub

    ''' <summary>
    ''' The client's settings for the plug-in: sign-in to the stand-in's organization, then the
    ''' given settings text; returns the calls up to LoggedIn.
    ''' </summary>
    Public Function Configure(ByVal SettingsXml As String) As List(Of String)
        Dim name As String = "MSCRM2011", user As String = "", password As String = "", url As String = "http://crm.example/"
        Dim data As String = "Example|EXAMPLE|" & SettingsXml
        While Calls.TryTake(Nothing)
        End While
        Raise(Sub(sink) sink.UpdatePluginSettings(name, user, password, url, data))
        Dim seen As New List(Of String)
        Do
            seen.Add(NextCall())
        Loop Until seen.Last.StartsWith("LoggedIn")
        ' The settings' own messages went out before the event returned.
        Dim sent As String = Nothing
        While Calls.TryTake(sent)
            seen.Add(sent)
        End While
        Return seen
    End Function
End Class

<CollectionDefinition("Plug-in")>
Public Class PluginCollection
    Implements ICollectionFixture(Of PluginFixture)
End Class
