Partial Public Class BtrieveTable18



End Class	'BtrieveTable18
