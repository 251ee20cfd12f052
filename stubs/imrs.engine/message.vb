' Stands in for the IMRS engine library (namespace messageProtocol): the message that goes into
' and comes out of the engine. Pack gives the packet the engine reads back with UnPack; the
' public fields cross SOAP as they are.
Imports System.IO
Imports System.Xml.Serialization

Namespace messageProtocol
    <Serializable()> Public Class message
        Public messageString As String
        Public messageType As String
        ' Address of the message: the sender on the way in, where it goes on the way out.
        Public sourceAddress As String

        Private Shared serializer As New XmlSerializer(GetType(message))

        Public Function Pack() As Byte()
            Dim ms As New MemoryStream
            serializer.Serialize(ms, Me)
            Return ms.ToArray
        End Function

        Public Shared Function UnPack(ByVal packet As Byte()) As message
            Return CType(serializer.Deserialize(New MemoryStream(packet)), message)
        End Function
    End Class
End Namespace
