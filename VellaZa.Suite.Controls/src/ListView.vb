''' <summary>
''' The suite's list view: the list view of VellaZa.Suite.Metro (alternate line colour, group
''' helpers, group states, last-column sizing) under this library's name.
''' </summary>
Public Class ListView
    Inherits VellaZa.Suite.Metro.Forms.Controls.Internal.ListView
End Class
