/*
 * Routes calls made through the __clsWOPlugin interface to delegates held in public fields. Each
 * interface method reads its matching delegate field and, when one is set, invokes it with the
 * same arguments passed by reference, so any value the handler writes back reaches the original
 * caller. When the field is null the call does nothing and every argument comes back unchanged.
 * Because the constructor is internal, only code in this assembly can create the helper, and it
 * starts with every field null and the cookie at zero, so events are dropped until handlers are
 * assigned.
 */
namespace WOClient
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// ClassInterface None stops COM interop from generating a class interface, so COM clients see
    /// the object only through the interfaces it implements, here __clsWOPlugin. FHidden marks the
    /// type as hidden in the type library. Being sealed, its forwarding behaviour cannot be changed
    /// by a subclass.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __clsWOPlugin_SinkHelper : __clsWOPlugin
    {
        /// <summary>
        /// One delegate field per interface method, each public and writable from outside.
        /// Replacing a field changes which handler later calls reach, and setting it to null
        /// silences that event. The fields hold delegate instances, so a combined delegate would
        /// run each of its targets in turn.
        /// </summary>
        public __clsWOPlugin_ConnectedEventHandler m_ConnectedDelegate;
        public __clsWOPlugin_DisconnectedEventHandler m_DisconnectedDelegate;
        public __clsWOPlugin_ChatRequestEventHandler m_ChatRequestDelegate;
        public __clsWOPlugin_ContactFromWhosOnEventHandler m_ContactFromWhosOnDelegate;
        public __clsWOPlugin_UpdateContactClickedEventHandler m_UpdateContactClickedDelegate;
        public __clsWOPlugin_SearchContactClickedEventHandler m_SearchContactClickedDelegate;
        public __clsWOPlugin_UpdatePluginSettingsEventHandler m_UpdatePluginSettingsDelegate;
        public __clsWOPlugin_ChatChangeEventHandler m_ChatChangeDelegate;
        public __clsWOPlugin_CallbackChangeEventHandler m_CallbackChangeDelegate;
        public __clsWOPlugin_RequestOpenRecordEventHandler m_RequestOpenRecordDelegate;
        public __clsWOPlugin_SetConfigurationEventHandler m_SetConfigurationDelegate;
        public __clsWOPlugin_ShowConfigurationEventHandler m_ShowConfigurationDelegate;
        public __clsWOPlugin_ContactFromPluginEventHandler m_ContactFromPluginDelegate;
        public __clsWOPlugin_PluginReadyEventHandler m_PluginReadyDelegate;
        public __clsWOPlugin_PluginLoggedInEventHandler m_PluginLoggedInDelegate;
        public __clsWOPlugin_PluginSearchResultEventHandler m_PluginSearchResultDelegate;
        public __clsWOPlugin_PluginErrorEventHandler m_PluginErrorDelegate;
        public __clsWOPlugin_PluginCallbackChangeEventHandler m_PluginCallbackChangeDelegate;
        public __clsWOPlugin_PluginConfigurationChangeEventHandler m_PluginConfigurationChangeDelegate;
        /// <summary>
        /// Starts at zero and is not read or changed anywhere in this class. Being public, any
        /// value it carries is set and used by other code.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Parameterless event: the handler, if any, runs synchronously on the calling thread, and
        /// any exception it throws propagates back to the caller.
        /// </summary>
        public void Connected()
        {
            if (this.m_ConnectedDelegate != null)
            {
                this.m_ConnectedDelegate();
                return;
            }
        }

        public void Disconnected()
        {
            if (this.m_DisconnectedDelegate != null)
            {
                this.m_DisconnectedDelegate();
                return;
            }
        }

        /// <summary>
        /// Both strings are passed by reference, so a handler that reassigns chatId or chatData
        /// changes what the caller sees after the call. With no handler, both are left as they
        /// were.
        /// </summary>
        public void ChatRequest(ref string chatId, ref string chatData)
        {
            if (this.m_ChatRequestDelegate != null)
            {
                this.m_ChatRequestDelegate(ref chatId, ref chatData);
                return;
            }
        }

        /// <summary>
        /// The contact is passed by reference, so a handler may replace the whole tpVisitorContact
        /// it received and the caller observes the replacement.
        /// </summary>
        public void ContactFromWhosOn(ref tpVisitorContact contact)
        {
            if (this.m_ContactFromWhosOnDelegate != null)
            {
                this.m_ContactFromWhosOnDelegate(ref contact);
                return;
            }
        }

        public void UpdateContactClicked(ref tpVisitorContact contact)
        {
            if (this.m_UpdateContactClickedDelegate != null)
            {
                this.m_UpdateContactClickedDelegate(ref contact);
                return;
            }
        }

        public void SearchContactClicked(ref string searchField, ref string searchValue)
        {
            if (this.m_SearchContactClickedDelegate != null)
            {
                this.m_SearchContactClickedDelegate(ref searchField, ref searchValue);
                return;
            }
        }

        /// <summary>
        /// The five values are forwarded in order, value1 through value5, with no checking of count
        /// or content. A handler that reassigns any of them updates that slot for the caller.
        /// </summary>
        public void UpdatePluginSettings(
            ref string value1,
            ref string value2,
            ref string value3,
            ref string value4,
            ref string value5
        )
        {
            if (this.m_UpdatePluginSettingsDelegate != null)
            {
                this.m_UpdatePluginSettingsDelegate(ref value1, ref value2, ref value3, ref value4, ref value5);
                return;
            }
        }

        /// <summary>
        /// Contact and chat session are forwarded together, in that order, so a handler sees both
        /// in one call and can replace either.
        /// </summary>
        public void ChatChange(
            ref tpVisitorContact contact,
            ref tpChatSession chatSession
        )
        {
            if (this.m_ChatChangeDelegate != null)
            {
                this.m_ChatChangeDelegate(ref contact, ref chatSession);
                return;
            }
        }

        public void CallbackChange(
            ref tpVisitorContact contact,
            ref tpCallback callback
        )
        {
            if (this.m_CallbackChangeDelegate != null)
            {
                this.m_CallbackChangeDelegate(ref contact, ref callback);
                return;
            }
        }

        public void RequestOpenRecord(ref tpVisitorContact contact)
        {
            if (this.m_RequestOpenRecordDelegate != null)
            {
                this.m_RequestOpenRecordDelegate(ref contact);
                return;
            }
        }

        /// <summary>
        /// Name and value are passed on as given. Nothing here checks for null or empty strings, so
        /// those cases are left to the handler.
        /// </summary>
        public void SetConfiguration(ref string name, ref string value)
        {
            if (this.m_SetConfigurationDelegate != null)
            {
                this.m_SetConfigurationDelegate(ref name, ref value);
                return;
            }
        }

        public void ShowConfiguration(ref string name)
        {
            if (this.m_ShowConfigurationDelegate != null)
            {
                this.m_ShowConfigurationDelegate(ref name);
                return;
            }
        }

        public void ContactFromPlugin(ref tpVisitorContact contact)
        {
            if (this.m_ContactFromPluginDelegate != null)
            {
                this.m_ContactFromPluginDelegate(ref contact);
                return;
            }
        }

        public void PluginReady(ref string pluginName)
        {
            if (this.m_PluginReadyDelegate != null)
            {
                this.m_PluginReadyDelegate(ref pluginName);
                return;
            }
        }

        public void PluginLoggedIn(ref string userName)
        {
            if (this.m_PluginLoggedInDelegate != null)
            {
                this.m_PluginLoggedInDelegate(ref userName);
                return;
            }
        }

        /// <summary>
        /// The contacts array is passed by reference. A handler may hand back a different array,
        /// including null or one of another length, and the caller receives it in place of the
        /// original.
        /// </summary>
        public void PluginSearchResult(
            ref string searchField,
            ref string searchValue,
            ref tpVisitorContact[] contacts
        )
        {
            if (this.m_PluginSearchResultDelegate != null)
            {
                this.m_PluginSearchResultDelegate(ref searchField, ref searchValue, ref contacts);
                return;
            }
        }

        /// <summary>
        /// The source, PluginError value and message reach the handler unchanged. A handler can
        /// rewrite any of the three before control returns.
        /// </summary>
        public void PluginError(
            ref string source,
            ref PluginError error,
            ref string message
        )
        {
            if (this.m_PluginErrorDelegate != null)
            {
                this.m_PluginErrorDelegate(ref source, ref error, ref message);
                return;
            }
        }

        public void PluginCallbackChange(ref tpCallback callback)
        {
            if (this.m_PluginCallbackChangeDelegate != null)
            {
                this.m_PluginCallbackChangeDelegate(ref callback);
                return;
            }
        }

        /// <summary>
        /// Same by-reference forwarding as SetConfiguration, through a separate delegate field, so
        /// each of the two can have its own handler.
        /// </summary>
        public void PluginConfigurationChange(ref string name, ref string value)
        {
            if (this.m_PluginConfigurationChangeDelegate != null)
            {
                this.m_PluginConfigurationChangeDelegate(ref name, ref value);
                return;
            }
        }

        /// <summary>
        /// Sets every delegate to null and the cookie to zero, the values these fields would hold
        /// anyway. A new helper therefore ignores every call until code in the assembly assigns the
        /// delegate fields.
        /// </summary>
        internal __clsWOPlugin_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ConnectedDelegate = null;
            this.m_DisconnectedDelegate = null;
            this.m_ChatRequestDelegate = null;
            this.m_ContactFromWhosOnDelegate = null;
            this.m_UpdateContactClickedDelegate = null;
            this.m_SearchContactClickedDelegate = null;
            this.m_UpdatePluginSettingsDelegate = null;
            this.m_ChatChangeDelegate = null;
            this.m_CallbackChangeDelegate = null;
            this.m_RequestOpenRecordDelegate = null;
            this.m_SetConfigurationDelegate = null;
            this.m_ShowConfigurationDelegate = null;
            this.m_ContactFromPluginDelegate = null;
            this.m_PluginReadyDelegate = null;
            this.m_PluginLoggedInDelegate = null;
            this.m_PluginSearchResultDelegate = null;
            this.m_PluginErrorDelegate = null;
            this.m_PluginCallbackChangeDelegate = null;
            this.m_PluginConfigurationChangeDelegate = null;
        }
    }
}
