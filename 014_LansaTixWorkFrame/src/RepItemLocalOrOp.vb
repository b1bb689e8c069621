''' <summary>
''' Serves as an empty abstract base that RepItem inherits, contributing no members.
''' </summary>
Public MustInherit Class RepItemLocalOrOp



End Class
