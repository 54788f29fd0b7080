// Stand-in for the vendor's engine under nsoftware.core: the string buffer, list, tokenizer,
// encoding, file and exception types that its internal classes call, doing their plain work over
// the base class library.
using System;
using System.Collections;
using System.IO;
using System.Text;

namespace nsoftware.core
{
    /// <summary>A text buffer.</summary>
    internal class ibr30dr
    {
        private readonly StringBuilder text = new StringBuilder();

        public string a() { return text.ToString(); }
        public void j(string value) { text.Clear().Append(value); }
        public void l(string value) { j(value); }
        public void a(ibr30dr other) { j(other.a()); }
        public void b(byte[] data) { j(ibr30b3.b(data)); }
        public void a(long number) { j(number.ToString()); }
        public void b() { text.Clear(); }
        public void k(string value) { text.Append(value); }
        public void b(char value) { text.Append(value); }
        public void d(int number) { text.Append(number); }
        /// <summary>Appends the value URL-encoded.</summary>
        public void f(string value) { text.Append(Uri.EscapeDataString(value ?? "")); }
        public int e() { return text.Length; }
        public char b(int index) { return text[index]; }
        public int e(string value) { return a().IndexOf(value, StringComparison.Ordinal); }
        public int h(string value) { return e(value); }
        public int a(char value) { return a().LastIndexOf(value); }
        public int a(char value, int start) { return a().IndexOf(value, start); }
        public bool c(string value) { return a().StartsWith(value, StringComparison.Ordinal); }
        public bool d(string value) { return a() == value; }
        public bool i(string value) { return a().EndsWith(value, StringComparison.Ordinal); }
        /// <summary>Keeps the text from start on.</summary>
        public void a(int start) { j(a().Substring(start)); }
        public void c(int start) { a(start); }
        /// <summary>Keeps the text from start up to end; an end below 0 means to the end.</summary>
        public void a(int start, int end) { j(end < 0 ? a().Substring(start) : a().Substring(start, end - start)); }
        public byte[] c() { return ibr30b3.e(a()); }
    }

    /// <summary>A file name.</summary>
    internal class ibr30e8
    {
        private string name = "";

        public string a() { return name; }
        public void a(string value) { name = value ?? ""; }
        public int b() { return name.Length; }
    }

    /// <summary>Text to bytes and back, UTF-8.</summary>
    internal static class ibr30b3
    {
        public static byte[] e(string text) { return Encoding.UTF8.GetBytes(text); }
        public static string b(byte[] data) { return Encoding.UTF8.GetString(data); }
    }

    /// <summary>Splits a text at a delimiter and hands out the pieces in turn.</summary>
    internal class ibr30q
    {
        private string[] pieces = new string[0];
        private int next;

        public void a(string text, string delimiter)
        {
            pieces = text.Split(new[] { delimiter }, StringSplitOptions.None);
            next = 0;
        }

        public bool d() { return next < pieces.Length; }
        public string c() { return pieces[next++]; }
    }

    /// <summary>An error with the engine's code.</summary>
    internal class ibr30b6 : Exception
    {
        private readonly int code;

        public ibr30b6(int code, string message) : base(message) { this.code = code; }
        public int a() { return code; }
        public string b() { return Message; }
    }
}

namespace nsoftware.core.j2cs
{
    /// <summary>A list.</summary>
    internal class ibr30b : ArrayList
    {
        public int a() { return Count; }
        public object d(int index) { return this[index]; }
        public object c() { return this[Count - 1]; }
        /// <summary>Cuts the list down to count items.</summary>
        public void a(int count) { if (Count > count) RemoveRange(count, Count - count); }
    }

    /// <summary>A file by name.</summary>
    internal class ibr30g
    {
        public readonly FileInfo File;

        public ibr30g(string name) { File = new FileInfo(name); }
        public long e() { return File.Length; }
    }

    /// <summary>A stream that reads a file.</summary>
    internal class ibr30c : IDisposable
    {
        private readonly Stream stream;

        public ibr30c(ibr30g file) { stream = file.File.OpenRead(); }

        public int bp(byte[] data, int offset, int count)
        {
            int read = 0, got;
            while (read < count && (got = stream.Read(data, offset + read, count - read)) > 0)
                read += got;
            return read;
        }

        public void Dispose() { stream.Dispose(); }
    }

    /// <summary>A value handed to the engine.</summary>
    internal class ibr30j
    {
    }
}
