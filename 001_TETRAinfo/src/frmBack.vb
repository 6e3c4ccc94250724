''' <summary>
''' Borderless, semi-transparent backdrop under the banner. frmMiniT sets its colour, opacity and
''' bounds.
''' </summary>
Public Class frmBack

End Class
