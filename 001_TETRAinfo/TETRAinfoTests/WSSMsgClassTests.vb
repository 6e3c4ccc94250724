Imports System.Text
Imports TETRAinfo

Public Class WSSMsgClassTests

    Private Shared Function Frame(Opcode As Integer, Payload As String) As String
        Dim P As Byte() = Encoding.UTF8.GetBytes(Payload)
        Dim H As New List(Of Byte) From {CByte(&H80 Or Opcode)}
        If P.Length < 126 Then
            H.Add(CByte(P.Length))
        Else
            H.AddRange({126, CByte(P.Length \ 256), CByte(P.Length Mod 256)})
        End If
        H.AddRange(P)
        Return TCPClientAHK.ByteEncoding.GetString(H.ToArray)
    End Function

    <Fact>
    Public Sub FrameSplitOverTwoReadsIsReadWhenComplete()
        Dim Whole As String = Frame(1, "{""type"":""sds"",""text"":""Grüße""}") & Frame(9, "x")
        Dim First As String = Whole.Substring(0, 10)

        Dim M As New WSSMsgClass(First)
        Assert.Equal(-1, M.Type)
        Assert.True(M.PacketLen >= First.Length)

        M = New WSSMsgClass(Whole)
        Assert.Equal(1, M.Type)
        Assert.Equal("{""type"":""sds"",""text"":""Grüße""}", M.Text)
        M = New WSSMsgClass(Whole.Substring(CInt(M.PacketLen)))
        Assert.Equal(9, M.Type)
        Assert.Equal(3, M.PacketLen)
    End Sub

    <Fact>
    Public Sub SixteenBitLengthCarriesEveryByteValue()
        Dim Payload As String = New String("a"c, 300)
        Dim M As New WSSMsgClass(Frame(2, Payload))
        Assert.Equal(2, M.Type)
        Assert.Equal(304, M.PacketLen)
        Assert.Equal(300, M.Data.Length)

        ' Bytes above 127 survive the string of one character per byte.
        Dim Raw As String = TCPClientAHK.ByteEncoding.GetString({&H82, 3, &H80, &HFF, &H81})
        M = New WSSMsgClass(Raw)
        Assert.Equal(New Byte() {&H80, &HFF, &H81}, M.Data)
    End Sub
End Class
