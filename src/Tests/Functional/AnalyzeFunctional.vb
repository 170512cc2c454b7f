' Declares an empty NUnit fixture that takes all its setup from BaseTestFixture.
Imports LTAS.Objects
Imports NUnit.Framework

Namespace Tests.Functional
<TestFixture()> Public Class AnalyzeFunctional
	Inherits BaseTestFixture
End Class
End Namespace
