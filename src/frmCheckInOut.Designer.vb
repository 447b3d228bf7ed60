<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckInOut
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatusMessage = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblEmployee = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboCheckedOutFor = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboLocation = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblAuthorizedBy = New System.Windows.Forms.Label
        Me.lvAssets = New System.Windows.Forms.ListView
        Me.chType = New System.Windows.Forms.ColumnHeader
        Me.chSerialNumber = New System.Windows.Forms.ColumnHeader
        Me.chCheckedOutFor = New System.Windows.Forms.ColumnHeader
        Me.chDateOut = New System.Windows.Forms.ColumnHeader
        Me.btnClose = New System.Windows.Forms.Button
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 409)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(561, 30)
        Me.StatusStrip.TabIndex = 0
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 25)
        Me.ToolStripStatusLabel1.Text = "RFID:"
        '
        'tsslReaderStatus
        '
        Me.tsslReaderStatus.AutoSize = False
        Me.tsslReaderStatus.BackColor = System.Drawing.Color.Red
        Me.tsslReaderStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslReaderStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.tsslReaderStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslReaderStatus.Name = "tsslReaderStatus"
        Me.tsslReaderStatus.Size = New System.Drawing.Size(150, 25)
        Me.tsslReaderStatus.Text = "<Status>"
        '
        'tmrScanFlasher
        '
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatusMessage.Location = New System.Drawing.Point(0, 367)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(561, 42)
        Me.lblStatusMessage.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(25, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Employee"
        '
        'lblEmployee
        '
        Me.lblEmployee.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEmployee.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmployee.Location = New System.Drawing.Point(131, 16)
        Me.lblEmployee.Name = "lblEmployee"
        Me.lblEmployee.Size = New System.Drawing.Size(401, 17)
        Me.lblEmployee.TabIndex = 3
        Me.lblEmployee.Text = "Read employee badge"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(25, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Checked Out For"
        '
        'cboCheckedOutFor
        '
        Me.cboCheckedOutFor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckedOutFor.FormattingEnabled = True
        Me.cboCheckedOutFor.Items.AddRange(New Object() {"Duty", "Training", "Misc", "Repair"})
        Me.cboCheckedOutFor.Location = New System.Drawing.Point(131, 44)
        Me.cboCheckedOutFor.Name = "cboCheckedOutFor"
        Me.cboCheckedOutFor.Size = New System.Drawing.Size(203, 21)
        Me.cboCheckedOutFor.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(25, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Location"
        '
        'cboLocation
        '
        Me.cboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocation.FormattingEnabled = True
        Me.cboLocation.Location = New System.Drawing.Point(131, 72)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(203, 21)
        Me.cboLocation.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(25, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Authorized By"
        '
        'lblAuthorizedBy
        '
        Me.lblAuthorizedBy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAuthorizedBy.Location = New System.Drawing.Point(131, 100)
        Me.lblAuthorizedBy.Name = "lblAuthorizedBy"
        Me.lblAuthorizedBy.Size = New System.Drawing.Size(203, 17)
        Me.lblAuthorizedBy.TabIndex = 9
        '
        'lvAssets
        '
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chType, Me.chSerialNumber, Me.chCheckedOutFor, Me.chDateOut})
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.Location = New System.Drawing.Point(28, 130)
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(504, 180)
        Me.lvAssets.TabIndex = 10
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        '
        'chType
        '
        Me.chType.Text = "Asset Type"
        Me.chType.Width = 120
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial Number"
        Me.chSerialNumber.Width = 120
        '
        'chCheckedOutFor
        '
        Me.chCheckedOutFor.Text = "Checked Out For"
        Me.chCheckedOutFor.Width = 100
        '
        'chDateOut
        '
        Me.chDateOut.Text = "Date Out"
        Me.chDateOut.Width = 140
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(441, 318)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 41)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmCheckInOut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PeachPuff
        Me.ClientSize = New System.Drawing.Size(561, 439)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvAssets)
        Me.Controls.Add(Me.lblAuthorizedBy)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboLocation)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboCheckedOutFor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblEmployee)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Controls.Add(Me.StatusStrip)
        Me.Name = "frmCheckInOut"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check In / Check Out"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblEmployee As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCheckedOutFor As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblAuthorizedBy As System.Windows.Forms.Label
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCheckedOutFor As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDateOut As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
