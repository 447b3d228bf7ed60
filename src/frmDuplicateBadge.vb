' Placeholder until the form is written.
Public Class frmDuplicateBadge
    Inherits System.Windows.Forms.Form
End Class
