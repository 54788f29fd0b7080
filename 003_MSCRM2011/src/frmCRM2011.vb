' Connects a chat client plugin host (WOP) to a Dynamics CRM connector (MSD), and also serves as
' the plugin's settings dialog. Client events such as chat changes, contact lookups, searches and
' login settings are passed on to MSD's async methods. MSD's result events are sent back to the
' client through WOP, and each of those calls first checks that WOP is not Nothing, because WOP is
' cleared on disconnect. Load must run before any client event, because it creates MSD and the
' lookup tables that the handlers use.
Imports WOClient

Public Class frmCRM2011

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses bind to it; assigning Nothing detaches those
    ''' handlers.
    ''' </summary>
    Private WithEvents WOP As clsWOPlugin
    Private WithEvents MSD As MSD2011

    Private WOFactory As clsPluginFactory
    ''' <summary>
    ''' The assembly name is this plugin's identity in every call to the client, and it is compared
    ''' with PluginName to ignore events meant for other plugins.
    ''' </summary>
    Private MyName As String
    ''' <summary>
    ''' Record URL template with {type} and {crmid} placeholders, set only in
    ''' WOP_UpdatePluginSettings.
    ''' </summary>
    Public MainURL As String

    ''' <summary>
    ''' Keyed "type|id"; a contact result whose key is in either table is taken out here instead of
    ''' being passed to the client.
    ''' </summary>
    Private ChatContacts As Hashtable
    Private CallContacts As Hashtable

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf frmCRM2011_Load
    End Sub

    ''' <summary>
    ''' Loads the settings file into the connector and the form, then connects to the client,
    ''' whose events reach the handlers from here on. The timer hides the form once it shows.
    ''' Mono raises Load again when the form's window is made anew (as ShowInTaskbar does), so
    ''' this runs once.
    ''' </summary>
    Private Sub frmCRM2011_Load(sender As Object, e As EventArgs)
        If MSD IsNot Nothing Then Return
        ChatContacts = New Hashtable
        CallContacts = New Hashtable
        MSD = New MSD2011
        MSD.Settings.LoadAppSettings()
        FillForm()
        MyName = GetType(frmCRM2011).Assembly.GetName().Name
        ' Late-bound creation by ProgID; the plugin returned by the factory then raises the WOP
        ' events handled below.
        WOFactory = CreateObject("WOClient.clsPluginFactory")
        WOP = WOFactory.GetWOPlugin()
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Copies the stored settings into the controls, used at load and on Cancel to throw away
    ''' unsaved edits. Incident takes precedence over activity, and annotation is the fallback.
    ''' </summary>
    Private Sub FillForm()
        chkNoContact.Checked = MSD.Settings.ContactAreaOff
        If MSD.Settings.ChatCreatesIncident Then
            radCase.Select()
        Else
            If MSD.Settings.ChatCreatesActivity Then
                txtActivityName.Text = MSD.Settings.ChatActivityName
                radActivity.Select()
            Else
                radAnnotation.Select()
            End If
        End If
        txtOrgUrl.Text = MSD.Settings.UrlOrganizationName
    End Sub

    Private Sub WOP_CallbackChange(ByRef VisitorContact As WOClient.tpVisitorContact, ByRef CallbackSession As WOClient.tpCallback) Handles WOP.CallbackChange
        ' Case contacts are not tracked, so their lookup results still reach the client.
        If VisitorContact.CRMType.ToLower = "case" Then Return
        ' A second callback for the same type|id key replaces the pending one.
        CallContacts(VisitorContact.CRMType & "|" & VisitorContact.CRMID) = CallbackSession
    End Sub

    Public Function GetSettings() As AppSettings
        Return MSD.Settings
    End Function

    Public Sub SetSettings(ByVal Settings As AppSettings)
        MSD.Settings = Settings
    End Sub

    Private Sub WOP_ChatChange(ByRef VisitorContact As WOClient.tpVisitorContact, ByRef ChatSession As WOClient.tpChatSession) Handles WOP.ChatChange
        ' Dynamics names the case entity "incident".
        If VisitorContact.CRMType.ToLower = "case" Then VisitorContact.CRMType = "incident"
        ' VisitorContact is ByRef, so the renamed type is also seen by the caller.
        MSD.UpdateChatAsync(ChatSession, VisitorContact.CRMType, VisitorContact.CRMID)

    End Sub

    Private Sub WOP_ContactFromWhosOn(ByRef VisitorContact As WOClient.tpVisitorContact) Handles WOP.ContactFromWhosOn
        ' "And" does not short-circuit, but both operands are plain reads; a lookup is only
        ' started when the connector is ready and the contact area is on.
        If MSD.Ready And MSD.Settings.ContactAreaOff = False Then
            MSD.GetContactAsync(VisitorContact)
        End If
    End Sub

    Private Sub WOP_Disconnected() Handles WOP.Disconnected
        ' WOP is cleared first, so MSD events raised during Shutdown skip their calls to the
        ' client.
        WOP = Nothing
        If MSD IsNot Nothing Then MSD.Shutdown()
        Application.Exit()
    End Sub

    Private Sub WOP_RequestOpenRecord(ByRef VisitorContact As WOClient.tpVisitorContact) Handles WOP.RequestOpenRecord
        ' Nothing is checked on its own line before Length, because a combined "Or" would evaluate
        ' Length on Nothing.
        If VisitorContact.CRMID Is Nothing Then Exit Sub
        If VisitorContact.CRMID.Length < 1 Then Exit Sub
        Dim etc As String
        ' Maps the record type to a Dynamics entity type code, with "0" for unknown types. For
        ' example, "Contact" with id "123" turns "etc={type}&id={{crmid}}" into "etc=2&id={123}",
        ' because replacing "{crmid}" leaves the outer braces in place.
        Select Case VisitorContact.CRMType.ToLower
            Case "lead"
                etc = "4"
            Case "account"
                etc = "1"
            Case "contact"
                etc = "2"
            Case "case", "incident"
                etc = "112"
            Case Else
                etc = "0"
        End Select
        Process.Start(MainURL.Replace("{type}", etc).Replace("{crmid}", VisitorContact.CRMID))
    End Sub

    Private Sub WOP_SearchContactClicked(ByRef ContactType As String, ByRef SearchFor As String) Handles WOP.SearchContactClicked

        If MSD.Ready Then
            ' The column headers are sent before the search so the client can lay out the results,
            ' for example "@SEARCHLISTCOLUMNS:Name,Email". A type with no mapping is still
            ' searched.
            If MSD.Settings.GetSearchMappings.ContainsKey(ContactType) Then
                Dim sMapping As SearchMapping = MSD.Settings.GetSearchMappings.Item(ContactType)
                WOP.PluginConfigurationChange(MyName, "@SEARCHLISTCOLUMNS:" & Join(sMapping.ColumnHeaders.ToArray, ","))
            End If
            MSD.SearchAsync(ContactType, SearchFor)
        End If
    End Sub

    Private Sub WOP_UpdateContactClicked(ByRef VisitorContact As WOClient.tpVisitorContact) Handles WOP.UpdateContactClicked
        If MSD.Ready And MSD.Settings.ContactAreaOff = False Then
            MSD.UpdateContactAsync(VisitorContact)
        End If
    End Sub

    Private Sub WOP_UpdatePluginSettings(ByRef PluginName As String, ByRef User As String, ByRef Password As String, ByRef URL As String, ByRef Data As String) Handles WOP.UpdatePluginSettings
        ' The organization segment is computed before the PluginName check. An empty organization
        ' name adds nothing to the URL.
        Dim orgUrlPart As String = ""
        If Len(MSD.Settings.UrlOrganizationName) > 0 Then
            orgUrlPart = "/" & MSD.Settings.UrlOrganizationName
        End If
        If PluginName = MyName Then
            Try
                ' Data must hold at least three "|"-separated parts: two login values, then the
                ' saved app settings. With fewer, indexing throws and the client is told.
                Dim Settings As String() = Data.Split("|"c)
                If URL.EndsWith("/") Then
                    If orgUrlPart.Length > 0 Then orgUrlPart = orgUrlPart.Substring(1) & "/"
                    MainURL = URL & orgUrlPart & "main.aspx?etc={type}&id={{crmid}}&pagetype=entityrecord"
                Else
                    MainURL = URL & orgUrlPart & "/main.aspx?etc={type}&id={{crmid}}&pagetype=entityrecord"
                End If

                MSD.Login(User, Password, URL, Settings(0), Settings(1))
                ' Non-empty saved settings from the client replace those loaded from file at
                ' startup, and the flags below are then reported back from them.
                If Settings(2).Length > 0 Then MSD.Settings.LoadAppSettings(Settings(2))
                If MSD.Settings.SearchTypeList.Count > 0 Then
                    If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, "@SEARCHLISTTYPES:" & Join(MSD.Settings.SearchTypeList.ToArray, ","))
                Else
                    ' An empty type list still sends the bare prefix, so the client's list is
                    ' cleared.
                    If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, "@SEARCHLISTTYPES:")
                End If
                If MSD.Settings.ContactAreaOff Then
                    If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, "@CRMNOCONTACTS")
                End If
                If MSD.Settings.ChatCreatesIncident Or MSD.Settings.ChatCreatesActivity Then
                    If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, "@CRMCHATSAVE")
                End If
            Catch ex As Exception
                If WOP IsNot Nothing Then WOP.NotifyPluginError(MyName, PluginError.InvalidParams, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Public entry point for other forms; it relays the setting the same way as MSD_SettingsChange
    ''' and ignores any exception.
    ''' </summary>
    Public Sub SettingsChange(Setting As String)
        Try
            If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, Setting)
        Catch ex As Exception
            'streams closed etc
        End Try
    End Sub

    Private Sub MSD_SettingsChange(Setting As String) Handles MSD.SettingsChange
        Try
            If WOP IsNot Nothing Then WOP.PluginConfigurationChange(MyName, Setting)
        Catch ex As Exception
            'streams closed etc
        End Try
    End Sub

    ''' <summary>
    ''' Each pending key is consumed once. Only results with no pending entry are pushed to the
    ''' client as a new contact.
    ''' </summary>
    Private Sub MSD_ContactReturn(NewContact As WOClient.tpVisitorContact) Handles MSD.ContactReturn
        Dim ValLookup As String = NewContact.CRMType & "|" & NewContact.CRMID
        If ChatContacts.ContainsKey(ValLookup) Then
            ChatContacts.Remove(ValLookup)
        Else
            If CallContacts.ContainsKey(ValLookup) Then
                CallContacts.Remove(ValLookup)
            Else
                If WOP IsNot Nothing Then WOP.ContactFromPlugin(NewContact)
            End If
        End If
    End Sub

    Private Sub WOP_ShowConfiguration(ByRef PluginName As String) Handles WOP.ShowConfiguration
        If PluginName = MyName Then
            ' ShowForm is only called when the event arrives off the UI thread; ShowForm then
            ' marshals itself back onto it.
            If InvokeRequired Then
                ShowForm()
            End If

        End If
    End Sub

    Private Delegate Sub ShowFormDelegate()

    ''' <summary>
    ''' Undoes the hiding done by Save and Cancel (taskbar entry, opacity) before showing. When
    ''' called off the UI thread it re-enters itself through Invoke and returns.
    ''' </summary>
    Private Sub ShowForm()
        If InvokeRequired Then
            Invoke(New ShowFormDelegate(AddressOf ShowForm))
            Return
        End If
        ShowInTaskbar = True
        WindowState = FormWindowState.Normal
        Opacity = 100
        Show()
        BringToFront()
    End Sub


    Private Sub MSD_ContactsReturn(SearchedText As String, ContactType As String, NewContacts() As tpVisitorContact) Handles MSD.ContactsReturn
        If WOP IsNot Nothing Then WOP.PluginSearchResult(SearchedText, ContactType, NewContacts)
    End Sub

    Private Sub MSD_LoggedIn() Handles MSD.LoggedIn
        If WOP IsNot Nothing Then WOP.NotifyPluginLoggedIn(MyName)
    End Sub

    Private Sub MSD_NewError(ErrCode As PluginError, ErrText As String) Handles MSD.NewError
        If WOP IsNot Nothing Then WOP.NotifyPluginError(MyName, ErrCode, ErrText)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Hides the form once after startup, then stops so later ticks cannot hide a form opened
        ' for configuration.
        Me.Hide()
        Timer1.Stop()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CheckEntity()

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim result As String
        Dim ActivityName As String = txtActivityName.Text
        If radActivity.Checked Then
            ' Anything other than "OK" is an error text. The help page is opened and the sub exits
            ' before any setting is changed.
            result = MSD.VerifyActivityEntity(ActivityName)
            If result <> "OK" Then
                MessageBox.Show("Unable to verify activity.  Please ensure that the Dynamics activity type is installed.  Error: " & result)
                Process.Start("https://www.support.example/forum/forum_posts.asp?TID=8711")
                Exit Sub
            Else
                txtActivityName.Text = ActivityName
            End If
        End If
        ' Only turning the contact area back on needs a restart. No message is sent to the client
        ' for it, and turning it off is reported below with @CRMNOCONTACTS.
        If MSD.Settings.ContactAreaOff And chkNoContact.Checked = False Then
            MessageBox.Show("You must close and reopen the client in order for the contact area button to show correctly.")
        End If
        MSD.Settings.ContactAreaOff = chkNoContact.Checked
        MSD.Settings.ChatCreatesIncident = radCase.Checked
        MSD.Settings.ChatCreatesActivity = radActivity.Checked
        MSD.Settings.ChatActivityName = txtActivityName.Text
        MSD.Settings.UrlOrganizationName = txtOrgUrl.Text
        ' Forces exactly one chat mode, and clears the activity name unless activity is chosen,
        ' whatever the raw radio assignments above produced.
        If radActivity.Checked Then
            MSD.Settings.ChatCreatesIncident = False
            MSD.Settings.ChatActivityName = txtActivityName.Text
            MSD.Settings.ChatCreatesActivity = True
        Else
            If radCase.Checked Then
                MSD.Settings.ChatCreatesIncident = True
                MSD.Settings.ChatActivityName = ""
                MSD.Settings.ChatCreatesActivity = False
            Else
                MSD.Settings.ChatActivityName = ""
                MSD.Settings.ChatCreatesActivity = False
                MSD.Settings.ChatCreatesIncident = False
            End If
        End If
        If MSD.Settings.ContactAreaOff Then
            WOP.PluginConfigurationChange(MyName, "@CRMNOCONTACTS")
        End If

        ' Hides the form the same way ShowForm reverses, then writes the settings to file.
        Me.Visible = False
        ShowInTaskbar = False
        Opacity = 0
        MSD.Settings.SaveAppSettings()

    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        frmSearchOptions.Show()
    End Sub

    Private Sub chkNoContact_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoContact.CheckedChanged

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

    End Sub

    Private Sub chkCreateTicket_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub radAnnotation_CheckedChanged(sender As Object, e As EventArgs) Handles radAnnotation.CheckedChanged

    End Sub

    Private Sub txtActivityName_TextChanged(sender As Object, e As EventArgs) Handles txtActivityName.TextChanged

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Hides the form and reloads the controls from the current settings, so any edits since
        ' the last save are discarded.
        Me.Visible = False
        ShowInTaskbar = False
        Opacity = 0
        FillForm()
    End Sub
End Class
