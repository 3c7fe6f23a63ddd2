Imports [Shared]

Public Class HaloMapStructTests

    <Fact>
    Public Sub LoadReadsTagIndexNamesAndStrings()
        ' In sample.map the tag ids end in their index, so &HE1770003 is Tags(3). Magic comes from
        ' tag 0 alone, and each MetaOffset is the tag's meta address minus Magic, which puts
        ' Tags(1) at &H94C.
        Dim Map As New HaloMapStruct("sample.map")
        Assert.Equal(4, Map.TagCount)
        Assert.Equal("bitm", Map.Tags(3).TagType)
        Assert.Equal("bitmaps\rifle", Map.Tags(3).Filename)
        Assert.Equal(&HE1770003, Map.Tags(3).Identifier)
        Assert.Equal(&H94C, Map.Tags(1).MetaOffset)
        Assert.Equal(&H40440000L, Map.Magic)
        Assert.Equal(4, Map.StringRefCount)
        Assert.Equal({"default", "pistol", "rifle", "magazine"}, Map.Strings)
    End Sub

    <Fact>
    Public Sub LookUpsAnswerMinusOneOrFalseWhenNothingMatches()
        Dim Map As New HaloMapStruct("sample.map")
        ' IsTagName takes the name before the class, the reverse order of
        ' LocateByTagClassAndFilename. FindString gives the index in Strings, so "rifle" is 2.
        Assert.Equal(2, Map.LocateByID(&HE1760002))
        Assert.Equal(-1, Map.LocateByID(-1))
        Assert.Equal(1, Map.LocateByTagClassAndFilename("weap", "weapons\rifle\rifle"))
        Assert.Equal(-1, Map.LocateByTagClassAndFilename("bitm", "weapons\rifle\rifle"))
        Assert.True(Map.IsTagName("bitmaps\pistol", "bitm"))
        Assert.False(Map.IsTagName("bitmaps\pistol", "weap"))
        Assert.Equal(2, Map.FindString("rifle"))
        Assert.Equal(-1, Map.FindString("sword"))
        Assert.True(Map.IsStringInIndex("magazine"))
        Assert.False(Map.IsStringInIndex("sword"))
    End Sub

End Class
