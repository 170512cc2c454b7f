' Checks that AgentCollection loads rows through the fixture's mStudyConnection and resolves an
' agent name to its id; a null connection must raise ArgumentNullException.
Imports LTAS.Objects
Imports NUnit.Framework
Imports System.Data.SqlClient

Namespace Tests.Unit
<TestFixture()> Public Class AgentCollectionUnit
	Inherits UnitTestFixture

	<Test()> Public Sub AgentCollectionConstruction()
		Dim agentCol As New AgentCollection

		Assert.IsNotNull(agentCol, "Case 1 - null collection returned.")

	End Sub

	<Test()> Public Sub Load()
		Dim agentCol As New AgentCollection

		Try
			agentCol.Load(Nothing)
			Assert.Fail("Case 1 - expected ArgumentNullException")
		Catch ex As ArgumentNullException
			' ok
		End Try

		agentCol.Load(Me.mStudyConnection)

		Assert.AreNotEqual(0, agentCol.Count, "Case 2 - data did not load into collection")

	End Sub
	<Test()> Public Sub Lookup()
		Dim agentCol As New AgentCollection
		Dim id As Integer
		agentCol.Load(Me.mStudyConnection)

		id = agentCol.Lookup("Exposure")
		' The study data must hold an agent that Lookup maps from the name Exposure to id 1.
		Assert.AreEqual(1, id, "Case 1 - Lookup result mismatch")
	End Sub
End Class
End Namespace
