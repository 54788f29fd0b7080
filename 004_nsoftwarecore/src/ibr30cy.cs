using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	
/// <summary>
/// Directory and site administration. The group, role and user collections hold the input for the
/// add and update calls and are refilled by the get calls.
/// </summary>
class ibr30cy:ibr30a9
{
	private ibr30fw siteInfo;
	private int collectionScope;
	private core.j2cs.ibr30b groupCollection = new core.j2cs.ibr30b();
	private core.j2cs.ibr30b roleCollection = new core.j2cs.ibr30b();
	private core.j2cs.ibr30b userCollection = new core.j2cs.ibr30b();
	private ibr30dr customWebTemplate = new ibr30dr();
    internal ibr30gs abq = null;
    public ibr30cy(object owner, object context):base(owner, context)
    {
		if (owner is ibr30gs) {
			abq = (ibr30gs) owner;
        }
		try {
			e();
		}
		catch (ibr30b6) {
		}
	}
	/// <summary>
	/// 0 selects the site-collection variants of the calls (…FromSite), and any other value selects
	/// the web variants (…FromWeb).
	/// </summary>
	public int g()
	{
		return collectionScope;
	}
	public void  a(int scope)
	{
		collectionScope = scope;
	}
	public core.j2cs.ibr30b f()
	{
		return groupCollection;
	}
	public core.j2cs.ibr30b o()
	{
		return roleCollection;
	}
	public core.j2cs.ibr30b q()
	{
		return userCollection;
	}
	public ibr30fw d()
	{
		return siteInfo;
	}
	public void  a(ibr30fw site)
	{
		siteInfo = site;
	}
	/// <summary>
	/// Adds each group in order. The checks for owner, default login and name run before each
	/// request, so a bad entry stops the loop after the earlier groups have already been sent.
	/// Errors are prefixed with the zero-based index.
	/// </summary>
	public void  b()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr check = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			ibr30a5 group = (ibr30a5) groupCollection.d(index);
			check.j(group.h());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The OwnerLogin provided is invalid.");
			}
			check.j(group.b());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The DefaultLogin provided is invalid.");
			}
			check.j(group.f());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The group name provided is invalid.");
			}
			// The request state is reset on every pass so parameters from the previous group are
			// not carried over.
			w();
			b("AddGroup", "directory/", resultPath);
			g("groupName", group.f());
			g("ownerIdentifier", group.h());
			g("ownerType", group.g() == 0?"User":"Group");
			g("defaultUserLoginName", group.b());
			g("description", group.d());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	public void  b(string roleName)
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			ibr30a5 group = (ibr30a5) groupCollection.d(index);
			w();
			b("AddGroupToRole", "directory/", resultPath);
			g("roleName", roleName);
			g("groupName", group.f());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				// Unlike the other loops, this one uses ex.b() for the message text.
				message.k(ex.b());
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	public void  k()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < roleCollection.a(); index++)
		{
			ibr30fo role = (ibr30fo) roleCollection.d(index);
			w();
			b("AddRoleDef", "directory/", resultPath);
			g("roleName", role.h());
			g("description", role.e());
			ibr30dr mask = new ibr30dr();
			mask.a(role.g());
			g("permissionMask", mask.a());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	/// <summary>
	/// Creates a site through Admin.asmx. Lcid is fixed at 1033. If the template value is outside
	/// 0–12, no WebTemplate parameter is sent.
	/// </summary>
	public void  c()
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		d("CreateSite", resultPath);
		g("Url", siteInfo.d());
		g("Title", siteInfo.b());
		g("Description", siteInfo.c());
		g("Lcid", "1033");
		switch (siteInfo.e())
		{
			
			case 0: 
				g("WebTemplate", "STS#0");
				break;
			
			case 1: 
				g("WebTemplate", "STS#1");
				break;
			
			case 2: 
				g("WebTemplate", "STS#2");
				break;
			
			case 3: 
				g("WebTemplate", "MPS#0");
				break;
			
			case 4: 
				g("WebTemplate", "MPS#1");
				break;
			
			case 5: 
				g("WebTemplate", "MPS#2");
				break;
			
			case 6: 
				g("WebTemplate", "MPS#3");
				break;
			
			case 7: 
				g("WebTemplate", "MPS#4");
				break;
			
			case 8: 
				g("WebTemplate", "BLOG#0");
				break;
			
			case 9: 
				g("WebTemplate", "WIKI#0");
				break;
			
			case 10: 
				g("WebTemplate", "SGS#0");
				break;
			
			case 11: 
				g("WebTemplate", "SGS#1");
				break;
			
			case 12: 
				// Case 12 needs a non-empty custom template. The check runs here, after Url, Title
				// and others have already been added.
				if (customWebTemplate.e() <= 0)
					throw new ibr30b6(909, "If CustomSite is specified, the custom site template must be set using the CustomWebTemplate configuration");
				g("WebTemplate", customWebTemplate.a());
				break;
			
		}
		g("OwnerLogin", siteInfo.h());
		g("OwnerName", siteInfo.a());
		g("OwnerEmail", siteInfo.g());
		g("PortalUrl", "");
		g("PortalName", "");
		v(base.h.a());
	}
	/// <summary>
	/// User values are escaped into single-quoted attributes.
	/// </summary>
	public void  a(string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr usersXml = new ibr30dr();
		usersXml.k("<Users xmlns=''>");
		for (int index = 0; index < userCollection.a(); index++)
		{
			ibr30eb user = (ibr30eb) userCollection.d(index);
			usersXml.k("<User Name='");
			usersXml.k(System.Security.SecurityElement.Escape(user.h()));
			usersXml.k("'  LoginName='");
			usersXml.k(System.Security.SecurityElement.Escape(user.g()));
			usersXml.k("'  Email='");
			usersXml.k(System.Security.SecurityElement.Escape(user.i()));
			usersXml.k("'  Notes='");
			usersXml.k(System.Security.SecurityElement.Escape(user.c()));
			usersXml.k("'/>");
		}
		usersXml.k("</Users>");
		w();
		b("AddUserCollectionToGroup", "directory/", resultPath);
		g("groupName", groupName);
		g("usersInfoXml", usersXml.a());
		v(abd.a());
	}
	/// <summary>
	/// Builds the same user XML as the method above, but for a role.
	/// </summary>
	public void  g(string roleName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr usersXml = new ibr30dr();
		usersXml.k("<Users xmlns=''>");
		for (int index = 0; index < userCollection.a(); index++)
		{
			ibr30eb user = (ibr30eb) userCollection.d(index);
			usersXml.k("<User Name='");
			usersXml.k(System.Security.SecurityElement.Escape(user.h()));
			usersXml.k("'  LoginName='");
			usersXml.k(System.Security.SecurityElement.Escape(user.g()));
			usersXml.k("'  Email='");
			usersXml.k(System.Security.SecurityElement.Escape(user.i()));
			usersXml.k("'  Notes='");
			usersXml.k(System.Security.SecurityElement.Escape(user.c()));
			usersXml.k("'/>");
		}
		usersXml.k("</Users>");
		w();
		b("AddUserCollectionToRole", "directory/", resultPath);
		g("roleName", roleName);
		g("usersInfoXml", usersXml.a());
		v(abd.a());
	}
	public void  c(string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		b("RemoveGroup", "directory/", resultPath);
		g("groupName", groupName);
		v(abd.a());
	}
	public void  b(string roleName, string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		b("RemoveGroupFromRole", "directory/", resultPath);
		g("roleName", roleName);
		g("groupName", groupName);
		v(abd.a());
	}
	public void  d(string roleName)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		b("RemoveRole", "directory/", resultPath);
		g("roleName", roleName);
		v(abd.a());
	}
	public void  e(string siteUrl)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		d("DeleteSite", resultPath);
		g("Url", siteUrl);
		v(base.h.a());
	}
	public void  f(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		string methodName = collectionScope == 0?"RemoveUserFromSite":"RemoveUserFromWeb";
		w();
		b(methodName, "directory/", resultPath);
		g("userLoginName", userLoginName);
		v(abd.a());
	}
	public void  c(string groupName, string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		b("RemoveUserFromGroup", "directory/", resultPath);
		g("groupName", groupName);
		g("userLoginName", userLoginName);
		v(abd.a());
	}
	public void  a(string roleName, string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		w();
		b("RemoveUserFromRole", "directory/", resultPath);
		g("roleName", roleName);
		g("userLoginName", userLoginName);
		v(abd.a());
	}
	/// <summary>
	/// Replaces the group collection with the reply's contents and raises one event per group. The
	/// collection is cleared before the request, so a failed call leaves it empty.
	/// </summary>
	public void  a()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		string methodName = collectionScope == 0?"GetGroupCollectionFromSite":"GetGroupCollectionFromWeb";
		w();
		groupCollection.Clear();
		b(methodName, "directory/", resultPath);
		v(abd.a());
		path.j(resultPath.a());
		path.k("/");
		path.k(methodName);
		path.k("/Groups");
		y(path.a());
		// The count is read once, from the Groups node that was selected above. Entries are
		// addressed starting at 1.
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/");
			path.k(methodName);
			path.k("/Groups/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			ibr30a5 newGroup = new ibr30a5();
			groupCollection.Add((object) newGroup);
			// c() is read right after Add, which relies on it returning the item just added.
			ibr30a5 group = (ibr30a5) groupCollection.c();
			group.a(o("ID"));
			group.e(o("Name"));
			group.d(o("Description"));
			a(o("Description"), o("ID"), o("Name"), "", "");
		}
		c8();
	}
	public void  h()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		w();
		roleCollection.Clear();
		b("GetRolesAndPermissionsForSite", "directory/", resultPath);
		v(abd.a());
		path.j(resultPath.a());
		path.k("/Roles/");
		y(path.a());
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/Roles/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			ibr30fo newRole = new ibr30fo();
			roleCollection.Add((object) newRole);
			ibr30fo role = (ibr30fo) roleCollection.c();
			role.a(o("ID"));
			role.e(o("Name"));
			role.d(o("Description"));
			role.a(k("True", o("Hidden")) == 0);
			role.c(o("Type"));
			// A BasePermissions value of "FullMask" is stored as -1. Any other value is parsed as
			// a number.
			role.a((long) (i("FullMask", o("BasePermissions")) == 0?- 1:av(o("BasePermissions"))));
			a(role.e(), role.b(), role.f(), role.h(), role.g(), role.d());
		}
		c8();
	}
	public void  i()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		string methodName = collectionScope == 0?"GetUserCollectionFromSite":"GetUserCollectionFromWeb";
		w();
		userCollection.Clear();
		b(methodName, "directory/", resultPath);
		v(abd.a());
		path.j(resultPath.a());
		path.k("/");
		path.k(methodName);
		path.k("/Users");
		y(path.a());
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/");
			path.k(methodName);
			path.k("/Users/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			ibr30eb newUser = new ibr30eb();
			userCollection.Add((object) newUser);
			ibr30eb user = (ibr30eb) userCollection.c();
			user.a(o("ID"));
			user.f(o("Sid"));
			user.e(o("Name"));
			user.d(o("LoginName"));
			user.c(o("Email"));
			user.b(o("Notes"));
			user.b(k("True", o("IsSiteAdmin")) == 0);
			user.a(k("True", o("IsDomainGroup")) == 0);
			a(user.i(), user.d(), user.e(), user.a(), user.g(), user.h(), user.c(), user.f());
		}
		c8();
	}
	public void  j()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			ibr30a5 group = (ibr30a5) groupCollection.d(index);
			w();
			b("UpdateGroupInfo", "directory/", resultPath);
			g("oldGroupName", group.f());
			// An empty new name keeps the current name, so only the other fields are updated.
			g("groupName", aw(group.c()) == 0?group.f():group.c());
			g("ownerIdentifier", group.h());
			g("ownerType", group.g() == 0?"User":"Group");
			g("description", group.d());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	public void  n()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < roleCollection.a(); index++)
		{
			ibr30fo role = (ibr30fo) roleCollection.d(index);
			w();
			b("UpdateRoleDefInfo", "directory/", resultPath);
			g("oldRoleName", role.h());
			// An empty new role name keeps the old role name.
			g("roleName", aw(role.c()) == 0?role.h():role.c());
			g("description", role.e());
			ibr30dr mask = new ibr30dr();
			mask.a(role.g());
			g("permissionMask", mask.a());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	public void  l()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < userCollection.a(); index++)
		{
			ibr30eb user = (ibr30eb) userCollection.d(index);
			w();
			b("UpdateUserInfo", "directory/", resultPath);
			g("userLoginName", user.g());
			g("userName", user.h());
			g("userEmail", user.i());
			g("userNotes", user.c());
			try {
				v(abd.a());
			}
			catch (ibr30b6 ex) {
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		c8();
	}
	public void  n(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		w();
		groupCollection.Clear();
		b("GetGroupCollectionFromUser", "directory/", resultPath);
		g("userLoginName", userLoginName);
		v(abd.a());
		path.j(resultPath.a());
		path.k("/GetGroupCollectionFromUser/Groups/");
		y(path.a());
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/GetGroupCollectionFromUser/Groups/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			ibr30a5 newGroup = new ibr30a5();
			groupCollection.Add((object) newGroup);
			ibr30a5 group = (ibr30a5) groupCollection.c();
			group.a(o("ID"));
			group.e(o("Name"));
			group.d(o("Description"));
			a(o("Description"), o("ID"), o("Name"), "", "");
		}
		c8();
	}
	public void  i(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		w();
		roleCollection.Clear();
		b("GetRoleCollectionFromUser", "directory/", resultPath);
		g("userLoginName", userLoginName);
		v(abd.a());
		path.j(resultPath.a());
		path.k("/GetRoleCollectionFromUser/Roles/");
		y(path.a());
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/GetRoleCollectionFromUser/Roles/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			ibr30fo newRole = new ibr30fo();
			roleCollection.Add((object) newRole);
			ibr30fo role = (ibr30fo) roleCollection.c();
			role.a(o("ID"));
			role.e(o("Name"));
			role.d(o("Description"));
			role.a(k("True", o("Hidden")) == 0);
			role.c(o("Type"));
			role.a((long) (i("FullMask", o("BasePermissions")) == 0?- 1:av(o("BasePermissions"))));
			a(role.e(), role.b(), role.f(), role.h(), role.g(), role.d());
		}
		c8();
	}
	/// <summary>
	/// The event forwarders do nothing when the owner is not the expected type.
	/// </summary>
	public void  a(string description, string groupId, string groupName, string ownerLogin, string ownerName)
	{
        if (abq != null) abq.c(description, groupId, groupName, ownerLogin, ownerName);
	}
	public void  a(string description, bool hidden, string roleId, string roleName, long permissionMask, string roleType)
	{
        if (abq != null) abq.a(description, hidden, roleId, roleName, permissionMask, roleType);
	}
	public void  a(string email, string userId, bool firstFlag, bool secondFlag, string loginName, string userName, string notes, string sid)
	{
        if (abq != null) abq.a(email, userId, firstFlag, secondFlag, loginName, userName, notes, sid);
	}
	public override void  da(int code, string description)
	{
        if (abq != null) abq.h(code, description);
	}
	public override void  de(byte[] data, string first, string second, string third, bool[] flags)
	{
        if (abq != null) abq.de(data, first, second, third, flags);
	}
	public override void  dd(string text)
	{
        if (abq != null) abq.dd(text);
	}
	protected internal override string c6(ibr30gh setting)
	{
		return base.c6(setting);
	}
}
}
