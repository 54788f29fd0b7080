/*
 * Manages directory groups, roles, users and whole sites by sending named calls through the
 * inherited request pipeline. Each call follows the same order: ResetRequest, then PrepareCall,
 * then parameters through g, then SendRequest to the user-group service, or to the admin service
 * for site creation and deletion. The group, role and user collections are shared state. Add,
 * update and add-to calls read them, while list calls clear and refill the same instances and
 * raise one event per item through the owner. The scope value chooses between site and web call
 * names for user removal and for group and user listing.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	
/// <summary>
/// Directory and site administration. The group, role and user collections hold the input for the
/// add and update calls and are refilled by the get calls.
/// </summary>
class DirectoryClient:SharePointClient
{
	/// <summary>
	/// Read by CreateSite without a null check, so SetSite must be called before CreateSite.
	/// </summary>
	private ibr30fw siteInfo;
	/// <summary>
	/// Starts at 0 and is never validated, so every value other than 0 behaves the same way.
	/// </summary>
	private int collectionScope;
	/// <summary>
	/// The getters return these instances themselves, so callers fill them in place before a batch
	/// call, and any reference they keep sees the contents refilled by a list call.
	/// </summary>
	private core.j2cs.ibr30b groupCollection = new core.j2cs.ibr30b();
	private core.j2cs.ibr30b roleCollection = new core.j2cs.ibr30b();
	private core.j2cs.ibr30b userCollection = new core.j2cs.ibr30b();
	/// <summary>
	/// Read only by CreateSite's case 12, where it must be non-empty.
	/// </summary>
	private ibr30dr customWebTemplate = new ibr30dr();
    /// <summary>
    /// Non-null only when the constructor's owner is an ibr30gs, and every event forwarder checks
    /// it before calling.
    /// </summary>
    internal ibr30gs owner = null;
    /// <summary>
    /// The untyped owner always goes to the base constructor, even when it is not an ibr30gs and so
    /// is not kept here.
    /// </summary>
    public DirectoryClient(object owner, object context):base(owner, context)
    {
		if (owner is ibr30gs) {
			this.owner = (ibr30gs) owner;
        }
		// An ibr30b6 from Reset is swallowed so the object is still created.
		try {
			Reset();
		}
		catch (ibr30b6) {
		}
	}
	/// <summary>
	/// 0 selects the site-collection variants of the calls (…FromSite), and any other value selects
	/// the web variants (…FromWeb).
	/// </summary>
	public int GetScope()
	{
		return collectionScope;
	}
	/// <summary>
	/// Takes effect on the next list or RemoveUser call, because each of those picks its call name
	/// when it starts.
	/// </summary>
	public void  SetScope(int scope)
	{
		collectionScope = scope;
	}
	public core.j2cs.ibr30b GetGroups()
	{
		return groupCollection;
	}
	public core.j2cs.ibr30b GetRoles()
	{
		return roleCollection;
	}
	public core.j2cs.ibr30b GetUsers()
	{
		return userCollection;
	}
	public ibr30fw GetSite()
	{
		return siteInfo;
	}
	public void  SetSite(ibr30fw site)
	{
		siteInfo = site;
	}
	/// <summary>
	/// Adds each group in order. The checks for owner, default login and name run before each
	/// request, so a bad entry stops the loop after the earlier groups have already been sent.
	/// Errors are prefixed with the zero-based index.
	/// </summary>
	public void  AddGroups()
	{
		ibr30dr resultPath = new ibr30dr();
		// One buffer is reloaded through j for each checked value, and e() reporting 0 is taken to
		// mean the value is missing.
		ibr30dr check = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			GroupInfo group = (GroupInfo) groupCollection.d(index);
			check.j(group.GetOwnerLogin());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The OwnerLogin provided is invalid.");
			}
			check.j(group.GetDefaultLogin());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The DefaultLogin provided is invalid.");
			}
			check.j(group.GetName());
			if (check.e() == 0) {
				throw new ibr30b6(909, "The group name provided is invalid.");
			}
			// The request state is reset on every pass so parameters from the previous group are
			// not carried over.
			ResetRequest();
			PrepareCall("AddGroup", "directory/", resultPath);
			g("groupName", group.GetName());
			g("ownerIdentifier", group.GetOwnerLogin());
			// An owner type of 0 is sent as "User" and any other value as "Group", so both 1 and 5
			// give "Group".
			g("ownerType", group.GetOwnerType() == 0?"User":"Group");
			g("defaultUserLoginName", group.GetDefaultLogin());
			g("description", group.GetDescription());
			try {
				SendRequest(userGroupService.a());
			}
			catch (ibr30b6 ex) {
				// If the third group fails, the error is rethrown with code 909 and the text
				// "Index: 2, Error: " followed by the original message. The groups before it stay
				// added.
				ibr30dr message = new ibr30dr();
				message.k("Index: ");
				message.d(index);
				message.k(", Error: ");
				message.k(ex.Message);
				throw new ibr30b6(909, message.a());
			}
		}
		// Reached only when every item succeeds. With an empty collection, no request is sent and
		// this still runs.
		c8();
	}
	/// <summary>
	/// Only each group's name is used, and it is sent without the empty checks that AddGroups
	/// makes.
	/// </summary>
	public void  AddGroupsToRole(string roleName)
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			GroupInfo group = (GroupInfo) groupCollection.d(index);
			ResetRequest();
			PrepareCall("AddGroupToRole", "directory/", resultPath);
			g("roleName", roleName);
			g("groupName", group.GetName());
			try {
				SendRequest(userGroupService.a());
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
	public void  AddRoles()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < roleCollection.a(); index++)
		{
			ibr30fo role = (ibr30fo) roleCollection.d(index);
			ResetRequest();
			PrepareCall("AddRoleDef", "directory/", resultPath);
			g("roleName", role.h());
			g("description", role.e());
			// The permission value goes through an ibr30dr buffer so that it is sent as text. A
			// fresh buffer for each role keeps values from different roles apart.
			ibr30dr mask = new ibr30dr();
			mask.a(role.g());
			g("permissionMask", mask.a());
			try {
				SendRequest(userGroupService.a());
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
	public void  CreateSite()
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		// The two-argument PrepareCall, used here and in DeleteSite, takes no "directory/"
		// segment, unlike the user-group calls.
		PrepareCall("CreateSite", resultPath);
		g("Url", siteInfo.d());
		g("Title", siteInfo.b());
		g("Description", siteInfo.c());
		g("Lcid", "1033");
		// Values 0 to 11 map to fixed template names. For example, a value of 3 sends "MPS#0".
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
		// The portal fields are always sent, as empty strings.
		g("PortalUrl", "");
		g("PortalName", "");
		SendRequest(adminService.a());
	}
	/// <summary>
	/// User values are escaped into single-quoted attributes.
	/// </summary>
	public void  AddUsersToGroup(string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr usersXml = new ibr30dr();
		// With an empty user collection, the request still goes out with just "<Users
		// xmlns=''></Users>".
		usersXml.k("<Users xmlns=''>");
		for (int index = 0; index < userCollection.a(); index++)
		{
			ibr30eb user = (ibr30eb) userCollection.d(index);
			usersXml.k("<User Name='");
			// Escape turns <, >, &, " and ' into entities, so a name like O'Neil becomes
			// O&apos;Neil and cannot end the single-quoted attribute early.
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
		// All users go in one request, so a failure is not tied to a user index as it is in the
		// per-item loops.
		ResetRequest();
		PrepareCall("AddUserCollectionToGroup", "directory/", resultPath);
		g("groupName", groupName);
		g("usersInfoXml", usersXml.a());
		SendRequest(userGroupService.a());
	}
	/// <summary>
	/// Builds the same user XML as the method above, but for a role.
	/// </summary>
	public void  AddUsersToRole(string roleName)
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
		ResetRequest();
		PrepareCall("AddUserCollectionToRole", "directory/", resultPath);
		g("roleName", roleName);
		g("usersInfoXml", usersXml.a());
		SendRequest(userGroupService.a());
	}
	public void  RemoveGroup(string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("RemoveGroup", "directory/", resultPath);
		g("groupName", groupName);
		SendRequest(userGroupService.a());
	}
	public void  RemoveGroupFromRole(string roleName, string groupName)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("RemoveGroupFromRole", "directory/", resultPath);
		g("roleName", roleName);
		g("groupName", groupName);
		SendRequest(userGroupService.a());
	}
	public void  RemoveRole(string roleName)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("RemoveRole", "directory/", resultPath);
		g("roleName", roleName);
		SendRequest(userGroupService.a());
	}
	public void  DeleteSite(string siteUrl)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("DeleteSite", resultPath);
		g("Url", siteUrl);
		SendRequest(adminService.a());
	}
	public void  RemoveUser(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		// Scope 0 removes the user from the site collection, and any other value removes it from
		// the current web only.
		string methodName = collectionScope == 0?"RemoveUserFromSite":"RemoveUserFromWeb";
		ResetRequest();
		PrepareCall(methodName, "directory/", resultPath);
		g("userLoginName", userLoginName);
		SendRequest(userGroupService.a());
	}
	public void  RemoveUserFromGroup(string groupName, string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("RemoveUserFromGroup", "directory/", resultPath);
		g("groupName", groupName);
		g("userLoginName", userLoginName);
		SendRequest(userGroupService.a());
	}
	public void  RemoveUserFromRole(string roleName, string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ResetRequest();
		PrepareCall("RemoveUserFromRole", "directory/", resultPath);
		g("roleName", roleName);
		g("userLoginName", userLoginName);
		SendRequest(userGroupService.a());
	}
	/// <summary>
	/// Replaces the group collection with the reply's contents and raises one event per group. The
	/// collection is cleared before the request, so a failed call leaves it empty.
	/// </summary>
	public void  ListGroups()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		string methodName = collectionScope == 0?"GetGroupCollectionFromSite":"GetGroupCollectionFromWeb";
		ResetRequest();
		// Clearing happens before PrepareCall and SendRequest, so an exception from either leaves
		// the collection empty.
		groupCollection.Clear();
		PrepareCall(methodName, "directory/", resultPath);
		SendRequest(userGroupService.a());
		// With method name M, the list node is resultPath + "/M/Groups". Each entry is then
		// selected as, for example, ".../M/Groups/[3]" for index 2.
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
			GroupInfo newGroup = new GroupInfo();
			groupCollection.Add(newGroup);
			// c() is read right after Add, which relies on it returning the item just added.
			GroupInfo group = (GroupInfo) groupCollection.c();
			group.SetId(GetAttribute("ID"));
			group.SetName(GetAttribute("Name"));
			group.SetDescription(GetAttribute("Description"));
			// The owner login and owner name are not in this reply, so the event gets empty
			// strings for both. The attributes are read again rather than taken from the stored
			// group.
			OnGroup(GetAttribute("Description"), GetAttribute("ID"), GetAttribute("Name"), "", "");
		}
		c8();
	}
	public void  ListRoles()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		ResetRequest();
		roleCollection.Clear();
		// This call does not depend on scope. Its reply path puts "/Roles/" directly under
		// resultPath, with no method-name segment, unlike the group and user lists.
		PrepareCall("GetRolesAndPermissionsForSite", "directory/", resultPath);
		SendRequest(userGroupService.a());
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
			roleCollection.Add(newRole);
			ibr30fo role = (ibr30fo) roleCollection.c();
			role.a(GetAttribute("ID"));
			role.e(GetAttribute("Name"));
			role.d(GetAttribute("Description"));
			// Hidden is true only when k compares the attribute equal to "True". Any other text,
			// including an empty one, gives false.
			role.a(k("True", GetAttribute("Hidden")) == 0);
			role.c(GetAttribute("Type"));
			// A BasePermissions value of "FullMask" is stored as -1. Any other value is parsed as
			// a number.
			role.a((long) (i("FullMask", GetAttribute("BasePermissions")) == 0?- 1:av(GetAttribute("BasePermissions"))));
			OnRole(role.e(), role.b(), role.f(), role.h(), role.g(), role.d());
		}
		c8();
	}
	public void  ListUsers()
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		string methodName = collectionScope == 0?"GetUserCollectionFromSite":"GetUserCollectionFromWeb";
		ResetRequest();
		// As with groups, the collection is emptied before the request, so a failed request leaves
		// it empty rather than holding the previous list.
		userCollection.Clear();
		PrepareCall(methodName, "directory/", resultPath);
		SendRequest(userGroupService.a());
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
			userCollection.Add(newUser);
			ibr30eb user = (ibr30eb) userCollection.c();
			user.a(GetAttribute("ID"));
			user.f(GetAttribute("Sid"));
			user.e(GetAttribute("Name"));
			user.d(GetAttribute("LoginName"));
			user.c(GetAttribute("Email"));
			user.b(GetAttribute("Notes"));
			// Both flags use the same rule: only a value that k finds equal to "True" sets the
			// flag.
			user.b(k("True", GetAttribute("IsSiteAdmin")) == 0);
			user.a(k("True", GetAttribute("IsDomainGroup")) == 0);
			// The event is raised after all fields are stored, so the owner sees a fully filled
			// user that is already in the collection.
			OnUser(user.i(), user.d(), user.e(), user.a(), user.g(), user.h(), user.c(), user.f());
		}
		c8();
	}
	public void  UpdateGroups()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < groupCollection.a(); index++)
		{
			GroupInfo group = (GroupInfo) groupCollection.d(index);
			ResetRequest();
			PrepareCall("UpdateGroupInfo", "directory/", resultPath);
			// The current name identifies the group on the server and must match an existing
			// group.
			g("oldGroupName", group.GetName());
			// An empty new name keeps the current name, so only the other fields are updated.
			g("groupName", aw(group.GetNewName()) == 0?group.GetName():group.GetNewName());
			// Unlike AddGroups, nothing is checked before sending, so an empty owner login or
			// description goes out unchanged.
			g("ownerIdentifier", group.GetOwnerLogin());
			g("ownerType", group.GetOwnerType() == 0?"User":"Group");
			g("description", group.GetDescription());
			try {
				SendRequest(userGroupService.a());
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
	public void  UpdateRoles()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < roleCollection.a(); index++)
		{
			ibr30fo role = (ibr30fo) roleCollection.d(index);
			ResetRequest();
			PrepareCall("UpdateRoleDefInfo", "directory/", resultPath);
			// This name locates the existing role definition. It is the same value AddRoles sends
			// as roleName.
			g("oldRoleName", role.h());
			// An empty new role name keeps the old role name.
			g("roleName", aw(role.c()) == 0?role.h():role.c());
			g("description", role.e());
			ibr30dr mask = new ibr30dr();
			mask.a(role.g());
			g("permissionMask", mask.a());
			try {
				SendRequest(userGroupService.a());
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
	public void  UpdateUsers()
	{
		ibr30dr resultPath = new ibr30dr();
		for (int index = 0; index < userCollection.a(); index++)
		{
			ibr30eb user = (ibr30eb) userCollection.d(index);
			ResetRequest();
			PrepareCall("UpdateUserInfo", "directory/", resultPath);
			// The login name identifies the user. Name, email and notes are replaced with the
			// stored values, so empty values are sent as they are.
			g("userLoginName", user.g());
			g("userName", user.h());
			g("userEmail", user.i());
			g("userNotes", user.c());
			try {
				SendRequest(userGroupService.a());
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
		// A failure on one user stops the loop with an indexed 909 error, and the earlier users
		// remain updated.
		c8();
	}
	public void  ListGroupsOfUser(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		ResetRequest();
		// Which groups are returned depends only on the login name, not on scope. The collection
		// is cleared before the request, as in ListGroups.
		groupCollection.Clear();
		PrepareCall("GetGroupCollectionFromUser", "directory/", resultPath);
		g("userLoginName", userLoginName);
		SendRequest(userGroupService.a());
		path.j(resultPath.a());
		// The call name is fixed in the path, so this reply is read from
		// ".../GetGroupCollectionFromUser/Groups/[n]".
		path.k("/GetGroupCollectionFromUser/Groups/");
		y(path.a());
		for (int count = ak(), index = 0; index < count; index++)
		{
			path.j(resultPath.a());
			path.k("/GetGroupCollectionFromUser/Groups/[");
			path.d(index + 1);
			path.k("]");
			y(path.a());
			GroupInfo newGroup = new GroupInfo();
			groupCollection.Add(newGroup);
			GroupInfo group = (GroupInfo) groupCollection.c();
			group.SetId(GetAttribute("ID"));
			group.SetName(GetAttribute("Name"));
			group.SetDescription(GetAttribute("Description"));
			OnGroup(GetAttribute("Description"), GetAttribute("ID"), GetAttribute("Name"), "", "");
		}
		c8();
	}
	public void  ListRolesOfUser(string userLoginName)
	{
		ibr30dr resultPath = new ibr30dr();
		ibr30dr path = new ibr30dr();
		ResetRequest();
		// The role collection is replaced, not merged, so roles loaded by ListRoles are lost.
		roleCollection.Clear();
		PrepareCall("GetRoleCollectionFromUser", "directory/", resultPath);
		g("userLoginName", userLoginName);
		SendRequest(userGroupService.a());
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
			roleCollection.Add(newRole);
			ibr30fo role = (ibr30fo) roleCollection.c();
			role.a(GetAttribute("ID"));
			role.e(GetAttribute("Name"));
			role.d(GetAttribute("Description"));
			role.a(k("True", GetAttribute("Hidden")) == 0);
			role.c(GetAttribute("Type"));
			// "FullMask" is stored as -1, as in ListRoles, and any other BasePermissions value
			// goes through av.
			role.a((long) (i("FullMask", GetAttribute("BasePermissions")) == 0?- 1:av(GetAttribute("BasePermissions"))));
			OnRole(role.e(), role.b(), role.f(), role.h(), role.g(), role.d());
		}
		c8();
	}
	/// <summary>
	/// The event forwarders do nothing when the owner is not the expected type.
	/// </summary>
	public void  OnGroup(string description, string groupId, string groupName, string ownerLogin, string ownerName)
	{
        if (owner != null) owner.c(description, groupId, groupName, ownerLogin, ownerName);
	}
	public void  OnRole(string description, bool hidden, string roleId, string roleName, long permissionMask, string roleType)
	{
        if (owner != null) owner.a(description, hidden, roleId, roleName, permissionMask, roleType);
	}
	public void  OnUser(string email, string userId, bool firstFlag, bool secondFlag, string loginName, string userName, string notes, string sid)
	{
        if (owner != null) owner.a(email, userId, firstFlag, secondFlag, loginName, userName, notes, sid);
	}
	/// <summary>
	/// Only the owner receives this notice, through its h method. The base da is not called from
	/// this override.
	/// </summary>
	public override void  da(int code, string description)
	{
        if (owner != null) owner.h(code, description);
	}
	/// <summary>
	/// The flags array is passed to the owner by reference, so anything the owner writes into it is
	/// visible to the caller.
	/// </summary>
	public override void  de(byte[] data, string first, string second, string third, bool[] flags)
	{
        if (owner != null) owner.de(data, first, second, third, flags);
	}
	public override void  dd(string text)
	{
        if (owner != null) owner.dd(text);
	}
	/// <summary>
	/// Adds no settings of its own and passes every setting to the base class unchanged.
	/// </summary>
	protected internal override string c6(ibr30gh setting)
	{
		return base.c6(setting);
	}
}
}
