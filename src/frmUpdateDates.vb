''' <summary>
''' Lets the user pick an asset and change its inspection, test-fire or cleaning date. On load the
''' list is filled from the database manager, with each row carrying its AssetRecord in Tag.
''' Selecting a row makes that record current and copies its dates into the pickers. Each save
''' button writes one picker back into the current record, passes it to UpdateAsset, and reloads the
''' whole list when that returns True.
''' </summary>
Public Class frmUpdateDates
    Private AllAssets As List(Of AssetRecord)
    Private CurrentAss As AssetRecord
    ''' <summary>
    ''' Set only by the SystemManager constructor; inside this form it hides the module-level SysMgr
    ''' from Globals.
    ''' </summary>
    Private SysMgr As SystemManager

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal SysManager As SystemManager)
        InitializeComponent()
        SysMgr = SysManager
    End Sub


    Private Sub frmUpdateDates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadAssets()
    End Sub

    Private Sub LoadAssets()
        Dim newLI As ListViewItem = Nothing
        Try
            Me.lvAssets.Items.Clear()

            ' The list is rebuilt from the database on every call, which is how each successful
            ' save refreshes the displayed dates.
            Me.AllAssets = Me.SysMgr.DBMgr.GetAllAssets

            For Each Assets As AssetRecord In Me.AllAssets
                newLI = New ListViewItem(New String() {Assets.Type, Assets.SerialNumber, Assets.Shift, Assets.InspectionDate.ToShortDateString, Assets.TestFireDate.ToShortDateString, Assets.CleaningDate.ToShortDateString})
                ' Keeping the record itself in Tag lets the selection handler recover it without a
                ' lookup.
                newLI.Tag = Assets
                lvAssets.Items.Add(newLI)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnUpdateInspection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateInspection.Click
        Try
            ' The in-memory record changes before the update call, so after a False result it
            ' keeps the new date while the list still shows the old one.
            CurrentAss.InspectionDate = Me.dtpInspectionDAte.Value

            If Me.SysMgr.DBMgr.UpdateAsset(CurrentAss) = False Then
                MsgBox("Inspection Date was not updated properly")
                Return
            End If

            LoadAssets()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lvAssets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAssets.SelectedIndexChanged
        Try
            If Me.lvAssets.SelectedItems Is Nothing Then Return
            ' Changing rows can raise this event with nothing selected while the old row is
            ' deselected; that case is skipped.
            If Me.lvAssets.SelectedItems.Count <= 0 Then Return

            Me.CurrentAss = CType(Me.lvAssets.SelectedItems(0).Tag, AssetRecord)

            dtpInspectionDAte.Value = Me.CurrentAss.InspectionDate
            dtpCleaningDate.Value = Me.CurrentAss.CleaningDate
            dtpTestFireDate.Value = Me.CurrentAss.TestFireDate

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSaveTestFire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveTestFire.Click
        Try
            CurrentAss.TestFireDate = Me.dtpTestFireDate.Value

            If Me.SysMgr.DBMgr.UpdateAsset(CurrentAss) = False Then
                MsgBox("Test Fire Date was not updated")
                Return
            End If

            LoadAssets()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSaveCleaning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveCleaning.Click
        Try
            CurrentAss.CleaningDate = Me.dtpCleaningDate.Value

            If Me.SysMgr.DBMgr.UpdateAsset(CurrentAss) = False Then
                MsgBox("Cleaning Date was not updated")
                Return
            End If

            LoadAssets()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
