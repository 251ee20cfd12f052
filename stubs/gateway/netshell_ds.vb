' Stand-in for the NetShell SMS gateway server: how netshell_ds crosses remoting. The serialization
' constructor that Mono's xsd generates adds the tables a second time (Mono's DataSet base
' constructor has already added them), so the data set travels as its DiffGram and is read back
' into a new netshell_ds on the other side.
Imports System.IO
Imports System.Runtime.Serialization

Namespace service.netshell

    Partial Public Class netshell_ds
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Dim writer As New StringWriter
            WriteXml(writer, XmlWriteMode.DiffGram)
            info.SetType(GetType(netshell_ds_wire))
            info.AddValue("diffgram", writer.ToString())
        End Sub
    End Class

    <Serializable()> Friend Class netshell_ds_wire
        Implements ISerializable, IObjectReference

        Private ReadOnly diffgram As String

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            diffgram = info.GetString("diffgram")
        End Sub

        Public Function GetRealObject(ByVal context As StreamingContext) As Object Implements IObjectReference.GetRealObject
            Dim ds As New netshell_ds
            ds.ReadXml(New StringReader(diffgram), XmlReadMode.DiffGram)
            Return ds
        End Function

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("diffgram", diffgram)
        End Sub
    End Class

End Namespace
