// Stand-in for the CRM discovery web service (web reference CRMDiscovery): a plain sign-in that
// lists the organizations of the stand-in server's data file and issues a ticket for one of them.
using System;
using System.Linq;
using Microsoft.Crm;

namespace CRMDiscovery
{
    public abstract class Request { }
    public abstract class Response { }

    public class RetrieveOrganizationsRequest : Request
    {
        public string UserId;
        public string Password;
    }

    public class RetrieveOrganizationsResponse : Response
    {
        public OrganizationDetail[] OrganizationDetails;
    }

    public class OrganizationDetail
    {
        public string OrganizationName;
        public string CrmServiceUrl;
        public string CrmMetadataServiceUrl;
    }

    public class RetrieveCrmTicketRequest : Request
    {
        public string OrganizationName;
        public string UserId;
        public string Password;
    }

    public class RetrieveCrmTicketResponse : Response
    {
        public string CrmTicket;
    }

    public class CrmDiscoveryService
    {
        public string Url;

        public Response Execute(Request request)
        {
            var ticket = request as RetrieveCrmTicketRequest;
            if (ticket != null)
            {
                CrmServer.Organization(ticket.OrganizationName);
                // The ticket is a fresh GUID, and the user and password are never checked here,
                // unlike the real discovery service, which issues a ticket only for valid
                // credentials.
                return new RetrieveCrmTicketResponse { CrmTicket = Guid.NewGuid().ToString() };
            }
            var server = new UriBuilder(Url) { Path = "" };
            return new RetrieveOrganizationsResponse
            {
                OrganizationDetails = CrmServer.OrganizationNames().Select(name => new OrganizationDetail
                {
                    OrganizationName = name,
                    CrmServiceUrl = server.Uri + "MSCRMServices/2007/CrmService.asmx",
                    CrmMetadataServiceUrl = server.Uri + "MSCRMServices/2007/MetadataService.asmx"
                }).ToArray()
            };
        }
    }
}
