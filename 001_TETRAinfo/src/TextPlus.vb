''' <summary>
''' One banner message: the text and the colour of the bar beside it.
''' </summary>
Public Class TextPlus
    Public Text As String = ""
    Public pbColor As Color
End Class
