Namespace com.sugar

    ' The SugarCRM service's data types that the requests and the completed-event arguments name.
    ' No file reads their fields, so they hold none.

    <Serializable()> Public Class link_name_to_fields_array
    End Class

    ''' <summary>
    ''' Instances carry no data, so serializing one records only its type. The Serializable
    ''' attribute lets the runtime's binary and SOAP formatters accept these classes wherever the
    ''' service types are serialized.
    ''' </summary>
    <Serializable()> Public Class name_value
    End Class

    <Serializable()> Public Class get_entries_count_result
    End Class

    ''' <summary>
    ''' The same applies to every class down to upcoming_activity_entry. Each has only the implicit
    ''' public parameterless constructor, so any code can create one with New.
    ''' </summary>
    <Serializable()> Public Class get_entry_result_for_reports
    End Class

    <Serializable()> Public Class get_entry_result_version2
    End Class

    <Serializable()> Public Class get_server_info_result
    End Class

    <Serializable()> Public Class last_viewed_entry
    End Class

    <Serializable()> Public Class modified_relationship_result
    End Class

    <Serializable()> Public Class module_list
    End Class

    <Serializable()> Public Class new_module_fields
    End Class

    <Serializable()> Public Class new_return_document_revision
    End Class

    <Serializable()> Public Class new_return_note_attachment
    End Class

    <Serializable()> Public Class new_set_entries_result
    End Class

    <Serializable()> Public Class new_set_entry_result
    End Class

    <Serializable()> Public Class new_set_relationship_list_result
    End Class

    <Serializable()> Public Class return_search_result
    End Class

    ''' <summary>
    ''' This is the last of the empty data types. The completed-event argument classes follow.
    ''' </summary>
    <Serializable()> Public Class upcoming_activity_entry
    End Class

    ' Completed-event arguments that only the handler delegates name.

    Public Class get_entriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can build these arguments. It
        ''' hands all three values to AsyncCompletedEventArgs. A handler therefore learns the
        ''' outcome only through Error, Cancelled and UserState, or by calling
        ''' RaiseExceptionIfNecessary. None of these classes adds a Result property.
        ''' </summary>
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class get_entryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Like its neighbours, this class adds nothing beyond the base constructor's three values.
    ''' </summary>
    Public Class get_entry_listCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' The login result is handled the same way as the others: nothing returned by the service
    ''' reaches the handler except an error, a cancel flag and the caller's user state.
    ''' </summary>
    Public Class loginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' This is the last of the argument classes. It matches the others, with no extra members.
    ''' </summary>
    Public Class set_relationshipCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

End Namespace
