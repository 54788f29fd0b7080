// Stand-in for the chat client: the client object that plug-ins get from the factory. Its events
// are bound through the provider that __clsWOPlugin_Event names, as COM interop binds them, and
// reach the sinks advised on its one connection point.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
using WOClient;

namespace ChatClient
{
    public sealed class Client : clsWOPlugin, IConnectionPointContainer, IConnectionPoint
    {
        public static readonly Client Instance = new Client();

        private readonly __clsWOPlugin_Event events;
        private readonly SortedDictionary<int, __clsWOPlugin> sinks = new SortedDictionary<int, __clsWOPlugin>();
        private int lastCookie;

        /// <summary>Set on every Advise, so the host can tell when a plug-in has subscribed.</summary>
        public readonly AutoResetEvent Advised = new AutoResetEvent(false);

        public Client()
        {
            var binding = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(__clsWOPlugin_Event), typeof(ComEventInterfaceAttribute));
            events = (__clsWOPlugin_Event)Activator.CreateInstance(binding.EventProvider, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
        }

        /// <summary>
        /// Calls one method on every advised sink, in the order they were advised. A handler's
        /// exception is printed and the other sinks still get the event.
        /// </summary>
        public void Raise(Action<__clsWOPlugin> call)
        {
            __clsWOPlugin[] current;
            lock (sinks)
            {
                current = sinks.Values.ToArray();
            }
            foreach (var sink in current)
            {
                try
                {
                    call(sink);
                }
                catch (Exception ex)
                {
                    Console.WriteLine("Handler error: " + ex.GetBaseException().GetType().Name + ": " + ex.GetBaseException().Message);
                }
            }
        }

        public void PluginConfigurationChange(ref string PluginName, ref string Setting)
        {
            string name = PluginName, setting = Setting;
            Raise(sink => sink.PluginConfigurationChange(ref name, ref setting));
        }

        public void ContactFromPlugin(ref tpVisitorContact VisitorContact)
        {
            var contact = VisitorContact;
            Raise(sink => sink.ContactFromPlugin(ref contact));
        }

        public void PluginSearchResult(ref string SearchedText, ref string ContactType, ref tpVisitorContact[] Contacts)
        {
            string text = SearchedText, type = ContactType;
            var contacts = Contacts;
            Raise(sink => sink.PluginSearchResult(ref text, ref type, ref contacts));
        }

        public void NotifyPluginLoggedIn(ref string PluginName)
        {
            string name = PluginName;
            Raise(sink => sink.PluginLoggedIn(ref name));
        }

        public void NotifyPluginError(ref string PluginName, ref PluginError ErrCode, ref string ErrText)
        {
            string name = PluginName, text = ErrText;
            var code = ErrCode;
            Raise(sink => sink.PluginError(ref name, ref code, ref text));
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(__clsWOPlugin).GUID)
                throw new COMException("No connection point for " + riid, unchecked((int)0x80040200));
            ppCP = this;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException();
        }

        public void GetConnectionInterface(out Guid pIID)
        {
            pIID = typeof(__clsWOPlugin).GUID;
        }

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
        {
            ppCPC = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            lock (sinks)
            {
                pdwCookie = ++lastCookie;
                // A sink that lacks the __clsWOPlugin interface makes this cast throw
                // InvalidCastException here, whereas a COM connection point answers such a sink
                // with CONNECT_E_CANNOTCONNECT.
                sinks.Add(pdwCookie, (__clsWOPlugin)pUnkSink);
            }
            Advised.Set();
        }

        public void Unadvise(int dwCookie)
        {
            lock (sinks)
            {
                // A cookie that was never handed out is passed over without error here, whereas a
                // COM connection point answers it with CONNECT_E_NOCONNECTION.
                sinks.Remove(dwCookie);
            }
        }

        public void EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotSupportedException();
        }

        event __clsWOPlugin_ConnectedEventHandler __clsWOPlugin_Event.Connected
        {
            add { events.Connected += value; }
            remove { events.Connected -= value; }
        }
        event __clsWOPlugin_DisconnectedEventHandler __clsWOPlugin_Event.Disconnected
        {
            add { events.Disconnected += value; }
            remove { events.Disconnected -= value; }
        }
        event __clsWOPlugin_ChatRequestEventHandler __clsWOPlugin_Event.ChatRequest
        {
            add { events.ChatRequest += value; }
            remove { events.ChatRequest -= value; }
        }
        event __clsWOPlugin_ContactFromWhosOnEventHandler __clsWOPlugin_Event.ContactFromWhosOn
        {
            add { events.ContactFromWhosOn += value; }
            remove { events.ContactFromWhosOn -= value; }
        }
        event __clsWOPlugin_UpdateContactClickedEventHandler __clsWOPlugin_Event.UpdateContactClicked
        {
            add { events.UpdateContactClicked += value; }
            remove { events.UpdateContactClicked -= value; }
        }
        event __clsWOPlugin_SearchContactClickedEventHandler __clsWOPlugin_Event.SearchContactClicked
        {
            add { events.SearchContactClicked += value; }
            remove { events.SearchContactClicked -= value; }
        }
        event __clsWOPlugin_UpdatePluginSettingsEventHandler __clsWOPlugin_Event.UpdatePluginSettings
        {
            add { events.UpdatePluginSettings += value; }
            remove { events.UpdatePluginSettings -= value; }
        }
        event __clsWOPlugin_ChatChangeEventHandler __clsWOPlugin_Event.ChatChange
        {
            add { events.ChatChange += value; }
            remove { events.ChatChange -= value; }
        }
        event __clsWOPlugin_CallbackChangeEventHandler __clsWOPlugin_Event.CallbackChange
        {
            add { events.CallbackChange += value; }
            remove { events.CallbackChange -= value; }
        }
        event __clsWOPlugin_RequestOpenRecordEventHandler __clsWOPlugin_Event.RequestOpenRecord
        {
            add { events.RequestOpenRecord += value; }
            remove { events.RequestOpenRecord -= value; }
        }
        event __clsWOPlugin_SetConfigurationEventHandler __clsWOPlugin_Event.SetConfiguration
        {
            add { events.SetConfiguration += value; }
            remove { events.SetConfiguration -= value; }
        }
        event __clsWOPlugin_ShowConfigurationEventHandler __clsWOPlugin_Event.ShowConfiguration
        {
            add { events.ShowConfiguration += value; }
            remove { events.ShowConfiguration -= value; }
        }
        event __clsWOPlugin_ContactFromPluginEventHandler __clsWOPlugin_Event.ContactFromPlugin
        {
            add { events.ContactFromPlugin += value; }
            remove { events.ContactFromPlugin -= value; }
        }
        event __clsWOPlugin_PluginReadyEventHandler __clsWOPlugin_Event.PluginReady
        {
            add { events.PluginReady += value; }
            remove { events.PluginReady -= value; }
        }
        event __clsWOPlugin_PluginLoggedInEventHandler __clsWOPlugin_Event.PluginLoggedIn
        {
            add { events.PluginLoggedIn += value; }
            remove { events.PluginLoggedIn -= value; }
        }
        event __clsWOPlugin_PluginSearchResultEventHandler __clsWOPlugin_Event.PluginSearchResult
        {
            add { events.PluginSearchResult += value; }
            remove { events.PluginSearchResult -= value; }
        }
        event __clsWOPlugin_PluginErrorEventHandler __clsWOPlugin_Event.PluginError
        {
            add { events.PluginError += value; }
            remove { events.PluginError -= value; }
        }
        event __clsWOPlugin_PluginCallbackChangeEventHandler __clsWOPlugin_Event.PluginCallbackChange
        {
            add { events.PluginCallbackChange += value; }
            remove { events.PluginCallbackChange -= value; }
        }
        event __clsWOPlugin_PluginConfigurationChangeEventHandler __clsWOPlugin_Event.PluginConfigurationChange
        {
            add { events.PluginConfigurationChange += value; }
            remove { events.PluginConfigurationChange -= value; }
        }
    }
}
