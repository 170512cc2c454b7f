Imports System.Data.SqlClient
Imports Ltas.Objects

''' <summary>
''' Stratify > Export > Cohort: the user chooses the minor causes of the study's cause map to
''' export.
''' </summary>
Public Class MinorSelectionForm

    ''' <summary>
    ''' Lists the minor causes of the cause map of the study's rate set, read from the system
    ''' database.
    ''' </summary>
    Public Sub New(ByVal systemConnection As SqlConnection, ByVal study As Study)
        InitializeComponent()
        Dim causes As New CauseCollection
        causes.Load(systemConnection, study.RateSet.CauseMapSetId)
        For Each cause As Cause In causes.Minors.Values
            lstMinors.Items.Add(cause)
        Next
    End Sub

    ''' <summary>
    ''' The ids of the checked minor causes as a comma list, e.g. "1,4,12".
    ''' </summary>
    Public Function GetMinors() As String
        Dim ids As New List(Of String)
        For Each cause As Cause In lstMinors.CheckedItems
            ids.Add(cause.Minor.ToString())
        Next
        Return String.Join(",", ids)
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If lstMinors.CheckedItems.Count = 0 Then
            MessageBox.Show("Please choose at least one minor cause.", "LTAS.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
