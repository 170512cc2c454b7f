Namespace Utility

    ''' <summary>
    ''' One page of a WizardForm. Next and Back ask the page for the Name of the page to show; the
    ''' page's own Name keeps the wizard where it is.
    ''' </summary>
    Public Class WizardPage

        ''' <summary>The wizard the page sits on.</summary>
        Protected ReadOnly Property Wizard() As WizardForm
            Get
                Return CType(Parent, WizardForm)
            End Get
        End Property

        ''' <summary>Answers the Name of the page to show on Next: by default the next page in order.</summary>
        Protected Overridable Function OnWizardNext() As String
            Return Wizard.PageName(Me, 1)
        End Function

        ''' <summary>Answers the Name of the page to show on Back: by default the previous page in order.</summary>
        Protected Overridable Function OnWizardBack() As String
            Return Wizard.PageName(Me, -1)
        End Function

        ''' <summary>Called when the page is shown.</summary>
        Protected Overridable Function OnSetActive() As Boolean
            Return True
        End Function

        ''' <summary>The wizard's way to OnWizardNext (forward) or OnWizardBack.</summary>
        Friend Function Answer(ByVal forward As Boolean) As String
            If forward Then Return OnWizardNext()
            Return OnWizardBack()
        End Function

        ''' <summary>The wizard's way to OnSetActive.</summary>
        Friend Sub Activate()
            OnSetActive()
        End Sub

    End Class

End Namespace
