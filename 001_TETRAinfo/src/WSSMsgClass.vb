Imports System.Text

''' <summary>
''' One WebSocket frame, read from the front of a buffer of one character per byte. Type is the
''' opcode, or -1 while the frame is not complete. PacketLen is the number of characters the
''' whole frame takes; with Type -1 it is the buffer's length, so the callers' loops end.
''' </summary>
Public Class WSSMsgClass
    Public Type As Integer = -1
    Public PacketLen As Long
    Public Data As Byte() = New Byte() {}
    Public Text As String = ""

    Public Sub New(Data As String)
        PacketLen = Data.Length
        If Data.Length < 2 Then Exit Sub
        Dim Head As Integer = 2
        Dim Len As Long = AscW(Data(1)) And &H7F
        If Len = 126 Then
            Head = 4
            If Data.Length < Head Then Exit Sub
            Len = AscW(Data(2)) * 256 + AscW(Data(3))
        ElseIf Len = 127 Then
            Head = 10
            If Data.Length < Head Then Exit Sub
            Len = 0
            For n As Integer = 2 To 9
                Len = Len * 256 + AscW(Data(n))
            Next
        End If
        ' A masked frame carries its four key bytes after the length.
        Dim Masked As Boolean = (AscW(Data(1)) And &H80) <> 0
        If Masked Then Head += 4
        If Data.Length < Head + Len Then Exit Sub

        Me.Data = New Byte(CInt(Len) - 1) {}
        For n As Integer = 0 To CInt(Len) - 1
            Dim b As Integer = AscW(Data(Head + n))
            If Masked Then b = b Xor AscW(Data(Head - 4 + n Mod 4))
            Me.Data(n) = CByte(b)
        Next
        Type = AscW(Data(0)) And &HF
        PacketLen = Head + Len
        Text = Encoding.UTF8.GetString(Me.Data)
    End Sub
End Class
