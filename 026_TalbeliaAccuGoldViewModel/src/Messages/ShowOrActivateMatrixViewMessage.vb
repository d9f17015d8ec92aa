' A plain marker class with no members, recognised only by its type.
Namespace Messages
	Public Class ShowOrActivateMatrixViewMessage
	End Class
End Namespace
