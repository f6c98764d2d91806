''' <summary>
''' Numbered kinds of line: horizontal, vertical and slanted.
''' </summary>
Public Enum LinjeType
    Horisontal = 1
    Vertikal = 2
    Skrå = 3
End Enum
