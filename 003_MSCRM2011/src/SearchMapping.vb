''' <summary>
''' How one entity type is searched and listed: its columns with their headings, the fields
''' searched, or a FetchXML query in their place.
''' </summary>
<Serializable()> Public Class SearchMapping
    Public EntityType As String
    Public ColumnFields As New List(Of String)
    Public ColumnHeaders As New List(Of String)
    Public SearchFields As New List(Of String)
    Public FetchXML As String
    Public SaveToField As String
End Class
