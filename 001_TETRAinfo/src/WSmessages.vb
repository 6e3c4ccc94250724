''' <summary>
''' The JSON messages of the live feed (/live.json), as ProcDataTETRAcontrol reads them.
''' </summary>
Public Class WSdev
    Public type As String = ""
    Public radioID As Integer
    Public GSSI As String = ""
    Public GSSIname As String = ""
    Public enaHMD As Boolean
    Public enaLIP As Boolean
    Public enaSDSRC As Boolean
    Public mode As Integer
    Public radioName As String = ""
    Public colForeground As String = ""
    Public colBackground As String = ""
    Public active As Integer
End Class

Public Class WSsds
    Public type As String = ""
    Public radioID As Integer
    Public ts As Date
    Public srcName As String = ""
    Public text As String = ""
    Public ProtocolID As Integer
End Class

Public Class WScall
    Public type As String = ""
    Public radioID As Integer
    Public ID As String = ""
    Public tsStart As Date
    Public tsEnd As Date
    Public srcName As String = ""
    Public srcSSI As String = ""
    Public srcOPTA As String = ""
    Public destName As String = ""
End Class

Public Class WSstatus
    Public type As String = ""
    Public radioID As Integer
    Public ts As Date
    Public srcName As String = ""
    Public statusText As String = ""
End Class

Public Class WSpos
    Public type As String = ""
    Public radioID As Integer
End Class
