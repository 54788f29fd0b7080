/*
 * Tests the plugin's events as raised through client.Raise: a by-reference argument passes from
 * handler to handler and back to the raiser, a removed handler gets no calls while other events
 * keep theirs, and a handler added twice runs twice until it is removed twice.
 */
using System.Collections.Generic;
using ChatClient;
using WOClient;
using Xunit;

namespace WOClient.Tests
{
    /// <summary>
    /// Subscriptions made through clsWOPlugin, bound by the event provider to the client's
    /// connection point as COM interop binds them.
    /// </summary>
    public class EventProviderTests
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test starts with a fresh client and
        /// an empty calls list.
        /// </summary>
        private readonly Client client = new Client();
        private readonly clsWOPlugin plugin;
        private readonly List<string> calls = new List<string>();

        public EventProviderTests()
        {
            plugin = client;
            // Keeps one subscription for good, so the last removal never releases the connection point.
            plugin.Connected += () => calls.Add("connected");
        }

        private void Show(ref string name)
        {
            calls.Add("show " + name);
        }

        private void RaiseShow(string name)
        {
            // The lambda captures name so that it can be passed by ref to the sink, which the
            // ShowConfiguration handler signature needs.
            client.Raise(sink => sink.ShowConfiguration(ref name));
        }

        [Fact]
        public void AHandlerGetsTheValuesByReference()
        {
            plugin.ContactFromWhosOn += (ref tpVisitorContact contact) => contact.CRMID = contact.Email + "-1";
            plugin.ContactFromWhosOn += (ref tpVisitorContact contact) => calls.Add(contact.CRMID);
            var sent = new tpVisitorContact { Email = "ann@example.com" };
            client.Raise(sink => sink.ContactFromWhosOn(ref sent));
            Assert.Equal(new[] { "ann@example.com-1" }, calls);
            Assert.Equal("ann@example.com-1", sent.CRMID);
        }

        [Fact]
        public void ARemovedHandlerGetsNothingAndOthersStay()
        {
            plugin.ShowConfiguration += Show;
            plugin.Disconnected += () => calls.Add("disconnected");
            plugin.ShowConfiguration -= Show;
            RaiseShow("A");
            client.Raise(sink => sink.Disconnected());
            client.Raise(sink => sink.Connected());
            Assert.Equal(new[] { "disconnected", "connected" }, calls);
        }

        [Fact]
        public void AHandlerAddedTwiceNeedsTwoRemoves()
        {
            plugin.ShowConfiguration += Show;
            plugin.ShowConfiguration += Show;
            RaiseShow("A");
            plugin.ShowConfiguration -= Show;
            RaiseShow("B");
            plugin.ShowConfiguration -= Show;
            RaiseShow("C");
            // Two adds give two calls for A, one remove leaves one call for B, and the second
            // remove leaves none for C.
            Assert.Equal(new[] { "show A", "show A", "show B" }, calls);
        }
    }
}
