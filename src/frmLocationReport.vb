' Lets the user pick a location and see, as an HTML table in WB, the asset records checked out to
' it. All records and location names are fetched once through Globals.SysMgr.DBMgr when the form
' loads. Choosing a location filters the cached records, while Show All renders every record
' regardless of disposition or location. Each report is written to a fixed temp file and loaded
' into WB, which Print then prints.
Imports System.IO

Public Class frmLocationReport
    ''' <summary>
    ''' Filled once by LoadAllAssets and reused for every report. If that load fails it stays
    ''' Nothing, and the report handlers then show the resulting error.
    ''' </summary>
    Dim AllAssets As List(Of AssetRecord)

    Dim TempFile As String = Path.GetTempPath + "LocationReport.html"

    Private Sub frmLocationReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Assets must load first: selecting the first location in LoadAllLocations raises
            ' SelectedIndexChanged, which filters AllAssets at once.
            LoadAllAssets()
            LoadAllLocations()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub LoadAllLocations()
        Try
            For Each Loc As String In Globals.SysMgr.DBMgr.GetAllLocations
                ' Empty names are skipped. With no locations nothing is selected, and no report
                ' appears until Show All is used.
                If Loc <> "" Then
                    cboLocations.Items.Add(Loc)
                End If
            Next

            If cboLocations.Items.Count > 0 Then
                cboLocations.SelectedIndex = 0
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LoadAllAssets()
        Try
            AllAssets = Globals.SysMgr.DBMgr.GetAllAssets


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cboLocations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocations.SelectedIndexChanged

        Dim CurLocation As String = cboLocations.Text
        Dim TempList As New List(Of AssetRecord)

        Try
            'create a list of assets where location checked out is the selected location

            For Each Ass As AssetRecord In AllAssets

                ' Only checked-out records count. Both sides are upper-cased, so a record out at
                ' "Gate 2" matches a selection of "GATE 2", while a record checked in there is
                ' left out.
                If Ass.Disposition.ToUpper = "O" Then
                    If Ass.CheckedOutLocation.ToUpper = CurLocation.ToUpper Then
                        TempList.Add(Ass)
                    End If
                End If
            Next

            CreateLocationReport(TempList)

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the whole page from the given records in list order; an empty list yields only the
    ''' header row.
    ''' </summary>
    Private Sub CreateLocationReport(ByVal AssRecs As List(Of AssetRecord))
        Dim HTML As String = ""
        Dim oSW As StreamWriter = Nothing
        Dim oDS As DataSet = Nothing

        Try
            HTML = BeginningText()
            For Each ass In AssRecs
                ' Cells must stay in the order of the header built in BeginningText. The
                ' records' text is written as text, not as markup.
                HTML &= "<tr align=""center""> <td> <b>" & Net.WebUtility.HtmlEncode(ass.Type) & "</b></td>"
                HTML &= "<td> <b>" & Net.WebUtility.HtmlEncode(ass.SerialNumber) & "</b></td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.CheckedOutFor) & "</td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.CurrentUser.FullName) & "</td>"
                HTML &= "<td>" & Net.WebUtility.HtmlEncode(ass.AuthorizedBy) & "</td>"
                HTML &= "<td>" & ass.DateCHeckedOut.ToString & "</td></tr>"
            Next

            HTML &= "</TABLE><p><BR><P><BR><p><BR><P><BR></center>"

            HTML &= "</DIV></BODY></HTML>"

            'write HTML file
            oSW = New StreamWriter(TempFile)
            oSW.Write(HTML)
            oSW.Close()
            oSW = Nothing

            WB.Navigate(TempFile)

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Header row of six columns. The title carries the selected location, encoded, even when Show
    ''' All produced the page.
    ''' </summary>
    Private Function BeginningText() As String
        Dim Text As String
        Try
            Text = "<!DOCTYPE html PUBLIC -//W3C//DTD XHTML 1.1//EN " & _
                   "http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd>" & _
       "<html><head><title> " & Net.WebUtility.HtmlEncode(cboLocations.Text) & ":  Assets By Location</title><style type=""text/css"">" & _
                "h1 {font-size:40px;} " & _
                "h1.sansserif{font-family:Arial,Helvetica,sans-serif;}" & _
                "h2 {font-size:30px;} " & _
                "p {font-size:14px;} " & _
                "table.stat th, table.stat td " & _
                    "{font-size : 77%;font-family : ""Myriad Web"",Verdana,Helvetica,Arial,sans-serif;background : #efe none; color : #630; }" & _
                           "</style>" & _
                "</head>" & _
                       "<body><p><table border=""1"" style=""width:100%;font-family: Verdana; border-style: solid; border-color: Black"">" & _
                "<tr><b>   <th  align=""center"">       Asset Type</th>    <th align=""center"">        Serial Number</th>   " & _
                              "<th align=""center"">       Checked Out For</th>    <th align=""center"">      Assigned To</th>    " & _
                              "<th align=""center"">      Authorized By</th>  <th align=""center"">      Date Checked Out</th></b></tr>"

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Text
    End Function

    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Try
            ' Shows every cached record, checked in or out; the selected location stays in the
            ' combo and in the page title.
            CreateLocationReport(AllAssets)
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
