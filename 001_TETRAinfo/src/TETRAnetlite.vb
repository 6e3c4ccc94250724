Imports System.Web.Script.Serialization

''' <summary>
''' One UDP message. Its text, after the leading "1", is a JSON object with the keys SrcISSIname,
''' GSSIname and Text.
''' </summary>
Public Class TETRAnetlite
    Public SrcISSIname As String = ""
    Public GSSIname As String = ""
    Public Text As String = ""

    Public WriteOnly Property Deserialize As String
        Set(value As String)
            Dim M As TETRAnetlite = New JavaScriptSerializer().Deserialize(Of TETRAnetlite)(value)
            SrcISSIname = M.SrcISSIname
            GSSIname = M.GSSIname
            Text = M.Text
        End Set
    End Property
End Class
