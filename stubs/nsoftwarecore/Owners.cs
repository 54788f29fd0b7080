// Stand-in for the vendor's engine under nsoftware.core: the owner components that the internal
// classes report their events to (they report to no one here), and the entries they fill: a
// site, a role, a user and a document version.
namespace nsoftware.core
{
    internal class ibr30c4
    {
    }

    /// <summary>The directory component: its events.</summary>
    internal class ibr30gs : ibr30c4
    {
        public void c(string description, string groupId, string groupName, string ownerLogin, string ownerName) { }
        public void a(string description, bool hidden, string roleId, string roleName, long permissionMask, string roleType) { }
        public void a(string email, string userId, bool siteAdmin, bool domainGroup, string loginName, string userName, string notes, string sid) { }
        public void h(int code, string description) { }
        public void de(byte[] certificate, string subject, string issuer, string status, bool[] accept) { }
        public void dd(string message) { }
    }

    /// <summary>The document library component: its events.</summary>
    internal class ibr30cm : ibr30c4
    {
        public void c(int code, string description) { }
        public void d(int code, string description) { }
        public void e(int code, string description) { }
        public void a(int status) { }
        public void b(int status) { }
        public void a(int kind, long bytesTransferred, int percentDone, byte[] data) { }
        public void a(string name, string fileRef, string created, string modified, string editor, string checkoutUser, string version, bool isFolder) { }
        public void a(string name, string version, string created, long size, string author, string comment) { }
        public void dd(string message) { }
        public void de(byte[] certificate, string subject, string issuer, string status, bool[] accept) { }
    }

    /// <summary>A site to create.</summary>
    internal class ibr30fw
    {
        private string url = "", title = "", description = "", ownerLogin = "", ownerName = "", ownerEmail = "";
        private int template;

        public string d() { return url; }
        public string b() { return title; }
        public string c() { return description; }
        public int e() { return template; }
        public string h() { return ownerLogin; }
        public string a() { return ownerName; }
        public string g() { return ownerEmail; }
    }

    /// <summary>A role.</summary>
    internal class ibr30fo
    {
        private string id = "", name = "", newName = "", description = "", type = "";
        private bool hidden;
        private long mask;

        public void a(string value) { id = value; }
        public void e(string value) { name = value; }
        public void d(string value) { description = value; }
        public void c(string value) { type = value; }
        public void a(bool value) { hidden = value; }
        public void a(long value) { mask = value; }
        public string f() { return id; }
        public string h() { return name; }
        public string c() { return newName; }
        public string e() { return description; }
        public string d() { return type; }
        public bool b() { return hidden; }
        public long g() { return mask; }
    }

    /// <summary>A user.</summary>
    internal class ibr30eb
    {
        private string id = "", sid = "", name = "", loginName = "", email = "", notes = "";
        private bool siteAdmin, domainGroup;

        public void a(string value) { id = value; }
        public void f(string value) { sid = value; }
        public void e(string value) { name = value; }
        public void d(string value) { loginName = value; }
        public void c(string value) { email = value; }
        public void b(string value) { notes = value; }
        public void b(bool value) { siteAdmin = value; }
        public void a(bool value) { domainGroup = value; }
        public string d() { return id; }
        public string f() { return sid; }
        public string h() { return name; }
        public string g() { return loginName; }
        public string i() { return email; }
        public string c() { return notes; }
        public bool e() { return siteAdmin; }
        public bool a() { return domainGroup; }
    }

    /// <summary>A version of a document.</summary>
    internal class ibr30dx
    {
        private string version = "", url = "", createdBy = "", comments = "", created = "";
        private long size;

        public void d(string value) { version = value; }
        public void e(string value) { url = value; }
        public void b(string value) { createdBy = value; }
        public void c(string value) { comments = value; }
        public void a(string value) { created = value; }
        public void a(int value) { size = value; }
        public string d() { return version; }
        public string e() { return url; }
        public string b() { return createdBy; }
        public string g() { return comments; }
        public string a() { return created; }
        public long f() { return size; }
    }
}
