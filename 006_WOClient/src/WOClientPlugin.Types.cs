/*
 * Declares the COM interop surface of the plug-in client: the contact, chat-session and callback
 * records that pass between the client and its plug-ins, delegate types for its events, the
 * outgoing sink interface, a .NET event view over that sink, and the interface of methods that
 * plug-ins call. clsWOPlugin joins the method interface _clsWOPlugin and the event interface
 * __clsWOPlugin_Event. The ComEventInterface attribute ties those events to the sink __clsWOPlugin
 * through __clsWOPlugin_EventProvider. Every argument is passed by reference, so a handler or
 * callee can write back into the caller's values.
 */
namespace WOClient
{
  using System;
  using System.Runtime.InteropServices;

  /// <summary>
  /// This goes by ref in the sink's contact events and as an array in search results, so its fields
  /// make up a sequential COM record. Adding or reordering fields changes what each side reads at
  /// each position.
  /// </summary>
  public struct tpVisitorContact
  {
    public string City;
    public string Company;
    public string Country;
    public string CRMID;
    public string CRMType;
    public string Domain;
    public string Email;
    public string Fax;
    public string FriendlyName;
    public string IP;
    public string Notes;
    public string OldCRMID;
    public string OldCRMType;
    public string ParentID;
    public string Phone;
    public string PostalCode;
    public string SiteKey;
    public string State;
    public string Street;
    public string UserName;
    public string WebAddress;
  }

  /// <summary>
  /// Travels together with a tpVisitorContact in ChatChange and holds the five strings of one chat.
  /// </summary>
  public struct tpChatSession
  {
    public string Domain;
    public string IP;
    public string OperatorName;
    public string Text;
    public string VisitorName;
  }

  /// <summary>
  /// This has no fields, so CallbackChange carries only the contact's data and PluginCallbackChange
  /// carries none at all.
  /// </summary>
  public struct tpCallback
  {
  }

    /// <summary>
    /// ComVisible(false) hides these delegates from COM. COM clients see the matching methods of
    /// __clsWOPlugin instead.
    /// </summary>
    [ComVisible(false)]
  public delegate void __clsWOPlugin_ChatRequestEventHandler([In][Out] ref string ChatID, [In][Out] ref string ChatData);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_SearchContactClickedEventHandler([In][Out] ref string ContactType, [In][Out] ref string SearchFor);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_UpdatePluginSettingsEventHandler([In][Out] ref string PluginName, [In][Out] ref string User, [In][Out] ref string Password, [In][Out] ref string URL, [In][Out] ref string Data);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_SetConfigurationEventHandler([In][Out] ref string PluginName, [In][Out] ref string Value);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_ShowConfigurationEventHandler([In][Out] ref string PluginName);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginReadyEventHandler([In][Out] ref string PluginName);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginLoggedInEventHandler([In][Out] ref string PluginName);

    /// <summary>
    /// Contacts is a ref array, so a handler can replace the whole array and not only change its
    /// items.
    /// </summary>
    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginSearchResultEventHandler([In][Out] ref string SearchedText, [In][Out] ref string ContactType, [In][Out] ref tpVisitorContact[] Contacts);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginErrorEventHandler([In][Out] ref string PluginName, [In][Out] ref PluginError ErrCode, [In][Out] ref string ErrText);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginConfigurationChangeEventHandler([In][Out] ref string PluginName, [In][Out] ref string Setting);

  /// <summary>
  /// Outgoing event interface of the client object; a sink advised on its connection point gets
  /// one call per event.
  /// </summary>
  [Guid("BF5064A2-C295-432E-8915-1A047096AB64")]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public interface __clsWOPlugin
  {
    void Connected();
    void Disconnected();
    void ChatRequest(ref string chatId, ref string chatData);
    void ContactFromWhosOn(ref tpVisitorContact contact);
    void UpdateContactClicked(ref tpVisitorContact contact);
    void SearchContactClicked(ref string searchField, ref string searchValue);
    /// <summary>
    /// The five settings have no names here. The matching delegate calls them PluginName, User,
    /// Password, URL and Data, in that order.
    /// </summary>
    void UpdatePluginSettings(ref string value1, ref string value2, ref string value3, ref string value4, ref string value5);
    void ChatChange(ref tpVisitorContact contact, ref tpChatSession chatSession);
    void CallbackChange(ref tpVisitorContact contact, ref tpCallback callback);
    void RequestOpenRecord(ref tpVisitorContact contact);
    void SetConfiguration(ref string name, ref string value);
    void ShowConfiguration(ref string name);
    void ContactFromPlugin(ref tpVisitorContact contact);
    void PluginReady(ref string pluginName);
    void PluginLoggedIn(ref string userName);
    /// <summary>
    /// searchField and searchValue line up in order with SearchedText and ContactType in the
    /// delegate and in _clsWOPlugin.
    /// </summary>
    void PluginSearchResult(ref string searchField, ref string searchValue, ref tpVisitorContact[] contacts);
    void PluginError(ref string source, ref PluginError error, ref string message);
    void PluginCallbackChange(ref tpCallback callback);
    void PluginConfigurationChange(ref string name, ref string value);
  }

  /// <summary>
  /// Each of its 19 events has the same name as one of the 19 methods of __clsWOPlugin, and the
  /// attribute names that sink and the provider class that connects them.
  /// </summary>
  [ComVisible(false)]
  [ComEventInterface(typeof(__clsWOPlugin), typeof(__clsWOPlugin_EventProvider))]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public interface __clsWOPlugin_Event
  {
    event __clsWOPlugin_ConnectedEventHandler Connected;
    event __clsWOPlugin_DisconnectedEventHandler Disconnected;
    event __clsWOPlugin_ChatRequestEventHandler ChatRequest;
    event __clsWOPlugin_ContactFromWhosOnEventHandler ContactFromWhosOn;
    event __clsWOPlugin_UpdateContactClickedEventHandler UpdateContactClicked;
    event __clsWOPlugin_SearchContactClickedEventHandler SearchContactClicked;
    event __clsWOPlugin_UpdatePluginSettingsEventHandler UpdatePluginSettings;
    event __clsWOPlugin_ChatChangeEventHandler ChatChange;
    event __clsWOPlugin_CallbackChangeEventHandler CallbackChange;
    event __clsWOPlugin_RequestOpenRecordEventHandler RequestOpenRecord;
    event __clsWOPlugin_SetConfigurationEventHandler SetConfiguration;
    event __clsWOPlugin_ShowConfigurationEventHandler ShowConfiguration;
    event __clsWOPlugin_ContactFromPluginEventHandler ContactFromPlugin;
    event __clsWOPlugin_PluginReadyEventHandler PluginReady;
    event __clsWOPlugin_PluginLoggedInEventHandler PluginLoggedIn;
    event __clsWOPlugin_PluginSearchResultEventHandler PluginSearchResult;
    event __clsWOPlugin_PluginErrorEventHandler PluginError;
    event __clsWOPlugin_PluginCallbackChangeEventHandler PluginCallbackChange;
    event __clsWOPlugin_PluginConfigurationChangeEventHandler PluginConfigurationChange;
  }

  /// <summary>
  /// The client object's methods that plug-ins call; each value goes by reference, as in the
  /// sink's methods.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  public interface _clsWOPlugin
  {
    void PluginConfigurationChange(ref string PluginName, ref string Setting);
    void ContactFromPlugin(ref tpVisitorContact VisitorContact);
    void PluginSearchResult(ref string SearchedText, ref string ContactType, ref tpVisitorContact[] Contacts);
    /// <summary>
    /// These use a Notify prefix, unlike the sink's PluginLoggedIn and PluginError. So these two do
    /// not clash with events of __clsWOPlugin_Event, and clsWOPlugin need not declare them again.
    /// </summary>
    void NotifyPluginLoggedIn(ref string PluginName);
    void NotifyPluginError(ref string PluginName, ref PluginError ErrCode, ref string ErrText);
  }

  /// <summary>
  /// The client object. The three methods that share their name with an event are declared again
  /// here, so that a call through this interface means the method.
  /// </summary>
  public interface clsWOPlugin : _clsWOPlugin, __clsWOPlugin_Event
  {
    new void PluginConfigurationChange(ref string PluginName, ref string Setting);
    new void ContactFromPlugin(ref tpVisitorContact VisitorContact);
    new void PluginSearchResult(ref string SearchedText, ref string ContactType, ref tpVisitorContact[] Contacts);
  }

  /// <summary>
  /// This declares no members of its own, so its whole surface comes from _clsPluginFactory.
  /// </summary>
  public interface clsPluginFactory : _clsPluginFactory
  {
  }
}
