Imports System.IO

''' <summary>
''' Lists the checked-out assets of one asset type, with who has each, for what, where, who
''' authorized it and since when. A type containing "Radio" is chosen first.
''' </summary>
Public Class frmAssetReport

    ''' <summary>
    ''' Fixed name in the temp folder, overwritten by every report from this form.
    ''' </summary>
    Dim TempFile As String = Path.GetTempPath + "AssetReport.html"

    Private Sub frmAssetReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim AssTypes As List(Of String) = Globals.SysMgr.DBMgr.GetAllAssetTypes
            cboAssetTypes.Items.AddRange(AssTypes.ToArray)

            ' Selecting a type raises SelectedIndexChanged, which writes the report. The first type
            ' containing "Radio" is chosen, else the first type.
            If AssTypes.Count > 0 Then
                cboAssetTypes.SelectedIndex = Math.Max(0, AssTypes.FindIndex(Function(t) t.ToUpper.Contains("RADIO")))
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cboAssetTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssetTypes.SelectedIndexChanged
        Dim HTML As String = ""

        Try
            HTML = "<html><head><title> " & Net.WebUtility.HtmlEncode(cboAssetTypes.Text) & ":  Checked Out Assets</title></head>" & _
                   "<body><p><table border=""1"" style=""width:100%;font-family: Verdana; border-style: solid; border-color: Black"">" & _
                   "<tr><th>Serial Number</th><th>Assigned To</th><th>Checked Out For</th><th>Location</th>" & _
                   "<th>Authorized By</th><th>Date Checked Out</th></tr>"

            For Each ass As AssetRecord In Globals.SysMgr.DBMgr.GetSpecificAssets(cboAssetTypes.Text)
                HTML &= "<tr align=""center""> <td> <b>" & Net.WebUtility.HtmlEncode(ass.SerialNumber) & "</b></td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.CurrentUser.FullName) & "</td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.CheckedOutFor) & "</td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.CheckedOutLocation) & "</td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.AuthorizedBy) & "</td>"
                HTML &= "<td>" & ass.DateCHeckedOut.ToString & "</td></tr>"
            Next

            HTML &= "</TABLE></BODY></HTML>"

            File.WriteAllText(TempFile, HTML)
            WB.Navigate(TempFile)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' Mono's WebBrowser has no Print; without this catch the error closes the program.
            WB.Print()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
