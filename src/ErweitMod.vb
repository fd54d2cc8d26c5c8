''' <summary>
''' Four named positions: oben, unten, rechts and hinten.
''' </summary>
Public Enum ErweitMod
  oben
  unten
  rechts
  hinten
End Enum
