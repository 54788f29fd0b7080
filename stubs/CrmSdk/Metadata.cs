// Stand-in for the CRM 4.0 SDK (Microsoft.Crm.Sdk.Metadata and the metadata web service proxy):
// entity metadata read from the stand-in server's schema.
using System.Net;
using Microsoft.Crm.Sdk;
using Microsoft.Crm.Sdk.Metadata;

namespace Microsoft.Crm.Sdk.Metadata
{
    public enum AttributeType
    {
        Boolean,
        CalendarRules,
        Customer,
        DateTime,
        Decimal,
        Float,
        Integer,
        Internal,
        Lookup,
        Memo,
        Money,
        Owner,
        PartyList,
        Picklist,
        PrimaryKey,
        State,
        Status,
        String,
        UniqueIdentifier,
        Virtual
    }

    public enum EntityItems
    {
        EntityOnly,
        IncludeAttributes
    }

    public class CrmAttributeType
    {
        public AttributeType Value;
    }

    public class AttributeMetadata
    {
        public string LogicalName;
        public CrmAttributeType AttributeType;
    }

    public class EntityMetadata
    {
        public string LogicalName;
        public AttributeMetadata[] Attributes;
    }
}

namespace Microsoft.Crm.SdkTypeProxy.Metadata
{
    public abstract class MetadataServiceRequest
    {
    }

    public abstract class MetadataServiceResponse
    {
    }

    public class RetrieveEntityRequest : MetadataServiceRequest
    {
        public bool RetrieveAsIfPublished;
        public string LogicalName;
        public EntityItems EntityItems;
    }

    public class RetrieveEntityResponse : MetadataServiceResponse
    {
        public EntityMetadata EntityMetadata;
    }

    public class MetadataService
    {
        public string Url;
        public ICredentials Credentials;
        public CrmAuthenticationToken CrmAuthenticationTokenValue;

        /// <summary>An entity that the schema doesn't hold is a fault.</summary>
        public MetadataServiceResponse Execute(MetadataServiceRequest request)
        {
            // Any request other than RetrieveEntityRequest fails this cast, unlike the real
            // MetadataService, which also answers other metadata requests.
            var retrieve = (RetrieveEntityRequest)request;
            var entity = CrmServer.Attributes(CrmAuthenticationTokenValue, retrieve.LogicalName);
            return new RetrieveEntityResponse
            {
                EntityMetadata = new EntityMetadata
                {
                    LogicalName = retrieve.LogicalName,
                    Attributes = retrieve.EntityItems == EntityItems.IncludeAttributes ? entity : new AttributeMetadata[0]
                }
            };
        }
    }
}
