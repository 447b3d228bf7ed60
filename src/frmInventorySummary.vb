' Builds a printable equipment inventory report. Every row of the Assets table becomes an Asset,
' assets are grouped into one Totals per asset type, and each group becomes one HTML table row
' counting where its items are. The page is put together as a string from BeginningText, the rows
' and a signature footer. It is written to a fixed file in the temp folder and loaded into WB, so
' Print prints whatever the last load produced.
Imports System.Data.SqlClient
Imports System.IO
Imports NapexCommon


Public Class frmInventorySummary

    Dim oDS As DataSet
    Dim DA As DataAccess
    Dim LVI As ListViewItem
    Dim DBM As DBManager
    ''' <summary>
    ''' Fixed name in the user's temp folder; every load of this form replaces the same file before
    ''' WB is pointed at it.
    ''' </summary>
    Dim TempFile As String = Path.GetTempPath + "CurrentInventory.html"

    ''' <summary>
    ''' Builds the report once, when the form opens. Any failure shows its message and skips the
    ''' remaining steps, so WB is only navigated after the file has been fully written.
    ''' </summary>
    Private Sub frmInventorySummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim QuantitySCRAM1, QuantitySCRAM2, QuantitySCRAM3 As Integer
        Dim QuantityMSC1, QuantityMSC2, QuantityMSC3 As Integer
        Dim QuantitySGT1, QuantitySGT2, QuantitySGT3 As Integer
        Try

            Dim HTML As String = ""
            Dim oSW As StreamWriter = Nothing
            Dim oDS As DataSet = Nothing
            'first, lets delete the CurrentInventory file
            If System.IO.File.Exists(TempFile) = True Then
                System.IO.File.Delete(TempFile)
            End If

            'initialize for database work
            DBM = New DBManager
            DA = New DataAccess(DataAccess.enumDBType.SQLDatabase, My.Settings.SQLConnectionString)
            'begin processing asset file
            'read all assets

            Dim AllAssets As New List(Of Asset)
            Dim AllTotals As New List(Of Totals)
            Dim TotalFound As Boolean = False
            Dim ATotal As Totals = Nothing

            'first load all individual assetTypes
            oDS = DA.ExecuteQuery("Select * from Assets")
            ' Asset trims and upper-cases the type, so "Radio " and "radio" end up in the same
            ' group below.
            For Each oDR As DataRow In oDS.Tables(0).Rows
                AllAssets.Add(New Asset(oDR))
            Next

            'Now, add each asset type to a list of totals
            'If 2 or more assets have the same type, add the asset to the existing total
            For Each Item In AllAssets
                ' Must be reset for each asset: ATotal still points at the last match, and without
                ' the reset an asset of a new type would be added to that earlier group.
                TotalFound = False
                ' Linear search of the groups built so far, with an exact type comparison that
                ' works because Asset has already normalised the types. Example: types A, B, A
                ' give two groups, A with two assets and B with one, in first-seen order, which is
                ' also the row order of the report.
                For Each Atot In AllTotals
                    If Atot.AssetType = Item.AssetType Then
                        TotalFound = True
                        ATotal = Atot
                        Exit For
                    End If
                Next

                If TotalFound = False Then
                    Dim oTot As New Totals
                    oTot.AssetType = Item.AssetType
                    oTot.Assets.Add(Item)
                    AllTotals.Add(oTot)
                Else
                    ATotal.Assets.Add(Item)
                End If
            Next


            'calculate totals for all columns
            Dim CSGTotal As Integer = QuantitySCRAM1 + QuantitySCRAM2 + QuantitySCRAM3
            Dim MSCTotal As Integer = QuantityMSC1 + QuantityMSC2 + QuantityMSC3
            Dim SGTTotal As Integer = QuantitySGT1 + QuantitySGT2 + QuantitySGT3

            'create HTML for report

            'start with heading
            HTML = BeginningText()

            'now begin the inventory list
            For Each Atot In AllTotals
                ' Eight cells per row, matching the header from BeginningText: item, quantity,
                ' issued (out for duty), armory (checked in), training, OOS, misc and total out.
                ' Example: assets I, O/DUTY and O/TRAINING give 3, 1, 1, 1, OOS, 0, 2.
                HTML &= "<tr align=""center""> <td> <b>" & Net.WebUtility.HtmlEncode(Atot.AssetType) & "</b></td>"
                HTML &= "<td>" & Atot.TotalQuantity.ToString & "</td>"
                HTML &= "<td>" & Atot.CheckOutDutyTotal.ToString & "</td>"
                HTML &= "<td>" & Atot.CheckedInTotal.ToString & "</td>"
                HTML &= "<td>" & Atot.CheckedOutTrainingTotal.ToString & "</td>"
                'OOS column is not calculated
                HTML &= "<td>" & "OOS" & "</td>"
                HTML &= "<td>" & Atot.CheckedOutMiscTotal.ToString & "</td>"

                HTML &= "<td>" & Atot.CheckedOutTotal.ToString & "</td></tr>"
            Next

            ' Closes the table opened in BeginningText and adds the sign-off footer, dated from
            ' the clock at generation.
            HTML &= "</TABLE><p><BR><P><BR><p><BR><P><BR>"
            HTML &= "DATE: <u> &nbsp;&nbsp; " & Now.ToShortDateString & "</u>  "
            HTML &= "&nbsp;&nbsp;&nbsp; TIME: <u>&nbsp;&nbsp; " & Now.ToShortTimeString & "</u>"
            HTML &= "&nbsp;&nbsp;&nbsp;WCO SIGNATURE:&nbsp;&nbsp; _______________________________  <p>"
            HTML &= "DISCREPANCIES:  _____________________________________________________________________ <p>"
            HTML &= "ACTIONS TAKEN:  _______________________________________  AR GENERATED # _____________ <P>"
            HTML &= "<center>SECURITY SENSITIVE INFORMATION - WITHHOLD UNDER 10CFR 2.390</center>"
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
            DA = Nothing

        End Try
    End Sub


    ''' <summary>
    ''' Returns the page opening through both header rows and leaves the table open for the caller's
    ''' rows. ITEM, QUANTITY and TOTAL OUT span both header rows, and EQUIPMENT LOCATION spans the
    ''' five columns named in the second row, giving eight columns.
    ''' </summary>
    Private Function BeginningText() As String
        Dim Text As String
        Try
            Text = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN""  ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd""> " & _
         "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & _
        "<head> " & _
        "<title>Equipment Inventory</title>" & _
       "<style type=""text/css"">" & _
         ".STYLE1(){height: 28px;} " & _
         "</style></head>" & _
         "<body>" & _
         "<p>" & _
         "<table border=""1"" style=""width:100%;font-family: Verdana; border-style: solid; border-color: Black"">" & _
         "<tr><b>   <th rowspan=""2"" align=""center"">       ITEM</th>   " & _
         "<th rowspan=""2"" align=""center"">       QUANTITY / INVENTORY</th>  " & _
         "<th colspan=""5"" align=""center"">      EQUIPMENT LOCATION</th>  " & _
         "<th rowspan=""2"" align=""center"">      TOTAL<br />      <span lang=""en-us"">OUT</span></th></tr>" & _
         "<tr><th align=""center"">   ISSUED</th><th>   ARMORY</th><th>   TRAINING</th><th>   OOS</th><th>  MISC </th></b></tr>"


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Text
    End Function

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            ' Mono's WebBrowser has no Print; without this catch the error closes the program.
            WB.Print()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' One row of the Assets table reduced to the three columns the totals use.
''' </summary>
Public Class Asset
    Public AssetType As String
    Public Disposition As String
    Public CheckedOutFor As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' ToString turns a database NULL into an empty string. The type is trimmed and upper-cased,
    ''' but disposition and purpose are only upper-cased, so a disposition with surrounding spaces
    ''' matches neither "I" nor "O" in Totals.
    ''' </summary>
    Public Sub New(ByVal oDR As DataRow)
        Try
            AssetType = oDR.Item("AssetType").ToString.Trim.ToUpper
            Disposition = oDR.Item(("Disposition")).ToString.ToUpper
            CheckedOutFor = oDR.Item(("CheckedOutFor")).ToString.ToUpper
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


End Class

''' <summary>
''' All assets of one type. Each count scans Assets on every read and is not stored. A disposition
''' other than "I" or "O" counts toward TotalQuantity but toward no location column.
''' </summary>
Public Class Totals
    Public AssetType As String
    Public Assets As New List(Of Asset)

    Public ReadOnly Property CheckedInTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "I" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property

    ''' <summary>
    ''' Counts every checked-out asset whatever its purpose, so it can exceed the sum of the duty,
    ''' training and misc columns, for example when assets are out for repair.
    ''' </summary>
    Public ReadOnly Property CheckedOutTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "O" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property

    Public ReadOnly Property CheckedOutRepairTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "O" AndAlso asset.CheckedOutFor.ToUpper = "REPAIR" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property

    Public ReadOnly Property CheckOutDutyTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "O" AndAlso asset.CheckedOutFor.ToUpper = "DUTY" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property

    Public ReadOnly Property CheckedOutTrainingTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "O" AndAlso asset.CheckedOutFor.ToUpper = "TRAINING" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property

    Public ReadOnly Property CheckedOutMiscTotal As Integer
        Get
            Dim total As Integer = 0
            For Each asset In Assets
                If asset.Disposition = "O" AndAlso asset.CheckedOutFor.ToUpper = "MISC" Then
                    total += 1
                End If
            Next

            Return total
        End Get
    End Property


    ''' <summary>
    ''' Equals the number of assets in the list; the setter discards its value, so the figure always
    ''' follows the list.
    ''' </summary>
    Public Property TotalQuantity As Integer
        Get
            Dim total As Integer
            For Each asset In Assets
                total += 1
            Next

            Return total
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

End Class
