/*
 * Declares the COM interop types the client uses with a plugin component: state and error enums,
 * event handler delegate signatures that pass contact, chat and callback records by reference, and
 * a factory interface that yields a plugin instance and its version string.
 */
namespace WOClient
{
  using System;
  using System.Runtime.CompilerServices;
  using System.Runtime.InteropServices;

  /// <summary>
  /// Members have no explicit values, so they number from zero in declaration order, Pending 0
  /// through Closed 5; reordering or inserting members changes the integers exchanged across COM.
  /// </summary>
  [Guid("89F3F711-01CC-461D-A4BF-C2BFE92D791F")]
  public enum CallSessionState
  {
    Pending,
    Opened,
    Calling,
    Called,
    NeedsCall,
    Closed
  }

  [Guid("8C23BCD4-837E-443D-8D96-AB62068AD7AE")]
  public enum ChatSessionState
  {
    Started,
    PickedUp,
    ChattingToMe,
    Dropped,
    ClosedByOperator,
    ClosedByVisitor
  }

  /// <summary>
  /// NoError is 0 and later members follow declaration order up to PERR_NOSOURCECONTACT at 8.
  /// </summary>
  [Guid("130E2BED-C773-4436-AF25-52437D6F74A4")]
  public enum PluginError
  {
    NoError,
    NotConnected,
    UnknownError,
    InvalidParams,
    PasswordExpired,
    ItemNotFound,
    ItemDeleted,
    PERR_SERVICEERR,
    PERR_NOSOURCECONTACT
  }

    /// <summary>
    /// Struct arguments use ref with In and Out marshaling, so changes a handler makes to the
    /// visitor or callback record can flow back to the caller that raised the event.
    /// </summary>
    [ComVisible(false)]
  public delegate void __clsWOPlugin_CallbackChangeEventHandler([In][Out] ref tpVisitorContact VisitorContact, [In][Out] ref tpCallback CallbackSession);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_ChatChangeEventHandler([In][Out] ref tpVisitorContact VisitorContact, [In][Out] ref tpChatSession ChatSession);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_ConnectedEventHandler();

    [ComVisible(false)]
  public delegate void __clsWOPlugin_ContactFromPluginEventHandler([In][Out] ref tpVisitorContact VisitorContact);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_ContactFromWhosOnEventHandler([In][Out] ref tpVisitorContact VisitorContact);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_DisconnectedEventHandler();

    [ComVisible(false)]
  public delegate void __clsWOPlugin_PluginCallbackChangeEventHandler([In][Out] ref tpCallback CallbackSession);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_RequestOpenRecordEventHandler([In][Out] ref tpVisitorContact VisitorContact);

    [ComVisible(false)]
  public delegate void __clsWOPlugin_UpdateContactClickedEventHandler([In][Out] ref tpVisitorContact VisitorContact);
  /// <summary>
  /// Being ComImport, this interface has no managed bodies; each call goes to the underlying COM
  /// object through the listed dispatch ids, which must match the component's type library.
  /// </summary>
  [ComImport]
  [Guid("DE654867-4087-4052-81C1-25BD5AEC36F1")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  public interface _clsPluginFactory
  {
    [DispId(1610809350)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    clsWOPlugin GetWOPlugin();
    /// <summary>
    /// The marshaler converts the returned BStr into a managed string.
    /// </summary>
    [DispId(1610809351)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string GetWOPluginVersion();
  }
}
