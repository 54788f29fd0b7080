Imports System.Windows.Forms
Imports MSCRM2011

''' <summary>
''' The plug-in program's jobs, driven through the chat client stand-in against the CRM stand-in.
''' </summary>
<Collection("Plug-in")>
Public Class MSCRM2011Tests
    Private ReadOnly Plugin As PluginFixture

    ''' <summary>
    ''' xUnit builds a new instance for each test. Configuring with empty settings here therefore
    ''' resets the shared plug-in before every test.
    ''' </summary>
    Public Sub New(ByVal Fixture As PluginFixture)
        Plugin = Fixture
        Plugin.Configure("<AppSettings />")
    End Sub

    Private Function Unique() As String
        ' The "N" format gives 32 hex digits without hyphens. Ten of them make names that do not
        ' clash with records left by earlier tests.
        Return Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    ''' <summary>Saves a new visitor through the client's Save and returns the id CRM gave it.</summary>
    Private Function SaveVisitor(ByVal FriendlyName As String, Optional ByVal CRMType As String = "") As String
        Dim visitor As tpVisitorContact = MSDynamicsCRMTests.NewVisitor()
        visitor.FriendlyName = FriendlyName
        visitor.Company = FriendlyName
        visitor.CRMType = CRMType
        ' NextCall returns the plug-in's next call on the client as space-separated text:
        ' "Contact", the type, the id, then the name. Index 2 is therefore the id.
        Plugin.Raise(Sub(sink) sink.UpdateContactClicked(visitor))
        Dim saved As String() = Plugin.NextCall().Split(" "c)
        Assert.Equal("Contact", saved(0))
        Return saved(2)
    End Function

    Private Function Visitor(ByVal CRMType As String, ByVal CRMID As String) As tpVisitorContact
        ' Assigning to the function's name sets its return value. The later field assignments
        ' reach the returned structure because no Return statement copies it first.
        Visitor = MSDynamicsCRMTests.NewVisitor()
        Visitor.CRMType = CRMType
        Visitor.CRMID = CRMID
    End Function

    Private Sub AssertNoCall()
        Dim unexpected As String = Nothing
        ' TryTake waits 1.5 seconds. Any call arriving in that time fails the assertion, and its
        ' text becomes the message. Every passing check therefore costs the full wait.
        Assert.False(Plugin.Calls.TryTake(unexpected, 1500), unexpected)
    End Sub

    <Fact>
    Public Sub SettingsSignInAndTellTheClientWhatIsOn()
        ' Configure returns what the plug-in sent while applying the settings. Sorting makes the
        ' check independent of arrival order; "@" sorts before "L". Each of the two options set to
        ' true gives one flag, and the empty type list gives "@SEARCHLISTTYPES:" with nothing
        ' after the colon.
        Dim seen As List(Of String) = Plugin.Configure("<AppSettings><ContactAreaOff>true</ContactAreaOff><ChatCreatesIncident>true</ChatCreatesIncident></AppSettings>")
        Assert.Equal({"@CRMCHATSAVE", "@CRMNOCONTACTS", "@SEARCHLISTTYPES:", "LoggedIn MSCRM2011"}, seen.OrderBy(Function(s) s))
        ' In the page address template, {type} is already filled, while {{crmid}} stays doubled
        ' for later substitution.
        Assert.Equal("http://crm.example/main.aspx?etc={type}&id={{crmid}}&pagetype=entityrecord", Plugin.Form.MainURL)
        Dim known As tpVisitorContact = Visitor("lead", Guid.NewGuid.ToString)
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(known))
        ' With ContactAreaOff set, a known contact from the client produces no call at all.
        AssertNoCall()
    End Sub

    <Fact>
    Public Sub SaveCreatesALeadThenUpdatesIt()
        Dim name As String = "Gil " & Unique()
        Dim id As String = SaveVisitor(name)
        Dim changed As tpVisitorContact = Visitor("lead", id)
        changed.Phone = "555"
        Plugin.Raise(Sub(sink) sink.UpdateContactClicked(changed))
        ' Updating an existing lead answers with its type and id and an empty name, hence the
        ' trailing space. A later lookup brings the stored name back.
        Assert.Equal("Contact lead " & id & " ", Plugin.NextCall())
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(changed))
        Assert.Equal("Contact lead " & id & " " & name, Plugin.NextCall())
    End Sub

    <Fact>
    Public Sub AVisitorsContactIsMatchedOrClearedWhenGone()
        Dim company As String = Unique()
        ' The record is saved as an account. A visitor with no type or id but the same company is
        ' then matched to it.
        Dim id As String = SaveVisitor(company, "account")
        Dim typed As tpVisitorContact = Visitor("", "")
        typed.Company = company
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(typed))
        Assert.StartsWith("Contact account " & id & " ", Plugin.NextCall())
        Dim gone As tpVisitorContact = Visitor("lead", Guid.NewGuid.ToString)
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(gone))
        ' An unknown lead id clears the answer. The three spaces separate an empty type, id and
        ' name.
        Assert.Equal("Contact   ", Plugin.NextCall())
    End Sub

    <Fact>
    Public Sub SearchSendsTheColumnHeadingsThenTheResults()
        ' The mapping gives only headings. A search first sends the heading list and then one
        ' Found line per result.
        Dim mapping As New SearchMapping With {.EntityType = "lead"}
        mapping.ColumnHeaders.AddRange({"Name", "Company"})
        Plugin.Form.GetSettings().AddMapping(mapping)
        Dim name As String = "Hal " & Unique()
        SaveVisitor(name)
        ' Substring(4) drops "Hal " and searches by the unique part alone.
        Dim type As String = "lead", text As String = name.Substring(4)
        Plugin.Raise(Sub(sink) sink.SearchContactClicked(type, text))
        Assert.Equal("@SEARCHLISTCOLUMNS:Name,Company", Plugin.NextCall())
        Assert.Equal("Found lead " & name, Plugin.NextCall())
        type = "account"
        text = "nobody " & Unique()
        Plugin.Raise(Sub(sink) sink.SearchContactClicked(type, text))
        ' No match on any account is reported as an error rather than an empty result.
        Assert.Equal("Error PERR_NOSOURCECONTACT", Plugin.NextCall())
    End Sub

    <Fact>
    Public Sub AChatIsSavedAsANote()
        Dim id As String = SaveVisitor("Ida " & Unique())
        Dim contact As tpVisitorContact = Visitor("lead", id)
        ' An empty IP is accepted. NotesOn polls until exactly one note exists on the lead.
        Dim chat As New tpChatSession With {.OperatorName = "Eve", .Domain = "shop.example", .IP = "", .VisitorName = "Ida", .Text = "Hi"}
        Plugin.Raise(Sub(sink) sink.ChatChange(contact, chat))
        Assert.Single(MSDynamicsCRMTests.NotesOn(id))
    End Sub

    <Fact>
    Public Sub ACallbackAbsorbsItsContactsNextReturn()
        Dim id As String = SaveVisitor("Jo " & Unique())
        Dim contact As tpVisitorContact = Visitor("lead", id)
        Dim callback As New tpCallback
        Dim thrown As Exception = Nothing
        ' The same callback change is raised twice. Catching inside the lambda captures any
        ' exception so the test can assert that neither raise threw.
        For Each again As Integer In {1, 2}
            Plugin.Raise(Sub(sink)
                             Try
                                 sink.CallbackChange(contact, callback)
                             Catch ex As Exception
                                 thrown = ex
                             End Try
                         End Sub)
        Next
        Assert.Null(thrown)
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(contact))
        ' The callback swallows the contact's next return, so the first lookup produces no call
        ' and only the second answers.
        AssertNoCall()
        Plugin.Raise(Sub(sink) sink.ContactFromWhosOn(contact))
        Assert.StartsWith("Contact lead " & id, Plugin.NextCall())
    End Sub

    Private Function Control(Of T As Control)(ByVal Form As Form, ByVal Name As String) As T
        Return DirectCast(Form.Controls.Find(Name, True).Single, T)
    End Function

    <Fact>
    Public Sub ConfigOKStoresTheChoicesAndCancelRestoresThem()
        Dim form As frmCRM2011 = Plugin.Form
        Dim settings As AppSettings = form.GetSettings()
        ' Choosing the case option sets ChatCreatesIncident and clears ChatCreatesActivity. The
        ' no-contact box sets ContactAreaOff, and saving sends "@CRMNOCONTACTS".
        Plugin.OnForm(Sub()
                          Control(Of RadioButton)(form, "radCase").Checked = True
                          Control(Of CheckBox)(form, "chkNoContact").Checked = True
                          Control(Of TextBox)(form, "txtOrgUrl").Text = "Sales"
                          Control(Of Button)(form, "btnSave").PerformClick()
                      End Sub)
        Assert.True(settings.ChatCreatesIncident)
        Assert.False(settings.ChatCreatesActivity)
        Assert.True(settings.ContactAreaOff)
        Assert.Equal("Sales", settings.UrlOrganizationName)
        Assert.Equal("@CRMNOCONTACTS", Plugin.NextCall())

        Plugin.OnForm(Sub()
                          ' Switching to activity flips both flags and stores the activity entity
                          ' name.
                          Control(Of RadioButton)(form, "radActivity").Checked = True
                          Control(Of TextBox)(form, "txtActivityName").Text = "psl_webchat"
                          Control(Of Button)(form, "btnSave").PerformClick()
                      End Sub)
        Assert.False(settings.ChatCreatesIncident)
        Assert.True(settings.ChatCreatesActivity)
        Assert.Equal("psl_webchat", settings.ChatActivityName)

        ' Cancel puts the controls back to the last saved values, leaves the settings unchanged
        ' and hides the form.
        Plugin.OnForm(Sub()
                          Control(Of CheckBox)(form, "chkNoContact").Checked = False
                          Control(Of TextBox)(form, "txtOrgUrl").Text = "Other"
                          Control(Of Button)(form, "btnCancel").PerformClick()
                      End Sub)
        Assert.True(settings.ContactAreaOff)
        Assert.True(Control(Of CheckBox)(form, "chkNoContact").Checked)
        Assert.Equal("Sales", Control(Of TextBox)(form, "txtOrgUrl").Text)
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub SearchOptionsSaveColumnsRemoveAndOK()
        Dim options As Form = Nothing
        Plugin.OnForm(Sub()
                          Control(Of Button)(Plugin.Form, "btnSearch").PerformClick()
                          ' The options form is found through OpenForms, so exactly one must be
                          ' open. Selecting Lead fills in the default search fields.
                          options = Application.OpenForms.OfType(Of frmSearchOptions).Single
                          Dim list As ListBox = Control(Of ListBox)(options, "ListOptions")
                          list.SelectedItem = "Lead"
                          Assert.Equal("firstname,lastname,companyname,emailaddress1", Control(Of TextBox)(options, "txtSearch").Text)
                          Dim saveTo As TextBox = Control(Of TextBox)(options, "txtFieldToUpdate")
                          saveTo.Text = "description"
                          Control(Of Button)(options, "btnStoreFields").PerformClick()
                          ' Storing the save-to field and reselecting Lead leaves it enabled.
                          ' Account starts with that box empty. Remove then drops the selected
                          ' Account before OK.
                          list.ClearSelected()
                          list.SelectedItem = "Lead"
                          Assert.True(saveTo.Enabled)
                          list.SelectedItem = "Account"
                          Assert.Equal("", saveTo.Text)
                          Control(Of Button)(options, "btnStoreFields").PerformClick()
                          Control(Of Button)(options, "btnRemove").PerformClick()
                          Control(Of Button)(options, "btnOK").PerformClick()
                      End Sub)
        Assert.Equal("@SEARCHLISTTYPES:lead", Plugin.NextCall())
        Dim lead As SearchMapping = Plugin.Form.GetSettings().GetSearchMappings()("lead")
        ' OK sends the remaining type list, and the lead mapping holds five default headings, four
        ' search fields and the stored field.
        Assert.Equal({"Name", "Company", "Email", "Country", "City"}, lead.ColumnHeaders)
        Assert.Equal({"firstname", "lastname", "companyname", "emailaddress1"}, lead.SearchFields)
        Assert.Equal("description", lead.SaveToField)
        Assert.False(Plugin.Form.GetSettings().GetSearchMappings().ContainsKey("account"))
        Assert.False(options.Visible)
    End Sub

    <Fact>
    Public Sub ChatEntityOKAnswersOK()
        Dim result As DialogResult
        ' Invoke runs the dialog on the form's thread. The Shown handler presses OK, which ends
        ' the blocking ShowDialog with OK.
        Plugin.Form.Invoke(Sub()
                               Dim dialog As New frmChatEntity
                               AddHandler dialog.Shown, Sub() Control(Of Button)(dialog, "btnOK").PerformClick()
                               result = dialog.ShowDialog()
                           End Sub)
        Assert.Equal(DialogResult.OK, result)
    End Sub
End Class

''' <summary>
''' The settings' round trips: the mappings' text, settings text from the client, the file.
''' </summary>
<Collection("Plug-in")>
Public Class AppSettingsTests

    <Fact>
    Public Sub SearchMappingsSerialReadsBackWhatItWrites()
        Dim settings As New AppSettings
        ' Entries are separated by tabs and parts by pipes; lists inside a part are
        ' comma-separated. The parts are the type, column fields, headers, a fourth part, FetchXML
        ' and the save-to field. The lead entry has four parts, so its FetchXML stays Nothing. The
        ' trailing tab adds no third mapping.
        settings.SearchMappingsSerial = "account|name,city|Name,City|name|<fetch/>|parentid" & vbTab & "lead|lastname|Last|lastname" & vbTab
        Dim account As SearchMapping = settings.GetSearchMappings()("account")
        Assert.Equal({"name", "city"}, account.ColumnFields)
        Assert.Equal("<fetch/>", account.FetchXML)
        Assert.Equal("parentid", account.SaveToField)
        Assert.Null(DirectCast(settings.GetSearchMappings()("lead"), SearchMapping).FetchXML)
        Dim copy As New AppSettings
        copy.SearchMappingsSerial = settings.SearchMappingsSerial
        Assert.Equal({"Name", "City"}, DirectCast(copy.GetSearchMappings()("account"), SearchMapping).ColumnHeaders)
        Assert.Equal(2, copy.GetSearchMappings().Count)
    End Sub

    <Fact>
    Public Sub LoadAppSettingsTakesSettingsTextAndKeepsAllOnBadText()
        Dim settings As New AppSettings
        ' LoadAppSettings returns True for good text. It also returns True for broken text, and
        ' then keeps every earlier value.
        Assert.True(settings.LoadAppSettings("<AppSettings><SearchTypeList><string>lead</string></SearchTypeList><ChatCreatesActivity>true</ChatCreatesActivity><ChatActivityName>psl_webchat</ChatActivityName></AppSettings>"))
        Assert.Equal({"lead"}, settings.SearchTypeList)
        Assert.True(settings.ChatCreatesActivity)
        Assert.Equal("psl_webchat", settings.ChatActivityName)
        Assert.True(settings.LoadAppSettings("<AppSettings><broken"))
        Assert.True(settings.ChatCreatesActivity)
    End Sub

    <Fact>
    Public Sub SavedSettingsLoadFromTheFile()
        Dim settings As New AppSettings
        settings.ContactAreaOff = True
        settings.UrlOrganizationName = "Sales"
        settings.ChatAutoCaseSettings = "title"
        settings.AddMapping(New SearchMapping With {.EntityType = "contact"})
        ' Saving writes the settings file. A new instance loads it with the parameterless
        ' overload. AddMapping also puts the entity type into SearchTypeList.
        Assert.True(settings.SaveAppSettings())
        Dim loaded As New AppSettings
        loaded.LoadAppSettings()
        Assert.True(loaded.ContactAreaOff)
        Assert.Equal("Sales", loaded.UrlOrganizationName)
        Assert.Equal("title", loaded.ChatAutoCaseSettings)
        Assert.Equal({"contact"}, loaded.SearchTypeList)
        Assert.True(loaded.GetSearchMappings().ContainsKey("contact"))
    End Sub
End Class

''' <summary>
''' The start command: the chat client stand-in runs the plug-in program, which signs in and ends
''' when the client disconnects.
''' </summary>
Public Class PluginProgramTests

    <Fact>
    Public Sub ThePluginStartsSignsInAndEndsOnDisconnect()
        ' Mono runs the client executable with the plug-in assembly's path as its argument. Both
        ' paths are quoted in case they contain spaces.
        Dim start As New ProcessStartInfo("mono", """" & PluginFixture.PathOf(GetType(ChatClient.Client)) & """ """ & PluginFixture.PathOf(GetType(frmCRM2011)) & """")
        start.UseShellExecute = False
        start.RedirectStandardInput = True
        start.RedirectStandardOutput = True
        ' MONO_IOMAP=all makes Mono tolerate backslashes and case differences in paths. The fresh
        ' XDG_DATA_HOME gives the process an empty data folder of its own.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("XDG_DATA_HOME") = IO.Path.Combine(IO.Path.GetTempPath(), "backend-tests-" & Guid.NewGuid.ToString("N"))
        Using host As Process = Process.Start(start)
            host.StandardInput.WriteLine("UpdatePluginSettings MSCRM2011 """" """" http://crm.example/ ""Example|EXAMPLE|""")
            Dim lines As New List(Of String)
            Do
                ' ReadLine returns Nothing at end of stream, so the loop also stops if the process
                ' exits first. The assertion then fails on that Nothing.
                lines.Add(host.StandardOutput.ReadLine())
            Loop Until lines.Last Is Nothing OrElse lines.Last.StartsWith("PluginLoggedIn")
            Assert.Equal({"PluginConfigurationChange MSCRM2011 @SEARCHLISTTYPES:", "PluginLoggedIn MSCRM2011"}, lines)
            host.StandardInput.WriteLine("Disconnected")
            ' The disconnect line must end the process within 30 seconds.
            Assert.True(host.WaitForExit(30000), "the plug-in did not end")
        End Using
    End Sub
End Class
