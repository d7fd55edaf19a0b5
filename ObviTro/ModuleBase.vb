''' <summary>
''' Holds shared global instances; the initializers run in order, so App exists before MyStr reads
''' it.
''' </summary>
Module ModuleBase
    Public App As New ClassApp("Relation")
    Public AboutFm As New FormAbout
    Public MyStr As New ClassMyStrings(App.Relation)
    Public MyTime As New ClassMyTime
    Public BaseVar As New ClassBaseVariables

End Module
