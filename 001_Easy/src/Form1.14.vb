Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Mono raises only the item's Click, not ItemClicked, when Enter picks a menu item.
    Private Sub CmExtras_ItemAdded(sender As Object, e As ToolStripItemEventArgs) Handles CmExtras.ItemAdded
        AddHandler e.Item.Click, Sub(s, a) CmExtras_ItemClicked(CmExtras, New ToolStripItemClickedEventArgs(s))
    End Sub

End Class
