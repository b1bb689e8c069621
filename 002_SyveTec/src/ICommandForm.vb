''' <summary>
''' Command codes for which an ICommandForm returns its button through GetCommandButton.
''' </summary>
Public Enum CommandID
    AppendC = 1
    SelectCm = 2
    UpdateC = 3
    Indicate = 4
    DeleteCm = 5
    First = 11
    Last = 12
    NextCm = 13
    Prev = 14
    Slist = 20
End Enum

Public Interface ICommandForm
    Function GetCommandButton(ByVal Command As CommandID) As System.Windows.Forms.Button

End Interface
