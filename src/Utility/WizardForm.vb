Namespace Utility

    ''' <summary>
    ''' A form that shows its WizardPage controls one at a time, in the order they were added, with
    ''' Back, Next, Finish, Cancel and Help buttons below them. Next and Back show the page whose
    ''' Name the current page's OnWizardNext or OnWizardBack answers. Finish and Help are left to
    ''' the derived wizards; Cancel closes the form.
    ''' </summary>
    Public Class WizardForm

        Private mCurrentPage As WizardPage

        ''' <summary>The pages, in the order they were added.</summary>
        Private mPages As New ArrayList

        ''' <summary>The page shown.</summary>
        Public ReadOnly Property CurrentPage() As WizardPage
            Get
                Return mCurrentPage
            End Get
        End Property

        ''' <summary>
        ''' Enables Back when the flags hold Back. With Finish, the Finish button takes the place of
        ''' Next; without it, Next shows.
        ''' </summary>
        Public Sub SetWizardButtons(ByVal buttons As WizardButton)
            Dim finish As Boolean = (buttons And WizardButton.Finish) <> 0
            m_backButton.Enabled = (buttons And WizardButton.Back) <> 0
            m_finishButton.Visible = finish
            m_nextButton.Visible = Not finish
        End Sub

        ''' <summary>
        ''' The Name of the page offset places from the given one, or the given page's own Name
        ''' when there is none.
        ''' </summary>
        Friend Function PageName(ByVal page As WizardPage, ByVal offset As Integer) As String
            Dim index As Integer = mPages.IndexOf(page) + offset
            If index < 0 Or index >= mPages.Count Then Return page.Name
            Return CType(mPages(index), WizardPage).Name
        End Function

        ''' <summary>
        ''' Shows the named page, sets the buttons for its place in the order and calls its
        ''' OnSetActive. The current page's name, or an unknown one, leaves the wizard as it is.
        ''' </summary>
        Private Sub ShowPage(ByVal name As String)
            For Each page As WizardPage In mPages
                If page.Name = name And Not page Is mCurrentPage Then
                    If Not mCurrentPage Is Nothing Then mCurrentPage.Visible = False
                    mCurrentPage = page
                    page.Visible = True
                    Dim index As Integer = mPages.IndexOf(page)
                    If index = 0 Then
                        SetWizardButtons(WizardButton.Next)
                    ElseIf index = mPages.Count - 1 Then
                        SetWizardButtons(WizardButton.Back Or WizardButton.Finish)
                    Else
                        SetWizardButtons(WizardButton.Back Or WizardButton.Next)
                    End If
                    page.Activate()
                    Return
                End If
            Next
        End Sub

        ''' <summary>A page added fills the space above the buttons, hidden until shown; the form grows to fit it.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is WizardPage Then
                mPages.Add(e.Control)
                ClientSize = New Size(Math.Max(ClientSize.Width, e.Control.Width), _
                    Math.Max(ClientSize.Height, e.Control.Height + m_buttonPanel.Height))
                e.Control.Visible = False
                e.Control.Dock = DockStyle.Fill
                e.Control.BringToFront()
            End If
        End Sub

        ''' <summary>Shows the first page.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If mPages.Count > 0 Then ShowPage(CType(mPages(0), WizardPage).Name)
            MyBase.OnLoad(e)
        End Sub

        Private Sub m_nextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_nextButton.Click
            ShowPage(mCurrentPage.Answer(True))
        End Sub

        Private Sub m_backButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_backButton.Click
            ShowPage(mCurrentPage.Answer(False))
        End Sub

        Private Sub m_cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_cancelButton.Click
            Close()
        End Sub

    End Class

End Namespace
