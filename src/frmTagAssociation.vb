' A form that lists asset and employee records from the database manager in two list views, lets
' the user add, edit or delete them through dialog forms, and opens a tag-reading dialog. On load,
' LoadAssets and LoadEmployees each clear their list, fetch every record, wrap each one in a
' ListViewItem that keeps the record in its Tag, and update a count label. Selecting exactly one
' row copies its record into Globals.SysMgr.CurrentAsset or CurrentEmployee. The edit buttons and
' double-clicks pass that shared value to the dialog, not the list selection itself. After any
' dialog or delete, the affected list is reloaded from the database.
Imports NorthernApex
Imports NorthernApex.Logger

Public Class frmTagAssociation
    Private CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' A single sorter instance serves both list views, so its SortColumn and Order carry over
    ''' between them. For example, if column 2 of lvAssets is sorted ascending, a first click on
    ''' column 2 of lvEmployees matches SortColumn and sorts that list descending.
    ''' </summary>
    Private lvwColumnSorter As ListViewColumnSorter


    Private Sub frmTagAssociation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub frmTagAssociation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title shows whether the application is running in disconnected mode.
        If Globals.WORKING_DISCONNECTED Then
            Me.Text = "Tag Association - Diconnected"

        Else
            Me.Text = "Tag Association"

        End If

        ' Both lists are filled before the sorter is created and attached.
        LoadAssets()
        LoadEmployees()

        ' setup column sorting
        lvwColumnSorter = New ListViewColumnSorter()
        ' Assign the ListViewColumnSorter to the ListView.
        lvAssets.ListViewItemSorter = lvwColumnSorter
        ' Both list views share the same sorter instance, which the two ColumnClick handlers
        ' modify.
        lvEmployees.ListViewItemSorter = lvwColumnSorter
    End Sub

    Private Sub LoadEmployees()
        Try

            Dim EmpList As List(Of EmployeeRecord)
            Dim emp As EmployeeRecord

            ' Clearing first means a reload after an add, edit or delete replaces the rows instead
            ' of appending duplicates.
            lvEmployees.Items.Clear()

            ' A Nothing result adds no rows, so the label then reads "0 Employee Records".
            EmpList = Globals.SysMgr.DBMgr.GetAllEmployees()

            If EmpList IsNot Nothing Then
                For Each emp In EmpList
                    lvEmployees.Items.Add(CreateListViewItemFromEmployeeRecord(emp))
                Next
            End If

            lblEmployeeCount.Text = lvEmployees.Items.Count.ToString & " Employee Records"

        Catch ex As Exception
            ' Any failure is shown in a message box. Rows already added stay in the list, and the
            ' count label keeps its previous text.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub LoadAssets()
        Try

            Dim AssList As List(Of AssetRecord)
            Dim ass As AssetRecord

            ' As in LoadEmployees, the list is cleared before refilling so repeated reloads stay
            ' in step with the database.
            lvAssets.Items.Clear()

            AssList = Globals.SysMgr.DBMgr.GetAllAssets()

            If AssList IsNot Nothing Then
                For Each ass In AssList
                    lvAssets.Items.Add(CreateListViewItemFromAssetRecord(ass))
                Next
            End If

            lblAssetCount.Text = lvAssets.Items.Count.ToString & " Asset Records"

        Catch ex As Exception
            ' Load errors are shown to the user, as in LoadEmployees; the count label is left
            ' unchanged.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function CreateListViewItemFromAssetRecord(ByVal AssRec As AssetRecord) As ListViewItem
        Dim lvItem As ListViewItem = Nothing
        Try
            ' The column order is TagID, SerialNumber, Type, Disposition, Shift, and the sorter's
            ' column index refers to this order. The record is stored in Tag so selection and
            ' delete handlers can get it back from the row.
            lvItem = New ListViewItem(New String() {AssRec.TagID, AssRec.SerialNumber, AssRec.Type, AssRec.Disposition, AssRec.Shift})
            lvItem.Tag = AssRec

            Return lvItem

        Catch ex As Exception
            ' On error the item is only logged, with no message to the user.
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error Creating ListViewItem:  {0}", ex.Message)
        Finally

            ' On the error path the Finally assignment supplies the return value: lvItem as far as
            ' it was built, or Nothing if construction threw.
            CreateListViewItemFromAssetRecord = lvItem

        End Try

    End Function

    Private Function CreateListViewItemFromEmployeeRecord(ByVal EmpRec As EmployeeRecord) As ListViewItem
        Dim lvItem As ListViewItem = Nothing
        Try
            ' Employee columns are TagID, FirstName, LastName, Shift. Firearms instructors are
            ' drawn in navy so they stand out in the list.
            lvItem = New ListViewItem(New String() {EmpRec.TagID, EmpRec.FirstName, EmpRec.LastName, EmpRec.Shift})
            If EmpRec.FirearmsInstructor Then lvItem.ForeColor = Color.Navy
            lvItem.Tag = EmpRec
            Return lvItem

        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error Creating ListViewItem:  {0}", ex.Message)
        Finally

            ' As with assets, an error returns lvItem as far as it was built, or Nothing.
            CreateListViewItemFromEmployeeRecord = lvItem

        End Try

    End Function


#Region " Asset Button Processing "

    ''' <summary>
    ''' Opens an empty asset editor as a modal dialog and disposes it when it closes.
    ''' </summary>
    Private Sub btnNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewAsset.Click

        Try
            Dim frm As New frmEditAsset
            Using frm
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    LoadAssets()
                Else
                    ' Cancelled

                End If
            End Using

            ' The asset list is reloaded after the dialog closes, whether it was accepted or
            ' cancelled.
            LoadAssets()

        Catch ex As Exception
            ' Failures here are logged only, with no message box, unlike the delete handlers.
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error closing new asset form:  {0}", ex.Message)

        End Try

    End Sub

    Private Sub btnEditAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditAsset.Click

        Try
            Dim frm As frmEditAsset

            ' With no selection or several rows selected, the button does nothing and shows no
            ' message.
            If lvAssets.SelectedItems.Count = 1 Then
                ' The editor receives Globals.SysMgr.CurrentAsset, which
                ' lvAssets_SelectedIndexChanged sets when exactly one row is selected, not the row
                ' read here.
                frm = New frmEditAsset(Globals.SysMgr.CurrentAsset)

                Using frm
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    Else
                        ' Cancelled
                    End If
                End Using

                ' The list is reloaded whatever the dialog result, so saved changes appear.
                LoadAssets()
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error in Edit Asset form:  {0}", ex.Message)

        End Try

    End Sub
#End Region  ' Asset Button Processing

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clicking column 0 twice sorts it ascending, then descending. Clicking column 3 after that
    ''' switches to column 3 ascending.
    ''' </summary>
    Private Sub lvAssets_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvAssets.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.lvAssets.Sort()

    End Sub

    Private Sub lvAssets_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAssets.DoubleClick
        ' The double-click reuses the edit handler, which never reads its sender or event
        ' arguments, so passing Nothing is enough.
        btnEditAsset_Click(Nothing, Nothing)
    End Sub

    Private Sub btnDeleteAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAsset.Click
        Try
            If lvAssets.SelectedItems.Count = 1 Then
                ' The current asset is set again from the selected row's Tag just before deleting,
                ' so the AssetID comes from the row actually selected.
                Globals.SysMgr.CurrentAsset = lvAssets.SelectedItems(0).Tag

                ' A False result from the delete shows an error and leaves the list as it was,
                ' without a reload.
                If Globals.SysMgr.DBMgr.DeleteAssetByID(Globals.SysMgr.CurrentAsset.AssetID) Then
                    LoadAssets()
                Else
                    MsgBox("Error Deleting asset")
                End If
            Else
                MsgBox("You must select ONE asset to delete")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When no rows or several rows are selected, CurrentAsset keeps the last single selection.
    ''' </summary>
    Private Sub lvAssets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAssets.SelectedIndexChanged
        If lvAssets.SelectedItems.Count = 1 Then
            Globals.SysMgr.CurrentAsset = lvAssets.SelectedItems(0).Tag
        Else

        End If

    End Sub

#Region " Employee Buttons "

    Private Sub btnExitEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitEmployee.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens an empty employee editor, then reloads the employee list whatever the dialog result.
    ''' </summary>
    Private Sub btnNewEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewEmployee.Click

        Try
            Dim frm As New frmEditEmployee
            Using frm
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Else
                    ' Cancelled
                End If
            End Using

            LoadEmployees()

        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error closing new asset form:  {0}", ex.Message)

        End Try
    End Sub

    Private Sub btnEditEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditEmployee.Click

        Try
            Dim frm As frmEditEmployee

            If lvEmployees.SelectedItems.Count = 1 Then
                ' The editor receives Globals.SysMgr.CurrentEmployee, set by
                ' lvEmployees_SelectedIndexChanged when exactly one row was selected.
                frm = New frmEditEmployee(Globals.SysMgr.CurrentEmployee)

                Using frm
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Else
                        ' Cancelled
                    End If
                End Using

                LoadEmployees()
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.SEVERE, "Error in Edit Asset form:  {0}", ex.Message)

        End Try

    End Sub

    Private Sub btnDeleteEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteEmployee.Click
        Try
            If lvEmployees.SelectedItems.Count = 1 Then
                ' The current employee is set from the selected row's Tag just before deleting, so
                ' the database ID matches the visible selection.
                Globals.SysMgr.CurrentEmployee = lvEmployees.SelectedItems(0).Tag

                ' Employees are deleted by DB_ID. A False result shows an error and skips the
                ' reload.
                If Globals.SysMgr.DBMgr.DeleteEmployeeById(Globals.SysMgr.CurrentEmployee.DB_ID) Then
                    LoadEmployees()
                Else
                    MsgBox("Error Deleting employee")
                End If
            Else
                MsgBox("You must select ONE employee to delete")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same shared sorter as lvAssets, so a column index and direction set on one list
    ''' affect the next click on the other.
    ''' </summary>
    Private Sub lvEmployees_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvEmployees.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.lvEmployees.Sort()
    End Sub

    Private Sub lvEmployees_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEmployees.DoubleClick
        ' Double-clicking a row runs the edit handler, which again requires exactly one selected
        ' row.
        btnEditEmployee_Click(Nothing, Nothing)
    End Sub

    Private Sub lvEmployees_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEmployees.SelectedIndexChanged

        ' Any exception is swallowed, leaving CurrentEmployee at its previous value.
        Try
            If lvEmployees.SelectedItems.Count = 1 Then
                Globals.SysMgr.CurrentEmployee = lvEmployees.SelectedItems(0).Tag
            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region  ' Employee Buttons

    Private Sub btnReadTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadTag.Click
        ' Opens the tag-reading dialog modally and disposes it on close. Its result is not used,
        ' and neither list is reloaded.
        Using f As New frmReadTag
            f.ShowDialog()
        End Using

    End Sub

    Private Sub btnReadTag2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadTag2.Click
        ' Does the same as btnReadTag_Click.
        Using f As New frmReadTag
            f.ShowDialog()
        End Using

    End Sub
End Class
