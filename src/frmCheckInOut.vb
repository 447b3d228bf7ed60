' Placeholder until the form is written.
Public Class frmCheckInOut
    Inherits System.Windows.Forms.Form
End Class
