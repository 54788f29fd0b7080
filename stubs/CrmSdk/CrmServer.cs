// Stand-in for a CRM 4.0 server: organizations and entity schema from CrmServer.xml beside this
// assembly, and the records of each organization in memory while the process runs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web.Services.Protocols;
using System.Xml.Linq;
using Microsoft.Crm.Sdk;
using Microsoft.Crm.Sdk.Metadata;
using Microsoft.Crm.Sdk.Query;
using Microsoft.Crm.SdkTypeProxy;

namespace Microsoft.Crm
{
    public static class CrmServer
    {
        private class Organization_
        {
            public Guid UserId;
            public readonly Dictionary<string, Dictionary<Guid, DynamicEntity>> Records = new Dictionary<string, Dictionary<Guid, DynamicEntity>>();
        }

        private static readonly XElement Data = XElement.Load(Path.Combine(Path.GetDirectoryName(new Uri(typeof(CrmServer).Assembly.CodeBase).LocalPath), "CrmServer.xml"));

        private static readonly Dictionary<string, Organization_> Organizations = Data.Elements("organization").ToDictionary(
            element => (string)element.Attribute("name"),
            element => new Organization_ { UserId = new Guid((string)element.Attribute("userid")) },
            StringComparer.OrdinalIgnoreCase);

        public static IEnumerable<string> OrganizationNames()
        {
            return Organizations.Keys;
        }

        internal static void Organization(string name)
        {
            Find(name);
        }

        private static Organization_ Find(string name)
        {
            Organization_ organization;
            if (name == null || !Organizations.TryGetValue(name, out organization))
                throw Fault("The organization " + name + " does not exist.");
            return organization;
        }

        private static SoapException Fault(string message)
        {
            return new SoapException(message, SoapException.ServerFaultCode);
        }

        /// <summary>The attributes of an entity in the schema; an entity it lacks is a fault.</summary>
        public static AttributeMetadata[] Attributes(CrmAuthenticationToken token, string entityName)
        {
            Find(token.OrganizationName);
            var entity = Data.Elements("entity").FirstOrDefault(element => string.Equals((string)element.Attribute("name"), entityName, StringComparison.OrdinalIgnoreCase));
            if (entity == null)
                throw Fault("The entity " + entityName + " does not exist.");
            return entity.Elements("attribute").Select(attribute => new AttributeMetadata
            {
                LogicalName = (string)attribute.Attribute("name"),
                AttributeType = new CrmAttributeType { Value = (AttributeType)Enum.Parse(typeof(AttributeType), (string)attribute.Attribute("type")) }
            }).ToArray();
        }

        public static Response Execute(CrmAuthenticationToken token, Request request)
        {
            var organization = Find(token.OrganizationName);
            lock (organization)
            {
                if (request is WhoAmIRequest)
                    return new WhoAmIResponse { UserId = organization.UserId };
                var create = request as CreateRequest;
                if (create != null)
                    return new CreateResponse { id = Create(token, organization, create.Target) };
                var retrieve = request as RetrieveRequest;
                if (retrieve != null)
                {
                    var target = (TargetRetrieveDynamic)retrieve.Target;
                    DynamicEntity record;
                    Records(token, organization, target.EntityName).TryGetValue(target.EntityId, out record);
                    // In this stub, a missing id gives a RetrieveResponse whose BusinessEntity is
                    // null. CRM 4.0 instead raises a SOAP fault saying that the record does not
                    // exist.
                    return new RetrieveResponse { BusinessEntity = record == null ? null : Columns(record, retrieve.ColumnSet) };
                }
                var update = request as UpdateRequest;
                if (update != null)
                {
                    Update(token, organization, ((TargetUpdateDynamic)update.Target).Entity);
                    return new UpdateResponse();
                }
                // Every request type not handled above is cast to RetrieveMultipleRequest here, so
                // in this stub any other request throws InvalidCastException. CRM 4.0 executes
                // many more request types.
                var query = (QueryExpression)((RetrieveMultipleRequest)request).Query;
                return new RetrieveMultipleResponse
                {
                    BusinessEntityCollection = new BusinessEntityCollection
                    {
                        EntityName = query.EntityName,
                        BusinessEntities = Records(token, organization, query.EntityName).Values
                            .Where(record => Matches(record, query.Criteria))
                            .Select(record => (BusinessEntity)Columns(record, query.ColumnSet)).ToArray()
                    }
                };
            }
        }

        private static Dictionary<Guid, DynamicEntity> Records(CrmAuthenticationToken token, Organization_ organization, string entityName)
        {
            Attributes(token, entityName);
            Dictionary<Guid, DynamicEntity> records;
            if (!organization.Records.TryGetValue(entityName.ToLower(), out records))
                organization.Records.Add(entityName.ToLower(), records = new Dictionary<Guid, DynamicEntity>());
            return records;
        }

        /// <summary>
        /// Stores a new record under a new id, which its key attribute "&lt;entity&gt;id" holds.
        /// A note is a record of the entity annotation.
        /// </summary>
        private static Guid Create(CrmAuthenticationToken token, Organization_ organization, TargetCreate target)
        {
            var entity = target is TargetCreateAnnotation ? Note(((TargetCreateAnnotation)target).Annotation) : ((TargetCreateDynamic)target).Entity;
            var record = new DynamicEntity { Name = entity.Name.ToLower() };
            foreach (Property property in entity.Properties)
                record.Properties[property.Name] = property;
            var id = Guid.NewGuid();
            record.Properties[record.Name + "id"] = CrmTypes.CreateKeyProperty(record.Name + "id", CrmTypes.CreateKey(id));
            Records(token, organization, record.Name).Add(id, record);
            return id;
        }

        private static DynamicEntity Note(annotation note)
        {
            var entity = new DynamicEntity { Name = "annotation" };
            if (note.objectid != null)
                entity.Properties.Add(new LookupProperty("objectid", note.objectid));
            if (note.objecttypecode != null)
                entity.Properties.Add(new StringProperty("objecttypecode", note.objecttypecode.Value));
            if (note.ownerid != null)
                entity.Properties.Add(new OwnerProperty("ownerid", note.ownerid));
            entity.Properties.Add(new StringProperty("subject", note.subject));
            entity.Properties.Add(new StringProperty("notetext", note.notetext));
            return entity;
        }

        /// <summary>Merges the entity's properties into the record that its key names.</summary>
        private static void Update(CrmAuthenticationToken token, Organization_ organization, DynamicEntity entity)
        {
            string keyName = entity.Name.ToLower() + "id";
            var key = entity.Properties.Contains(keyName) ? entity.Properties[keyName] as Key : null;
            if (key == null)
                throw Fault("The key attribute " + keyName + " is missing.");
            DynamicEntity record;
            if (!Records(token, organization, entity.Name).TryGetValue(key.Value, out record))
                throw Fault("The " + entity.Name + " with id " + key.Value + " does not exist.");
            foreach (Property property in entity.Properties)
                record.Properties[property.Name] = property;
        }

        private static DynamicEntity Columns(DynamicEntity record, ColumnSetBase columns)
        {
            var copy = new DynamicEntity { Name = record.Name };
            var asked = columns as ColumnSet;
            foreach (Property property in record.Properties)
            {
                if (asked == null || asked.Attributes.Contains(property.Name))
                    copy.Properties.Add(property);
            }
            return copy;
        }

        /// <summary>
        /// And: every condition holds; Or: one does. Equal and Like compare text ignoring case,
        /// Like with % for any run of characters. A missing attribute matches nothing.
        /// </summary>
        private static bool Matches(DynamicEntity record, FilterExpression filter)
        {
            if (filter == null || filter.Conditions.Count == 0)
                return true;
            var results = filter.Conditions.Select(condition =>
            {
                if (!record.Properties.Contains(condition.AttributeName))
                    return false;
                string text = Convert.ToString(record.Properties[condition.AttributeName], CultureInfo.InvariantCulture);
                string value = Convert.ToString(condition.Values[0], CultureInfo.InvariantCulture);
                if (condition.Operator == ConditionOperator.Equal)
                    return string.Equals(text, value, StringComparison.OrdinalIgnoreCase);
                // In this stub, every operator other than Equal is matched as a Like pattern
                // against the condition's first value only. CRM 4.0 applies each operator as
                // named, such as NotEqual or GreaterThan.
                return Regex.IsMatch(text, "^" + Regex.Escape(value).Replace("%", ".*") + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            });
            return filter.FilterOperator == LogicalOperator.And ? results.All(result => result) : results.Any(result => result);
        }
    }
}
