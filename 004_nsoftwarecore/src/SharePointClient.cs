/*
 * Wraps a SOAP transport base class to call SharePoint web services. It keeps credentials, the
 * server or site address and the service paths, and builds each call's namespace, SOAPAction and
 * expected result path. It then sends the request and turns failed XML responses or error entries
 * in the results into exceptions. A typical call runs PrepareCall, then SendRequest with a service
 * path, then CheckResultErrors, and reads values through ReadReplyValue or the attribute helpers.
 * SendRaw bypasses this flow and clears passValues while it posts arbitrary data, so the
 * overridden g drops values during that send.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	
class SharePointClient:ibr30ew
{
	
	/// <summary>
	/// Gates the override of g. It starts false but Reset sets it true during construction, and
	/// SendRaw clears it only for the span of its send.
	/// </summary>
	protected internal bool passValues = false;
	private ibr30c4 ownerComponent = null;
	protected internal ibr30dr includedFields = new ibr30dr();
	protected internal ibr30dr fileData = new ibr30dr();
	/// <summary>
	/// These service paths are relative to serverUrl. Reset fills them, and SendRequest appends
	/// whichever one the caller passes after the server URL.
	/// </summary>
	protected internal ibr30dr listsService = new ibr30dr();
	protected internal ibr30dr websService = new ibr30dr();
	protected internal ibr30dr userGroupService = new ibr30dr();
	protected internal ibr30dr adminService = new ibr30dr();
	protected internal ibr30dr workflowService = new ibr30dr();
	protected internal ibr30dr spSearchService = new ibr30dr();
	protected internal ibr30dr searchService = new ibr30dr();
	protected internal ibr30dr copyService = new ibr30dr();
	protected internal ibr30dr versionsService = new ibr30dr();
	protected internal ibr30dr login = new ibr30dr();
	protected internal ibr30dr password = new ibr30dr();
	protected internal ibr30dr serverUrl = new ibr30dr();
	/// <summary>
	/// When non-empty, this replaces serverUrl plus the service path as the whole endpoint in
	/// SendRequest. It is set only through the SiteURL setting.
	/// </summary>
	protected internal ibr30dr siteUrl = new ibr30dr();
	public SharePointClient(object owner, object context):base(owner, context)
	{
		if (owner is ibr30c4) {
			ownerComponent = (ibr30c4) owner;
		}
		websService = new ibr30dr();
		listsService = new ibr30dr();
		// Errors raised by Reset or the call after it are swallowed, so construction always
		// completes.
		try {
			Reset();
			l(4);
		}
		catch (ibr30b6) {
		}
	}
	public void  Reset()
	{
		// Reset leaves login, password, serverUrl and siteUrl alone, so the credentials and the
		// address survive it.
		passValues = true;
		includedFields.j("Title,ID,Created");
		websService.j("_vti_bin/Webs.asmx");
		listsService.j("_vti_bin/Lists.asmx");
		userGroupService.j("_vti_bin/UserGroup.asmx");
		adminService.j("_vti_adm/Admin.asmx");
		workflowService.j("_vti_bin/Workflow.asmx");
		spSearchService.j("_vti_bin/spsearch.asmx");
		searchService.j("_vti_bin/search.asmx");
		copyService.j("_vti_bin/copy.asmx");
		versionsService.j("_vti_bin/versions.asmx");
		ResetRequest();
	}
	public void  ResetRequest()
	{
		base.e();
		a(0L);
		// Credentials are pushed again after the base call, so the transport keeps the stored
		// login and password.
		SetTransportLogin(login.a());
		SetTransportPassword(password.a());
	}
	protected internal override void  g(nsoftware.core.j2cs.ibr30j value)
	{
		// While SendRaw is sending a raw request the flag is false, and values that reach g are not
		// passed to the base.
		if (passValues) {
			base.g(value);
		}
	}
	public string GetSoapResponse()
	{
		return au();
	}
	public void  SetLogin(string login)
	{
		this.login.j(login);
	}
	public void  SetPassword(string password)
	{
		this.password.j(password);
	}
	public void  SetUrl(string url)
	{
		serverUrl.j(url);
		// A trailing slash is ensured so that "server/site" plus "_vti_bin/Lists.asmx" forms
		// "server/site/_vti_bin/Lists.asmx".
		if (!serverUrl.i("/")) {
			serverUrl.k("/");
		}
	}
	protected internal void  SetTransportLogin(string login)
	{
		base.k(login);
	}
	protected internal void  SetTransportPassword(string password)
	{
		base.l(password);
	}
	protected internal void  SetTransportUrl(string url)
	{
		base.j(url);
	}
	public string GetLogin()
	{
		return login.a();
	}
	public string GetPassword()
	{
		return password.a();
	}
	public string GetUrl()
	{
		return serverUrl.a();
	}
	protected internal void  CheckUrl()
	{
		// Throws 905 only when neither a server URL nor a site URL has been given; either one
		// alone is enough.
		if (!(serverUrl.e() != 0 || !(siteUrl.e() == 0))) {
			throw new ibr30b6(905, "Please provide a URL for the SharePoint server.");
		}
	}
	protected internal void  CheckResultErrors(string methodName, string resultNode)
	{
		ibr30dr resultName = new ibr30dr();
		resultName.j(resultNode);
		
		ibr30dr path = new ibr30dr();
		path.j("/soap:Envelope/soap:Body/");
		path.k(methodName);
		path.k("Response/");
		path.k(methodName);
		path.k("Result/Results/");
		ibr30dr errorPath;
		int count, index;
		if (resultName.e() != 0) {
			path.k(resultNode);
			path.k("/");
		}
		// Walks each numbered child under the Results node, or under a further resultNode level,
		// and throws 909 at the first one that has an ErrorText. With methodName "UpdateListItems"
		// and resultNode "Result", the paths checked are
		// .../UpdateListItemsResponse/UpdateListItemsResult/Results/Result/[1]/ErrorText, then [2]
		// and so on.
		if (z(path.a())) {
			errorPath = new ibr30dr();
			y(path.a());
			count = ak();
			// Indices run from 1 to count inclusive, matching one-based positions.
			index = 1; while (index <= count)
			{
				errorPath.j(path.a());
				errorPath.k("[");
				errorPath.d(index);
				errorPath.k("]/ErrorText");
				if (z(errorPath.a())) {
					y(errorPath.a());
					throw new ibr30b6(909, ae());
				}
				index++;
			}
		}
	}
	/// <summary>
	/// Replaces space, ampersand, apostrophe, hyphen and braces with _xHHHH_ hex escapes and copies
	/// every other character. For example, "My Field-1" becomes "My_x0020_Field_x002d_1".
	/// </summary>
	protected internal void  EncodeName(ibr30dr source, ibr30dr target)
	{
		target.b();
		int index = 0;
		while (index < source.e())
		{
			if (source.b(index) == ' ') {
				target.k("_x0020_");
			}
			else if (source.b(index) == '&') {
				target.k("_x0026_");
			}
			else if (source.b(index) == '\'') {
				target.k("_x0027_");
			}
			else if (source.b(index) == '-') {
				target.k("_x002d_");
			}
			else if (source.b(index) == '{') {
				target.k("_x007b_");
			}
			else if (source.b(index) == '}') {
				target.k("_x007d_");
			}
			else {
				target.b(source.b(index));
			}
			index++;
		}
	}
	protected internal void  PrepareCall(string methodName, ibr30dr resultPath)
	{
		// Passes an empty suffix, so the namespace and action use only the base URI.
		PrepareCall(methodName, "", resultPath);
	}
	/// <summary>
	/// The namespace and the SOAPAction share one base URI plus the optional suffix, and the action
	/// also ends with the method name. resultPath is filled with the envelope path ending in the
	/// method name followed by "Result", the same prefix that CheckResultErrors extends with
	/// "/Results/". Credentials are copied in on every call, so later SetLogin or SetPassword calls
	/// take effect.
	/// </summary>
	protected internal void  PrepareCall(string methodName, string namespaceSuffix, ibr30dr resultPath)
	{
		ibr30dr namespaceUri = new ibr30dr();
		ibr30dr soapAction = new ibr30dr();
		ax("MethodNamespacePrefix=");
		aa(methodName);
		namespaceUri.j("http://schemas.microsoft.com/sharepoint/soap/");
		namespaceUri.k(namespaceSuffix);
		SetTransportPassword(GetPassword());
		SetTransportLogin(GetLogin());
		soapAction.j("http://schemas.microsoft.com/sharepoint/soap/");
		soapAction.k(namespaceSuffix);
		soapAction.k(methodName);
		ab(namespaceUri.a());
		x(soapAction.a());
		resultPath.j("/soap:Envelope/soap:Body/");
		resultPath.k(methodName);
		resultPath.k("Response/");
		resultPath.k(methodName);
		resultPath.k("Result");
	}
	public string SendRaw(string url, string postData, string contentType)
	{
		base.a2();
		// passValues is set true again only when the send returns normally, so if the send throws
		// it stays false until Reset or another SendRaw completes.
		passValues = false;
		base.m(1);
		SetTransportLogin(GetLogin());
		SetTransportPassword(GetPassword());
		a(0L);
		if (contentType != null) {
			ai(contentType);
		}
		// The two branches differ: the body is set only when postData is given, and base.n
		// receives 2 with a body and 1 without one.
		if (postData != null) {
			base.a(ibr30b3.e(postData));
			SetTransportUrl(url);
			base.n(2);
		}
		else {
			base.m(url);
			SetTransportUrl(url);
			base.n(1);
		}
		passValues = true;
		return ibr30b3.b(bk());
	}
	protected internal void  ReadFile(string fileName)
	{
		try {
			core.j2cs.ibr30g file = new core.j2cs.ibr30g(fileName);
			using (core.j2cs.ibr30c stream = new core.j2cs.ibr30c(file)) {
				byte[] data = new byte[(int) file.e()];
				stream.bp(data, 0, (int) file.e());
				fileData.b(data);
			}
		}
		catch (System.IO.FileNotFoundException) {
			throw new ibr30b6(901, "The file " + fileName + " could not be found.");
		}
		catch (System.IO.IOException) {
			throw new ibr30b6(901, "The file " + fileName + " could not be opened.");
		}
	}
	protected internal void  SendRequest(string servicePath)
	{
		ibr30dr url = new ibr30dr();
		ibr30dr response = new ibr30dr();
		ibr30dr message = new ibr30dr();
		try {
			CheckUrl();
			// A site URL is used as given, and servicePath is then ignored.
			if (siteUrl.e() > 0) {
				SetTransportUrl(siteUrl.a());
			}
			else {
				url.j(serverUrl.a());
				url.k(servicePath);
				SetTransportUrl(url.a());
			}
			j(1);
			aw();
		}
		catch (ibr30b6 ex) {
			// Failed calls are reclassified: a response containing "xml" becomes 909 with the
			// fault text, an error with code 201 becomes 910, and any other error is rethrown.
			response.j(bb());
			if (response.e("xml") > -1) {
				message.j(ai());
				// Detail text is appended in parentheses when present. The GUID-format message
				// gets a hint about the list name. Otherwise an alternate message with its own
				// detail replaces the text, but only when both are non-empty.
				if (aw(am()) > 0) {
					message.k(" (");
					message.k(am());
					message.k(")");
				}
				else if (message.d("Guid should contain 32 digits with 4 dashes (xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx).")) {
					message.k("  Please check the list name.");
				}
				else if (aw(a0()) > 0 && aw(@as()) > 0) {
					message.j(a0());
					message.k(" (");
					message.k(@as());
					message.k(")");
				}
				throw new ibr30b6(909, message.a());
			}
			else if (ex.a() == 201) {
				throw new ibr30b6(910, "The response did not contain valid XML.");
			}
			else {
				// throw ex resets the exception's stack trace to this point.
				throw ex;
			}
		}
	}
	protected internal string GetAttribute(string name)
	{
		return ac(name);
	}
	protected internal bool GetBoolAttribute(string name)
	{
		string value = GetAttribute(name);
		// Only values matching "1" or "TRUE" yield true; an empty value or any other text yields
		// false.
		if (k(value, "") == 0)
			return false;
		if (k(value, "1") == 0)
			return true;
		if (k(value, "TRUE") == 0)
			return true;
		return false;
	}
	protected internal int GetIntAttribute(string name)
	{
		string value = GetAttribute(name);
		return av(value);
	}
	/// <summary>
	/// Escapes &amp;, ', ", &lt; and &gt; in place. An &amp; that already begins &amp;amp;,
	/// &amp;apos;, &amp;quot;, &amp;lt; or &amp;gt; is copied as that entity, so a second pass
	/// changes nothing. For example, "a&amp;b &amp;lt;" becomes "a&amp;amp;b &amp;lt;".
	/// </summary>
	protected internal void  EscapeXml(ibr30dr text)
	{
		ibr30dr escaped = new ibr30dr();
		int index = 0;
		while (index < text.e())
		{
			if (text.b(index) == '&') {
				if (index < text.e() - 4 && text.b(index + 1) == 'a' && text.b(index + 2) == 'm' && text.b(index + 3) == 'p' && text.b(index + 4) == ';') {
					escaped.k("&amp;");
					// This skips the rest of the entity name, and the loop's own increment then
					// moves past the ';'.
					index += 4;
				}
				else if (index < text.e() - 5 && text.b(index + 1) == 'a' && text.b(index + 2) == 'p' && text.b(index + 3) == 'o' && text.b(index + 4) == 's' && text.b(index + 5) == ';') {
					escaped.k("&apos;");
					index += 5;
				}
				else if (index < text.e() - 5 && text.b(index + 1) == 'q' && text.b(index + 2) == 'u' && text.b(index + 3) == 'o' && text.b(index + 4) == 't' && text.b(index + 5) == ';') {
					escaped.k("&quot;");
					index += 5;
				}
				else if (index < text.e() - 3 && text.b(index + 1) == 'l' && text.b(index + 2) == 't' && text.b(index + 3) == ';') {
					escaped.k("&lt;");
					index += 3;
				}
				else if (index < text.e() - 3 && text.b(index + 1) == 'g' && text.b(index + 2) == 't' && text.b(index + 3) == ';') {
					escaped.k("&gt;");
					index += 3;
				}
				else {
					escaped.k("&amp;");
				}
			}
			else if (text.b(index) == '\'') {
				escaped.k("&apos;");
			}
			else if (text.b(index) == '"') {
				escaped.k("&quot;");
			}
			else if (text.b(index) == '<') {
				escaped.k("&lt;");
			}
			else if (text.b(index) == '>') {
				escaped.k("&gt;");
			}
			else {
				escaped.b(text.b(index));
			}
			index++;
		}
		text.a(escaped);
	}
	/// <summary>
	/// A path such as "/a/b@ID" is split at the '@': the element part "/a/b" is selected and its
	/// attribute ID is read. Without an '@', the selected element's value is returned. When there
	/// is no SoapResponse, the result is empty.
	/// </summary>
	public string ReadReplyValue(string path)
	{
		ibr30dr response = new ibr30dr();
		ibr30dr attribute = new ibr30dr();
		ibr30dr element = new ibr30dr();
		string result = "";
		response.j(ax("SoapResponse"));
		if (response.e() > 0) {
			element.j(path);
			int atIndex = element.h("@");
			if (atIndex != - 1) {
				attribute.j(element.a());
				attribute.a(atIndex + 1);
				element.a(0, atIndex);
			}
			y(element.a());
			if (!attribute.d("")) {
				result = GetAttribute(attribute.a());
			}
			else {
				result = ae();
			}
		}
		return result;
	}
	/// <summary>
	/// Each of the four names returns its current value on a query. SiteURL and IncludedFields
	/// otherwise store the given value, and SoapResponse and SoapRequest only answer queries. Any
	/// handled name that is not a query returns ibr30hn.gs, and all other names go to the base.
	/// </summary>
	protected internal override string c6(ibr30gh setting)
	{
		if (setting.a("SoapResponse")) {
			if (setting.c()) {
				return au();
			}
		}
		else if (setting.a("SoapRequest")) {
			if (setting.c()) {
				return af();
			}
		}
		else if (setting.a("SiteURL")) {
			if (setting.c()) {
				return siteUrl.a();
			}
			siteUrl.j(setting.g());
		}
		else if (setting.a("IncludedFields")) {
			if (setting.c()) {
				return includedFields.a();
			}
			includedFields.j(setting.g());
		}
		else {
			return base.c6(setting);
		}
		return ibr30hn.gs;
	}
}
}
