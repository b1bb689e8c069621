''' <summary>
''' Declares the friend class IOPL with an empty body, adding no fields or methods.
''' </summary>
Friend Class IOPL

End Class
