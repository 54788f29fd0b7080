// Stand-in for the CRM 4.0 SDK's web service proxy (Microsoft.Crm.SdkTypeProxy): the requests and
// responses that the connector sends, and a CrmService that hands them to the in-memory server.
using System;
using System.ComponentModel;
using System.Net;
using System.Threading;
using Microsoft.Crm.Sdk;
using Microsoft.Crm.Sdk.Query;

namespace Microsoft.Crm.SdkTypeProxy
{
    public enum EntityName
    {
        /// <summary>
        /// Only systemuser is defined here, while the SDK's EntityName lists every entity of the
        /// system.
        /// </summary>
        systemuser
    }

    public abstract class Request { }
    public abstract class Response { }

    public abstract class TargetRetrieve { }
    public abstract class TargetCreate { }
    public abstract class TargetUpdate { }

    public class TargetRetrieveDynamic : TargetRetrieve
    {
        public string EntityName;
        public Guid EntityId;
    }

    public class TargetCreateDynamic : TargetCreate
    {
        public DynamicEntity Entity;
    }

    public class TargetCreateAnnotation : TargetCreate
    {
        public annotation Annotation;
    }

    public class TargetUpdateDynamic : TargetUpdate
    {
        public DynamicEntity Entity;
    }

    /// <summary>A note attached to a record.</summary>
    public class annotation : BusinessEntity
    {
        public Lookup objectid;
        public EntityNameReference objecttypecode;
        public Owner ownerid;
        public string subject;
        public string notetext;
    }

    public class WhoAmIRequest : Request { }

    public class WhoAmIResponse : Response
    {
        public Guid UserId;
    }

    public class CreateRequest : Request
    {
        public TargetCreate Target;
    }

    public class CreateResponse : Response
    {
        public Guid id;
    }

    public class RetrieveRequest : Request
    {
        public TargetRetrieve Target;
        public ColumnSetBase ColumnSet;
        public bool ReturnDynamicEntities;
    }

    public class RetrieveResponse : Response
    {
        public BusinessEntity BusinessEntity;
    }

    public class UpdateRequest : Request
    {
        public TargetUpdate Target;
    }

    public class UpdateResponse : Response { }

    public class RetrieveMultipleRequest : Request
    {
        public QueryBase Query;
        public bool ReturnDynamicEntities;
    }

    public class RetrieveMultipleResponse : Response
    {
        public BusinessEntityCollection BusinessEntityCollection;
    }

    public delegate void ExecuteCompletedEventHandler(object sender, ExecuteCompletedEventArgs e);

    public class ExecuteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly Response result;

        internal ExecuteCompletedEventArgs(Response result, Exception error, object userState) : base(error, false, userState)
        {
            this.result = result;
        }

        public Response Result
        {
            get
            {
                RaiseExceptionIfNecessary();
                return result;
            }
        }
    }

    public class CrmService
    {
        public string Url;
        public ICredentials Credentials;
        public CrmAuthenticationToken CrmAuthenticationTokenValue;

        public event ExecuteCompletedEventHandler ExecuteCompleted;

        public void ExecuteAsync(Request request)
        {
            ExecuteAsync(request, null);
        }

        /// <summary>
        /// Completes on a thread-pool thread through ExecuteCompleted, with the reply or the
        /// fault, and userState as given.
        /// </summary>
        public void ExecuteAsync(Request request, object userState)
        {
            ThreadPool.QueueUserWorkItem(delegate
            {
                Response result = null;
                Exception error = null;
                try
                {
                    // The request goes to the in-process server and not over SOAP to Url, and
                    // Credentials are not passed on, unlike the real proxy.
                    result = CrmServer.Execute(CrmAuthenticationTokenValue, request);
                }
                catch (Exception ex)
                {
                    error = ex;
                }
                // The event is raised on the thread-pool thread, whereas a generated web service
                // proxy raises it through the caller's synchronization context. Cancellation is
                // never reported.
                var completed = ExecuteCompleted;
                if (completed != null)
                    completed(this, new ExecuteCompletedEventArgs(result, error, userState));
            });
        }
    }
}
