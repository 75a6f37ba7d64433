''' <summary>
''' Form that Config shows centred over itself during long folder operations.
''' </summary>
Public Class Loading

End Class
