Imports System.Windows.Forms
Imports Email2DBExchange

''' <summary>
''' The folder picker as a calling program opens it, over the example mailbox through the
''' Exchange stand-in (user ann, password secret).
''' </summary>
Public Class Email2DBExchangeTests
    ''' <summary>
    ''' The mailbox file is found beside the built test assembly. Uri(CodeBase).LocalPath turns the
    ''' assembly's file URI into a plain path. That path is what Open passes as EWSUrl.
    ''' </summary>
    Private ReadOnly Mailbox As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Email2DBExchangeTests).Assembly.CodeBase).LocalPath), "mailbox.xml")

    ''' <summary>
    ''' Show, not ShowDialog, opens the picker without blocking, so the test can inspect the tree
    ''' and press buttons while it is open. Callers dispose the form with Using. Giving another
    ''' password drives the failed sign-in path.
    ''' </summary>
    Private Function Open(ByVal Selected As String, Optional ByVal SingleSelect As Boolean = False, Optional ByVal Password As String = "secret") As frmEmail2DBExchange
        Dim picker As New frmEmail2DBExchange With {.EWSUrl = Mailbox, .UserName = "ann", .Password = Password, .SelectedFoldersXML = Selected, .SingleSelect = SingleSelect}
        picker.Show()
        Return picker
    End Function

    Private Function Tree(ByVal Picker As Form) As TreeView
        ' With True, Controls.Find searches nested containers. Single throws if the name is
        ' missing or appears twice, so a renamed control fails the test at once.
        Return DirectCast(Picker.Controls.Find("TreeFolders", True).Single, TreeView)
    End Function

    Private Function Node(ByVal Picker As Form, ByVal Id As String) As TreeNode
        ' Nodes.Find matches the node's Name, not its Text. Folders are therefore looked up by
        ' their ids.
        Return Tree(Picker).Nodes.Find(Id, True).Single
    End Function

    Private Sub Click(ByVal Picker As Form, ByVal Name As String)
        DirectCast(Picker.Controls.Find(Name, True).Single, Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ShowsMailFoldersUnderTheUserWithInboxSelectedAndPreselection()
        ' The preselection names one nested folder. The test expects that folder checked, the
        ' calendar folder left out of the tree, and Inbox selected rather than the preselected
        ' folder.
        Using picker As frmEmail2DBExchange = Open("<Folder><Id>AAMkProjects</Id><Name>Inbox\Projects</Name></Folder>")
            Dim root As TreeNode = Tree(picker).Nodes.Cast(Of TreeNode).Single
            Assert.Equal("ann", root.Text)
            Assert.Equal({"Inbox", "Sent Items"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal("Archive", Node(picker, "AAMkArchive").FullPath.Split("\"c).Last)
            Assert.Empty(Tree(picker).Nodes.Find("AAMkCalendar", True))
            Assert.True(Node(picker, "AAMkProjects").Checked)
            Assert.Equal("Inbox", Tree(picker).SelectedNode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CheckingAFolderChecksItsChildrenAndOKListsThemAll()
        Using picker As frmEmail2DBExchange = Open("")
            ' Checking Inbox checks its descendants down to Archive, two levels below. Unchecking
            ' Archive alone then leaves Inbox and Projects. OK lists them in tree order, and each
            ' Name is the path joined with backslashes.
            Node(picker, "AAMkInbox").Checked = True
            Assert.True(Node(picker, "AAMkArchive").Checked)
            Node(picker, "AAMkArchive").Checked = False
            Click(picker, "btnOK")
            Assert.Equal(DialogResult.OK, picker.DialogResult)
            Assert.Equal("<Folder><Id>AAMkInbox</Id><Name>Inbox</Name></Folder><Folder><Id>AAMkProjects</Id><Name>Inbox\Projects</Name></Folder>", picker.SelectedFoldersXML)
            Node(picker, "AAMkRoot").Checked = True
            Click(picker, "btnOK")
            ' SelectedFoldersXML is a run of sibling Folder elements rather than one document, so
            ' it is wrapped before parsing. The Q&A folder comes back intact, which shows the
            ' ampersand is escaped in the text.
            Dim folders As XElement = XElement.Parse("<Folders>" & picker.SelectedFoldersXML & "</Folders>")
            Assert.Equal({"Inbox", "Inbox\Projects", "Inbox\Projects\Archive", "Sent Items", "Sent Items\Q&A"}, folders.Elements.Select(Function(f) f.Element("Name").Value))
        End Using
    End Sub

    <Fact>
    Public Sub SingleSelectReturnsTheSelectedFolder()
        ' In single-select mode there are no checkboxes. The preselected id decides which node is
        ' selected, and OK returns that one folder.
        Using picker As frmEmail2DBExchange = Open("<Folder><Id>AAMkSent</Id></Folder>", True)
            Assert.False(Tree(picker).CheckBoxes)
            Assert.Equal("Sent Items", Tree(picker).SelectedNode.Text)
            Click(picker, "btnOK")
            Assert.Equal("<Folder><Id>AAMkSent</Id><Name>Sent Items</Name></Folder>", picker.SelectedFoldersXML)
        End Using
    End Sub

    <Fact>
    Public Sub CancelAndASignInErrorLeaveNothingSelected()
        Using picker As frmEmail2DBExchange = Open("")
            Click(picker, "btnCancel")
            Assert.Equal(DialogResult.Cancel, picker.DialogResult)
            Assert.Equal("", picker.SelectedFoldersXML)
        End Using

        Dim shown As New List(Of String)
        ' A Windows Forms Timer ticks on the UI thread. A message box shown during sign-in pumps
        ' messages, so the tick can close it. Only forms from the Windows Forms assembly itself
        ' are collected, which leaves the picker open.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each message As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Assembly Is GetType(Form).Assembly).ToList
                                        shown.Add(message.GetType.Name)
                                        message.Close()
                                    Next
                                End Sub
        closer.Start()
        Using picker As frmEmail2DBExchange = Open("", Password:="wrong")
            closer.Stop()
            Assert.NotEmpty(shown)
            Assert.Equal(DialogResult.Cancel, picker.DialogResult)
            ' After the failed sign-in the test expects at least one message closed, a Cancel
            ' result and an empty tree.
            Assert.Empty(Tree(picker).Nodes)
        End Using
    End Sub
End Class
