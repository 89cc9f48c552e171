''' <summary>
''' Right is 0 and Left is 1, so Right is the default value.
''' </summary>
Enum Directions
    Right
    Left
End Enum
