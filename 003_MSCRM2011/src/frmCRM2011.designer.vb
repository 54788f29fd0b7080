<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCRM2011
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCRM2011))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.chkNoContact = New System.Windows.Forms.CheckBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.groupChat = New System.Windows.Forms.GroupBox()
        Me.txtActivityName = New System.Windows.Forms.TextBox()
        Me.radActivity = New System.Windows.Forms.RadioButton()
        Me.radCase = New System.Windows.Forms.RadioButton()
        Me.radAnnotation = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtOrgUrl = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.groupChat.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(12, 12)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(230, 26)
        Me.btnSearch.TabIndex = 0
        Me.btnSearch.Text = "Configure Search Options"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 267)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(111, 25)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chkNoContact
        '
        Me.chkNoContact.AutoSize = True
        Me.chkNoContact.Location = New System.Drawing.Point(12, 244)
        Me.chkNoContact.Name = "chkNoContact"
        Me.chkNoContact.Size = New System.Drawing.Size(127, 17)
        Me.chkNoContact.TabIndex = 1
        Me.chkNoContact.Text = "Disable Contact Form"
        Me.chkNoContact.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Items.AddRange(New Object() {"Account", "Contact", "Lead"})
        Me.ListBox1.Location = New System.Drawing.Point(12, 57)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(230, 30)
        Me.ListBox1.TabIndex = 3
        Me.ListBox1.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(15, 57)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(230, 26)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Edit Chat Mapping"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 56)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(230, 26)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Edit"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Entity Mappings:"
        Me.Label1.Visible = False
        '
        'groupChat
        '
        Me.groupChat.Controls.Add(Me.txtActivityName)
        Me.groupChat.Controls.Add(Me.radActivity)
        Me.groupChat.Controls.Add(Me.radCase)
        Me.groupChat.Controls.Add(Me.radAnnotation)
        Me.groupChat.Location = New System.Drawing.Point(12, 130)
        Me.groupChat.Name = "groupChat"
        Me.groupChat.Size = New System.Drawing.Size(230, 108)
        Me.groupChat.TabIndex = 11
        Me.groupChat.TabStop = False
        Me.groupChat.Text = "Chat Creates:"
        '
        'txtActivityName
        '
        Me.txtActivityName.Location = New System.Drawing.Point(88, 63)
        Me.txtActivityName.Name = "txtActivityName"
        Me.txtActivityName.Size = New System.Drawing.Size(119, 20)
        Me.txtActivityName.TabIndex = 14
        Me.txtActivityName.Text = "psl_webchat"
        '
        'radActivity
        '
        Me.radActivity.AutoSize = True
        Me.radActivity.Location = New System.Drawing.Point(15, 65)
        Me.radActivity.Name = "radActivity"
        Me.radActivity.Size = New System.Drawing.Size(59, 17)
        Me.radActivity.TabIndex = 13
        Me.radActivity.TabStop = True
        Me.radActivity.Text = "Activity"
        Me.radActivity.UseVisualStyleBackColor = True
        '
        'radCase
        '
        Me.radCase.AutoSize = True
        Me.radCase.Location = New System.Drawing.Point(15, 42)
        Me.radCase.Name = "radCase"
        Me.radCase.Size = New System.Drawing.Size(183, 17)
        Me.radCase.TabIndex = 12
        Me.radCase.TabStop = True
        Me.radCase.Text = "Case (only for Account / Contact)"
        Me.radCase.UseVisualStyleBackColor = False
        '
        'radAnnotation
        '
        Me.radAnnotation.AutoSize = True
        Me.radAnnotation.Location = New System.Drawing.Point(15, 19)
        Me.radAnnotation.Name = "radAnnotation"
        Me.radAnnotation.Size = New System.Drawing.Size(96, 17)
        Me.radAnnotation.TabIndex = 11
        Me.radAnnotation.TabStop = True
        Me.radAnnotation.Text = "Note on record"
        Me.radAnnotation.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(131, 267)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(111, 25)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtOrgUrl
        '
        Me.txtOrgUrl.Location = New System.Drawing.Point(121, 104)
        Me.txtOrgUrl.MaxLength = 250
        Me.txtOrgUrl.Name = "txtOrgUrl"
        Me.txtOrgUrl.Size = New System.Drawing.Size(121, 20)
        Me.txtOrgUrl.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Organization For Url:"
        '
        'frmCRM2011
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(254, 304)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtOrgUrl)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.groupChat)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.chkNoContact)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCRM2011"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CRM 2011 Config"
        Me.groupChat.ResumeLayout(False)
        Me.groupChat.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkNoContact As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents groupChat As System.Windows.Forms.GroupBox
    Friend WithEvents txtActivityName As System.Windows.Forms.TextBox
    Friend WithEvents radActivity As System.Windows.Forms.RadioButton
    Friend WithEvents radCase As System.Windows.Forms.RadioButton
    Friend WithEvents radAnnotation As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtOrgUrl As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
