''' <summary>
''' Shows the prompt it is given above a masked password box; PW returns what was typed.
''' </summary>
Public Class frmPWEntry

    Public Sub New(ByVal Prompt As String)
        InitializeComponent()
        Me.lblPrompt.Text = Prompt
    End Sub

    Public ReadOnly Property PW() As String
        Get
            Return Me.txtPW.Text
        End Get
    End Property
End Class
