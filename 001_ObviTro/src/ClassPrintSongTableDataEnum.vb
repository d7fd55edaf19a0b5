''' <summary>
''' Classify marks a category row; Data marks an ordinary song row.
''' </summary>
Public Enum ClassPrintSongTableDataEnum
    None
    Classify
    Data
End Enum
