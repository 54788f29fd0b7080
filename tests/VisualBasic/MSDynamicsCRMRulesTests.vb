Imports Microsoft.Crm.Sdk
Imports Microsoft.Crm.Sdk.Metadata
Imports MSCRM4

''' <summary>
''' The rules the connector's jobs rest on: the field mappings and the value conversions.
''' </summary>
Public Class MSDynamicsCRMRulesTests

    <Fact>
    Public Sub FromEntityFillsTemplatesAndFallsBackToTheDefault()
        ' A "~" prefix marks a template. Each {field} is replaced with the record's value, and a
        ' missing field becomes empty, which gives "Ann ". A plain field name that is missing or
        ' empty returns the default.
        Dim m As New MSDynamicsCRM.EntityMapping
        Dim record As New DynamicEntity With {.Name = "lead"}
        record.Properties.Add(New StringProperty("firstname", "Ann"))
        Assert.Equal("Ann ", m.FromEntity(record, "~{firstname} {lastname}"))
        Assert.Equal("kept", m.FromEntity(record, "lastname", "kept"))
        Assert.Equal("kept", m.FromEntity(record, "", "kept"))
        Assert.Equal("Ann", m.FromEntity(record, "firstname", "kept"))
    End Sub

    <Fact>
    Public Sub FromVisitorSplitsTheFriendlyNameAndFillsTemplates()
        Dim m As New MSDynamicsCRM.EntityMapping
        Dim v As tpVisitorContact = MSDynamicsCRMTests.NewVisitor()
        v.FriendlyName = "Mary Ann Lee"
        v.Domain = "shop.example"
        ' The friendly name splits on spaces. The first word is the first name and the last word
        ' is the last name, so "Mary Ann Lee" drops "Ann". A single word fills both.
        Assert.Equal("Mary", m.FromVisitor(v, "firstname"))
        Assert.Equal("Lee", m.FromVisitor(v, "lastname"))
        Assert.Equal("Visitor on Website shop.example", m.FromVisitor(v, "~Visitor on Website {domain}"))
        ' An empty visitor field gives the default. An unknown field name gives "" when there is
        ' no default.
        Assert.Equal("none", m.FromVisitor(v, "phone", "none"))
        Assert.Equal("", m.FromVisitor(v, "nosuchfield"))
        v.FriendlyName = "Cher"
        Assert.Equal("Cher", m.FromVisitor(v, "firstname"))
        Assert.Equal("Cher", m.FromVisitor(v, "lastname"))
    End Sub

    <Fact>
    Public Sub InvertMappingSwapsKeysAndSkipsTemplates()
        Dim m As New MSDynamicsCRM.EntityMapping
        ' Inverting swaps each key with its value. Template values starting with "~" are skipped,
        ' which leaves a single key.
        m("friendlyname") = "~{firstname} {lastname}"
        m("email") = "emailaddress1"
        Dim inverted As MSDynamicsCRM.EntityMapping = m.InvertMapping()
        Assert.Equal("email", inverted("emailaddress1"))
        Assert.Equal(1, inverted.Keys.Count)
    End Sub

    <Fact>
    Public Sub TypeToStringReadsWrappersAndBareValues()
        Dim id As Guid = Guid.NewGuid
        ' Property wrappers give their value as text. A bare Lookup gives "type|guid", a string
        ' passes through unchanged, and any other type gives "Unknown Type " text.
        Assert.Equal("7", MSDynamicsCRM.TypeToString(New CrmNumberProperty("n", New CrmNumber With {.Value = 7})))
        Assert.Equal(id.ToString, MSDynamicsCRM.TypeToString(New LookupProperty("l", New Lookup("contact", id))))
        Assert.Equal("contact|" & id.ToString, MSDynamicsCRM.TypeToString(New Lookup("contact", id)))
        Assert.Equal("text", MSDynamicsCRM.TypeToString("text"))
        Assert.StartsWith("Unknown Type ", MSDynamicsCRM.TypeToString(42))
    End Sub

    <Fact>
    Public Sub CreatePropertyConvertsTextToTheAttributeType()
        Dim id As Guid = Guid.NewGuid
        ' CreateProperty is a non-public instance method, so it is called by reflection on a fresh
        ' connector. Its arguments are the attribute type, the text and the attribute name.
        Dim make = Function(type As AttributeType, text As String) GetType(MSDynamicsCRM).GetMethod("CreateProperty", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New MSDynamicsCRM, New Object() {New CrmAttributeType With {.Value = type}, text, "a"})
        Assert.True(DirectCast(make(AttributeType.Boolean, "TRUE"), CrmBooleanProperty).Value.Value)
        ' Only "true", in any case, gives True, so "yes" gives False. Text that is not a number
        ' gives 0.
        Assert.False(DirectCast(make(AttributeType.Boolean, "yes"), CrmBooleanProperty).Value.Value)
        Assert.Equal(0, DirectCast(make(AttributeType.Integer, "x"), CrmNumberProperty).Value.Value)
        Assert.Equal(12.5D, DirectCast(make(AttributeType.Money, "12.5"), CrmMoneyProperty).Value.Value)
        ' Lookup text is "type/guid". A bare guid becomes an account for Customer and a system
        ' user for Owner. Virtual gives Nothing.
        Assert.Equal("contact", DirectCast(make(AttributeType.Lookup, "contact/" & id.ToString), LookupProperty).Value.type)
        Assert.Equal("account", DirectCast(make(AttributeType.Customer, id.ToString), CustomerProperty).Value.type)
        Assert.Equal("systemuser", DirectCast(make(AttributeType.Owner, id.ToString), OwnerProperty).Value.type)
        Assert.Equal(id, DirectCast(make(AttributeType.PrimaryKey, id.ToString), KeyProperty).Value.Value)
        Assert.Equal("some text", DirectCast(make(AttributeType.Memo, "some text"), StringProperty).Value)
        Assert.Null(make(AttributeType.Virtual, "x"))
        ' Party-list entries are separated by "#" and each becomes an activityparty entity. Index
        ' 1 is the second entry.
        Dim party As DynamicEntityArrayProperty = make(AttributeType.PartyList, "contact/" & id.ToString & "#account/" & id.ToString)
        Assert.Equal("activityparty", party.Value(1).Name)
    End Sub
End Class
