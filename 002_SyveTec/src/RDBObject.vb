''' <summary>
''' Declares two memberless abstract classes, with RDBMultiObject deriving from RDBObject, so they
''' can serve only as base types.
''' </summary>
Public MustInherit Class RDBObject


End Class

Public MustInherit Class RDBMultiObject
	Inherits RDBObject


End Class
