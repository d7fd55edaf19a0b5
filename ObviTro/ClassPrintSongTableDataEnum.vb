''' <summary>
''' Classify marks a category row; Data marks an ordinary song row.
''' </summary>
Public Enum ClassPrintSongTableDataEnum
    None
    Classify
    Data
    ''' <summary>
    ''' The song table draws song rows under this name; it is the same value as Data.
    ''' </summary>
    Number = Data
End Enum
