' Declares an empty class that inherits BaseTestFixture and carries no NUnit fixture attribute.
Namespace Tests.Regression
Public Class AnalyzeRegression
	Inherits BaseTestFixture
End Class
End Namespace
