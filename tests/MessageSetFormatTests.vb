Imports System.IO
Imports ZenneRa.Messages.Serialization.Binary
Imports ZenneRa.Security

Public Class MessageSetFormatTests

    <Fact>
    Public Sub BinaryFormatKeepsEveryTypeOfMessage()
        Dim l_Set = CreateSetOfEachType()
        Dim l_Read = BinarySerialization.DeserializeSet(BinarySerialization.Serialize(l_Set).ToArray())
        AssertSameSet(l_Set, l_Read)
    End Sub

    <Fact>
    Public Sub EncryptedSerializerKeepsTheSet()
        Dim l_Set = CreateSetOfEachType()
        Dim l_Serializer As New Serializer(EncryptionManager.Primary)
        Dim l_Stream As New MemoryStream()
        l_Serializer.Serialize(l_Stream, l_Set)
        Dim l_Read As MessageSet = l_Serializer.Deserialize(New MemoryStream(l_Stream.ToArray()))
        AssertSameSet(l_Set, l_Read)
        Assert.Equal("9876", l_Read.FleetPassword.Password)

        ' A stream that names a type other than the program's own is refused, not built.
        Dim l_Plain As New Serializer()
        l_Stream = New MemoryStream()
        l_Plain.Serialize(l_Stream, New Version(1, 2))
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() l_Plain.Deserialize(New MemoryStream(l_Stream.ToArray())))
    End Sub

End Class
