// Stand-in for the Independentsoft.Exchange Web Services client: the folder calls of Service,
// answered from a mailbox's folder tree in an XML document at the service URL (a path, or a file:
// or http: URL):
//   <mailbox user="ann" password="secret" id="root">
//     <folder id="inbox" class="IPF.Note" name="Inbox"> ...nested folders... </folder>
//   </mailbox>
// The document is read again for every request, as a server is asked again.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml.Linq;

namespace Independentsoft.Exchange
{
    public enum StandardFolder
    {
        MsgFolderRoot
    }

    public class FolderId
    {
        public string Id;

        public FolderId(string id)
        {
            Id = id;
        }
    }

    public class Folder
    {
        public FolderId FolderId;
        public FolderId ParentId;
        public string DisplayName;
        public string FolderClass;
        public int ChildFolderCount;
    }

    public class FindFolderResponse
    {
        public IList<Folder> Folders;
    }

    /// <summary>The server refused the request, as for a wrong user or password.</summary>
    public class ServiceRequestException : Exception
    {
        public ServiceRequestException(string message) : base(message)
        {
        }
    }

    public class Service
    {
        private readonly string url;
        private readonly NetworkCredential credential;

        public Service(string url, NetworkCredential credential)
        {
            this.url = url;
            this.credential = credential;
        }

        public FindFolderResponse FindFolder(StandardFolder folder)
        {
            return Children(Mailbox());
        }

        public FindFolderResponse FindFolder(FolderId folder)
        {
            var parent = Mailbox().Descendants("folder").FirstOrDefault(element => (string)element.Attribute("id") == folder.Id);
            if (parent == null)
                throw new ServiceRequestException("The specified folder could not be found in the store.");
            return Children(parent);
        }

        private static FindFolderResponse Children(XElement parent)
        {
            return new FindFolderResponse
            {
                Folders = parent.Elements("folder").Select(element => new Folder
                {
                    FolderId = new FolderId((string)element.Attribute("id")),
                    ParentId = new FolderId((string)parent.Attribute("id")),
                    DisplayName = (string)element.Attribute("name"),
                    FolderClass = (string)element.Attribute("class"),
                    ChildFolderCount = element.Elements("folder").Count()
                }).ToList()
            };
        }

        /// <summary>
        /// The mailbox document, once its user and password match the credential. A URL that
        /// can't be reached throws WebException.
        /// </summary>
        private XElement Mailbox()
        {
            var address = Uri.IsWellFormedUriString(url, UriKind.Absolute) ? new Uri(url) : new Uri(Path.GetFullPath(url));
            XElement mailbox;
            using (var response = WebRequest.Create(address).GetResponse())
            using (var stream = response.GetResponseStream())
            {
                mailbox = XElement.Load(stream);
            }
            if ((string)mailbox.Attribute("user") != credential.UserName || (string)mailbox.Attribute("password") != credential.Password)
                throw new ServiceRequestException("The request failed. The remote server returned an error: (401) Unauthorized.");
            return mailbox;
        }
    }
}
