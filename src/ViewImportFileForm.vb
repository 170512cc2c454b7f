Partial Public Class ViewImportFileForm

    Public Sub New(ByVal fileName As String)
      Me.New()
      Dim s As New System.IO.StreamReader(fileName)
      txtImportFile.Text = s.ReadToEnd
      s.Close()
      ' Puts the caret at the start instead of leaving the whole text selected.
      txtImportFile.Select(0, 0)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

End Class
