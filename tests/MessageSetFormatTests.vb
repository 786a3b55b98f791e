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
    Public Sub BinaryFormatKeepsSpecialCharactersAndAccentedNames()
        ' Characters of the board's table read back as written, one outside it as "?", and an
        ' accented name keeps the records after it in place.
        Dim l_Sets = {CreateSetOfEachType(), CreateSetOfEachType()}
        For i = 0 To 1
            Dim l_Text = "£Σ«Ç" & {"é", "?"}(i) & "B"
            DirectCast(l_Sets(i)(0), SteadyMessage).Page.Text = l_Text
            DirectCast(l_Sets(i)(1), ScrollMessage).Page.Text = l_Text
            DirectCast(l_Sets(i)(2), FlashMessage).PageList(0).Text = l_Text
            DirectCast(l_Sets(i)(3), AdvancedMessage).PageList(0).Text = l_Text
            l_Sets(i)(1).Name = "CAFÉ"
        Next
        AssertSameSet(l_Sets(1), BinarySerialization.DeserializeSet(BinarySerialization.Serialize(l_Sets(0)).ToArray()))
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
