Imports NUnit.Framework
Imports Ltas.Objects

Namespace Tests.Jobs

    ''' <summary>
    ''' Pages through the Stratify wizard: Next and Back show the page the current page names, and
    ''' otherwise the next or previous page in order. Neither the database nor a dialog is reached.
    ''' </summary>
    <TestFixture()> Public Class WizardJobs

        <Test()> Public Sub StratifyWizardNextAndBack()
            Dim wizard As New StratifyWizard()
            wizard.mAgents = New AgentCollection
            wizard.Show()
            Try
                Assert.AreEqual("StratifierForm", wizard.CurrentPage.Name)
                ' With no stratifier checked, the stratifier page names the final page.
                wizard.m_nextButton.PerformClick()
                Assert.AreEqual("StratifyFinalPageForm", wizard.CurrentPage.Name)
                Assert.IsTrue(wizard.m_finishButton.Visible)
                ' With categories to define, the final page leaves Back to the order.
                wizard.mStratCat.Add(Nothing)
                wizard.m_backButton.PerformClick()
                Assert.AreEqual("CategoryForm", wizard.CurrentPage.Name)
            Finally
                wizard.Dispose()
            End Try
        End Sub

    End Class

End Namespace
