''' <summary>
''' Lets the user edit per-entity search mappings on a private copy and writes them to the shared
''' settings only when OK is pressed. Load clones the settings' mapping table into LocalSettings and
''' fills the list from SearchTypeList. Selecting an item fills the text boxes from its stored
''' mapping or from built-in defaults, Store Fields writes the boxes back into LocalSettings, and OK
''' replaces the shared mappings with the local ones. Cancel hides the form without touching the
''' shared settings.
''' </summary>
Public Class frmSearchOptions
    ''' <summary>
    ''' Keys are lowercased entity type names and values are SearchMapping objects, so every lookup
    ''' lowercases the list item text first.
    ''' </summary>
    Private LocalSettings As Hashtable = New Hashtable

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Hide()

    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' The shared table is emptied before re-adding, so mappings removed here also disappear
        ' from the settings.
        frmCRM2011.GetSettings.GetSearchMappings().Clear()

        For Each key As String In LocalSettings.Keys

            frmCRM2011.GetSettings.AddMapping(LocalSettings(key))

        Next

        If frmCRM2011.GetSettings.GetSearchMappings.Count > 0 Then
            ' The settings' type list is sent as one comma-joined string, for example
            ' "lead,account" becomes "@SEARCHLISTTYPES:lead,account".
            frmCRM2011.SettingsChange("@SEARCHLISTTYPES:" & Join(frmCRM2011.GetSettings.SearchTypeList.ToArray, ","))
        End If

        Me.Hide()

    End Sub

    Private Sub frmSearchOptions_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Clone the search mapping collection
        LocalSettings = CType(frmCRM2011.GetSettings().GetSearchMappings().Clone(), Hashtable)

        ' If the settings hold no types, the list keeps the items it already has.
        If frmCRM2011.GetSettings.SearchTypeList.Count > 0 Then
            Me.ListOptions.Items.Clear()
            For Each L As String In frmCRM2011.GetSettings.SearchTypeList

                Me.ListOptions.Items.Add(L)

            Next
        End If

    End Sub

    Private Sub ListOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListOptions.SelectedIndexChanged

        Dim entity As SearchMapping

        If Me.ListOptions.SelectedItem IsNot Nothing Then

            If LocalSettings.ContainsKey(Me.ListOptions.SelectedItem.ToString.ToLower) Then

                entity = LocalSettings(Me.ListOptions.SelectedItem.ToString.ToLower)

                'Fill the appropriate fields
                txtFields.Text = Join(entity.ColumnFields.ToArray, ",")
                txtHeadings.Text = Join(entity.ColumnHeaders.ToArray, ",")
                txtSearch.Text = Join(entity.SearchFields.ToArray, ",")
                txtFetchXML.Text = entity.FetchXML
                ' A mapping that has FetchXML opens on the FetchXML tab.
                If Len(entity.FetchXML) > 0 Then
                    tabFetchXML.Select()
                End If
                txtFieldToUpdate.Text = entity.SaveToField

                txtFields.Enabled = True
                txtHeadings.Enabled = True
                txtSearch.Enabled = True
                txtFetchXML.Enabled = True
                txtFieldToUpdate.Enabled = True
                btnStoreFields.Enabled = True

                ' Returning here skips the default-filling branch below.
                Return

            Else

                txtFields.Text = ""
                txtHeadings.Text = ""
                txtSearch.Text = ""
                txtFetchXML.Text = ""
                txtFieldToUpdate.Text = ""

                ' Types with no stored mapping get suggested fields for lead, account, contact and
                ' incident, and any other name leaves the boxes empty. These defaults are only
                ' displayed and are not saved until Store Fields is pressed.
                Select Case Me.ListOptions.SelectedItem.ToString.ToLower
                    Case "lead"
                        txtSearch.Text = "firstname,lastname,companyname,emailaddress1"
                        txtHeadings.Text = "Name,Company,Email,Country,City"
                        txtFields.Text = "lastname,companyname,emailaddress1,address1_country,address1_city"
                    Case "account"
                        txtSearch.Text = "name,emailaddress1"
                        txtHeadings.Text = "Name,Email,Country,City"
                        txtFields.Text = "name,emailaddress1,address1_country,address1_city"
                    Case "contact"
                        txtSearch.Text = "firstname,lastname,emailaddress1"
                        txtHeadings.Text = "Name,Email,Country,City"
                        txtFields.Text = "lastname,emailaddress1,address1_country,address1_city"
                    Case "incident"
                        txtSearch.Text = "ticketnumber,title"
                        txtHeadings.Text = "Ticket Number,Title"
                        txtFields.Text = ""
                End Select

                txtFields.Enabled = True
                txtHeadings.Enabled = True
                txtSearch.Enabled = True
                txtFetchXML.Enabled = True
                txtFieldToUpdate.Enabled = True
                btnStoreFields.Enabled = True

            End If
        Else
            ' With nothing selected, for example after Remove or Reset, editing is disabled.
            txtFields.Enabled = False
            txtHeadings.Enabled = False
            txtSearch.Enabled = False
            txtFetchXML.Enabled = False
            txtFieldToUpdate.Enabled = False
            btnStoreFields.Enabled = False

            txtFields.Text = ""
            txtHeadings.Text = ""
            txtSearch.Text = ""
        End If

    End Sub

    Private Sub btnStoreFields_Click(sender As Object, e As EventArgs) Handles btnStoreFields.Click

        Dim entity As New SearchMapping

        If Me.ListOptions.SelectedItem IsNot Nothing Then

            entity.EntityType = Me.ListOptions.SelectedItem.ToString.ToLower

            ' FetchXML wins: when it is filled in, the search field list is left empty. A blank
            ' box still splits into one empty string, so an empty Fields box stores a single ""
            ' column.
            If txtFetchXML.Text = "" Then
                entity.SearchFields.AddRange(txtSearch.Text.Split(","c))
            Else
                entity.FetchXML = txtFetchXML.Text
            End If

            entity.ColumnFields.AddRange(txtFields.Text.Split(","c))
            entity.ColumnHeaders.AddRange(txtHeadings.Text.Split(","c))
            entity.SaveToField = txtFieldToUpdate.Text

            ' This replaces any earlier mapping stored for the same type.
            LocalSettings(entity.EntityType) = entity

        End If

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' A new type goes into the list only, and it has no mapping until its fields are stored.
        If Me.txtNew.Text.Length > 0 Then
            Me.ListOptions.Items.Add(Me.txtNew.Text)
            Me.txtNew.Text = ""
        End If

    End Sub


    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click

        If Me.ListOptions.SelectedItem IsNot Nothing Then
            Dim ToRemove As String = CStr(Me.ListOptions.SelectedItem)
            Me.ListOptions.Items.Remove(ToRemove)
            ' The key is lowercased to match the way Store Fields stores it.
            LocalSettings.Remove(ToRemove.ToLower)
        End If

    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click

        ' Only the list is cleared, so LocalSettings keeps its mappings and OK still commits them.
        Me.ListOptions.Items.Clear()

    End Sub

End Class
