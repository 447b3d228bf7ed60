' Placeholder until the form is written.
Public Class frmSetup
    Inherits System.Windows.Forms.Form
End Class
