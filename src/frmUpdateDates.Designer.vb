<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateDates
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
        Me.lvAssets = New System.Windows.Forms.ListView()
        Me.chDescription = New System.Windows.Forms.ColumnHeader()
        Me.chSerialNumber = New System.Windows.Forms.ColumnHeader()
        Me.chShift = New System.Windows.Forms.ColumnHeader()
        Me.chInspectionDate = New System.Windows.Forms.ColumnHeader()
        Me.chTestFireDate = New System.Windows.Forms.ColumnHeader()
        Me.chCleaningDate = New System.Windows.Forms.ColumnHeader()
        Me.dtpInspectionDAte = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtpTestFireDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpCleaningDate = New System.Windows.Forms.DateTimePicker()
        Me.btnUpdateInspection = New System.Windows.Forms.Button()
        Me.btnSaveTestFire = New System.Windows.Forms.Button()
        Me.btnSaveCleaning = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvAssets
        '
        Me.lvAssets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chDescription, Me.chSerialNumber, Me.chShift, Me.chInspectionDate, Me.chTestFireDate, Me.chCleaningDate})
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.Location = New System.Drawing.Point(6, 10)
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(560, 466)
        Me.lvAssets.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvAssets.TabIndex = 0
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        '
        'chDescription
        '
        Me.chDescription.Text = "Description"
        Me.chDescription.Width = 129
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial Number"
        Me.chSerialNumber.Width = 81
        '
        'chShift
        '
        Me.chShift.Text = "Shift"
        Me.chShift.Width = 70
        '
        'chInspectionDate
        '
        Me.chInspectionDate.Text = "Inspection Date"
        Me.chInspectionDate.Width = 88
        '
        'chTestFireDate
        '
        Me.chTestFireDate.Text = "Test Fire Date"
        Me.chTestFireDate.Width = 91
        '
        'chCleaningDate
        '
        Me.chCleaningDate.Text = "Cleaning Date"
        Me.chCleaningDate.Width = 86
        '
        'dtpInspectionDAte
        '
        Me.dtpInspectionDAte.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDAte.Location = New System.Drawing.Point(597, 50)
        Me.dtpInspectionDAte.Name = "dtpInspectionDAte"
        Me.dtpInspectionDAte.Size = New System.Drawing.Size(108, 20)
        Me.dtpInspectionDAte.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(594, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Inpection Date"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(594, 212)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Test Fire date"
        '
        'dtpTestFireDate
        '
        Me.dtpTestFireDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTestFireDate.Location = New System.Drawing.Point(597, 228)
        Me.dtpTestFireDate.Name = "dtpTestFireDate"
        Me.dtpTestFireDate.Size = New System.Drawing.Size(108, 20)
        Me.dtpTestFireDate.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(594, 380)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Cleaning"
        '
        'dtpCleaningDate
        '
        Me.dtpCleaningDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCleaningDate.Location = New System.Drawing.Point(597, 396)
        Me.dtpCleaningDate.Name = "dtpCleaningDate"
        Me.dtpCleaningDate.Size = New System.Drawing.Size(108, 20)
        Me.dtpCleaningDate.TabIndex = 11
        '
        'btnUpdateInspection
        '
        Me.btnUpdateInspection.Location = New System.Drawing.Point(606, 76)
        Me.btnUpdateInspection.Name = "btnUpdateInspection"
        Me.btnUpdateInspection.Size = New System.Drawing.Size(77, 24)
        Me.btnUpdateInspection.TabIndex = 15
        Me.btnUpdateInspection.Text = "Save"
        Me.btnUpdateInspection.UseVisualStyleBackColor = True
        '
        'btnSaveTestFire
        '
        Me.btnSaveTestFire.Location = New System.Drawing.Point(605, 254)
        Me.btnSaveTestFire.Name = "btnSaveTestFire"
        Me.btnSaveTestFire.Size = New System.Drawing.Size(77, 24)
        Me.btnSaveTestFire.TabIndex = 16
        Me.btnSaveTestFire.Text = "Save"
        Me.btnSaveTestFire.UseVisualStyleBackColor = True
        '
        'btnSaveCleaning
        '
        Me.btnSaveCleaning.Location = New System.Drawing.Point(606, 422)
        Me.btnSaveCleaning.Name = "btnSaveCleaning"
        Me.btnSaveCleaning.Size = New System.Drawing.Size(77, 24)
        Me.btnSaveCleaning.TabIndex = 17
        Me.btnSaveCleaning.Text = "Save"
        Me.btnSaveCleaning.UseVisualStyleBackColor = True
        '
        'frmUpdateDates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(731, 485)
        Me.Controls.Add(Me.btnSaveCleaning)
        Me.Controls.Add(Me.btnSaveTestFire)
        Me.Controls.Add(Me.btnUpdateInspection)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dtpCleaningDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dtpTestFireDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpInspectionDAte)
        Me.Controls.Add(Me.lvAssets)
        Me.Name = "frmUpdateDates"
        Me.Text = "Update Dates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents dtpInspectionDAte As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtpTestFireDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtpCleaningDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnUpdateInspection As System.Windows.Forms.Button
    Friend WithEvents btnSaveTestFire As System.Windows.Forms.Button
    Friend WithEvents btnSaveCleaning As System.Windows.Forms.Button
    Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInspectionDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTestFireDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCleaningDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chShift As System.Windows.Forms.ColumnHeader
End Class
