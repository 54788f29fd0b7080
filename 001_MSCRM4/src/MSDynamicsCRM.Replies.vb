Imports Microsoft.Crm.Sdk.Metadata
Imports Microsoft.Crm.SdkTypeProxy
Imports Microsoft.Crm.SdkTypeProxy.Metadata
Partial Public Class MSDynamicsCRM

    ''' <summary>
    ''' Every reply of crm comes here. The request id's prefix, given as the user state, says which
    ''' handler the reply belongs to; WhoAmI, sent by thread_run with no id, completes the sign-in.
    ''' A CHAT reply has no visitor to hand back. A failed request is raised as NewError, and its
    ''' visitor is let go.
    ''' </summary>
    Private Sub crm_ExecuteCompleted(ByVal sender As Object, ByVal e As ExecuteCompletedEventArgs) Handles crm.ExecuteCompleted
        Dim ID As String = CStr(e.UserState)
        If e.Error IsNot Nothing Then
            If ID IsNot Nothing Then VisitorRequests.Remove(ID)
            RaiseError(WOClient.PluginError.PERR_SERVICEERR, e.Error)
            Return
        End If
        If TypeOf e.Result Is WhoAmIResponse Then
            userid = DirectCast(e.Result, WhoAmIResponse).UserId
            Ready = True
            RaiseEvent LoggedIn()
        ElseIf ID.StartsWith("CREATE") Then
            HandleCreate(DirectCast(e.Result, CreateResponse), ID)
        ElseIf ID.StartsWith("UPDATING") Then
            HandleUpdate(DirectCast(e.Result, UpdateResponse), ID)
        ElseIf ID.StartsWith("UPDATE") Or ID.StartsWith("GET") Then
            HandleContactRetrieve(DirectCast(e.Result, RetrieveResponse), ID)
        ElseIf ID.StartsWith("AUTO") Or ID.StartsWith("SEARCH") Then
            HandleRetrieveMultiple(DirectCast(e.Result, RetrieveMultipleResponse), ID)
        End If
    End Sub

    ''' <summary>
    ''' Signs out: replies still on their way are no longer handled.
    ''' </summary>
    Public Sub Shutdown()
        Ready = False
        crm = Nothing
        meta = Nothing
    End Sub

    ''' <summary>
    ''' "OK" when CRM holds metadata for the entity, else the text of the error.
    ''' </summary>
    Public Function VerifyActivityEntity(ByVal name As String) As String
        Try
            Dim request As New RetrieveEntityRequest
            request.RetrieveAsIfPublished = True
            request.LogicalName = name
            request.EntityItems = EntityItems.EntityOnly
            meta.Execute(request)
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
