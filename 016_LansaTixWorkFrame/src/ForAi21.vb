''' <summary>
''' Holds application-wide state in shared fields and offers shared routines that check values, show
''' messages, count, and find, write or read records by a string key and an index. Because every
''' member is Shared, all callers read and change one copy of the mode, path, name and index fields,
''' and no instance is needed.
''' </summary>
Friend Class ForAi21

   Friend Shared Mode As Short = 0
   Friend Shared DatabasePath1 As String = String.Empty
   Friend Shared DatabasePath2 As String = String.Empty
   Friend Shared ScreenMode As Short  = 0

   Friend Shared DatabaseName As String   = String.Empty
   Friend Shared DatabaseIndex As Integer   = 0

   ''' <summary>
   ''' These fields have no initializers, so they start at 0 and AddMode starts at False, the same
   ''' as the fields above that are zeroed explicitly.
   ''' </summary>
   Friend Shared RecordIndex As Integer
   Friend Shared ServerIndex As Integer
   Friend Shared ErrorLevel As Integer
   Friend Shared AccountIndex As Integer
   Friend Shared AddMode As Boolean
   Friend Shared Function CheckValue(ByVal key As String, ByVal value As String) As Short
      Dim result As Short
Return result
   End Function
   Friend Shared Sub ShowMessage(ByVal code As Short, ByVal text As String)
   End Sub
   Friend Shared Function GetCount() As Integer
      Dim result As Integer
      Return result
   End Function
   Friend Shared Function FindRecord(ByVal key As String, ByVal index As Integer, ByVal flag As Boolean) As Short
      Dim result As Short
Return result
   End Function
   Friend Shared Function WriteRecord(ByVal key As String, ByVal index As Integer, ByVal value1 As Integer, ByVal value2 As Integer, ByVal value3 As Integer, ByVal value4 As Integer) As Short
      Dim result As Short
      Return result
   End Function
   ''' <summary>
   ''' The four integers are passed ByVal, so any change made to them inside this function cannot
   ''' reach the caller's variables.
   ''' </summary>
   Friend Shared Function ReadRecord(ByVal key As String, ByVal index As Integer, ByVal value1 As Integer, ByVal value2 As Integer, ByVal value3 As Integer, ByVal value4 As Integer) As Short
      Dim result As Short
      Return result
   End Function
End Class
 
