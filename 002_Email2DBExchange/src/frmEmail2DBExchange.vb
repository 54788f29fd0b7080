' Lets the user pick Exchange mail folders over EWS and returns the choice as an XML fragment of
' folder IDs and display paths. The caller sets the public fields before the form loads. Load
' calls Connect, which opens the service and has FillTree walk the mailbox recursively through
' AddFolder, with AddNode placing each mail folder under its parent node. The OK button rewrites
' SelectedFoldersXML from the checked nodes, or from the highlighted node in single-select mode.
Imports System.Net

Public Class frmEmail2DBExchange

    ''' <summary>
    ''' These are set by the caller. SelectedFoldersXML is read as the preselection while filling
    ''' and is overwritten with the new choice on OK.
    ''' </summary>
    Public EWSUrl As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public SelectedFoldersXML As String = ""
    ''' <summary>
    ''' When True the tree has no checkboxes and the highlighted node is the only selection.
    ''' </summary>
    Public SingleSelect As Boolean = False

    Private Service As Independentsoft.Exchange.Service
    Private Connected As Boolean
    Private WhileFilling As Boolean
    ''' <summary>
    ''' Set by Cancel and tested between folders in FillTree and AddFolder. AddNode's DoEvents lets
    ''' the click be handled during a long fill.
    ''' </summary>
    Private Cancelled As Boolean

    Private Shared folderTable As New Hashtable

    ''' <summary>
    ''' Returns True once the service object exists, even when FillTree then reports an error,
    ''' because FillTree handles its own exceptions. The tree and OK stay disabled while filling.
    ''' </summary>
    Private Function Connect() As Boolean

        Try
            Dim cred As New System.Net.NetworkCredential(UserName, Password)
            Service = New Independentsoft.Exchange.Service(EWSUrl, cred)
            Connect = True
            TreeFolders.Enabled = False
            btnOK.Enabled = False
            ' The form is shown and painted before the fetch so that nodes appear as they arrive.
            Me.Show()
            Application.DoEvents()
            WhileFilling = True
            FillTree()
            WhileFilling = False
            TreeFolders.Enabled = True
            btnOK.Enabled = True
        Catch
            MsgBox("Error Connecting To " & EWSUrl & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.OkCancel, "Email2DB")
            Connect = False
            btnOK.Enabled = False
            TreeFolders.Enabled = False
        End Try

    End Function

    Private Sub FillTree()
        TreeFolders.ImageList = ImageList1
        TreeFolders.CheckBoxes = Not SingleSelect
        Try
            ' Each folder returned here is walked in depth by AddFolder.
            Dim response As Independentsoft.Exchange.FindFolderResponse = Service.FindFolder(Independentsoft.Exchange.StandardFolder.MsgFolderRoot)
            For Each currFolder As Independentsoft.Exchange.Folder In response.Folders
                AddFolder(currFolder)
                If Cancelled Then Exit For
            Next
            If TreeFolders.Nodes.Count > 0 Then TreeFolders.Nodes(0).Expand()
        Catch ex As Independentsoft.Exchange.ServiceRequestException
            MsgBox(ex.Message)
            TreeFolders.Enabled = False
            btnOK.Enabled = False
            ' Setting DialogResult closes a modal form with Cancel.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As System.Net.WebException
            MsgBox(ex.Message)
            TreeFolders.Enabled = False
            btnOK.Enabled = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try

    End Sub

    Private Sub AddFolder(ByVal MailFolder As Independentsoft.Exchange.Folder)

        ' A failing property read or request for one folder skips that statement instead of ending
        ' the whole walk.
        On Error Resume Next
        ' Only IPF.Note folders get nodes, but every folder with children is still searched, so
        ' mail folders under other folder types are found.
        If MailFolder.FolderClass = "IPF.Note" Then
            AddNode(MailFolder.FolderId.Id, MailFolder.ParentId.Id, MailFolder.DisplayName)
        End If

        If MailFolder.ChildFolderCount > 0 Then
            Dim response As Independentsoft.Exchange.FindFolderResponse = Service.FindFolder(MailFolder.FolderId)
            For Each currFolder As Independentsoft.Exchange.Folder In response.Folders
                If Cancelled Then Exit For
                AddFolder(currFolder)
            Next
        End If

    End Sub

    Private Sub AddNode(ByVal ID As String, ByVal ParentID As String, ByVal Text As String)
        Try
            Dim inbox As TreeNode = Nothing
            Dim newNode As TreeNode

            ' Find matches node keys at every depth, and keys are folder IDs.
            Dim nodes() As TreeNode = TreeFolders.Nodes.Find(ID, True)

            ' The ID is already in the tree, so only the text is updated.
            If nodes.GetUpperBound(0) <> -1 Then
                newNode = nodes(0)
                newNode.Text = Text
            Else
                nodes = TreeFolders.Nodes.Find(ParentID, True)
                If nodes.GetUpperBound(0) = -1 Then
                    ' The parent has no node, so a root labelled with UserName is created under
                    ' the parent's ID. Top-level folders all share this root, because their common
                    ' parent ID is found on every later call.
                    newNode = TreeFolders.Nodes.Add(ParentID, UserName)
                    newNode.ImageIndex = 2
                Else
                    newNode = nodes(0)
                    newNode.ImageIndex = 1
                End If
                Dim sNode As TreeNode = newNode.Nodes.Add(ID, Text)
                ' AddSelected writes the Tag as the folder ID and skips nodes without one.
                sNode.Tag = ID
                ' Matches the <Id> element written by AddSelected, so an earlier result re-selects
                ' its folders.
                If InStr(SelectedFoldersXML, "<Id>" & ID & "</Id>") > 0 Then
                    If Not SingleSelect Then
                        sNode.Checked = True
                    Else
                        TreeFolders.SelectedNode = sNode
                    End If
                    If TreeFolders.SelectedNode Is Nothing Then TreeFolders.SelectedNode = sNode
                End If
                ' inbox is reset on every call, so it only covers the node just added and is a
                ' fallback highlight when nothing else is selected yet.
                If Mid(sNode.Text.ToLower, 1, 5) = "inbox" Then inbox = sNode
            End If

            If TreeFolders.SelectedNode Is Nothing And Not inbox Is Nothing Then TreeFolders.SelectedNode = inbox

            TreeFolders.Refresh()
            Me.Refresh()
            Application.DoEvents()

        Catch e As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            ' In multi-select every root and descendant is visited depth-first, so the XML follows
            ' tree order.
            SelectedFoldersXML = ""
            If Not SingleSelect Then
                For Each Node As TreeNode In TreeFolders.Nodes
                    If Node.Checked Then AddSelected(Node)
                    GetChildNodes(Node)
                Next
            Else
                If Not TreeFolders.SelectedNode Is Nothing Then AddSelected(TreeFolders.SelectedNode)
            End If
            ' An exception leaves DialogResult unset and the form open.
            DialogResult = Windows.Forms.DialogResult.OK
        Catch
        End Try

    End Sub

    Private Sub GetChildNodes(ByVal currNode As TreeNode)

        For Each child As TreeNode In currNode.Nodes
            If child.Checked Then AddSelected(child)
            GetChildNodes(child)
        Next

    End Sub

    Private Sub AddSelected(ByVal Node As TreeNode)

        ' A root node, labelled with UserName, is no folder and has no Tag.
        If Node.Tag Is Nothing Then Exit Sub
        ' FullPath joins node texts with "\". For example, "UserName\Inbox\Projects" becomes
        ' "Inbox\Projects" once the root label is dropped.
        Dim PrettyPath As String = Node.FullPath
        Dim pos As Integer = InStr(PrettyPath, "\")
        If pos > 0 Then PrettyPath = Mid(PrettyPath, pos + 1)
        SelectedFoldersXML = SelectedFoldersXML & "<Folder><Id>" & Node.Tag & "</Id><Name>" & System.Security.SecurityElement.Escape(PrettyPath) & "</Name></Folder>"

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Cancelled = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmEmail2DBExchange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If EWSUrl.Length > 0 And UserName.Length > 0 Then
            Connect()
        End If

    End Sub

    ''' <summary>
    ''' Copies this node's checked state to all its descendants.
    ''' </summary>
    Private Sub CheckChildNode(ByVal currNode As TreeNode)
        Dim nodeChecked As Boolean = currNode.Checked
        For Each child As TreeNode In currNode.Nodes
            child.Checked = nodeChecked
            CheckChildNode(child)
        Next
    End Sub
    ''' <summary>
    ''' Checks the parent only when all its children are checked, then repeats the test up to the
    ''' root.
    ''' </summary>
    Private Sub CheckParentNode(ByVal currNode As TreeNode)
        Dim parentNode As TreeNode = currNode.Parent
        If Not parentNode Is Nothing Then
            parentNode.Checked = True
            For Each sibling As TreeNode In parentNode.Nodes()
                If Not sibling.Checked Then parentNode.Checked = False : Exit For
            Next
            CheckParentNode(parentNode)
        End If
    End Sub
    Private Sub TreeFolders_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeFolders.AfterCheck
        ' The handler is detached so that setting child.Checked in CheckChildNode does not raise
        ' AfterCheck again for every descendant.
        RemoveHandler TreeFolders.AfterCheck, AddressOf TreeFolders_AfterCheck
        CheckChildNode(e.Node)
        AddHandler TreeFolders.AfterCheck, AddressOf TreeFolders_AfterCheck
    End Sub
End Class
