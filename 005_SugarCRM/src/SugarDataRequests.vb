''' <summary>
''' Plain data records for SugarCRM requests: a base holding the request ID, request type, contact
''' and entry type, with subclasses that add fields for creating, searching or retrieving, and empty
''' subclasses that differ only by their type.
''' </summary>
Public Class SugarRequest
    Public RequestID As String
    Public RequestType As String
    Public Contact As WOClient.tpVisitorContact
    Public EntryType As String
End Class

Public Class SugarCreate : Inherits SugarRequest
    Public FLC() As com.sugar.name_value
    ''' <summary>
    ''' ParentType, ParentID and ChatUID start as empty strings rather than Nothing.
    ''' </summary>
    Public ParentType As String = ""
    Public ParentID As String = ""
    Public TryAssign As Boolean = True 'Try to Auto-Assign to Agent
    Public ChatUID As String = ""
End Class

Public Class SugarUpdate : Inherits SugarRequest

End Class

Public Class SugarSearch : Inherits SugarRequest
    Public Query As String
    Public Fields() As String
    Public LinkFields() As com.sugar.link_name_to_fields_array 'Linked Fields
    Public OrderBy As String
    Public SearchText As String
End Class

Public Class SugarRetrieve : Inherits SugarRequest
    Public EntryID As String
End Class

''' <summary>
''' Adds no members, so only its type sets it apart from SugarSearchMultiple.
''' </summary>
Public Class SugarSearchSingle : Inherits SugarSearch
End Class

Public Class SugarSearchMultiple : Inherits SugarSearch
End Class
