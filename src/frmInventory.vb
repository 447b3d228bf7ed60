' Placeholder until the form is written.
Public Class frmInventory
    Inherits System.Windows.Forms.Form
End Class
