Public Class frmChatEntity

  Public Sub SetAsNew()
    
  End Sub

  Public Sub SetFromMapping(ByRef MP As MSD2011.EntityMapping)
    
  End Sub

  Private Sub GridFields_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridFields.CellContentClick

  End Sub

  ''' <summary>
  ''' Raised only when the user deletes a row, not when code removes one.
  ''' </summary>
  Private Sub GridFields_UserDeletingRow(sender As Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles GridFields.UserDeletingRow

    ' Remove empty row - this should be considered a mapping up to the Last, but not incl., the first empty.
    If (e.Row.Cells.Item(0).Value Is Nothing OrElse e.Row.Cells.Item(0).Value.ToString.Length = 0) Then
      ' Rows whose CRMField cell is Nothing or empty cannot be deleted; OrElse keeps ToString from
      ' running on Nothing.
      e.Cancel = True
    End If

  End Sub

  Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click

    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()

  End Sub

  Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

End Class
