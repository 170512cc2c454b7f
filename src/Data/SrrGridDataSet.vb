Namespace Data
Partial Class SrrGridDataSet

End Class

End Namespace
