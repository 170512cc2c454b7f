#Region " Imports "

Imports System.Data.SqlClient
Imports Ltas.Objects
Imports Ltas.Database
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

<TestFixture()> Public Class GenderCollectionUnit
	Inherits UnitTestFixture

	<Test()> Public Sub GenderCollectionConstruction()

		Dim collection As GenderCollection

#Region " Case 1: default construction "

		'	Case Description
		'	Setup:	none
		'	Action:	construct collection
		'	Assert:	must not be null

		collection = New GenderCollection
		Assert.IsNotNull(collection, "Case 1 - null collection returned.")

#End Region

	End Sub
	<Test()> Public Sub Load()

		Dim collection As GenderCollection = New GenderCollection

		'	Case Description
		'	Setup:	none
		'	Action:	populate collection
		'	Assert:	check target collection items, count, etc.

#Region " Case 1 - argument exceptions "

		Try
			collection.Load(Nothing)
			Assert.Fail("Case 1 - expected ArgumentNullException")
		Catch argExc As ArgumentNullException
			'	this is success
		End Try

#End Region

#Region " Case 2 - Load Stratifier Collection "
		' This Load takes an open connection, not a reader. Finally closes the connection even if
		' Load throws.
		Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)

		Try
			collection.Load(connection)
		Finally
			connection.Close()
		End Try

		' A nonzero count requires at least one GenderCategory row in the rate-set database.
		Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")

#End Region
	End Sub

End Class
End Namespace
