// Stand-in for the vendor's engine under nsoftware.core: the SOAP/HTTP client base that the
// internal classes derive from, and the owner components they report to. It keeps what it is
// given and sends nothing: every request gets an empty reply.
using System;
using System.Collections.Generic;
using System.IO;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
    internal class ibr30ak
    {
        protected long position;

        public void a(long value) { position = value; }
    }

    internal class ibr30ch : ibr30ak
    {
        /// <summary>The stream to upload from, and the one to download to.</summary>
        public Stream e;
        public Stream i;
    }

    /// <summary>A setting to read (no value) or to write.</summary>
    internal class ibr30gh
    {
        private readonly string name;
        private readonly string value;

        public ibr30gh(string name, string value) { this.name = name; this.value = value; }
        public bool a(string setting) { return string.Equals(name, setting, StringComparison.OrdinalIgnoreCase); }
        public bool c() { return value == null; }
        public string g() { return value; }
        public string f() { return name; }
    }

    internal static class ibr30hn
    {
        public static string gs = "";
    }

    internal class ibr30ew : ibr30ch
    {
        private readonly Dictionary<string, string> settings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly List<KeyValuePair<string, string>> parameters = new List<KeyValuePair<string, string>>();
        private string user = "", password = "", url = "", method = "", methodNamespace = "", soapAction = "", contentType = "", uploadFile = "", downloadFile = "", otherHeaders = "";
        private byte[] postData = new byte[0];
        private int mode, timeout;

        public ibr30ew(object owner, object context) { }

        public void e() { parameters.Clear(); postData = new byte[0]; }
        public void a2() { e(); }
        public void k(string value) { user = value; }
        public void l(string value) { password = value; }
        public void j(string value) { url = value; }
        public void l(int value) { timeout = value; }
        public void j(int value) { mode = value; }
        public void m(int value) { mode = value; }
        public void m(string value) { url = value; }
        public void aa(string value) { method = value; }
        public void ab(string value) { methodNamespace = value; }
        public void x(string value) { soapAction = value; }
        public void ai(string value) { otherHeaders = value; }
        public void am(string value) { contentType = value; }
        public void ao(string value) { uploadFile = value; }
        public void h(string value) { downloadFile = value; }
        public void a(byte[] value) { postData = value; }
        public void g(string name, string value) { parameters.Add(new KeyValuePair<string, string>(name, value)); }
        protected internal virtual void g(ibr30j value) { }

        /// <summary>Sending: no server stands behind this engine.</summary>
        public void aw() { }
        public void n(int value) { mode = value; }

        public string au() { return ""; }
        public string af() { return ""; }
        public string bb() { return ""; }
        public byte[] bk() { return new byte[0]; }
        public string ai() { return ""; }
        public string am() { return ""; }
        public string a0() { return ""; }
        public string @as() { return ""; }
        public bool z(string path) { return false; }
        public void y(string path) { }
        public int ak() { return 0; }
        public string ae() { return ""; }
        public string az() { return ""; }
        public string ac(string name) { return ""; }

        /// <summary>"Name=value" writes a setting; "Name" reads one.</summary>
        public string ax(string setting)
        {
            int equals = setting.IndexOf('=');
            return equals < 0 ? c6(new ibr30gh(setting, null)) : c6(new ibr30gh(setting.Substring(0, equals), setting.Substring(equals + 1)));
        }

        protected internal virtual string c6(ibr30gh setting)
        {
            string value;
            if (setting.c())
                return settings.TryGetValue(setting.f(), out value) ? value : "";
            settings[setting.f()] = setting.g();
            return ibr30hn.gs;
        }

        public int k(string first, string second) { return string.CompareOrdinal(first, second); }
        public int i(string first, string second) { return string.Compare(first, second, StringComparison.OrdinalIgnoreCase); }
        public int aw(string text) { return text == null ? 0 : text.Length; }
        public int av(string text) { int number; return int.TryParse(text, out number) ? number : 0; }

        public void c8() { }
        public virtual void c5(string name) { }
        public virtual void c7(int code, string description) { }
        public virtual void c8(int code, string description) { }
        public virtual void c9(int status) { }
        public virtual void da(int code, string description) { }
        public virtual void db(int status) { }
        public virtual void dc(int kind, long bytesTransferred, int percentDone, byte[] data) { }
        public virtual void dd(string message) { }
        public virtual void de(byte[] certificate, string subject, string issuer, string status, bool[] accept) { }
    }
}
