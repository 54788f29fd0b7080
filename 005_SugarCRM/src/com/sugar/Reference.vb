' Provides the completion arguments and handler signatures for asynchronous web-service calls in
' this namespace. Each completion-argument class inherits AsyncCompletedEventArgs, keeps the raw
' results array given to its Friend constructor, and exposes a typed Result that first calls
' RaiseExceptionIfNecessary and then casts element 0 to that operation's return type. The
' delegates at the end pair each asynchronous call with the argument type its completion handler
' receives. Handlers should check Error and Cancelled before reading Result, or be ready to catch
' the exception that reading it throws.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.sugar

    ''' <summary>
    ''' Completion arguments for set_relationships, whose Result is a
    ''' new_set_relationship_list_result. DebuggerStepThrough makes the debugger step over these
    ''' members instead of into them, so breakpoints placed inside them are the only way to stop
    ''' here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class set_relationshipsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the reference passed in, not a copy, because array assignment only copies the
        ''' reference; a caller that changes the array after construction changes what Result later
        ''' returns.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend limits construction to code in the same assembly. The exception, cancelled and
        ''' userState arguments go to the base class, which exposes them as Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' A Visual Basic constructor must call the base constructor first, so the outcome
            ' state is fixed before the results array is stored.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_set_relationship_list_result
            Get
                ' RaiseExceptionIfNecessary checks Error first and throws a
                ' TargetInvocationException wrapping it, then throws InvalidOperationException if
                ' Cancelled is True. When a call both failed and was cancelled, the caller sees
                ' the TargetInvocationException.
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is read. A Nothing array raises NullReferenceException, an empty
                ' array raises IndexOutOfRangeException, an element of another type raises
                ' InvalidCastException, and a Nothing element is returned as Nothing.
                Return CType(Me.results(0),new_set_relationship_list_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_relationships. Its Result is typed get_entry_result_version2,
    ''' not a relationship-specific type, so callers read related records in that entry-result
    ''' shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_relationshipsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As get_entry_result_version2
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast happens on every read of Result, so reading it twice repeats both the
                ' exception check and the conversion and yields the same object reference both
                ' times.
                Return CType(Me.results(0),get_entry_result_version2)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for set_entry, carrying a new_set_entry_result. set_note_attachment and
    ''' set_document_revision report through the same result type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class set_entryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' If the call failed, this property throws rather than returning Nothing, so handlers that
        ''' only want the outcome should test Error before touching Result.
        ''' </summary>
        Public ReadOnly Property Result() As new_set_entry_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_set_entry_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for set_entries, whose Result is a single new_set_entries_result object
    ''' rather than an array of per-entry results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class set_entriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_set_entries_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_set_entries_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_server_info, returning one get_server_info_result taken from
    ''' element 0 of the stored array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_server_infoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As get_server_info_result
            Get
                ' Reading Result on a cancelled call throws InvalidOperationException even when
                ' the results array holds a value, because the check runs before the array is
                ' touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),get_server_info_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_user_id, whose Result is a plain String rather than a wrapper
    ''' object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_user_idCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting a Nothing element to String gives Nothing instead of throwing. A
                ' boxed String is returned as is, and a boxed number is converted to its text form
                ' by the Visual Basic conversion rules.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_module_fields, returning a new_module_fields object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_module_fieldsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_module_fields
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_module_fields)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for seamless_login, whose Result is an Integer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class seamless_loginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Because Integer is a value type, a Nothing element converts to 0, so a missing
                ' value cannot be told apart from a returned 0. A boxed String such as "12" is
                ' converted to 12, while non-numeric text raises InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for set_note_attachment. Its Result uses new_set_entry_result, the same
    ''' type that set_entry and set_document_revision return.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class set_note_attachmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_set_entry_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_set_entry_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_note_attachment, returning a new_return_note_attachment.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_note_attachmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The returned object is the same instance stored in element 0, so changes a handler makes
        ''' to it are seen by any other handler that reads Result afterwards.
        ''' </summary>
        Public ReadOnly Property Result() As new_return_note_attachment
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_return_note_attachment)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for set_document_revision. Like the other write operations above, it
    ''' reports through new_set_entry_result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class set_document_revisionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_set_entry_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_set_entry_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_document_revision, returning a new_return_document_revision.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_document_revisionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As new_return_document_revision
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),new_return_document_revision)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for search_by_module, returning one return_search_result object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class search_by_moduleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The search outcome arrives as one object in element 0; any grouping inside it is defined
        ''' by return_search_result, not by this class.
        ''' </summary>
        Public ReadOnly Property Result() As return_search_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),return_search_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_available_modules, returning a module_list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_available_modulesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As module_list
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),module_list)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_user_team_id, returning a String in the same way as
    ''' get_user_id.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_user_team_idCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Like get_user_id, a Nothing element comes back as Nothing, so callers should
                ' test the value before using it as an identifier.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_entries_count. The count is wrapped in a
    ''' get_entries_count_result object rather than returned as a bare Integer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_entries_countCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As get_entries_count_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),get_entries_count_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_report_entries, returning a get_entry_result_for_reports
    ''' object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_report_entriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As get_entry_result_for_reports
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),get_entry_result_for_reports)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_module_fields_md5, whose Result is a String array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_module_fields_md5CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' The element must really be a String array. An Object array that happens to hold
                ' strings is not a String array, so the cast would raise InvalidCastException. The
                ' array itself is returned, so changing its elements changes what later readers
                ' see.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_last_viewed, returning an array of last_viewed_entry.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_last_viewedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As last_viewed_entry()
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element comes back as a Nothing array rather than an empty one, so a
                ' handler that loops over Result without checking it raises
                ' NullReferenceException.
                Return CType(Me.results(0),last_viewed_entry())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_upcoming_activities, returning an array of
    ''' upcoming_activity_entry.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_upcoming_activitiesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As upcoming_activity_entry()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array reference is shared with the results array, so sorting or editing it
                ' in one handler affects any handler that reads Result afterwards.
                Return CType(Me.results(0),upcoming_activity_entry())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for get_modified_relationships, returning a single
    ''' modified_relationship_result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_modified_relationshipsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As modified_relationship_result
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),modified_relationship_result)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for get_available_modules completion. The e argument gives the typed
    ''' Result together with the base Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub get_available_modulesCompletedEventHandler(ByVal sender As Object, ByVal e As get_available_modulesCompletedEventArgs)

    ''' <summary>
    ''' Handler for get_document_revision completion. Reading e.Result inside the handler throws if
    ''' the call failed or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_document_revisionCompletedEventHandler(ByVal sender As Object, ByVal e As get_document_revisionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_entriesCompletedEventHandler(ByVal sender As Object, ByVal e As get_entriesCompletedEventArgs)

    ''' <summary>
    ''' Handler for get_entries_count completion, receiving the count wrapper through e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_entries_countCompletedEventHandler(ByVal sender As Object, ByVal e As get_entries_countCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_entryCompletedEventHandler(ByVal sender As Object, ByVal e As get_entryCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_entry_listCompletedEventHandler(ByVal sender As Object, ByVal e As get_entry_listCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_last_viewedCompletedEventHandler(ByVal sender As Object, ByVal e As get_last_viewedCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_modified_relationshipsCompletedEventHandler(ByVal sender As Object, ByVal e As get_modified_relationshipsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_module_fieldsCompletedEventHandler(ByVal sender As Object, ByVal e As get_module_fieldsCompletedEventArgs)

    ''' <summary>
    ''' Handler for get_module_fields_md5 completion. Its e.Result is the String array described
    ''' above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_module_fields_md5CompletedEventHandler(ByVal sender As Object, ByVal e As get_module_fields_md5CompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_note_attachmentCompletedEventHandler(ByVal sender As Object, ByVal e As get_note_attachmentCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_relationshipsCompletedEventHandler(ByVal sender As Object, ByVal e As get_relationshipsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_report_entriesCompletedEventHandler(ByVal sender As Object, ByVal e As get_report_entriesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_server_infoCompletedEventHandler(ByVal sender As Object, ByVal e As get_server_infoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_upcoming_activitiesCompletedEventHandler(ByVal sender As Object, ByVal e As get_upcoming_activitiesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_user_idCompletedEventHandler(ByVal sender As Object, ByVal e As get_user_idCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub get_user_team_idCompletedEventHandler(ByVal sender As Object, ByVal e As get_user_team_idCompletedEventArgs)

    ''' <summary>
    ''' Handler for login completion, typed to loginCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub loginCompletedEventHandler(ByVal sender As Object, ByVal e As loginCompletedEventArgs)

    ''' <summary>
    ''' logout completion uses the base AsyncCompletedEventArgs, so there is no Result. Success is
    ''' judged only by e.Error being Nothing and e.Cancelled being False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub logoutCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Handler for seamless_login completion. Its Integer result is 0 when element 0 was Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub seamless_loginCompletedEventHandler(ByVal sender As Object, ByVal e As seamless_loginCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub search_by_moduleCompletedEventHandler(ByVal sender As Object, ByVal e As search_by_moduleCompletedEventArgs)

    ''' <summary>
    ''' set_campaign_merge also completes with plain AsyncCompletedEventArgs, so its handler
    ''' receives outcome and UserState but no returned value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_campaign_mergeCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_document_revisionCompletedEventHandler(ByVal sender As Object, ByVal e As set_document_revisionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_entriesCompletedEventHandler(ByVal sender As Object, ByVal e As set_entriesCompletedEventArgs)

    ''' <summary>
    ''' Handler for set_entry completion. Its e.Result has the same new_set_entry_result type as the
    ''' note-attachment and document-revision handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_entryCompletedEventHandler(ByVal sender As Object, ByVal e As set_entryCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_note_attachmentCompletedEventHandler(ByVal sender As Object, ByVal e As set_note_attachmentCompletedEventArgs)

    ''' <summary>
    ''' Handler for the singular set_relationship call, which is separate from the set_relationships
    ''' handler that follows.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_relationshipCompletedEventHandler(ByVal sender As Object, ByVal e As set_relationshipCompletedEventArgs)

    ''' <summary>
    ''' Handler for set_relationships completion, which receives the
    ''' new_set_relationship_list_result through e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
     Public Delegate Sub set_relationshipsCompletedEventHandler(ByVal sender As Object, ByVal e As set_relationshipsCompletedEventArgs)

End Namespace
