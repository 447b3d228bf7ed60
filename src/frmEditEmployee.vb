' Placeholder until the form is written.
Public Class frmEditEmployee
    Inherits System.Windows.Forms.Form
    Public Sub New()
    End Sub
    Public Sub New(ByVal EmpRec As EmployeeRecord)
    End Sub
End Class
