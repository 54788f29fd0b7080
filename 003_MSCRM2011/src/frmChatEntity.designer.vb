<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChatEntity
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
        Me.txtEntity = New System.Windows.Forms.TextBox()
        Me.GridFields = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.CRMField = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WhosOnField = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.GridFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtEntity
        '
        Me.txtEntity.Location = New System.Drawing.Point(51, 8)
        Me.txtEntity.Name = "txtEntity"
        Me.txtEntity.Size = New System.Drawing.Size(203, 20)
        Me.txtEntity.TabIndex = 0
        '
        'GridFields
        '
        Me.GridFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridFields.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CRMField, Me.WhosOnField})
        Me.GridFields.Location = New System.Drawing.Point(12, 34)
        Me.GridFields.MultiSelect = False
        Me.GridFields.Name = "GridFields"
        Me.GridFields.ShowEditingIcon = False
        Me.GridFields.Size = New System.Drawing.Size(242, 196)
        Me.GridFields.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Entity"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(135, 236)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(119, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 236)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(119, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'CRMField
        '
        Me.CRMField.Frozen = True
        Me.CRMField.HeaderText = "CRMField"
        Me.CRMField.Name = "CRMField"
        '
        'WhosOnField
        '
        Me.WhosOnField.Frozen = True
        Me.WhosOnField.HeaderText = "WhosOn Field"
        Me.WhosOnField.Items.AddRange(New Object() {"friendlyname|Friendly Name", "phone|Telephone", "email|Email", "company|Company", "fax|Fax", "webaddress|Web Address", "street|Street", "city|City", "postalcode|Postal Code", "country|Country", "notes|Notes"})
        Me.WhosOnField.Name = "WhosOnField"
        Me.WhosOnField.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WhosOnField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'frmChatEntity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(265, 269)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GridFields)
        Me.Controls.Add(Me.txtEntity)
        Me.Name = "frmChatEntity"
        Me.Text = "Set Chat from Entity"
        CType(Me.GridFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEntity As System.Windows.Forms.TextBox
    Friend WithEvents GridFields As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents CRMField As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WhosOnField As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
