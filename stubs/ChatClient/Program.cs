// Stand-in for the chat client: loads a plug-in program in-process, runs it, raises the client's
// events from the commands typed on standard input and prints every call the plug-in makes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using WOClient;

namespace ChatClient
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.WriteLine("usage: ChatClient.exe <plug-in program>");
                return 2;
            }
            var client = Client.Instance;
            Subscribe(client);
            var plugin = StartPlugin(client, args[0]);
            var reader = new Thread(() =>
            {
                string line;
                while ((line = Console.ReadLine()) != null)
                    Run(client, line);
            });
            reader.IsBackground = true;
            reader.Start();
            plugin.Join();
            Environment.Exit(0);
            return 0;
        }

        /// <summary>
        /// The host's own subscriptions to the calls that plug-ins make, one printed line each.
        /// </summary>
        public static void Subscribe(__clsWOPlugin_Event client)
        {
            client.PluginConfigurationChange += (ref string name, ref string setting) => Console.WriteLine("PluginConfigurationChange " + Quote(name) + " " + Quote(setting));
            client.ContactFromPlugin += (ref tpVisitorContact contact) => Console.WriteLine("ContactFromPlugin " + Fields(contact));
            client.PluginLoggedIn += (ref string name) => Console.WriteLine("PluginLoggedIn " + Quote(name));
            client.PluginError += (ref string name, ref PluginError code, ref string text) => Console.WriteLine("PluginError " + Quote(name) + " " + code + " " + Quote(text));
            client.PluginSearchResult += (ref string text, ref string type, ref tpVisitorContact[] contacts) =>
            {
                var lines = new StringBuilder("PluginSearchResult " + Quote(text) + " " + Quote(type) + " " + contacts.Length);
                foreach (var contact in contacts)
                    lines.Append(Environment.NewLine + "  " + Fields(contact));
                Console.WriteLine(lines);
            };
        }

        /// <summary>
        /// Runs the plug-in program's entry point on an STA thread, and returns once the plug-in
        /// has subscribed to the client's events (or a minute has passed). An assembly that the
        /// plug-in asks for is found in its folder, whatever version it names.
        /// </summary>
        public static Thread StartPlugin(Client client, string path)
        {
            string folder = Path.GetDirectoryName(Path.GetFullPath(path));
            AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
            {
                string file = Path.Combine(folder, new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            };
            var entry = Assembly.LoadFrom(path).EntryPoint;
            client.Advised.Reset();
            var plugin = new Thread(() => entry.Invoke(null, entry.GetParameters().Length == 0 ? null : new object[] { new string[0] }));
            plugin.SetApartmentState(ApartmentState.STA);
            plugin.Start();
            if (client.Advised.WaitOne(60000))
            {
                while (client.Advised.WaitOne(200))
                {
                }
            }
            return plugin;
        }

        /// <summary>
        /// One command: the event's name, then its values. String values go in order; contact
        /// and chat fields go as Name=Value. Double quotes keep spaces in a value.
        /// </summary>
        public static void Run(Client client, string line)
        {
            var words = Split(line);
            if (words.Count == 0)
                return;
            var values = words.Skip(1).ToArray();
            string first = Value(values, 0), second = Value(values, 1);
            var contact = Fill<tpVisitorContact>(values);
            switch (words[0])
            {
                case "UpdatePluginSettings":
                    string third = Value(values, 2), fourth = Value(values, 3), fifth = Value(values, 4);
                    client.Raise(sink => sink.UpdatePluginSettings(ref first, ref second, ref third, ref fourth, ref fifth));
                    break;
                case "ContactFromWhosOn":
                    client.Raise(sink => sink.ContactFromWhosOn(ref contact));
                    break;
                case "UpdateContactClicked":
                    client.Raise(sink => sink.UpdateContactClicked(ref contact));
                    break;
                case "SearchContactClicked":
                    client.Raise(sink => sink.SearchContactClicked(ref first, ref second));
                    break;
                case "ChatChange":
                    var chat = Fill<tpChatSession>(values);
                    client.Raise(sink => sink.ChatChange(ref contact, ref chat));
                    break;
                case "CallbackChange":
                    var callback = new tpCallback();
                    client.Raise(sink => sink.CallbackChange(ref contact, ref callback));
                    break;
                case "RequestOpenRecord":
                    client.Raise(sink => sink.RequestOpenRecord(ref contact));
                    break;
                case "ShowConfiguration":
                    client.Raise(sink => sink.ShowConfiguration(ref first));
                    break;
                case "Disconnected":
                    client.Raise(sink => sink.Disconnected());
                    break;
                default:
                    Console.WriteLine("Unknown command: " + words[0]);
                    break;
            }
        }

        private static string Value(string[] values, int index)
        {
            return index < values.Length ? values[index] : "";
        }

        /// <summary>
        /// A user type with every string field "" but those that Name=Value words set; names are
        /// matched ignoring case, and names the type lacks are passed over.
        /// </summary>
        private static T Fill<T>(string[] values) where T : struct
        {
            object filled = new T();
            foreach (var field in typeof(T).GetFields())
                field.SetValue(filled, "");
            foreach (var value in values)
            {
                int equals = value.IndexOf('=');
                var field = equals > 0 ? typeof(T).GetField(value.Substring(0, equals), BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase) : null;
                if (field != null)
                    field.SetValue(filled, value.Substring(equals + 1));
            }
            return (T)filled;
        }

        private static string Fields(object user)
        {
            return string.Join(" ", user.GetType().GetFields()
                .Where(field => !string.IsNullOrEmpty((string)field.GetValue(user)))
                .Select(field => field.Name + "=" + Quote((string)field.GetValue(user))));
        }

        private static string Quote(string value)
        {
            return value == null || value.Length == 0 || value.Contains(" ") ? "\"" + value + "\"" : value;
        }

        private static List<string> Split(string line)
        {
            var words = new List<string>();
            var word = new StringBuilder();
            bool quoted = false, started = false;
            foreach (char c in line)
            {
                if (c == '"')
                {
                    quoted = !quoted;
                    started = true;
                }
                else if (char.IsWhiteSpace(c) && !quoted)
                {
                    if (started)
                        words.Add(word.ToString());
                    word.Clear();
                    started = false;
                }
                else
                {
                    word.Append(c);
                    started = true;
                }
            }
            if (started)
                words.Add(word.ToString());
            return words;
        }
    }
}
