' Placeholder until the form is written.
Public Class frmAssetReport
    Inherits System.Windows.Forms.Form
End Class
