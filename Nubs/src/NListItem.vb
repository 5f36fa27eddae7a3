''' <summary>
''' Adds no members, so it behaves exactly like its base ListViewItem.
''' </summary>
Public Class NListItem
    Inherits ListViewItem

End Class
