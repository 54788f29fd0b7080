''' <summary>
''' Holds per-user settings for entity search mappings, the contact area flag and the chat activity
''' and case options, and persists them as XML through XmlSerializer. Mappings live in a Hashtable
''' keyed by lower-cased entity type, kept alongside a list of search types. Because the serializer
''' only sees public properties, the Hashtable is stored as the tab- and pipe-delimited
''' SearchMappingsSerial string. Both LoadAppSettings overloads deserialize into a temporary
''' AppSettings, whose SearchMappingsSerial setter rebuilds its table, and then copy each value onto
''' this instance. SaveAppSettings writes the file that the parameterless load looks for first.
''' </summary>
<Serializable()> Public Class AppSettings
    ''' <summary>
    ''' Set by Clear, ClearMappings and AddMapping; nothing in this class reads or resets it.
    ''' </summary>
    Dim SettingsChanged As Boolean
    Dim SearchTypes As New List(Of String)
    ''' <summary>
    ''' Maps a lower-cased entity type to its SearchMapping, so lookups and replacements ignore
    ''' case; it is private and reaches the XML only through SearchMappingsSerial.
    ''' </summary>
    Dim SearchMappings As New Hashtable
    Dim ContactAreaDisabled As Boolean
    Dim ChatCreatesTicket As Boolean
    Dim UseChatActivity As Boolean
    Dim UseChatActivityName As String
    Dim mUrlOrganizationName As String
    Public Property ChatAutoCaseSettings As String

    ''' <summary>
    ''' Empties both the search type list and the mapping table, the same work ClearMappings does.
    ''' </summary>
    Public Sub Clear()
        SearchTypes.Clear()
        SearchMappings.Clear()
        SettingsChanged = True

    End Sub
    ''' <summary>
    ''' Registers the mapping's entity type as a search type and stores the mapping under that type
    ''' in lower case, so adding a Contact mapping after a contact one overwrites it and leaves a
    ''' single list entry.
    ''' </summary>
    Public Sub AddMapping(S As SearchMapping)
        If Not SearchTypes.Contains(S.EntityType.ToLower) Then
            SearchTypes.Add(S.EntityType.ToLower)
        End If
        If SearchMappings.ContainsKey(S.EntityType.ToLower) Then
            SearchMappings.Item(S.EntityType.ToLower) = S
        Else
            SearchMappings.Add(S.EntityType.ToLower, S)
        End If
        SettingsChanged = True
    End Sub
    Public Sub ClearMappings()
        SearchTypes.Clear()
        SearchMappings.Clear()
        SettingsChanged = True
    End Sub
    Public Sub AddSearchType(ST As String)
        If Not SearchTypes.Contains(ST.ToLower) Then SearchTypes.Add(ST.ToLower)
    End Sub

    ''' <summary>
    ''' Drops the type from the list and its mapping from the table, comparing in lower case; an
    ''' unknown type is ignored.
    ''' </summary>
    Public Sub RemoveSearchType(ST As String)
        If SearchTypes.Contains(ST.ToLower) Then SearchTypes.Remove(ST.ToLower)
        If SearchMappings.ContainsKey(ST.ToLower) Then SearchMappings.Remove(ST.ToLower)
    End Sub
    ''' <summary>
    ''' The getter hands out the live list, so callers that change it change these settings, and
    ''' assigning replaces the list without touching the mappings.
    ''' </summary>
    Public Property SearchTypeList As List(Of String)
        Get
            Return SearchTypes
        End Get
        Set(ByVal value As List(Of String))
            SearchTypes = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the table itself, which the load methods adopt directly from the deserialized
    ''' instance.
    ''' </summary>
    Public Function GetSearchMappings() As Hashtable
        Return SearchMappings
    End Function
    ''' <summary>
    ''' Each mapping becomes
    ''' EntityType|ColumnFields|ColumnHeaders|SearchFields|FetchXML|SaveToField, with list items
    ''' joined by commas and a tab after every record; a Contact mapping with columns fullname and
    ''' email starts Contact|fullname,email|. Record order follows Hashtable enumeration, not
    ''' insertion.
    ''' </summary>
    Public Property SearchMappingsSerial As String
        Get
            Dim Build As New System.Text.StringBuilder
            For Each SM As MSCRM2011.SearchMapping In SearchMappings.Values
                Build.Append(SM.EntityType & "|")
                Build.Append(Join(SM.ColumnFields.ToArray, ",") & "|")
                Build.Append(Join(SM.ColumnHeaders.ToArray, ",") & "|")
                Build.Append(Join(SM.SearchFields.ToArray, ",") & "|")
                Build.Append(SM.FetchXML & "|")
                Build.Append(SM.SaveToField)
                Build.Append(vbTab)
            Next
            Return Build.ToString
        End Get
        Set(ByVal value As String)
            SearchMappings = New Hashtable
            Dim SM As MSCRM2011.SearchMapping
            For Each S As String In value.Split(vbTab)
                ' Skips empty segments, such as the one after the final tab.
                If S.Length > 0 Then
                    SM = New MSCRM2011.SearchMapping
                    ' A record needs at least four parts or the indexing below fails; an empty
                    ' part still adds one empty string to its list, because splitting an empty
                    ' string yields one element.
                    Dim SMSplit() As String = S.Split("|")
                    SM.EntityType = SMSplit(0)
                    SM.ColumnFields.AddRange(SMSplit(1).Split(","))
                    SM.ColumnHeaders.AddRange(SMSplit(2).Split(","))
                    SM.SearchFields.AddRange(SMSplit(3).Split(","))
                    ' FetchXML and SaveToField are read only when the upper bound exceeds 4, that
                    ' is with six or more parts, so four- or five-part records leave both at their
                    ' defaults.
                    If UBound(SMSplit) > 4 Then
                        SM.FetchXML = SMSplit(4)
                        SM.SaveToField = SMSplit(5)
                    End If

                    ' Keys are lower-cased as in AddMapping; a second record with the same type
                    ' makes Add throw, which ends the rebuild.
                    SearchMappings.Add(SM.EntityType.ToLower, SM)
                End If
            Next
        End Set
    End Property
    Public Property ContactAreaOff As Boolean
        Get
            Return ContactAreaDisabled
        End Get
        Set(ByVal value As Boolean)
            ContactAreaDisabled = value
        End Set
    End Property
    Public Property ChatCreatesActivity As Boolean
        Get
            Return UseChatActivity
        End Get
        Set(ByVal value As Boolean)
            UseChatActivity = value
        End Set
    End Property
    Public Property ChatActivityName As String
        Get
            Return UseChatActivityName
        End Get
        Set(ByVal value As String)
            UseChatActivityName = value
        End Set
    End Property
    Public Property UrlOrganizationName As String
        Get
            Return mUrlOrganizationName
        End Get
        Set(ByVal value As String)
            mUrlOrganizationName = value
        End Set
    End Property
    Public Property ChatCreatesIncident As Boolean
        Get
            Return ChatCreatesTicket
        End Get
        Set(ByVal value As Boolean)
            ChatCreatesTicket = value
        End Set
    End Property

    ''' <summary>
    ''' Deserializes settings from an XML string into a temporary instance and copies its values
    ''' here. An empty string changes nothing, and a failed parse is swallowed and leaves the
    ''' current values in place, so the result is True either way.
    ''' </summary>
    Public Function LoadAppSettings(ByVal XmlData As String) As Boolean
        Dim Receive As AppSettings
        Dim Deserial As System.Xml.Serialization.XmlSerializer = Nothing
        Dim XmlStream As System.IO.MemoryStream = Nothing
        Dim XmlStreamWriter As System.IO.StreamWriter = Nothing

        Try
            Deserial = New System.Xml.Serialization.XmlSerializer(GetType(AppSettings))
            If XmlData.Length > 0 Then
                XmlStream = New IO.MemoryStream
                XmlStreamWriter = New IO.StreamWriter(XmlStream)
                XmlStreamWriter.Write(XmlData)
                ' Flushing pushes the written text into the memory stream, and rewinding lets the
                ' deserializer read it from the start; without both it would see no data.
                XmlStreamWriter.Flush()
                XmlStream.Position = 0
                If Not XmlStream Is Nothing Then
                    Receive = Deserial.Deserialize(XmlStream)
                    SearchMappings = Receive.GetSearchMappings
                    SearchTypes = Receive.SearchTypeList
                    ContactAreaDisabled = Receive.ContactAreaOff
                    ChatCreatesTicket = Receive.ChatCreatesIncident
                    UseChatActivity = Receive.ChatCreatesActivity
                    UseChatActivityName = Receive.ChatActivityName
                    UrlOrganizationName = Receive.UrlOrganizationName
                    ChatAutoCaseSettings = Receive.ChatAutoCaseSettings

                End If
            End If
        Catch Ex As Exception
        Finally
            If Not XmlStreamWriter Is Nothing Then
                XmlStreamWriter.Close()
                XmlStreamWriter.Dispose()
            End If
            If Not XmlStream Is Nothing Then
                XmlStream.Close()
                XmlStream.Dispose()
            End If
        End Try
        Return True
    End Function


    Public Function LoadAppSettings() As Boolean
        Dim Success As Boolean = False
        Dim SetFile As System.IO.FileStream = Nothing
        Dim Deserial As System.Xml.Serialization.XmlSerializer = Nothing
        Dim Receive As AppSettings
        Dim AppPath As String
        Dim NewVersionsAppPath As String

        AppPath = System.Windows.Forms.Application.LocalUserAppDataPath
        AppPath = AppPath.Replace("\" & System.Windows.Forms.Application.ProductVersion, "")
        NewVersionsAppPath = System.Windows.Forms.Application.LocalUserAppDataPath
        NewVersionsAppPath = NewVersionsAppPath.Replace("\" & System.Windows.Forms.Application.ProductVersion, "\1.0.0.0")

        Try
            Deserial = New System.Xml.Serialization.XmlSerializer(GetType(AppSettings))
            Dim SetInfo As New System.IO.FileInfo(AppPath & "\WOSCRMCRM.config")
            If SetInfo.Exists = False Then
                '
                ' Check the folder of version 1.0.0.0
                '
                SetInfo = New System.IO.FileInfo(NewVersionsAppPath & "\WOSCRMCRM.config")
            End If
            If SetInfo.Exists Then
                SetFile = SetInfo.OpenRead
                Receive = Deserial.Deserialize(SetFile)
                ' Copies every setting.
                SearchMappings = Receive.GetSearchMappings
                SearchTypes = Receive.SearchTypeList
                ContactAreaDisabled = Receive.ContactAreaOff
                ChatCreatesTicket = Receive.ChatCreatesIncident
                UseChatActivity = Receive.ChatCreatesActivity
                UseChatActivityName = Receive.ChatActivityName
                UrlOrganizationName = Receive.UrlOrganizationName
                ChatAutoCaseSettings = Receive.ChatAutoCaseSettings

            End If
        Catch Ex As Exception
            ' Maybe file didn't exist?
        Finally
            ' Closing in Finally releases the file even when deserialization throws.
            If SetFile IsNot Nothing Then
                SetFile.Close()
            End If
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Serializes this instance to the version-free folder that the parameterless LoadAppSettings
    ''' checks first, overwriting any existing file; it returns False when creating the file or
    ''' serializing fails.
    ''' </summary>
    Public Function SaveAppSettings() As Boolean
        Dim SavePath As String
        Dim SetSerializer As System.Xml.Serialization.XmlSerializer = Nothing
        Dim SaveFile As System.IO.StreamWriter = Nothing
        Try
            SetSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AppSettings))
            SavePath = System.Windows.Forms.Application.LocalUserAppDataPath
            SavePath = SavePath.Replace("\" & System.Windows.Forms.Application.ProductVersion, "")
            SaveFile = New IO.StreamWriter(SavePath & "\WOSCRMCRM.config", False)
            SetSerializer.Serialize(SaveFile, Me)
        Catch ex As Exception
            Return False
        Finally
            ' Finally still runs after the Catch returns False, and closing the writer is what
            ' flushes the XML to disk.
            If SaveFile IsNot Nothing Then
                SaveFile.Close()
            End If
        End Try
        Return True
    End Function
End Class
