/*
 * A document-library client built on SharePointClient that sends each file operation (upload,
 * check-in, check-out, undo check-out, delete, rename, move, copy, create folder) as a form-style
 * request through Post to author.dll or to a set site URL, then scans the reply with CheckReply.
 * Listing, version history and Document ID lookups go through PrepareCall and SendRequest instead,
 * and results are read back by path. The shared request, requestBody and response buffers are
 * reused by every operation, so calls must not overlap. Events raised by the base class are passed
 * on to owner when one was given.
 */
using System;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
  internal class DocumentLibraryClient : SharePointClient
  {
    /// <summary>
    /// owner is set only when parent is an ibr30cm; otherwise every event forward below is skipped.
    /// An ibr30b6 thrown by the first Reset is swallowed so construction always completes.
    /// </summary>
    public DocumentLibraryClient(Object parent, Object context) : base(parent, context)
    {
      if (parent is ibr30cm)
      {
        owner = (ibr30cm)parent;
      }
      try
      {
          Reset();
      }
      catch (ibr30b6)
      {
      }
    }

    public ibr30b GetVersions()
    {
        return versions;
    }

    public String GetLocalFile() {
      return localFile.a();
    }

    public void SetLocalFile(String fileName) {
      localFile.a(fileName);
    }

    /// <summary>
    /// Clears every per-request buffer and the versions list before base.Reset, so no library,
    /// subfolder or upload file from earlier work carries over.
    /// </summary>
    public void Reset() {
      localFile.a("");
      documentId.j("");
      library.j("");
      uploadFile.j("");
      rawEntry.j("");
      subfolder.j("");
      versions.Clear();
      response.j("");
      requestBody.j("");
      request.j("");
      base.Reset();
    }

    /// <summary>
    /// Scans a reply for "msg=" and throws ibr30b6 code 909 holding the text after those 4
    /// characters, ending at the next newline. Only a match past position 0 counts; a reply that
    /// begins with "msg=" or lacks it passes silently.
    /// </summary>
    private void CheckReply(String reply) {
      ibr30dr text = new ibr30dr();
      text.l(reply);
      int position = text.e("msg=");
      if (position > 0) {
        text.a(position + 4, text.a('\n', position));
        throw new ibr30b6(909, text.a());
      }
    }

    /// <summary>
    /// Shared transport for every form-style method: it sends body with the stored login and
    /// password and the Vermeer content type, and puts the reply text into result.
    /// </summary>
    private void Post(ibr30dr body, ibr30dr result) {
      base.a2();
      m(1);
      SetTransportLogin(GetLogin());
      SetTransportPassword(GetPassword());
      am("application/x-vermeer-urlencoded");
      ai("X-Vermeer-Content-Type: application/x-vermeer-urlencoded");
      a(0L);
      // The upload file is sent only when one was queued. The queue is cleared at the end, so a
      // later request never sends the same file again.
      if (uploadFile.e() > 0) {
        ao(uploadFile.a());
      }
      a(body.c());
      // A site URL, when set, is used as is. Otherwise author.dll under the server URL is the
      // target.
      if (siteUrl.e() > 0) {
        SetTransportUrl(siteUrl.a());
        n(2);
      }
      else {
        ibr30dr url = new ibr30dr();
        url.j(serverUrl.a());
        url.k("_vti_bin/_vti_aut/author.dll");
        SetTransportUrl(url.a());
        n(2);
      }
      result.b(bk());
      uploadFile.j("");
    }

    /// <summary>
    /// Sends a put-document request that overwrites any existing file, using docMetaInfo and
    /// docComment from the settings. An empty remoteFile means the remote name is taken from the
    /// local file name.
    /// </summary>
    public void Upload(String remoteFile) {
      ibr30dr documentName = new ibr30dr();
      documentName.j(remoteFile);
      CheckLibrary();
      CheckFileNames(GetLocalFile(), remoteFile.Length > 0 ? remoteFile : GetLocalFile());
      // The local file is queued for sending only when the e member is null. CheckFileNames
      // likewise allows an empty local name only when e is not null.
      if (((ibr30ch)this).e == null) {
        uploadFile.j(GetLocalFile());
      }
      if (documentName.e() == 0) {
        documentName.j(GetLocalFile());
        // Of the backslash and the slash found, whichever lies further along is the cut point, so
        // "C:\dir/a.txt" and "dir\a.txt" both yield "a.txt".
        int backslash = documentName.a('\\');
        int slash = documentName.a('/');
        if (backslash != -1 && backslash > slash) {
          documentName.c((backslash + 1));
        }
        else if (slash != -1) {
          documentName.c((slash + 1));
        }
      }
      request.j("method=put+document%3a5%2e0%2e2%2e6738&service_name=&document=[document_name=");
      request.k(library.a());
      request.k("/");
      request.f(documentName.a());
      request.k(";meta_info=[");
      request.k(docMetaInfo.a());
      request.k("]]&put_option=overwrite&comment=");
      request.f(docComment.a());
      request.k("&keep_checked_out=false\n");
      requestBody.j(request.a());
      Post(requestBody, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// aw must return a positive value for the folder name, or code 903 is thrown. The new folder
    /// is marked browsable and scriptable through its meta_info.
    /// </summary>
    public void CreateFolder(String folder) {
      CheckLibrary();
      if (aw(folder) <= 0) {
        throw new ibr30b6(903, "The folder name you provided was invalid.");
      }
      request.b();
      request.k("method=create+url-directories%3a5%2e0%2e2%2e6738&urldirs=[[url=");
      request.f(library.a());
      request.k("/");
      request.f(folder);
      request.k(";meta_info=[vti_isbrowsable;BR|true;");
      request.k("vti_isscriptable;BR|true]]]");
      requestBody.j(request.a());
      Post(requestBody, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// When a local file is set, the document is uploaded first and the check-in follows. The local
    /// file name is then queued again and sent with the check-in request.
    /// </summary>
    public void CheckIn(String remoteFile, String comment) {
      CheckLibrary();
      if (remoteFile == null || remoteFile.Length == 0) {
        throw new ibr30b6(908, "The remote filename you provided is invalid.");
      }
      if (localFile.b() != 0) {
        Upload(remoteFile);
      }
      request.j("method=checkin+document%3a5%2e0%2e2%2e6738&document_name=");
      request.f(library.a());
      request.k("/");
      request.f(remoteFile);
      request.k("&comment=");
      request.f(comment);
      request.k("&keep_checked_out=false\n");
      uploadFile.j(GetLocalFile());
      Post(request, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// Unlike UndoCheckOut, an empty remoteFile is not rejected here, and the request goes out with
    /// only the library and a slash.
    /// </summary>
    public void CheckOut(String remoteFile) {
      CheckLibrary();
      request.j("method=checkout+document%3a5%2e0%2e2%2e6738&document_name=");
      request.k(library.a());
      request.k("/");
      request.k(remoteFile);
      Post(request, response);
      CheckReply(response.a());
    }

    public void UndoCheckOut(String remoteFile) {
      CheckLibrary();
      if (remoteFile.Length == 0) {
        throw new ibr30b6(908, "The remote filename you provided is invalid.");
      }
      request.j("method=uncheckout+document%3a5%2e0%2e2%2e6738&rlsshortterm=false&document_name=");
      request.f(library.a());
      request.k("/");
      request.f(remoteFile);
      Post(request, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// Deletes one document by sending remove documents with a single-entry url_list built as
    /// library/remoteFile.
    /// </summary>
    public override void c5(String remoteFile) {
      CheckLibrary();
      if (remoteFile.Length == 0) {
        throw new ibr30b6(908, "The remote filename you provided is invalid.");
      }
      request.j("method=remove+documents%3a5%2e0%2e2%2e6738&url_list=[");
      request.f(library.a());
      request.k("/");
      request.f(remoteFile);
      request.k("]");
      Post(request, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// Fetches serverUrl + library + "/" + remoteFile. When the i member is null, GetLocalFile is
    /// passed to base.h; otherwise a local file name is not required.
    /// </summary>
    public void Download(String remoteFile) {
      CheckLibrary();
      if (localFile.b() == 0 && ((ibr30ch)this).i == null) {
        throw new ibr30b6(908, "The local filename you provided is invalid.");
      }
      if (remoteFile.Length == 0) {
        throw new ibr30b6(908, "The remote filename you provided is invalid.");
      }
      base.a2();
      m(1);
      SetTransportLogin(GetLogin());
      SetTransportPassword(GetPassword());
      if (((ibr30ch)this).i == null) {
        base.h(GetLocalFile());
      }
      request.j(serverUrl.a());
      request.f(library.a());
      request.k("/");
      request.f(remoteFile);
      SetTransportUrl(request.a());
      n(1);
    }

    /// <summary>
    /// Asks for list items in the library, limited to the Subfolder setting when set, with a fixed
    /// set of view fields. For each row one OnDocument event is raised.
    /// </summary>
    public void ListDocuments() {
      ibr30dr listPath = new ibr30dr();
      ibr30dr xpath = new ibr30dr();
      ibr30dr queryOptions = new ibr30dr();
      ResetRequest();
      CheckLibrary();
      PrepareCall("GetListItems", listPath);
      g("listName", library.a());
      g("viewName", "");
      g("viewFields", "");
      ibr30dr viewFields = new ibr30dr();
      viewFields.j("<ViewFields><FieldRef Name=\"LinkFilename\" />");
      viewFields.k("<FieldRef Name=\"FileRef\" /><FieldRef Name=\"Created_x0020_Date\" />");
      viewFields.k("<FieldRef Name=\"Last_x0020_Modified\" /><FieldRef Name=\"Editor\" />");
      viewFields.k("<FieldRef Name=\"CheckoutUser\" /><FieldRef Name=\"owshiddenversion\" />");
      viewFields.k("<FieldRef Name=\"FSObjType\" /></ViewFields>");
      g("viewFields", viewFields.a());
      g("rowLimit", "");
      if (subfolder.e() > 0) {
        queryOptions.k("<QueryOptions><Folder>");
        queryOptions.k(subfolder.a());
        queryOptions.k("</Folder></QueryOptions>");
        g("queryOptions", queryOptions.a());
      }
      else {
        g("queryOptions", "<QueryOptions />");
      }
      g("webID", "");
      SendRequest(listsService.a());
      xpath.j(listPath.a());
      xpath.k("/listitems/rs:data/");
      y(xpath.a());
      int count = ak();
      // Row paths are 1-based, so the loop's index 0 reads rs:data/[1].
      for (int index = 0; index < count; index++) {
        xpath.j(listPath.a());
        xpath.k("/listitems/rs:data/[");
        xpath.d((index + 1));
        xpath.k("]");
        y(xpath.a());
        // rawEntry holds the current row only while its event is raised. It is emptied after each
        // row and can be read through the RawEntry setting during OnDocument.
        rawEntry.j(az());
        ibr30dr name = new ibr30dr();
        ibr30dr fileRef = new ibr30dr();
        ibr30dr created = new ibr30dr();
        ibr30dr modified = new ibr30dr();
        ibr30dr editor = new ibr30dr();
        ibr30dr checkoutUser = new ibr30dr();
        ibr30dr version = new ibr30dr();
        ibr30dr objectType = new ibr30dr();
        ReadField("ows_LinkFilename", name);
        // Items without a LinkFilename value fall back to ows_NameOrTitle for their name.
        if (name.e() == 0) {
          ReadField("ows_NameOrTitle", name);
        }
        ReadField("ows_FileRef", fileRef);
        ReadField("ows_Created_x0020_Date", created);
        ReadField("ows_Last_x0020_Modified", modified);
        ReadField("ows_Editor", editor);
        ReadField("ows_CheckoutUser", checkoutUser);
        ReadField("ows_owshiddenversion", version);
        ReadField("ows_FSObjType", objectType);
        // isFolder is true only when FSObjType compares equal to "1".
        OnDocument(name.a(), fileRef.a(), created.a(), modified.a(), editor.a(), checkoutUser.a(), version.a(), (k(objectType.a(), "1") == 0));
        rawEntry.b();
      }
      c8();
    }

    /// <summary>
    /// Moves the document to a new name inside the same library with put_option=edit. Neither name
    /// is checked for emptiness here.
    /// </summary>
    public void Rename(String oldName, String newName) {
      CheckLibrary();
      request.b();
      request.k("method=move+document%3a5%2e0%2e2%2e6738&service_name=/&oldUrl=");
      request.k(library.a());
      request.k("/");
      request.k(oldName);
      request.k("&newUrl=");
      request.k(library.a());
      request.k("/");
      request.f(newName);
      request.k("&url_list=[]&rename_option=findbacklinks&put_option=edit");
      requestBody.j(request.a());
      Post(requestBody, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// Reads one row attribute and keeps only the text after the first ";#". For example
    /// "12;#Report.docx" becomes "Report.docx" and "12;#" becomes empty. A value without ";#" is
    /// left unchanged.
    /// </summary>
    private void ReadField(String field, ibr30dr value) {
      ibr30dr separator = new ibr30dr();
      value.j(GetAttribute(field));
      separator.j(";#");
      int position = value.e(separator.a());
      if (position >= 0) {
        if (position + separator.e() == value.e()) {
          value.b();
        }
        else {
          value.a(position + separator.e());
        }
      }
    }

    /// <summary>
    /// Code 908 is raised for an empty local name only when e is null, and always for an empty
    /// remote name.
    /// </summary>
    private void CheckFileNames(String localName, String remoteName) {
      if (localName.Length == 0 && ((ibr30ch)this).e == null) {
        throw new ibr30b6(908, "The local filename you provided is invalid.");
      }
      if (remoteName.Length == 0) {
        throw new ibr30b6(908, "The remote filename you provided is invalid.");
      }
    }

    /// <summary>
    /// Every library operation calls this first. CheckUrl runs before the library check, so a
    /// missing URL is reported before a missing library.
    /// </summary>
    private void CheckLibrary() {
      CheckUrl();
      if (library.e() == 0) {
        throw new ibr30b6(904, "No Library has been specified.");
      }
    }

    public String GetLibrary() {
      return library.a();
    }

    public void SetLibrary(String libraryName) {
      library.j(libraryName);
    }

    public void Copy(String document, String folder, String newName) {
      MoveOrCopy(document, folder, newName, true);
    }

    /// <summary>
    /// Looks up the first item whose LinkFilename equals fileName. Its ows_MetaInfo is split on
    /// CRLF and the first line holding "_dlc_DocId" is used, minus its first 14 characters.
    /// </summary>
    public String GetDocumentId(String fileName) {
      ibr30dr listPath = new ibr30dr();
      ibr30dr query = new ibr30dr();
      ibr30dr metaInfo = new ibr30dr();
      ibr30dr line = new ibr30dr();
      // documentId is cleared first, so a value from an earlier lookup is never returned. When no
      // match is found, the call ends in code 909.
      documentId.j("");
      query.j("<Query><Where><Eq><FieldRef Name='LinkFilename'/><Value Type='Text'>");
      query.k(fileName);
      query.k("</Value></Eq></Where></Query>");
      ResetRequest();
      PrepareCall("GetListItems", listPath);
      g("listName", library.a());
      g("query", query.a());
      SendRequest(listsService.a());
      listPath.k("/listitems/rs:data");
      if (i(GetAttribute("ItemCount"), "0") != 0) {
        listPath.k("/z:row");
        y(listPath.a());
        metaInfo.j(GetAttribute("ows_MetaInfo"));
        if (metaInfo.e() > 0) {
          ibr30q lines = new ibr30q();
          lines.a(metaInfo.a(), "\r\n");
          while (lines.d()) {
            line.j(lines.c());
            if (line.c("_dlc_DocId")) {
              line.a(14);
              documentId.a(line);
              break;
            }
          }
        }
      }
      if (documentId.e() == 0) {
        throw new ibr30b6(909, "Cannot retrieve the Document ID. Please make sure the Document ID Service has been properly configured.");
      }
      return documentId.a();
    }

    /// <summary>
    /// Gets the version history of library/fileName. versions is cleared first and then holds only
    /// this call's results, each also reported through OnVersion.
    /// </summary>
    public void ListVersions(String fileName) {
      ibr30dr listPath = new ibr30dr();
      ibr30dr fileUrl = new ibr30dr();
      ibr30dr xpath = new ibr30dr();
      versions.Clear();
      ResetRequest();
      PrepareCall("GetVersions", listPath);
      fileUrl.a(library);
      // A slash is added only when the library name does not already end in one, so "Docs" and
      // "Docs/" both give "Docs/name".
      if (!fileUrl.i("/")) {
        fileUrl.k("/");
      }
      fileUrl.f(fileName);
      g("fileName", fileUrl.a());
      SendRequest(versionsService.a());
      listPath.k("/results");
      y(listPath.a());
      // The loop runs ak() minus 3 times; with ak() at 5, only /result[1] and /result[2] are read.
      int count = (ak() - 3);
      for (int index = 0; index < count; index++) {
        ibr30dx version = new ibr30dx();
        xpath.j(listPath.a());
        xpath.k("/result[");
        xpath.d((index + 1));
        xpath.k("]");
        y(xpath.a());
        version.d(GetAttribute("version"));
        version.e(GetAttribute("url"));
        version.b(GetAttribute("createdBy"));
        version.c(GetAttribute("comments"));
        version.a(GetAttribute("created"));
        version.a(av(GetAttribute("size")));
        versions.Add(version);
        OnVersion(version.e(), version.d(), version.a(), version.f(), version.b(), version.g());
      }
      c8();
    }

    public void Move(String document, String folder, String newName) {
      MoveOrCopy(document, folder, newName, false);
    }

    /// <summary>
    /// Shared by Move and Copy, which differ only in docopy. Both names must be non-empty or code
    /// 908 is thrown. A null or empty folder means the new document stays in the library.
    /// </summary>
    private void MoveOrCopy(String document, String folder, String newName, Boolean copy) {
      CheckLibrary();
      ibr30dr oldUrl = new ibr30dr();
      ibr30dr newUrl = new ibr30dr();
      oldUrl.j(document);
      newUrl.j(newName);
      if (oldUrl.e() == 0) {
        throw new ibr30b6(908, "The document name you provided is invalid.");
      }
      if (newUrl.e() == 0) {
        throw new ibr30b6(908, "The new document name you provided is invalid.");
      }
      oldUrl.j(library.a());
      oldUrl.k("/");
      oldUrl.f(document);
      if (folder == null || folder.Length == 0) {
        newUrl.j(library.a());
      }
      else {
        newUrl.j(folder);
      }
      newUrl.k("/");
      newUrl.f(newName);
      request.j((("method=move+document%3a5%2e0%2e2%2e6738&service_name=&oldUrl=" + oldUrl.a()) + ("&newUrl=" + newUrl.a())));
      request.k(("&url_list=[]&rename_option=findbacklinks&docopy=" + ((copy ? "true" : "false") + "\n")));
      requestBody.j(request.a());
      Post(requestBody, response);
      CheckReply(response.a());
    }

    /// <summary>
    /// Receives every forwarded event. It stays null when the constructor's parent was not an
    /// ibr30cm.
    /// </summary>
    private ibr30cm owner = null;
    /// <summary>
    /// Filled by ListVersions and returned by GetVersions. It is cleared by Reset and at the start
    /// of each ListVersions.
    /// </summary>
    private ibr30b versions = new ibr30b();
    private ibr30dr library = new ibr30dr();
    /// <summary>
    /// One-shot queue read by Post and emptied after each send.
    /// </summary>
    private ibr30dr uploadFile = new ibr30dr();
    private ibr30dr rawEntry = new ibr30dr();
    private ibr30dr subfolder = new ibr30dr();
    private ibr30dr response = new ibr30dr();
    private ibr30dr documentId = new ibr30dr();
    /// <summary>
    /// docComment and docMetaInfo are set through the DocComment and DocMetaInfo settings and go
    /// into Upload's request.
    /// </summary>
    private ibr30dr docComment = new ibr30dr();
    private ibr30dr docMetaInfo = new ibr30dr();
    private ibr30dr request = new ibr30dr();
    private ibr30dr requestBody = new ibr30dr();
    private ibr30e8 localFile = new ibr30e8();

    /// <summary>
    /// Handles four named settings and passes any other name to the base class. When setting.c() is
    /// true, the current value is returned. Otherwise setting.g() replaces the value and ibr30hn.gs
    /// is returned.
    /// </summary>
    protected internal override String c6(ibr30gh setting) {
      if (setting.a("RawEntry")) {
        if (setting.c()) {
          return rawEntry.a();
        }
        rawEntry.j(setting.g());
      }
      else if (setting.a("Subfolder")) {
        if (setting.c()) {
          return subfolder.a();
        }
        subfolder.j(setting.g());
      }
      else if (setting.a("DocMetaInfo")) {
        if (setting.c()) {
          return docMetaInfo.a();
        }
        docMetaInfo.j(setting.g());
      }
      else if (setting.a("DocComment")) {
        if (setting.c()) {
          return docComment.a();
        }
        docComment.j(setting.g());
      }
      else {
        return base.c6(setting);
      }
      return ibr30hn.gs;
    }

    /// <summary>
    /// Each event override below runs the base handler first and then forwards the same arguments
    /// to owner when present.
    /// </summary>
    public override void c7(int code, String description) {
      base.c7(code, description);
      if (owner != null) {
        owner.c(code, description);
      }
    }

    public override void c8(int code, String description) {
      base.c8(code, description);
      if (owner != null) {
        owner.d(code, description);
      }
    }

    /// <summary>
    /// Raised once per list row by ListDocuments. Nothing happens when owner is null.
    /// </summary>
    public void OnDocument(String name, String fileRef, String created, String modified, String editor, String checkoutUser, String version, Boolean isFolder) {
      if (owner != null) {
        owner.a(name, fileRef, created, modified, editor, checkoutUser, version, isFolder);
      }
    }

    public override void c9(int status) {
      base.c9(status);
      if (owner != null) {
        owner.a(status);
      }
    }

    public override void da(int code, String description) {
      base.da(code, description);
      if (owner != null) {
        owner.e(code, description);
      }
    }

    public override void db(int status) {
      base.db(status);
      if (owner != null) {
        owner.b(status);
      }
    }

    public override void dc(int kind, long bytesTransferred, int percentDone, byte[] data) {
      base.dc(kind, bytesTransferred, percentDone, data);
      if (owner != null) {
        owner.a(kind, bytesTransferred, percentDone, data);
      }
    }

    public override void dd(String message) {
      base.dd(message);
      if (owner != null) {
        owner.dd(message);
      }
    }

    /// <summary>
    /// accept is passed by reference to both the base handler and owner, so either one can change
    /// the array the caller sees.
    /// </summary>
    public override void de(byte[] certificate, String subject, String issuer, String status, Boolean[] accept) {
      base.de(certificate, subject, issuer, status, accept);
      if (owner != null) {
        owner.de(certificate, subject, issuer, status, accept);
      }
    }

    /// <summary>
    /// Raised once per version entry by ListVersions, after that entry has been added to versions.
    /// </summary>
    public void OnVersion(String name, String version, String created, long size, String author, String comment) {
      if (owner != null) {
        owner.a(name, version, created, size, author, comment);
      }
    }

  }
}
