Imports CrystalDecisions.Windows.Forms

''' <summary>
''' Finds text in the report a viewer shows, moving the viewer to the page and cell holding it.
''' Each Find Next goes on from the last find.
''' </summary>
Public Class ReportSearchForm

    Private mViewer As CrystalReportViewer

    Public Sub New(ByVal viewer As CrystalReportViewer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mViewer = viewer
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If mViewer.SearchForText(txtSearch.Text) Then
            lblResult.Text = ""
        Else
            lblResult.Text = "Not found after this point."
        End If
    End Sub
End Class
