''' <summary>
''' Where a subtitle stands on the screen, as VAlignmentToString reads the values.
''' </summary>
Public Enum SubtitleTextLocation
    Top = 0
    Middle = 1
    Bottom = 2
End Enum

''' <summary>
''' The alignment codes of Spot files, as SpotAlignToWinAlign reads them.
''' </summary>
Public Enum SpotAlign
    Centre = 1
    Left = 2
    Right = 3
End Enum
