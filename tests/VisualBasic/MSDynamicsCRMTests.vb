Imports System.Collections.Concurrent
Imports Microsoft.Crm
Imports Microsoft.Crm.Sdk
Imports Microsoft.Crm.Sdk.Metadata
Imports Microsoft.Crm.Sdk.Query
Imports Microsoft.Crm.SdkTypeProxy
Imports MSCRM4

''' <summary>
''' The connector's jobs against the CRM 4.0 stand-in, signed in to its organization Example.
''' </summary>
Public Class MSDynamicsCRMTests
    ''' <summary>
    ''' xUnit gives each test a new instance, which the constructor signs in. The connector's events
    ''' may arrive on other threads, so they are queued in BlockingCollections for the test to take.
    ''' </summary>
    Private ReadOnly CRM As New MSDynamicsCRM
    Private ReadOnly Contacts As New BlockingCollection(Of tpVisitorContact)
    Private ReadOnly Searches As New BlockingCollection(Of Object())
    Private ReadOnly Errors As New BlockingCollection(Of String)

    Public Sub New()
        AddHandler CRM.ContactReturn, Sub(c) Contacts.Add(c)
        AddHandler CRM.ContactsReturn, Sub(text, type, found) Searches.Add(New Object() {text, type, found})
        AddHandler CRM.NewError, Sub(code, text) Errors.Add(code.ToString & " " & text)
        SignIn(CRM, "")
    End Sub

    Friend Shared Sub SignIn(ByVal CRM As MSDynamicsCRM, ByVal User As String)
        Dim signedIn As New Threading.ManualResetEventSlim
        ' The handler is attached before Login, so a fast LoggedIn is not missed. Wait gives up
        ' after ten seconds.
        AddHandler CRM.LoggedIn, Sub() signedIn.Set()
        CRM.Login(User, "secret", "http://crm.example/", "Example", "EXAMPLE")
        Assert.True(signedIn.Wait(10000), "no LoggedIn")
        Assert.True(CRM.Ready)
    End Sub

    Friend Shared Function Take(Of T)(ByVal Items As BlockingCollection(Of T)) As T
        Dim item As T
        ' If nothing arrives within ten seconds, the assertion fails before the default value
        ' could be returned.
        Assert.True(Items.TryTake(item, 10000), "nothing came back")
        Return item
    End Function

    Friend Shared Function NewVisitor() As tpVisitorContact
        ' tpVisitorContact is a structure. Boxing it once into ValueType lets every
        ' FieldInfo.SetValue change the same copy; a structure-typed variable would be boxed
        ' afresh, and each change lost. Every field must be a String, and the Return unboxes the
        ' result.
        Dim visitor As ValueType = New tpVisitorContact
        For Each field In GetType(tpVisitorContact).GetFields
            field.SetValue(visitor, "")
        Next
        Return visitor
    End Function

    Private Function Create(ByVal Visitor As tpVisitorContact) As tpVisitorContact
        ' UpdateContactAsync creates or updates. Its answer arrives through ContactReturn, so one
        ' helper serves both.
        CRM.UpdateContactAsync(Visitor)
        Return Take(Contacts)
    End Function

    Private Function Unique() As String
        Return Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    <Fact>
    Public Sub SignsInThroughDiscoveryWithUserAndPassword()
        Dim other As New MSDynamicsCRM
        SignIn(other, "ann")
    End Sub

    <Fact>
    Public Sub CreatesALeadByDefaultThenGetsItById()
        Dim name As String = Unique()
        Dim visitor As tpVisitorContact = NewVisitor()
        visitor.FriendlyName = "Ann " & name
        visitor.Company = "Acme"
        visitor.Email = name & "@example.com"
        visitor.Domain = "shop.example"
        Dim created As tpVisitorContact = Create(visitor)
        ' With no type given, the record is created as a lead. It gets an id, and a lookup by that
        ' id returns the same fields.
        Assert.Equal("lead", created.CRMType)
        Assert.NotEqual("", created.CRMID)

        Dim asked As tpVisitorContact = NewVisitor()
        asked.CRMID = created.CRMID
        asked.CRMType = "lead"
        CRM.GetContactAsync(asked)
        Dim found As tpVisitorContact = Take(Contacts)
        Assert.Equal(created.CRMID, found.CRMID)
        Assert.Equal("Ann " & name, found.FriendlyName)
        Assert.Equal("Acme", found.Company)
        Assert.Equal(name & "@example.com", found.Email)
    End Sub

    <Fact>
    Public Sub UpdateMergesOnlyNonEmptyFields()
        Dim visitor As tpVisitorContact = NewVisitor()
        visitor.CRMType = "contact"
        visitor.FriendlyName = "Bo Berg"
        visitor.Email = "bo@example.com"
        visitor.Phone = "111"
        Dim created As tpVisitorContact = Create(visitor)

        Dim changed As tpVisitorContact = NewVisitor()
        changed.CRMID = created.CRMID
        changed.CRMType = "contact"
        changed.Phone = "222"
        ' This update carries only a phone. The test expects the email and name to survive, which
        ' shows empty fields are not written.
        Dim updated As tpVisitorContact = Create(changed)
        Assert.Equal(created.CRMID, updated.CRMID)
        Assert.Empty(Errors)

        CRM.GetContactAsync(changed)
        Dim found As tpVisitorContact = Take(Contacts)
        Assert.Equal("222", found.Phone)
        Assert.Equal("bo@example.com", found.Email)
        Assert.Equal("Bo Berg", found.FriendlyName)
    End Sub

    <Fact>
    Public Sub AutoMatchesAnAccountByEmailOrCompany()
        Dim name As String = Unique()
        Dim account As tpVisitorContact = NewVisitor()
        account.CRMType = "account"
        account.Company = name
        account.Email = name & "@example.com"
        Dim created As tpVisitorContact = Create(account)

        Dim byEmail As tpVisitorContact = NewVisitor()
        ' The upper-case domain checks that email matching ignores case. Company alone also finds
        ' the account.
        byEmail.Email = (name & "@EXAMPLE.com")
        CRM.GetContactAsync(byEmail)
        Dim matched As tpVisitorContact = Take(Contacts)
        Assert.Equal("account", matched.CRMType)
        Assert.Equal(created.CRMID, matched.CRMID)

        Dim byCompany As tpVisitorContact = NewVisitor()
        byCompany.Company = name
        CRM.GetContactAsync(byCompany)
        Assert.Equal(created.CRMID, Take(Contacts).CRMID)
    End Sub

    <Fact>
    Public Sub SearchesEachTypeAndReportsNoMatch()
        Dim name As String = Unique()
        For Each type As String In {"lead", "account", "contact"}
            Dim visitor As tpVisitorContact = NewVisitor()
            visitor.CRMType = type
            visitor.FriendlyName = "Cy " & name
            visitor.Company = name
            Create(visitor)
        Next
        Dim incident As New DynamicEntity With {.Name = "incident"}
        incident.Properties.Add(New StringProperty("title", "Broken " & name))
        incident.Properties.Add(New StringProperty("ticketnumber", "CAS-" & name))
        ' The incident is created straight on the server with an organization token, since the
        ' connector has no call for it.
        CrmServer.Execute(New CrmAuthenticationToken With {.OrganizationName = "Example"}, New CreateRequest With {.Target = New TargetCreateDynamic With {.Entity = incident}})

        For Each type As String In {"lead", "account", "contact", "case"}
            Dim searched As String = type
            ' The search text is upper-cased to show matching ignores case. Searching "case"
            ' writes "incident" back into the argument. For incidents, the title comes back as
            ' FriendlyName and the ticket number as PostalCode.
            CRM.SearchAsync(searched, name.ToUpper)
            Dim result As Object() = Take(Searches)
            Assert.Equal(name.ToUpper, result(0))
            Dim found As tpVisitorContact() = result(2)
            Assert.Equal(1, found.Length)
            If type = "case" Then
                Assert.Equal("incident", searched)
                Assert.Equal("incident", result(1))
                Assert.Equal("Broken " & name, found(0).FriendlyName)
                Assert.Equal("CAS-" & name, found(0).PostalCode)
            Else
                Assert.Equal(type, result(1))
                Assert.Equal(type, found(0).CRMType)
                ' Accounts are not checked by name.
                If type <> "account" Then Assert.Equal("Cy " & name, found(0).FriendlyName)
            End If
        Next

        CRM.SearchAsync("lead", "nobody-" & name)
        ' No match raises PERR_NOSOURCECONTACT with empty text, hence the trailing space.
        Assert.Equal("PERR_NOSOURCECONTACT ", Take(Errors))
    End Sub

    <Fact>
    Public Sub SavesTheChatAsANoteOnTheRecord()
        Dim visitor As tpVisitorContact = NewVisitor()
        visitor.FriendlyName = "Di Dale"
        Dim created As tpVisitorContact = Create(visitor)
        Dim chat As New tpChatSession With {.OperatorName = "Eve", .Domain = "shop.example", .IP = "10.1.2.3", .VisitorName = "Di", .Text = "Hello"}
        ' The note's subject names the operator and domain. Its text gives the IP and visitor
        ' name, a blank line, then the chat.
        CRM.UpdateChatAsync(chat, "lead", created.CRMID)

        Dim note As DynamicEntity = Assert.Single(NotesOn(created.CRMID))
        Assert.Equal("Chat with Eve on shop.example", note.Properties("subject"))
        Assert.Equal("Visitor chatted from 10.1.2.3 as Di" & vbCrLf & vbCrLf & "Hello", note.Properties("notetext"))
        Assert.Empty(Errors)
    End Sub

    ''' <summary>The notes on a record, once one is there (or after ten seconds).</summary>
    Friend Shared Function NotesOn(ByVal ID As String) As BusinessEntity()
        ' The query finds annotations whose objectid is the record.
        Dim query As New QueryExpression With {.EntityName = "annotation", .ColumnSet = New AllColumns, .Criteria = New FilterExpression}
        query.Criteria.AddCondition(New ConditionExpression("objectid", ConditionOperator.Equal, ID))
        Dim notes As BusinessEntity() = Nothing
        ' It polls up to 100 times at 100 ms intervals, about ten seconds. It returns the last
        ' result, which may be empty.
        For attempt As Integer = 1 To 100
            Dim reply As RetrieveMultipleResponse = CrmServer.Execute(New CrmAuthenticationToken With {.OrganizationName = "Example"}, New RetrieveMultipleRequest With {.Query = query})
            notes = reply.BusinessEntityCollection.BusinessEntities
            If notes.Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return notes
    End Function

    <Fact>
    Public Sub ABadIdIsAnErrorAndAMissingRecordClearsTheId()
        Dim bad As tpVisitorContact = NewVisitor()
        bad.CRMID = "not-a-guid"
        bad.CRMType = "lead"
        CRM.GetContactAsync(bad)
        ' An id that is not a guid comes back as a service error. A well-formed id with no record
        ' returns the contact with CRMID cleared, and the old id and type kept.
        Assert.StartsWith("PERR_SERVICEERR ", Take(Errors))

        Dim gone As tpVisitorContact = NewVisitor()
        gone.CRMID = Guid.NewGuid.ToString
        gone.CRMType = "lead"
        CRM.GetContactAsync(gone)
        Dim cleared As tpVisitorContact = Take(Contacts)
        Assert.Equal("", cleared.CRMID)
        Assert.Equal(gone.CRMID, cleared.OldCRMID)
        Assert.Equal("lead", cleared.OldCRMType)
    End Sub

    <Fact>
    Public Sub AFailedRequestIsReportedAsAServiceError()
        Dim visitor As tpVisitorContact = NewVisitor()
        visitor.CRMType = "unknownentity"
        visitor.CRMID = Guid.NewGuid.ToString
        CRM.GetContactAsync(visitor)
        ' An unknown entity's error text reaches NewError. VerifyActivityEntity answers "OK" for
        ' an existing entity and the error message otherwise.
        Assert.Contains("unknownentity does not exist", Take(Errors))
        Assert.Equal("OK", CRM.VerifyActivityEntity("psl_webchat"))
        Assert.Contains("does not exist", CRM.VerifyActivityEntity("nosuchactivity"))
    End Sub
End Class
