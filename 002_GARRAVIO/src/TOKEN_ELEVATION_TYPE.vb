''' <summary>
''' Numbering starts at 1, so Default is 1, Full is 2 and Limited is 3, matching Windows.
''' </summary>
Friend Enum TOKEN_ELEVATION_TYPE
    TokenElevationTypeDefault = 1
    TokenElevationTypeFull
    TokenElevationTypeLimited
End Enum
