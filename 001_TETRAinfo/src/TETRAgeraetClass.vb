''' <summary>
''' One radio slot of the live feed, filled from a "radio" message.
''' </summary>
Public Class TETRAgeraetClass
    Public Idx As Integer
    Public GSSI As String = ""
    Public GSSIname As String = ""
    Public HomeDisplay As Integer
    Public LIP As Integer
    Public RC As Integer
    Public Mode As Integer
    Public Name As String = ""
    Public ForeColor As Color
    Public BackColor As Color
End Class
