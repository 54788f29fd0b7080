#pragma warning disable 1591, 0465

using System;
using System.Runtime.InteropServices;

namespace WOClient
{
    /// <summary>
    /// The events of __clsWOPlugin_Event, each passed to the add_/remove_ method of the same name.
    /// </summary>
    internal sealed partial class __clsWOPlugin_EventProvider
    {
        /// <summary>
        /// Implemented explicitly, so the event is reachable only through a __clsWOPlugin_Event
        /// reference, such as the events field in Client. The caller's delegate is handed on
        /// unchanged to add_Connected or remove_Connected, and every event below follows this
        /// pattern with its own pair.
        /// </summary>
        event __clsWOPlugin_ConnectedEventHandler __clsWOPlugin_Event.Connected
        {
            add { add_Connected(value); }
            remove { remove_Connected(value); }
        }

        event __clsWOPlugin_DisconnectedEventHandler __clsWOPlugin_Event.Disconnected
        {
            add { add_Disconnected(value); }
            remove { remove_Disconnected(value); }
        }

        event __clsWOPlugin_ChatRequestEventHandler __clsWOPlugin_Event.ChatRequest
        {
            add { add_ChatRequest(value); }
            remove { remove_ChatRequest(value); }
        }

        event __clsWOPlugin_ContactFromWhosOnEventHandler __clsWOPlugin_Event.ContactFromWhosOn
        {
            add { add_ContactFromWhosOn(value); }
            remove { remove_ContactFromWhosOn(value); }
        }

        event __clsWOPlugin_UpdateContactClickedEventHandler __clsWOPlugin_Event.UpdateContactClicked
        {
            add { add_UpdateContactClicked(value); }
            remove { remove_UpdateContactClicked(value); }
        }

        event __clsWOPlugin_SearchContactClickedEventHandler __clsWOPlugin_Event.SearchContactClicked
        {
            add { add_SearchContactClicked(value); }
            remove { remove_SearchContactClicked(value); }
        }

        event __clsWOPlugin_UpdatePluginSettingsEventHandler __clsWOPlugin_Event.UpdatePluginSettings
        {
            add { add_UpdatePluginSettings(value); }
            remove { remove_UpdatePluginSettings(value); }
        }

        event __clsWOPlugin_ChatChangeEventHandler __clsWOPlugin_Event.ChatChange
        {
            add { add_ChatChange(value); }
            remove { remove_ChatChange(value); }
        }

        event __clsWOPlugin_CallbackChangeEventHandler __clsWOPlugin_Event.CallbackChange
        {
            add { add_CallbackChange(value); }
            remove { remove_CallbackChange(value); }
        }

        event __clsWOPlugin_RequestOpenRecordEventHandler __clsWOPlugin_Event.RequestOpenRecord
        {
            add { add_RequestOpenRecord(value); }
            remove { remove_RequestOpenRecord(value); }
        }

        event __clsWOPlugin_SetConfigurationEventHandler __clsWOPlugin_Event.SetConfiguration
        {
            add { add_SetConfiguration(value); }
            remove { remove_SetConfiguration(value); }
        }

        event __clsWOPlugin_ShowConfigurationEventHandler __clsWOPlugin_Event.ShowConfiguration
        {
            add { add_ShowConfiguration(value); }
            remove { remove_ShowConfiguration(value); }
        }

        event __clsWOPlugin_ContactFromPluginEventHandler __clsWOPlugin_Event.ContactFromPlugin
        {
            add { add_ContactFromPlugin(value); }
            remove { remove_ContactFromPlugin(value); }
        }

        event __clsWOPlugin_PluginReadyEventHandler __clsWOPlugin_Event.PluginReady
        {
            add { add_PluginReady(value); }
            remove { remove_PluginReady(value); }
        }

        event __clsWOPlugin_PluginLoggedInEventHandler __clsWOPlugin_Event.PluginLoggedIn
        {
            add { add_PluginLoggedIn(value); }
            remove { remove_PluginLoggedIn(value); }
        }

        event __clsWOPlugin_PluginSearchResultEventHandler __clsWOPlugin_Event.PluginSearchResult
        {
            add { add_PluginSearchResult(value); }
            remove { remove_PluginSearchResult(value); }
        }

        event __clsWOPlugin_PluginErrorEventHandler __clsWOPlugin_Event.PluginError
        {
            add { add_PluginError(value); }
            remove { remove_PluginError(value); }
        }

        event __clsWOPlugin_PluginCallbackChangeEventHandler __clsWOPlugin_Event.PluginCallbackChange
        {
            add { add_PluginCallbackChange(value); }
            remove { remove_PluginCallbackChange(value); }
        }

        event __clsWOPlugin_PluginConfigurationChangeEventHandler __clsWOPlugin_Event.PluginConfigurationChange
        {
            add { add_PluginConfigurationChange(value); }
            remove { remove_PluginConfigurationChange(value); }
        }

        /// <summary>
        /// Ends every subscription still advised and releases the connection point.
        /// </summary>
        public void Finalize()
        {
            // A second caller waits on this lock. Once the first caller has cleared the fields,
            // the second finds m_ConnectionPoint null and returns, so repeated calls do nothing.
            lock(this)
            {
                // As an ordinary method named Finalize rather than a destructor, this does not run
                // on its own when the object is collected. It runs only when some code calls it.
                if (m_ConnectionPoint == null)
                    return;
                try
                {
                    // Each helper's m_dwCookie is handed back to Unadvise. The catch sits outside
                    // the loop, so if one Unadvise throws, the later helpers are not unadvised and
                    // the release below is skipped.
                    foreach (__clsWOPlugin_SinkHelper eventSinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                    // The release comes after the loop because every Unadvise call goes through
                    // this reference. If the connection point is a plain managed object rather
                    // than a COM object, such as Client, ReleaseComObject throws
                    // ArgumentException, and the empty catch absorbs it.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                catch (Exception)
                {
                }
                // These fields are cleared outside the try, so even after a failure the provider
                // counts as finalized and lets go of its helper list.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}

#pragma warning restore 1591, 0465
