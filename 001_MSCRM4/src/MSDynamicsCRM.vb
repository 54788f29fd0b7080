' Connects a chat and visitor client to a CRM server and moves visitor data between the two. Login
' starts a background thread that builds the CRM and metadata service proxies, and every later
' request is sent asynchronously under a string id made of a verb prefix (GET, UPDATE, UPDATING,
' CREATE, AUTO, SEARCH, CHAT) and a new GUID. Before sending, the visitor is stored in
' VisitorRequests under that id, and the handler for the reply looks it up by the same id and
' removes it. Field values are translated through EntityMapping tables built in the constructor: a
' read mapping and an inverted write mapping for each entity type. GetPropertyType caches
' attribute types from the metadata service so CreateProperty can turn a visitor string into a
' typed CRM property. The request methods use crm and meta, which only the sign-in thread sets, so
' they work only after that thread has run.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Web.Services.Protocols
Imports Microsoft.Crm
Imports Microsoft.Crm.Sdk
Imports Microsoft.Crm.Sdk.Metadata
Imports Microsoft.Crm.SdkTypeProxy
Imports Microsoft.Crm.SdkTypeProxy.Metadata
Imports Microsoft.Crm.Sdk.Query
Partial Public Class MSDynamicsCRM
    ''' <summary>
    ''' Main CRM proxy, declared WithEvents so its asynchronous completions can be handled by this
    ''' class; assigned by GetCrmServices on the sign-in thread.
    ''' </summary>
    Private WithEvents crm As CrmService
    ''' <summary>
    ''' Metadata proxy read by GetPropertyType to learn each attribute's type; assigned together
    ''' with crm.
    ''' </summary>
    Private meta As SdkTypeProxy.Metadata.MetadataService
    ''' <summary>
    ''' Written as the owner of every chat note created by UpdateChatAsync.
    ''' </summary>
    Private userid As Guid
    ''' <summary>
    ''' Holds the thread started by Login, which runs thread_run.
    ''' </summary>
    Private login_thread As Threading.Thread

    ''' <summary>
    ''' Sign-in values copied here by Login because the thread start delegate takes no arguments, so
    ''' thread_run reads them from these fields.
    ''' </summary>
    Private m_username As String
    Private m_password As String
    Private m_url As String
    Private m_organization As String
    Private m_domain As String

    ''' <summary>
    ''' Details of the last sign-in failure; Login and thread_run write them and nothing in this
    ''' class reads them.
    ''' </summary>
    Private LastException As Exception
    Private LastError As WOClient.PluginError
    Private LastErrorText As String
    ''' <summary>
    ''' Pending requests: request id to the visitor waiting for its reply. Entries are added just
    ''' before ExecuteAsync and removed by the reply handlers.
    ''' </summary>
    Private VisitorRequests As Hashtable
    ''' <summary>
    ''' Search text as the caller typed it, before the % wrapping, echoed back in ContactsReturn.
    ''' </summary>
    Private LastSearch As String

    ''' <summary>
    ''' Read mappings keyed "entity&gt;tpVisitorContact", e.g. "lead&gt;tpVisitorContact", used by
    ''' EntityToContact.
    ''' </summary>
    Private ContactMappings As Hashtable
    ''' <summary>
    ''' Write mappings keyed "tpVisitorContact&gt;entity", used by ContactToEntity and
    ''' ContactUpdateEntity; the constructor registers none for incident.
    ''' </summary>
    Private VisitorMappings As Hashtable
    ''' <summary>
    ''' Entity type given to a new record when the visitor has no CRMType yet.
    ''' </summary>
    Private DefaultContactEntity As String
    ''' <summary>
    ''' Attribute type cache keyed "entity_attribute" in lower case, e.g. "lead_emailaddress1".
    ''' </summary>
    Private MetaTypes As Hashtable

    Public Ready As Boolean = False

    Public Event LoggedIn()
    ''' <summary>
    ''' Raised through RaiseError on whatever thread detects the failure, including the sign-in
    ''' thread.
    ''' </summary>
    Public Event NewError(ByVal ErrCode As WOClient.PluginError, ByVal ErrText As String)

    ''' <summary>
    ''' Carries one visitor back after a create, an update, a lookup by id, an automatic match, or a
    ''' lookup that found nothing.
    ''' </summary>
    Public Event ContactReturn(ByVal NewContact As WOClient.tpVisitorContact)
    ''' <summary>
    ''' Carries the results of SearchAsync, with the original search text and the lower-case entity
    ''' name.
    ''' </summary>
    Public Event ContactsReturn(ByVal SearchedText As String, ByVal ContactType As String, ByVal NewContacts() As WOClient.tpVisitorContact)

#Region "WebServices Junk"
    ''' <summary>
    ''' Sign-in path for a metadata proxy only. The discovery service lists the user's
    ''' organizations, the matching one supplies a ticket, and the proxy is pointed at that
    ''' organization's metadata URL with the ticket token. Nothing comes back when no organization
    ''' matches or any call throws.
    ''' </summary>
    Private Function GetMetadataService(ByVal username As String, ByVal password As String, ByVal url As String, ByVal organization As String, ByVal domain As String) As SdkTypeProxy.Metadata.MetadataService

        ' In VB, a Nothing string compares equal to "", so a Nothing username also takes the
        ' Windows-credentials path.
        If username = "" Then
            'No username... just use creds
            Return GetMetadataService(url, organization)
        End If

        Try
            Dim service As New CRMDiscovery.CrmDiscoveryService
            Dim uribuild As New UriBuilder(url)
            ' UriBuilder keeps the scheme, host and port of url and replaces whatever path it had
            ' with the discovery service path.
            uribuild.Path = "//MSCRMServices//2007//SPLA//CrmDiscoveryService.asmx"
            service.Url = uribuild.ToString
            Dim orgreq As New CRMDiscovery.RetrieveOrganizationsRequest
            orgreq.UserId = domain & "\" & username
            orgreq.Password = password

            Dim orgResp As CRMDiscovery.RetrieveOrganizationsResponse = service.Execute(orgreq)


            'now, we have a list of organizations. We have to get basic info for it, so that we can login
            For Each org As CRMDiscovery.OrganizationDetail In orgResp.OrganizationDetails
                ' Both sides are lower-cased, so the organization name matches regardless of case.
                If (org.OrganizationName.ToLower = organization.ToLower) Then
                    'retrieve an auth token, to find out where the service urls are

                    Dim treq As New CRMDiscovery.RetrieveCrmTicketRequest
                    treq.OrganizationName = org.OrganizationName
                    treq.UserId = domain & "\" & username
                    treq.Password = password

                    Dim tresp As CRMDiscovery.RetrieveCrmTicketResponse = service.Execute(treq)

                    Dim qcapicreds As New Sdk.CrmAuthenticationToken
                    ' The ticket from the discovery service, not Windows credentials,
                    ' authenticates this proxy; no Credentials are set on it.
                    qcapicreds.AuthenticationType = 2
                    qcapicreds.OrganizationName = treq.OrganizationName
                    qcapicreds.CrmTicket = tresp.CrmTicket

                    'Build a CrmMetadata service proxy object

                    Dim smo As New SdkTypeProxy.Metadata.MetadataService()
                    ' The proxy needs both the token and the organization-specific URL from
                    ' discovery; the default URL would not reach this organization.
                    smo.CrmAuthenticationTokenValue = qcapicreds
                    smo.Url = org.CrmMetadataServiceUrl

                    Return smo
                End If
            Next

            ' Reached only when no organization name matches.
            Return Nothing

        Catch soapEx As SoapException

            ' Both catch blocks swallow the exception, so a failure looks the same to the caller
            ' as a missing organization.
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Windows-credentials variant. The token carries only the organization name, and the current
    ''' process's default network credentials authenticate each call.
    ''' </summary>
    Private Function GetMetadataService(ByVal crmServerUrl As String, ByVal organizationName As String) As SdkTypeProxy.Metadata.MetadataService

        Dim qcustomertoken As New Sdk.CrmAuthenticationToken

        qcustomertoken.OrganizationName = organizationName

        Dim smo As New SdkTypeProxy.Metadata.MetadataService()
        ' With a Nothing or empty server URL the proxy keeps its built-in default Url.
        If Not crmServerUrl Is Nothing AndAlso crmServerUrl.Length > 0 Then
            Dim uribuild As New UriBuilder(crmServerUrl)
            uribuild.Path = "//MSCRMServices//2007//MetadataService.asmx"
            smo.Url = uribuild.Uri.ToString
        End If

        ' DefaultCredentials are the credentials of the account the process runs as, so no
        ' password is needed on this path.
        smo.Credentials = CredentialCache.DefaultCredentials
        smo.CrmAuthenticationTokenValue = qcustomertoken

        Return smo
    End Function

    ''' <summary>
    ''' Sets both crm and meta in one discovery pass and reuses a single ticket for them. This
    ''' method has no Try, so any discovery or ticket failure propagates to thread_run, which
    ''' records and raises it. If no organization matches, crm and meta keep their previous values.
    ''' </summary>
    Private Sub GetCrmServices(ByVal username As String, ByVal password As String, ByVal url As String, ByVal organization As String, ByVal domain As String)

        ' username must not be Nothing here, because Length is read directly; an empty string
        ' selects Windows credentials.
        If username.Length() = 0 Then
            'No username... just use creds
            crm = GetCrmService(url, organization)
            meta = GetMetadataService(url, organization)
        Else

            Dim service As New CRMDiscovery.CrmDiscoveryService()


            Dim uribuild As New UriBuilder(url)
            uribuild.Path = "//MSCRMServices//2007//SPLA//CrmDiscoveryService.asmx"
            service.Url = uribuild.ToString()

            Dim repOrg As New CRMDiscovery.RetrieveOrganizationsRequest()
            repOrg.UserId = domain & "\" & username
            repOrg.Password = password

            Dim repOrgResponse As CRMDiscovery.RetrieveOrganizationsResponse =
                DirectCast(service.Execute(repOrg), CRMDiscovery.RetrieveOrganizationsResponse)

            Dim org As CRMDiscovery.OrganizationDetail
            ' The loop does not stop at a match, so if several names match ignoring case, the last
            ' one sets crm and meta.
            For Each org In repOrgResponse.OrganizationDetails

                If (org.OrganizationName.ToLower() = organization.ToLower()) Then

                    'We found our organization
                    Dim ctReq As New CRMDiscovery.RetrieveCrmTicketRequest()
                    ctReq.OrganizationName = org.OrganizationName
                    ctReq.UserId = domain & "\" & username
                    ctReq.Password = password

                    Dim ticketResponse As CRMDiscovery.RetrieveCrmTicketResponse =
                        DirectCast(service.Execute(ctReq), CRMDiscovery.RetrieveCrmTicketResponse)

                    Dim qcustomercreds As New Sdk.CrmAuthenticationToken()
                    qcustomercreds.AuthenticationType = 2
                    qcustomercreds.OrganizationName = ctReq.OrganizationName
                    qcustomercreds.CrmTicket = ticketResponse.CrmTicket

                    Dim crms As New Microsoft.Crm.SdkTypeProxy.CrmService


                    crms.CrmAuthenticationTokenValue = qcustomercreds
                    crms.Url = org.CrmServiceUrl

                    Dim smo As New SdkTypeProxy.Metadata.MetadataService()

                    smo.CrmAuthenticationTokenValue = qcustomercreds
                    smo.Url = org.CrmMetadataServiceUrl

                    ' The proxies are built in locals and assigned only after both are fully
                    ' configured.
                    Me.crm = crms
                    Me.meta = smo

                End If
            Next


        End If


    End Sub
    ''' <summary>
    ''' Returns only a CRM proxy, built the same way as in GetCrmServices. Unlike that method, it
    ''' catches every exception and returns Nothing, and it also returns Nothing when no
    ''' organization matches.
    ''' </summary>
    Private Function GetCrmService(ByVal username As String, ByVal password As String, ByVal url As String, ByVal organization As String, ByVal domain As String) As CrmService

        Dim crm As CrmService = Nothing


        ' As in GetCrmServices, a Nothing username throws here; an empty username selects Windows
        ' credentials.
        If username.Length() = 0 Then
            'No username... just use creds
            crm = GetCrmService(url, organization)
        Else
            'The first step in authenticating for Live is to get a CRM ticket from the Discovery service
            Try

                Dim service As New CRMDiscovery.CrmDiscoveryService()


                Dim uribuild As New UriBuilder(url)
                uribuild.Path = "//MSCRMServices//2007//SPLA//CrmDiscoveryService.asmx"
                service.Url = uribuild.ToString()

                Dim repOrg As New CRMDiscovery.RetrieveOrganizationsRequest()
                repOrg.UserId = domain & "\" & username
                repOrg.Password = password

                Dim repOrgResponse As CRMDiscovery.RetrieveOrganizationsResponse =
                    DirectCast(service.Execute(repOrg), CRMDiscovery.RetrieveOrganizationsResponse)

                Dim org As CRMDiscovery.OrganizationDetail
                For Each org In repOrgResponse.OrganizationDetails

                    If (org.OrganizationName.ToLower() = organization.ToLower()) Then
                        'We found our organization

                        Dim ctReq As New CRMDiscovery.RetrieveCrmTicketRequest()
                        ctReq.OrganizationName = org.OrganizationName
                        ctReq.UserId = domain & "\" & username
                        ctReq.Password = password

                        Dim ticketResponse As CRMDiscovery.RetrieveCrmTicketResponse =
                            DirectCast(service.Execute(ctReq), CRMDiscovery.RetrieveCrmTicketResponse)

                        Dim qcustomercreds As New Sdk.CrmAuthenticationToken()
                        qcustomercreds.AuthenticationType = 2
                        qcustomercreds.OrganizationName = ctReq.OrganizationName
                        qcustomercreds.CrmTicket = ticketResponse.CrmTicket

                        Dim crms As New Microsoft.Crm.SdkTypeProxy.CrmService


                        crms.CrmAuthenticationTokenValue = qcustomercreds
                        crms.Url = org.CrmServiceUrl
                        ' Returns at the first organization that matches, unlike the loop in
                        ' GetCrmServices.
                        Return crms

                    End If
                Next
            Catch soapEx As SoapException
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try

        End If

        ' Holds the Windows-credentials proxy, or Nothing when the discovery loop found no match.
        Return crm

    End Function

    ''' <summary>
    ''' Passes a Nothing URL, so the proxy keeps its default Url.
    ''' </summary>
    Private Function GetCrmService(ByVal organizationName As String) As CrmService
        Return GetCrmService(Nothing, organizationName)
    End Function

    ''' <summary>
    ''' Same construction as the two-argument GetMetadataService, but for the main CrmService
    ''' endpoint.
    ''' </summary>
    Private Function GetCrmService(ByVal crmServerUrl As String, ByVal organizationName As String) As CrmService

        'Create an instance of the CrmService and a CrmAuthenticationToken and set the token
        'to the service. This token will be used to authenticate all calls to Microsoft Dynamics CRM.

        Dim qcustomertoken As New Sdk.CrmAuthenticationToken()


        qcustomertoken.OrganizationName = organizationName

        Dim crms As New CrmService()


        If Not crmServerUrl Is Nothing AndAlso crmServerUrl.Length > 0 Then
            Dim uribuild As New UriBuilder(crmServerUrl)

            uribuild.Path = "//MSCRMServices//2007//CrmService.asmx"
            crms.Url = uribuild.Uri.ToString
        End If

        ' Calls authenticate as the account the process runs as.
        crms.Credentials = CredentialCache.DefaultCredentials

        crms.CrmAuthenticationTokenValue = qcustomertoken

        Return crms

    End Function
#End Region



    ''' <summary>
    ''' Returns as soon as the sign-in thread starts, so True does not mean the credentials worked.
    ''' Failures inside the thread are stored in LastError, LastException and LastErrorText, and
    ''' raised as NewError.
    ''' </summary>
    Public Function Login(ByVal username As String, ByVal password As String, ByVal url As String, ByVal organization As String, ByVal domain As String) As Boolean
        ' Only creating and starting the thread can fail here. Sign-in errors happen later on that
        ' thread and never reach this return value.
        Try
            m_username = username
            m_password = password
            m_url = url
            m_organization = organization
            m_domain = domain
            ' The credential fields are set before Start because thread_run reads them from the
            ' new thread.
            login_thread = New Threading.Thread(AddressOf thread_run) 'Thread containing all the live code
            login_thread.Start()
            Return True
        Catch ex As Exception
            LastException = ex
            Return False

        End Try
    End Function
    Private Sub RaiseError(ByVal ErrCode As WOClient.PluginError, ByVal ErrText As String)
        RaiseEvent NewError(ErrCode, ErrText)
    End Sub

    Private Sub RaiseError(ByVal ErrCode As WOClient.PluginError, ByVal Ex As Exception)
        RaiseEvent NewError(ErrCode, Ex.ToString)
    End Sub

    ''' <summary>
    ''' Body of the sign-in thread. It builds the proxies, then sends a WhoAmI request without
    ''' waiting for it. Any exception is recorded in the three Last fields and raised as NewError,
    ''' so handlers run on this background thread.
    ''' </summary>
    Public Sub thread_run()
        Try
            GetCrmServices(m_username, m_password, m_url, m_organization, m_domain)
            Dim req As New WhoAmIRequest
            ' The WhoAmI reply arrives later through the proxy's asynchronous completion. No user
            ' state is passed, so it carries no request id. If discovery found no organization,
            ' crm is still Nothing and this call throws into the catch below.
            crm.ExecuteAsync(req)
        Catch ex As Exception
            LastError = WOClient.PluginError.PERR_SERVICEERR
            LastException = ex
            LastErrorText = ex.ToString
            RaiseError(LastError, ex)
        End Try
    End Sub

    ''' <summary>
    ''' With a CRMID, the current record is fetched first under an UPDATE id, and
    ''' HandleContactRetrieve merges the visitor into it and sends the update. Without one, a new
    ''' record is built from the visitor and created under a CREATE id, and HandleCreate stores the
    ''' new id. Visitor.CRMID must not be Nothing.
    ''' </summary>
    Public Sub UpdateContactAsync(ByVal Visitor As WOClient.tpVisitorContact)
        If Visitor.CRMID.Length > 0 Then
            Try
                'We need to update a contact, not create it
                Dim tr As New TargetRetrieveDynamic
                tr.EntityName = Visitor.CRMType
                ' A CRMID that is not a valid GUID throws FormatException, which the catch below
                ' raises as an error.
                tr.EntityId = New Guid(Visitor.CRMID)

                'QueryExpression that is going to be used to retrieve the contact
                Dim request As New RetrieveRequest
                request.Target = tr
                request.ColumnSet = New AllColumns()
                request.ReturnDynamicEntities = True

                ' The prefix tells HandleContactRetrieve to merge and send an update rather than
                ' just return the record.
                Dim reqid As String = "UPDATE " & NewID()
                ' The entry is stored before sending so it exists when the reply is handled. The
                ' GUID suffix keeps keys distinct, so Hashtable.Add does not meet a duplicate.
                VisitorRequests.Add(reqid, Visitor)
                'Execute the request.
                crm.ExecuteAsync(request, reqid)
            Catch ex As Exception
                RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)

            End Try
        Else
            Try
                Dim cr As New CreateRequest
                Dim tm As New TargetCreateDynamic
                ' ContactToEntity takes the visitor ByRef and may fill its CRMType with the
                ' default type, so the stored visitor records which entity was created.
                tm.Entity = ContactToEntity(Visitor)
                cr.Target = tm
                ' HandleCreate looks the visitor up by this id when the create reply arrives.
                Dim reqid As String = "CREATE " & NewID()
                VisitorRequests.Add(reqid, Visitor)
                crm.ExecuteAsync(cr, reqid)
            Catch ex As Exception
                RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Attaches a chat transcript as a note on the record given by LinkedType and LinkedID, owned
    ''' by the user in userid. The CHAT id is not stored in VisitorRequests, so no visitor event
    ''' follows. A LinkedID that is not a GUID throws and is raised as an error.
    ''' </summary>
    Public Sub UpdateChatAsync(ByVal Chat As WOClient.tpChatSession, ByVal LinkedType As String, ByVal LinkedID As String)
        'Update a chat with this visitor
        Try
            Dim an As New annotation
            ' objectid points at the linked record, and objecttypecode names its entity type; both
            ' use LinkedType.
            an.objectid = New Sdk.Lookup
            an.objectid.type = LinkedType
            an.objectid.Value = New Guid(LinkedID)
            an.objecttypecode = New EntityNameReference()
            an.objecttypecode.Value = LinkedType
            an.ownerid = New Sdk.Owner()
            an.ownerid.Value = userid
            ' The owner is typed as a system user.
            an.ownerid.type = SdkTypeProxy.EntityName.systemuser.ToString
            ' For OperatorName "Op" and Domain "d" the subject is "Chat with Op on d".
            an.subject = "Chat with " & Chat.OperatorName & " on " & Chat.Domain
            ' Note body: the visitor's IP and name, a blank line, then the transcript text.
            an.notetext = "Visitor chatted from " & Chat.IP & " as " & Chat.VisitorName & vbCrLf & vbCrLf & Chat.Text

            Dim tm As New TargetCreateAnnotation
            tm.Annotation = an
            Dim cr As New CreateRequest
            cr.Target = tm
            Dim reqid As String = "CHAT " & NewID()
            crm.ExecuteAsync(cr, reqid)

        Catch ex As Exception
            RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)
        End Try
    End Sub
    Public Sub UpdateCallbackAsync(ByVal Callback As WOClient.tpCallback, ByVal LinkedType As String, ByVal LinkedID As String)
        'Update a phone callback
        Try

        Catch ex As Exception
            RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the reply to a CREATE request. It copies the new record id onto the waiting visitor,
    ''' drops the pending entry and returns the visitor.
    ''' </summary>
    Private Sub HandleCreate(ByRef resp1 As CreateResponse, ByVal TID As String)
        ' On Error Resume Next skips any failing statement and continues with the next, so
        ' ContactReturn is raised even when an earlier step fails.
        On Error Resume Next
        'This is when the create form contact is complete
        Dim CRMID As String = ""
        ' Storing the id means a later UpdateContactAsync for this visitor fetches and updates the
        ' record instead of creating another.
        CRMID = resp1.id.ToString
        Dim Visitor As WOClient.tpVisitorContact = CType(VisitorRequests(TID), WOClient.tpVisitorContact)
        VisitorRequests.Remove(TID)
        Visitor.CRMID = CRMID
        RaiseEvent ContactReturn(Visitor)
    End Sub
    ''' <summary>
    ''' Handles the reply to an UPDATING request. The visitor's values were already merged before
    ''' sending, so it is returned unchanged.
    ''' </summary>
    Private Sub HandleUpdate(ByRef Resp As UpdateResponse, ByVal TID As String)
        Dim Visitor As WOClient.tpVisitorContact = CType(VisitorRequests(TID), WOClient.tpVisitorContact)
        VisitorRequests.Remove(TID)
        RaiseEvent ContactReturn(Visitor)

    End Sub

    ''' <summary>
    ''' With a CRMID, the record is fetched by id under a GET id. Otherwise the code tries to match
    ''' an account by company name or email under an AUTO id, and HandleRetrieveMultiple uses the
    ''' first match. CRMID may be Nothing here because it is tested first.
    ''' </summary>
    Public Sub GetContactAsync(ByVal Visitor As WOClient.tpVisitorContact)
        If Not Visitor.CRMID Is Nothing AndAlso Visitor.CRMID.Length > 0 Then
            Try
                Dim tr As New TargetRetrieveDynamic
                tr.EntityName = Visitor.CRMType
                tr.EntityId = New Guid(Visitor.CRMID)

                'QueryExpression that is going to be used to retrieve the contact
                Dim request As New RetrieveRequest
                request.Target = tr
                request.ColumnSet = New AllColumns()
                request.ReturnDynamicEntities = True

                Dim reqid As String = "GET " & NewID()
                VisitorRequests.Add(reqid, Visitor)
                'Execute the request.
                crm.ExecuteAsync(request, reqid)
            Catch ex As Exception
                RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)

            End Try
        Else
            'OK... we may be able to automatically match
            If Visitor.Email.Length = 0 And Visitor.Company.Length = 0 Then
                Exit Sub
            End If

            Try
                Dim query As New QueryExpression
                Dim filter As New FilterExpression
                ' Either condition is enough to match.
                filter.FilterOperator = LogicalOperator.Or
                ' Company "c" with an empty Email gives the single condition name = "c"; each
                ' condition is added only for a non-empty value.
                If Visitor.Company.Length > 0 Then filter.AddCondition(New ConditionExpression("name", ConditionOperator.Equal, Visitor.Company))
                If Visitor.Email.Length > 0 Then filter.AddCondition(New ConditionExpression("emailaddress1", ConditionOperator.Equal, Visitor.Email))
                query.Criteria = filter
                query.ColumnSet = New AllColumns
                ' Automatic matching only searches accounts, so a hit is read through the account
                ' mapping.
                query.EntityName = "account"

                'QueryExpression that is going to be used to retrieve the account
                Dim request As New RetrieveMultipleRequest
                request.Query = query
                request.ReturnDynamicEntities = True

                ' The AUTO prefix tells HandleRetrieveMultiple to return one visitor and to ignore
                ' an empty result.
                Dim reqid As String = "AUTO " & NewID()
                VisitorRequests.Add(reqid, Visitor)
                'Execute the request.
                crm.ExecuteAsync(request, reqid)
            Catch ex As Exception
                RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Handles the reply to a GET or UPDATE request. The pending entry is removed first, under its
    ''' original id. A missing record moves the visitor's CRM link into the Old fields and clears
    ''' it. UPDATE merges and re-sends as UPDATING. GET maps the record onto the visitor.
    ''' </summary>
    Public Sub HandleContactRetrieve(ByVal br As RetrieveResponse, ByVal ID As String)

        Dim Visitor As WOClient.tpVisitorContact = CType(VisitorRequests(ID), WOClient.tpVisitorContact)
        VisitorRequests.Remove(ID)
        ' No record came back, so the stale link is cleared and the old values are kept in
        ' OldCRMID and OldCRMType for the receiver.
        If br.BusinessEntity Is Nothing Then
            'we didn't find the contact in CRM :(
            'Reset the ID value, and raise the event with these values
            Visitor.OldCRMID = Visitor.CRMID
            Visitor.OldCRMType = Visitor.CRMType
            Visitor.CRMID = ""
            Visitor.CRMType = ""
            RaiseEvent ContactReturn(Visitor)

        Else
            'Handle any contact returns
            Dim be As Sdk.DynamicEntity = DirectCast(br.BusinessEntity, Sdk.DynamicEntity)

            ' Only the prefix decides the branch, so the ids built in UpdateContactAsync and
            ' GetContactAsync must keep these exact prefixes.
            If ID.StartsWith("UPDATE") Then

                ContactUpdateEntity(Visitor, be)

                Dim tmd As New TargetUpdateDynamic
                tmd.Entity = be
                'Create the update request
                Dim ur As New UpdateRequest
                ur.Target = tmd
                ' "UPDATE g" becomes "UPDATING g" with the same GUID g. Replace changes every
                ' match, but a GUID holds only hex digits and dashes, so only the prefix changes.
                ID = ID.Replace("UPDATE", "UPDATING")
                VisitorRequests.Add(ID, Visitor)
                ' The merged record is sent back whole, including its key, and the UPDATING reply
                ' goes to HandleUpdate.
                crm.ExecuteAsync(ur, ID)
            ElseIf ID.StartsWith("GET") Then
                ' EntityToContact may return a new visitor object instead of filling the one
                ' passed in, so its result is what gets raised.
                Visitor = EntityToContact(be, Visitor)
                RaiseEvent ContactReturn(Visitor)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles the reply to AUTO and SEARCH requests. An empty result is dropped for AUTO and
    ''' raised as PERR_NOSOURCECONTACT for a search. An AUTO match returns the first record as one
    ''' visitor; a search returns every record as an array.
    ''' </summary>
    Private Sub HandleRetrieveMultiple(ByRef rmr As RetrieveMultipleResponse, ByVal ID As String)
        'Are we is an automatch scenario?
        Dim isauto As Boolean = ID.StartsWith("AUTO")

        If rmr.BusinessEntityCollection.BusinessEntities.Count = 0 Then
            'No matches
            If isauto Then
                'we don't need to care
                VisitorRequests.Remove(ID)
                Exit Sub
            Else
                ' Search ids are never stored in VisitorRequests, so there is no entry to remove.
                RaiseError(WOClient.PluginError.PERR_NOSOURCECONTACT, "")
            End If
        Else
            If isauto Then
                'This is an automatch, not a genuine query
                Dim e As Sdk.DynamicEntity
                ' Only the first of possibly several accounts is used, in whatever order the
                ' server returned them.
                e = TryCast(rmr.BusinessEntityCollection.BusinessEntities(0), Sdk.DynamicEntity)

                Dim V As WOClient.tpVisitorContact
                V = CType(VisitorRequests(ID), WOClient.tpVisitorContact)
                VisitorRequests.Remove(ID)
                V = EntityToContact(e, V)
                RaiseEvent ContactReturn(V)
            Else


                ' VB array bounds are inclusive, so three results give indexes 0 to 2.
                Dim Contacts(rmr.BusinessEntityCollection.BusinessEntities.Count - 1) As WOClient.tpVisitorContact
                Dim V As WOClient.tpVisitorContact
                Dim i As Integer
                Dim e As Sdk.DynamicEntity
                Dim be As Sdk.BusinessEntity
                ' Each record is converted through the read mapping for its own entity type.
                For Each be In rmr.BusinessEntityCollection.BusinessEntities
                    e = TryCast(be, Sdk.DynamicEntity)
                    V = EntityToContact(e, V)
                    Contacts(i) = V
                    i = i + 1
                Next
                ' LastSearch is the text of the most recent SearchAsync call, not of the request
                ' that produced these results. The entity name comes back in lower case, e.g.
                ' "incident" for a case search.
                RaiseEvent ContactsReturn(LastSearch, rmr.BusinessEntityCollection.EntityName.ToLower, Contacts)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds an OR of LIKE conditions over the text columns of one entity type and asks only for
    ''' the columns needed to show a result. "case" is sent as incident, and because ContactType is
    ''' ByRef the caller's variable becomes "incident". Any other type adds no conditions or columns
    ''' and is sent under its own name.
    ''' </summary>
    Public Sub SearchAsync(ByRef ContactType As String, ByVal SearchFor As String)
        Try

            Dim qex As New QueryExpression
            Dim crRoot As New FilterExpression()
            Dim colset As New ColumnSet



            crRoot.FilterOperator = LogicalOperator.Or
            colset.EntityName = ContactType.ToLower()
            LastSearch = SearchFor
            ' Wrapping in % makes LIKE match anywhere in the value: "smi" becomes "%smi%".
            SearchFor = "%" & SearchFor & "%"

            ' The type comparisons are case-insensitive, so "Lead" and "lead" pick the same
            ' columns.
            If ContactType.ToLower() = "lead" Then
                crRoot.AddCondition(New ConditionExpression("lastname", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("companyname", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("firstname", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("emailaddress1", ConditionOperator.Like, SearchFor))
                colset.AddColumns("leadid", "firstname", "lastname", "companyname", "emailaddress1", "address1_country", "address1_city")
            ElseIf ContactType.ToLower() = "account" Then
                crRoot.AddCondition(New ConditionExpression("name", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("emailaddress1", ConditionOperator.Like, SearchFor))
                colset.AddColumns("accountid", "name", "emailaddress1", "address1_country", "address1_city")
            ElseIf ContactType.ToLower() = "contact" Then
                crRoot.AddCondition(New ConditionExpression("firstname", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("lastname", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("emailaddress1", ConditionOperator.Like, SearchFor))
                colset.AddColumns("contactid", "firstname", "lastname", "emailaddress1", "address1_country", "address1_city")
            ElseIf ContactType.ToLower = "case" Then
                ' The case search is sent against the incident entity, whose reply is read through
                ' the incident read mapping.
                ContactType = "incident"
                crRoot.AddCondition(New ConditionExpression("ticketnumber", ConditionOperator.Like, SearchFor))
                crRoot.AddCondition(New ConditionExpression("title", ConditionOperator.Like, SearchFor))
                colset.AddColumns("incidentid", "ticketnumber", "title")

            End If
            qex.Criteria = crRoot
            qex.ColumnSet = colset
            qex.EntityName = ContactType.ToLower()


            'Create the Retrieve message
            Dim rmq As New RetrieveMultipleRequest
            rmq.Query = qex
            rmq.ReturnDynamicEntities = True
            'This query will return Contacts as DynamicEntities rather than as strongly typed objects
            Dim reqid As String = "SEARCH " & NewID()
            ' The SEARCH id is not stored in VisitorRequests; HandleRetrieveMultiple treats any id
            ' without the AUTO prefix as a search.
            crm.ExecuteAsync(rmq, reqid)
        Catch ex As Exception
            RaiseError(WOClient.PluginError.PERR_SERVICEERR, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new record from the visitor through the write mapping for its type. Each
    ''' attribute's value comes from FromVisitor and its type from GetPropertyType. A key that fails
    ''' to convert is skipped silently. An entity type with no write mapping, such as incident,
    ''' throws at c.Keys outside the Try.
    ''' </summary>
    Public Function ContactToEntity(ByRef V As WOClient.tpVisitorContact) As Sdk.DynamicEntity
        Dim de As New Sdk.DynamicEntity()
        'Get type of record from the crmtype property of the visitor object
        If V.CRMType.Length = 0 Then
            de.Name = Me.DefaultContactEntity
            V.CRMType = Me.DefaultContactEntity
        Else
            de.Name = V.CRMType
        End If

        de.Properties = New Sdk.PropertyCollection

        ' The key is built from the entity name exactly as it stands, so "Lead" would not find the
        ' "lead" mapping.
        Dim c As EntityMapping = DirectCast(Me.VisitorMappings("tpVisitorContact>" & de.Name), EntityMapping)
        Dim Key As String
        For Each Key In c.Keys
            ' One failing key, e.g. a GUID-typed attribute given a non-GUID value, only drops that
            ' attribute.
            Try
                If de.Properties.Contains(Key) Then
                    de.Properties(Key) = CreateProperty(GetPropertyType(Key, de.Name), c.FromVisitor(V, c(Key)), Key)
                Else
                    de.Properties.Add(CreateProperty(GetPropertyType(Key, de.Name), c.FromVisitor(V, c(Key)), Key))
                End If

            Catch ex As Exception

            End Try
        Next

        Return de
    End Function
    ''' <summary>
    ''' Merges the visitor into a record just read from CRM, before it is sent back as an update.
    ''' Attributes the record already has are replaced only when the visitor's value is non-empty.
    ''' Attributes it lacks are added even when empty. Per-key failures are ignored.
    ''' </summary>
    Public Sub ContactUpdateEntity(ByRef V As WOClient.tpVisitorContact, ByRef D As Sdk.DynamicEntity)
        Dim c As EntityMapping = DirectCast(Me.VisitorMappings("tpVisitorContact>" & D.Name), EntityMapping)
        Dim Key As String
        For Each Key In c.Keys
            Try
                ' Example: if the record has telephone1 "123" and the visitor's Phone is "", the
                ' record keeps "123", so blank visitor fields never erase CRM data.
                If D.Properties.Contains(Key) Then
                    Dim strVal As String = c.FromVisitor(V, c(Key))

                    ' FromVisitor returns "" rather than Nothing for an empty field, so Length is
                    ' safe to read here.
                    If strVal.Length > 0 Then

                        D.Properties.Remove(Key)
                        D.Properties.Add(CreateProperty(GetPropertyType(Key, D.Name), strVal, Key))
                    End If
                Else

                    ' An attribute absent from the retrieved record is written even if empty,
                    ' because there is no existing value to protect.
                    D.Properties.Add(CreateProperty(GetPropertyType(Key, D.Name), c.FromVisitor(V, c(Key)), Key))

                End If
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Fills a visitor from a CRM record through the read mapping for its entity type. Fields the
    ''' mapping omits keep V's current value as FromEntity's default. With no mapping, an error is raised
    ''' and a blank visitor is returned in place of V.
    ''' </summary>
    Public Function EntityToContact(ByVal entity As Sdk.DynamicEntity, ByVal V As WOClient.tpVisitorContact) As WOClient.tpVisitorContact

        ' The old link is saved so the check below can tell whether this record belongs to a
        ' different visitor.
        V.OldCRMID = V.CRMID
        V.OldCRMType = V.CRMType
        V.CRMType = entity.Name.ToLower
        ' Incident has a read mapping here even though it has no write mapping.
        Dim m As EntityMapping = DirectCast(Me.ContactMappings(entity.Name.ToLower & ">tpVisitorContact"), EntityMapping)
        If m Is Nothing Then
            'There is no mapping from this type of entity to tpVisitorContact
            Dim tv As New WOClient.tpVisitorContact

            RaiseError(WOClient.PluginError.PERR_SERVICEERR, "No entity mapping exists from " & entity.Name & " to tpVisitorContact")
            Return tv
        End If
        With m

            ' The record's id attribute, e.g. leadid for a lead, becomes the visitor's CRMID; the
            ' current id is the fallback.
            V.CRMID = .FromEntity(entity, m("crmid"), V.CRMID)
            ' A visitor with no earlier id (Nothing) starts fresh, keeping only CRMID and CRMType,
            ' so the mapped fields below come only from the record.
            If V.OldCRMID Is Nothing Then
                V = New WOClient.tpVisitorContact With {.CRMID = V.CRMID, .CRMType = V.CRMType}
            ElseIf V.OldCRMID.Length > 0 And V.CRMID <> V.OldCRMID Then
                V = New WOClient.tpVisitorContact With {.CRMID = V.CRMID, .CRMType = V.CRMType}
            End If
            ' Each default is the visitor's current value, so a field its mapping omits keeps that
            ' value. No mapping built in this class lists state or parentid.
            V.City = .FromEntity(entity, m("city"), V.City)
            V.Company = .FromEntity(entity, m("company"), V.Company)
            V.Country = .FromEntity(entity, m("country"), V.Country)
            V.Email = .FromEntity(entity, m("email"), V.Email)
            V.Fax = .FromEntity(entity, m("fax"), V.Fax)
            V.FriendlyName = .FromEntity(entity, m("friendlyname"), V.FriendlyName)
            V.Notes = .FromEntity(entity, m("notes"), V.Notes)
            V.ParentID = .FromEntity(entity, m("parentid"), V.ParentID)
            V.Phone = .FromEntity(entity, m("phone"), V.Phone)
            V.PostalCode = .FromEntity(entity, m("postalcode"), V.PostalCode)
            V.State = .FromEntity(entity, m("state"), V.State)
            V.Street = .FromEntity(entity, m("street"), V.Street)
            V.WebAddress = .FromEntity(entity, m("webaddress"), V.WebAddress)
            ' Only the incident mapping has a crmtype entry, which names an attribute called case.
            ' When the record has no such attribute, and for the other types, the lower-case
            ' entity name is used.
            V.CRMType = .FromEntity(entity, m("crmtype"), entity.Name.ToLower)
        End With
        Return V


    End Function
    ''' <summary>
    ''' Turns a mapped string into a typed property. Failed numeric parses give 0 and a failed date
    ''' gives the current time. Customer, Lookup and Owner take "type/guid" or a bare GUID with a
    ''' default type. An invalid GUID throws to the caller, which skips that key. CalendarRules,
    ''' Internal, Virtual and unknown types give Nothing.
    ''' </summary>
    Private Function CreateProperty(ByVal crmtype As Microsoft.Crm.Sdk.Metadata.CrmAttributeType, ByVal val As String, ByVal name As String) As Sdk.Property

        ' crmtype comes from GetPropertyType; reading Value throws when the attribute was not
        ' found in metadata, and the per-key Try in the callers catches it.
        Select Case crmtype.Value
            Case AttributeType.Boolean

                ' Only "true" in any letter case gives True; "1" or "yes" give False.
                Return CrmTypes.CreateCrmBooleanProperty(name, CrmTypes.CreateCrmBoolean(val.ToLower.Equals("true")))
            Case AttributeType.CalendarRules
                Return Nothing
            Case AttributeType.Customer
                ' "contact/g", with g a GUID, gives a contact reference; a bare "g" gives an
                ' account reference. A value with two slashes falls through to the bare parse and
                ' throws.
                Dim cparts() As String = val.Split("/")
                If cparts.Length = 2 Then
                    Return CrmTypes.CreateCustomerProperty(name, CrmTypes.CreateCustomer(cparts(0), New Guid(cparts(1))))
                Else
                    Return CrmTypes.CreateCustomerProperty(name, CrmTypes.CreateCustomer("account", New Guid(val)))
                End If
            Case AttributeType.DateTime
                Dim ds As Date
                ' Date.TryParse uses the current culture, so a date's format must suit the
                ' machine's settings.
                If Date.TryParse(val, ds) Then Return CrmTypes.CreateCrmDateTimeProperty(name, CrmTypes.CreateCrmDateTime(ds)) Else Return CrmTypes.CreateCrmDateTimeProperty(name, CrmTypes.CreateCrmDateTime(Now))
            Case AttributeType.Decimal
                Dim dc As Decimal
                ' Decimal, Float, Integer, Money, Picklist and Status all fall back to 0 on text
                ' that does not parse, e.g. "" or "abc".
                If Decimal.TryParse(val, dc) Then Return CrmTypes.CreateCrmDecimalProperty(name, CrmTypes.CreateCrmDecimal(dc)) Else Return CrmTypes.CreateCrmDecimalProperty(name, CrmTypes.CreateCrmDecimal(0))
            Case AttributeType.Float
                Dim dbl As Double
                If Double.TryParse(val, dbl) Then Return CrmTypes.CreateCrmFloatProperty(name, CrmTypes.CreateCrmFloat(dbl)) Else Return CrmTypes.CreateCrmFloatProperty(name, CrmTypes.CreateCrmFloat(0))
            Case AttributeType.Integer
                Dim i As Integer
                If Integer.TryParse(val, i) Then Return CrmTypes.CreateCrmNumberProperty(name, CrmTypes.CreateCrmNumber(i)) Else Return CrmTypes.CreateCrmNumberProperty(name, CrmTypes.CreateCrmNumber(0))
            ' Internal has no body. It falls through to the final Return Nothing, like
            ' CalendarRules and Virtual.
            Case AttributeType.Internal
            Case AttributeType.Lookup
                Dim cparts() As String = val.Split("/")
                If cparts.Length = 2 Then
                    Return CrmTypes.CreateLookupProperty(name, CrmTypes.CreateLookup(cparts(0), New Guid(cparts(1))))
                Else
                    Return CrmTypes.CreateLookupProperty(name, CrmTypes.CreateLookup("account", New Guid(val)))

                End If
            Case AttributeType.Memo
                Return CrmTypes.CreateStringProperty(name, val)
            Case AttributeType.Money

                Dim dc As Decimal
                If Decimal.TryParse(val, dc) Then Return CrmTypes.CreateCrmMoneyProperty(name, CrmTypes.CreateCrmMoney(dc)) Else Return CrmTypes.CreateCrmMoneyProperty(name, CrmTypes.CreateCrmMoney(0))

            Case AttributeType.Owner
                Dim cparts() As String = val.Split("/")
                If cparts.Length = 2 Then
                    Return CrmTypes.CreateOwnerProperty(name, CrmTypes.CreateOwner(cparts(0), New Guid(cparts(1))))
                Else
                    Return CrmTypes.CreateOwnerProperty(name, CrmTypes.CreateOwner("systemuser", New Guid(val)))
                End If
            Case AttributeType.PartyList
                ' The value holds "#"-separated "type/guid" entries, each becoming an activity
                ' party: "contact/g1#systemuser/g2" gives two parties. Every entry needs a slash,
                ' otherwise cparts(1) is out of range.
                Dim partyList() As String = val.Split("#")
                Dim de(partyList.Length - 1) As DynamicEntity
                Dim i As Integer
                For i = 0 To partyList.Length - 1
                    Dim cparts() As String = partyList(i).Split("/")
                    de(i) = New DynamicEntity()
                    de(i).Name = "activityparty"
                    de(i).Properties = New Sdk.PropertyCollection()
                    de(i).Properties.Add(New LookupProperty("partyid", New Sdk.Lookup(cparts(0), New Guid(cparts(1)))))
                Next
                Return New DynamicEntityArrayProperty(name, de)
            Case AttributeType.Picklist
                Dim i As Integer
                If Integer.TryParse(val, i) Then Return CrmTypes.CreatePicklistProperty(name, CrmTypes.CreatePicklist(i)) Else Return CrmTypes.CreatePicklistProperty(name, CrmTypes.CreatePicklist(0))
            Case AttributeType.PrimaryKey
                ' The key stays on a record that is merged and sent back as an update.
                Return CrmTypes.CreateKeyProperty(name, CrmTypes.CreateKey(New Guid(val)))
            Case AttributeType.State
                ' State is passed through as text, with no parsing.
                Return CrmTypes.CreateStateProperty(name, val)
            Case AttributeType.Status
                Dim i As Integer
                If Integer.TryParse(val, i) Then Return CrmTypes.CreateStatusProperty(name, CrmTypes.CreateStatus(i)) Else Return CrmTypes.CreateStatusProperty(name, CrmTypes.CreateStatus(0))
            Case AttributeType.String
                Return CrmTypes.CreateStringProperty(name, val)
            Case AttributeType.UniqueIdentifier
                Return CrmTypes.CreateUniqueIdentifierProperty(name, CrmTypes.CreateUniqueIdentifier(New Guid(val)))
            Case AttributeType.Virtual
                Return Nothing
            Case Else
                Return Nothing
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns a property value into a string for the visitor fields. The checks run in order and the
    ''' first matching type wins: property wrappers first, then bare values. A bare Lookup gives
    ''' "type|guid", e.g. "account|g", while a LookupProperty gives only the GUID. Any other type
    ''' gives "Unknown Type " plus its type name, and a Nothing argument throws at GetType.
    ''' </summary>
    Public Shared Function TypeToString(ByVal pr As Object) As String
        ' Plain strings are returned as they are.
        If TypeOf pr Is String Then
            Return CStr(pr)
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmNumberProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmNumberProperty = CType(pr, Microsoft.Crm.Sdk.CrmNumberProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmBooleanProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmBooleanProperty = CType(pr, Microsoft.Crm.Sdk.CrmBooleanProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.PicklistProperty Then
            Dim c As Microsoft.Crm.Sdk.PicklistProperty = CType(pr, Microsoft.Crm.Sdk.PicklistProperty)
            Return c.Value.Value.ToString()
        End If
        ' This wrapper form returns only the GUID, without the entity type.
        If TypeOf pr Is Microsoft.Crm.Sdk.LookupProperty Then
            Dim c As Microsoft.Crm.Sdk.LookupProperty = CType(pr, Microsoft.Crm.Sdk.LookupProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.StateProperty Then
            Dim c As Microsoft.Crm.Sdk.StateProperty = CType(pr, Microsoft.Crm.Sdk.StateProperty)
            Return c.Value
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.StatusProperty Then
            Dim c As Microsoft.Crm.Sdk.StatusProperty = CType(pr, Microsoft.Crm.Sdk.StatusProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmDecimalProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmDecimalProperty = CType(pr, Microsoft.Crm.Sdk.CrmDecimalProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmFloatProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmFloatProperty = CType(pr, Microsoft.Crm.Sdk.CrmFloatProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmMoneyProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmMoneyProperty = CType(pr, Microsoft.Crm.Sdk.CrmMoneyProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmDateTimeProperty Then
            Dim c As Microsoft.Crm.Sdk.CrmDateTimeProperty = CType(pr, Microsoft.Crm.Sdk.CrmDateTimeProperty)
            ' Date values are returned in the SDK's own text form, without parsing or
            ' reformatting.
            Return c.Value.Value
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.OwnerProperty Then
            Dim c As Microsoft.Crm.Sdk.OwnerProperty = CType(pr, Microsoft.Crm.Sdk.OwnerProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.KeyProperty Then
            Dim c As Microsoft.Crm.Sdk.KeyProperty = CType(pr, Microsoft.Crm.Sdk.KeyProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CustomerProperty Then
            Dim c As Microsoft.Crm.Sdk.CustomerProperty = CType(pr, Microsoft.Crm.Sdk.CustomerProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.UniqueIdentifierProperty Then
            Dim c As Microsoft.Crm.Sdk.UniqueIdentifierProperty = CType(pr, Microsoft.Crm.Sdk.UniqueIdentifierProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.OwnerProperty Then
            Dim c As Microsoft.Crm.Sdk.OwnerProperty = CType(pr, Microsoft.Crm.Sdk.OwnerProperty)
            Return c.Value.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmNumber Then
            Dim c As Microsoft.Crm.Sdk.CrmNumber = CType(pr, Microsoft.Crm.Sdk.CrmNumber)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmBoolean Then
            Dim c As Microsoft.Crm.Sdk.CrmBoolean = CType(pr, Microsoft.Crm.Sdk.CrmBoolean)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Picklist Then
            Dim c As Microsoft.Crm.Sdk.Picklist = CType(pr, Microsoft.Crm.Sdk.Picklist)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.LookupProperty Then
            Dim c As Microsoft.Crm.Sdk.Lookup = CType(pr, Microsoft.Crm.Sdk.Lookup)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Status Then
            Dim c As Microsoft.Crm.Sdk.Status = CType(pr, Microsoft.Crm.Sdk.Status)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmDecimal Then
            Dim c As Microsoft.Crm.Sdk.CrmDecimal = CType(pr, Microsoft.Crm.Sdk.CrmDecimal)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmFloat Then
            Dim c As Microsoft.Crm.Sdk.CrmFloat = CType(pr, Microsoft.Crm.Sdk.CrmFloat)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmMoney Then
            Dim c As Microsoft.Crm.Sdk.CrmMoney = CType(pr, Microsoft.Crm.Sdk.CrmMoney)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.CrmDateTime Then
            Dim c As Microsoft.Crm.Sdk.CrmDateTime = CType(pr, Microsoft.Crm.Sdk.CrmDateTime)
            Return c.Value
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Owner Then
            Dim c As Microsoft.Crm.Sdk.Owner = CType(pr, Microsoft.Crm.Sdk.Owner)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Key Then
            Dim c As Microsoft.Crm.Sdk.Key = CType(pr, Microsoft.Crm.Sdk.Key)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Customer Then
            Dim c As Microsoft.Crm.Sdk.Customer = CType(pr, Microsoft.Crm.Sdk.Customer)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.UniqueIdentifier Then
            Dim c As Microsoft.Crm.Sdk.UniqueIdentifier = CType(pr, Microsoft.Crm.Sdk.UniqueIdentifier)
            Return c.Value.ToString()
        End If
        If TypeOf pr Is Microsoft.Crm.Sdk.Owner Then
            Dim c As Microsoft.Crm.Sdk.Owner = CType(pr, Microsoft.Crm.Sdk.Owner)
            Return c.Value.ToString()
        End If
        ' Only this bare form includes the entity type, joined to the GUID by "|".
        If TypeOf pr Is Microsoft.Crm.Sdk.Lookup Then
            Dim c As Microsoft.Crm.Sdk.Lookup = CType(pr, Microsoft.Crm.Sdk.Lookup)
            Return c.type & "|" & c.Value.ToString()
        End If
        Return "Unknown Type " & pr.GetType.ToString
    End Function

    ''' <summary>
    ''' Finds an attribute's type through the cache. A miss fetches the whole entity's attribute
    ''' list in one blocking metadata call and caches every attribute, so later lookups for that
    ''' entity need no further calls. Example: ("EmailAddress1", "Lead") looks for
    ''' "lead_emailaddress1".
    ''' </summary>
    Private Function GetPropertyType(ByVal name As String, ByVal typename As String) As Microsoft.Crm.Sdk.Metadata.CrmAttributeType
        typename = typename.ToLower
        name = name.ToLower
        ' Both parts are lower-cased before building the key, so callers may pass any letter case.
        If Not MetaTypes.Contains(typename & "_" & name) Then

            Dim request As New RetrieveEntityRequest
            ' RetrieveAsIfPublished also returns customizations that have not been published yet.
            request.RetrieveAsIfPublished = True
            request.LogicalName = typename
            request.EntityItems = EntityItems.IncludeAttributes

            ' meta must already be set by the sign-in thread; a Nothing meta throws here.
            Dim response As RetrieveEntityResponse = TryCast(meta.Execute(request), RetrieveEntityResponse)
            If response IsNot Nothing Then
                Dim tmd As Microsoft.Crm.Sdk.Metadata.AttributeMetadata
                For Each tmd In response.EntityMetadata.Attributes
                    MetaTypes.Add(typename & "_" & tmd.LogicalName.ToLower, tmd.AttributeType)
                Next
            End If

        End If
        ' An attribute still missing after the fetch reads as Nothing from the Hashtable, and
        ' CreateProperty then throws on it.
        Return CType(MetaTypes(typename & "_" & name), Microsoft.Crm.Sdk.Metadata.CrmAttributeType)

    End Function

    ''' <summary>
    ''' Gives the unique part of every request id: "GET " &amp; NewID() yields "GET " followed by a
    ''' 36-character GUID.
    ''' </summary>
    Public Function NewID() As String
        Return Guid.NewGuid.ToString
    End Function
    ''' <summary>
    ''' Creates the empty tables and registers the read and write mappings. Account, lead and
    ''' contact each get both directions; incident gets only a read mapping.
    ''' </summary>
    Public Sub New()
        VisitorRequests = New Hashtable
        ContactMappings = New Hashtable
        VisitorMappings = New Hashtable
        MetaTypes = New Hashtable
        Dim emflip As EntityMapping
        Dim myem As New EntityMapping


        ' Left side is the visitor field name known to FromVisitor and EntityToContact; right side is the
        ' CRM attribute logical name.
        myem("friendlyname") = "name"
        myem("phone") = "telephone1"
        myem("email") = "emailaddress1"
        ' Both friendlyname and company map to name, so in the inverted write mapping name points
        ' to whichever of the two the Hashtable lists last.
        myem("company") = "name"
        myem("fax") = "fax"
        myem("webaddress") = "websiteurl"
        myem("street") = "address1_line1"
        myem("city") = "address1_city"
        myem("postalcode") = "address1_postalcode"
        myem("country") = "address1_country"
        myem("notes") = "description"
        myem("crmid") = "accountid"

        ContactMappings.Add("account>tpVisitorContact", myem)
        ' Inversion turns each entry around, e.g. telephone1 then maps to phone, and skips the
        ' friendlyname template.
        emflip = myem.InvertMapping()
        VisitorMappings.Add("tpVisitorContact>account", emflip)

        myem = New EntityMapping
        ' Templates start with "~". FromEntity fills each {attribute} from the record, so firstname "Ann"
        ' and lastname "Lee" give FriendlyName "Ann Lee".
        myem("friendlyname") = "~{firstname} {lastname}"
        myem("phone") = "telephone1"
        myem("email") = "emailaddress1"
        myem("company") = "companyname"
        myem("fax") = "fax"
        myem("webaddress") = "websiteurl"
        myem("street") = "address1_line1"
        myem("city") = "address1_city"
        myem("postalcode") = "address1_postalcode"
        myem("country") = "address1_country"
        myem("notes") = "description"
        myem("crmid") = "leadid"
        ' Lead is also the default type, so every new record with no CRMType uses this mapping.
        ContactMappings.Add("lead>tpVisitorContact", myem)
        emflip = myem.InvertMapping()
        ' Added after inversion because the friendlyname template was skipped there. FromVisitor splits
        ' FriendlyName to supply both values.
        emflip("firstname") = "firstname"
        ' Overwrites any inverted entry for these names; the Item setter replaces existing keys.
        emflip("lastname") = "lastname"
        ' Used only for new leads. FromVisitor fills {domain} from the visitor, so a visitor with domain d
        ' gets topic "Visitor on Website d".
        emflip("topic") = "~Visitor on Website {domain}"
        VisitorMappings.Add("tpVisitorContact>lead", emflip)


        myem = New EntityMapping
        myem("friendlyname") = "~{firstname} {lastname}"
        myem("phone") = "telephone1"
        myem("email") = "emailaddress1"
        myem("fax") = "fax"
        myem("webaddress") = "websiteurl"
        myem("street") = "address1_line1"
        myem("city") = "address1_city"
        myem("postalcode") = "address1_postalcode"
        myem("country") = "address1_country"
        myem("notes") = "description"
        myem("crmid") = "contactid"

        ContactMappings.Add("contact>tpVisitorContact", myem)
        emflip = myem.InvertMapping()
        ' As for leads, the name parts are written separately because the template could not be
        ' inverted.
        emflip("firstname") = "firstname"
        emflip("lastname") = "lastname"

        VisitorMappings.Add("tpVisitorContact>contact", emflip)
        'cases are not supported by tpVisitorContact by definition, however
        myem = New EntityMapping
        ' A case is shown as a visitor: the title fills FriendlyName and the ticket number fills
        ' PostalCode.
        myem("friendlyname") = "title"
        myem("postalcode") = "ticketnumber"
        myem("crmid") = "incidentid"
        myem("crmtype") = "case"
        ContactMappings.Add("incident>tpVisitorContact", myem)

        'Define default type
        DefaultContactEntity = "lead"
    End Sub

    ''' <summary>
    ''' Maps visitor field names to CRM attribute names, or the reverse after InvertMapping. Values
    ''' starting with "~" are templates, which FromEntity and FromVisitor expand.
    ''' </summary>
    <Serializable()> _
    Public Class EntityMapping
        ''' <summary>
        ''' Holds the key-to-value entries of this mapping.
        ''' </summary>
        Private HT As New Hashtable

        Default Public Property Item(ByVal key As String) As String
            Get
                ' A missing key reads as "" instead of Nothing. FromEntity relies on this to treat an
                ' unmapped field as "keep the default".
                If HT.ContainsKey(key) Then Return CStr(HT(key)) Else Return ""
            End Get
            Set(ByVal Value As String)

                ' Setting an existing key replaces its value instead of throwing, unlike
                ' Hashtable.Add.
                HT(key) = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads one visitor field from a CRM record. Prop is either an attribute name or, when it
        ''' starts with "~", a template whose {name} parts are each filled by a recursive FromEntity call
        ''' with an empty default. An empty Prop means the field is unmapped, and DefaultVal comes
        ''' back unchanged.
        ''' </summary>
        Public Function FromEntity(ByVal entity As Sdk.DynamicEntity, ByVal Prop As String, Optional ByVal DefaultVal As String = "") As String
            If Prop = "" Then Return DefaultVal
            ' Example: "~{firstname} {lastname}" loses its "~". "{firstname}" is replaced by the
            ' record's value, then "{lastname}", each one a recursive call with an empty default,
            ' so a missing attribute becomes "".
            If Prop.StartsWith("~") Then
                Prop = Prop.Remove(0, 1)
                ' InStr is 1-based and returns 0 when no "{" remains, which ends the loop.
                Dim c As Integer = InStr(1, Prop, "{")
                Do Until c = 0 Or c = Prop.Length
                    ' The name runs from just after "{" up to the first "}" that follows. A "{"
                    ' with no closing "}" gives a negative length, and Mid throws.
                    Dim s As String = Mid(Prop, c + 1, InStr(c, Prop, "}") - c - 1)
                    ' Every occurrence of the same placeholder is replaced at once, then the
                    ' search restarts from the start of the updated text.
                    Prop = Replace(Prop, "{" & s & "}", FromEntity(entity, s), 1, -1, CompareMethod.Binary)
                    c = InStr(1, Prop, "{")
                Loop
                Return Prop
            Else
                ' A missing attribute returns DefaultVal; a present one is converted by
                ' TypeToString.
                If Not entity.Properties.Contains(Prop) Then Return DefaultVal Else Return MSCRM4.MSDynamicsCRM.TypeToString(entity.Properties(Prop))
            End If

        End Function
        ''' <summary>
        ''' Mirror of FromEntity for the write direction. Field is a visitor field name or a "~" template,
        ''' and an empty result falls back to DefaultVal. An unknown name gives "" rather than
        ''' throwing.
        ''' </summary>
        Public Function FromVisitor(ByVal V As WOClient.tpVisitorContact, ByVal Field As String, Optional ByVal DefaultVal As String = "") As String
            ' Templates are expanded as in FromEntity, but each placeholder names a visitor field.
            If Field.StartsWith("~") Then
                Field = Field.Remove(0, 1)
                Dim c As Integer = InStr(1, Field, "{")
                Do Until c = 0 Or c = Field.Length
                    Dim s As String = Mid(Field, c + 1, InStr(c, Field, "}") - c - 1)
                    ' The nested call gets the empty default, so an empty visitor field leaves
                    ' nothing in place of its placeholder.
                    Field = Replace(Field, "{" & s & "}", FromVisitor(V, s), 1, -1, CompareMethod.Binary)
                    c = InStr(1, Field, "{")
                Loop
                Return Field
            End If
            Dim res As String
            ' Field names are matched case-insensitively.
            Select Case Field.ToLower
                Case "city" : res = V.City
                Case "company" : res = V.Company
                Case "country" : res = V.Country
                Case "crmid" : res = V.CRMID
                Case "crmtype" : res = V.CRMType
                Case "domain" : res = V.Domain
                Case "email" : res = V.Email
                Case "fax" : res = V.Fax
                Case "firstname"
                    ' FriendlyName is split on spaces: "A B C" gives firstname "A" and lastname
                    ' "C", so middle words are dropped, and a single word "A" gives "A" for both.
                    ' FriendlyName must not be Nothing here.
                    If V.FriendlyName.Length > 0 Then
                        Dim x() As String = V.FriendlyName.Split(" ")
                        res = x(LBound(x))
                    Else
                        res = ""
                    End If
                Case "friendlyname" : res = V.FriendlyName
                Case "ip" : res = V.IP
                Case "lastname"
                    If V.FriendlyName.Length > 0 Then
                        Dim x() As String = V.FriendlyName.Split(" ")
                        res = x(UBound(x))
                    Else
                        res = ""
                    End If
                Case "notes" : res = V.Notes
                Case "parentid" : res = V.ParentID
                Case "phone" : res = V.Phone
                Case "postalcode" : res = V.PostalCode
                Case "sitekey" : res = V.SiteKey
                Case "state" : res = V.State
                Case "street" : res = V.Street
                Case "username" : res = V.UserName
                Case "webaddress" : res = V.WebAddress
                Case Else : res = ""
            End Select
            ' A Nothing or empty field value returns DefaultVal.
            If res Is Nothing Then Return DefaultVal Else If res.Length = 0 Then Return DefaultVal Else Return res
        End Function
        ''' <summary>
        ''' Returns the live key collection of the table; a Hashtable defines no order for it.
        ''' </summary>
        Public Function Keys() As ICollection
            Return HT.Keys
        End Function
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds the reverse mapping by swapping each key and value, e.g. phone to telephone1
        ''' becomes telephone1 to phone. Template values are skipped because they are not single
        ''' attribute names. When two keys share a value, the one enumerated last wins.
        ''' </summary>
        Public Function InvertMapping() As EntityMapping
            Dim m As New EntityMapping
            Dim k As String
            For Each k In HT.Keys

                If Not HT(k).StartsWith("~") Then m(HT(k)) = k


            Next
            Return m
        End Function
    End Class

End Class
