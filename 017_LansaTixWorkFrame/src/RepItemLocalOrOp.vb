Public MustInherit Class RepItemLocalOrOp
End Class
