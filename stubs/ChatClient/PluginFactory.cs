// Stand-in for the chat client: the plug-in factory that CreateObject("WOClient.clsPluginFactory")
// makes; it hands out the one client object of this process.
using System.Runtime.InteropServices;
using WOClient;

namespace ChatClient
{
    [ProgId("WOClient.clsPluginFactory")]
    public class PluginFactory : clsPluginFactory
    {
        public clsWOPlugin GetWOPlugin()
        {
            return Client.Instance;
        }

        public string GetWOPluginVersion()
        {
            return typeof(PluginFactory).Assembly.GetName().Version.ToString();
        }
    }
}
