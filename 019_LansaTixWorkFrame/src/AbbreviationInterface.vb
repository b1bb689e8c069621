'======================================================================
' 略記を表すインタフェース
'======================================================================
Friend Interface AbbreviationInterface
  '
  ' 略記を定める
  '
  Function Abbreviation() As String
End Interface
