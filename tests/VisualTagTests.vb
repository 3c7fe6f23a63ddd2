Imports System.IO
Imports System.Reflection
Imports [Shared]

Public Class VisualTagTests

    <Fact>
    Public Sub OpenShowsTheRootFieldsOfTheTag()
        Dim Tag As VisualTag = OpenTag(CopyMap())

        ' The box keeps the zero chars that pad the name, so they are trimmed before comparing.
        Assert.Equal("pistol", Box(Tag, "Name").Text.TrimEnd(ChrW(0)))
        Assert.Equal("120", Box(Tag, "Ammo").Text)
        Assert.Equal("12", Box(Tag, "Clip").Text)
        Assert.Equal("2.5", Box(Tag, "Rate").Text)
        Assert.Equal("30.25", Box(Tag, "Range").Text)
        ' Flags 5 has two bits set; the save test below checks Silenced and expects 7.
        Assert.Equal(5, All(Of VisualBitmask)(Tag).Single(Function(B) B.BitmaskName = "Flags").Value)
        Assert.Equal("Rifle", All(Of VisualEnumerator)(Tag).First(Function(E) E.lblName.Text = "Kind").cmbEnum.Text)
        Assert.Equal("bitm", Reference(Tag, "Icon").cmbAux.Text)
        Assert.Equal("bitmaps\pistol", Reference(Tag, "Icon").cmbReference.Text)
        ' A string reference's second box shows the string's length: 6 for "pistol".
        Assert.Equal("6", Reference(Tag, "Label").cmbAux.Text)
        Assert.Equal("pistol", Reference(Tag, "Label").cmbReference.Text)
        ' Chunks are listed from 0, and the fields of chunk 0 are shown on opening.
        Assert.Equal({"0", "1"}, Chunks(Reflexive(Tag, "Magazines")))
        Assert.Equal("12", Box(Reflexive(Tag, "Magazines"), "Rounds").Text)
        Dim Ammo As Label = All(Of Label)(Tag).First(Function(L) L.Text = "Ammo")
        ' The description appears as a tooltip from the tipDescriptions component of vrxMain, on
        ' the field's label.
        Assert.Equal("Rounds carried.", Tag.vrxMain.tipDescriptions.GetToolTip(Ammo))
    End Sub

    <Fact>
    Public Sub APluginWithADeclarationAndARealInABlockOpens()
        ' The plugin copy starts with an XML declaration and types Damage as real instead of
        ' float. The tag must still open, with Damage showing 1.5.
        Dim Tag As VisualTag = OpenTag(CopyMap(), , Plugin("type=""float"" name=""Damage""", "type=""real"" name=""Damage""", "<?xml version=""1.0""?>"))

        Assert.Equal("12", Box(Tag, "Clip").Text)
        Assert.Equal("1.5", Box(Tag, "Damage").Text)
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditsAndKeepsEveryOtherByte()
        Dim Path As String = CopyMap()
        Dim Tag As VisualTag = OpenTag(Path)
        Dim Map As New HaloMapStruct(Path)

        Box(Tag, "Ammo").Text = "77"
        Box(Tag, "Rate").Text = "4"
        All(Of CheckBox)(Tag).Single(Function(C) C.Text = "Silenced").Checked = True
        All(Of VisualEnumerator)(Tag).First(Function(E) E.lblName.Text = "Kind").cmbEnum.SelectedIndex = 2
        Reference(Tag, "Icon").cmbReference.Text = "bitmaps\rifle"
        Reference(Tag, "Label").cmbReference.Text = "rifle"
        Box(Tag, "Rounds").Text = "13"
        Tag.Save()

        Dim Expected() As Byte = File.ReadAllBytes("sample.map")
        ' Each expected write is at an offset into the pistol meta at &H880. Ammo, an int32, is at
        ' +&H20. Flags, a short, is at +&H26 and becomes 7, which is 5 plus Silenced's 2. Rate, a
        ' single, is at +&H28, and Kind, a short, is at +&H30.
        BitConverter.GetBytes(77).CopyTo(Expected, &H8A0)
        BitConverter.GetBytes(7S).CopyTo(Expected, &H8A6)
        BitConverter.GetBytes(4.0F).CopyTo(Expected, &H8A8)
        BitConverter.GetBytes(2S).CopyTo(Expected, &H8B0)
        BitConverter.GetBytes(Map.Tags(3).Identifier).CopyTo(Expected, &H8B8)
        ' &H5000002 packs 5, the length of "rifle", in the high 16 bits and 2, its index in
        ' Strings, in the low 16 bits.
        BitConverter.GetBytes(&H5000002).CopyTo(Expected, &H8BC)
        ' This is Rounds of the first Magazines chunk. Every byte not set above must match
        ' sample.map.
        BitConverter.GetBytes(13S).CopyTo(Expected, &H8D0)
        Assert.Equal(Expected, File.ReadAllBytes(Path))
    End Sub

    <Fact>
    Public Sub AnUnknownTagNameTurnsRedAndSaveKeepsTheReference()
        Dim Path As String = CopyMap()
        Dim Tag As VisualTag = OpenTag(Path)

        ' A name that no bitm tag has leaves the stored reference as it was, so the whole file is
        ' unchanged after Save.
        Reference(Tag, "Icon").cmbReference.Text = "bitmaps\sword"
        Assert.Equal(Color.Red, Reference(Tag, "Icon").cmbReference.ForeColor)
        Tag.Save()

        Assert.Equal(File.ReadAllBytes("sample.map"), File.ReadAllBytes(Path))
    End Sub

    <Fact>
    Public Sub SaveKeepsAFullString32ToItsOwnBytes()
        Dim Path As String = CopyMap()
        ' Without Ammo, nothing writes the field after Name again.
        Dim Tag As VisualTag = OpenTag(Path, , Plugin("type=""integer"" name=""Ammo""", "type=""none"" name=""Ammo"""))
        ' Exactly 32 chars fill the field with no terminating zero, so only those 32 bytes at
        ' &H880 may change.
        Box(Tag, "Name").Text = New String("a"c, 32)
        Tag.Save()

        Dim Expected() As Byte = File.ReadAllBytes("sample.map")
        Text.Encoding.ASCII.GetBytes(New String("a"c, 32)).CopyTo(Expected, &H880)
        Assert.Equal(Expected, File.ReadAllBytes(Path))
    End Sub

    <Fact>
    Public Sub ABadNumberInABlockLeavesTheMapFree()
        Dim Path As String = CopyMap()
        Dim Tag As VisualTag = OpenTag(Path)
        Dim Magazines As VisualReflexive = Reflexive(Tag, "Magazines")

        ' "many" is not a number, and leaving the shown chunk writes it, so the switch throws.
        Box(Magazines, "Rounds").Text = "many"
        Assert.ThrowsAny(Of Exception)(Sub() Magazines.cmbBlock.SelectedIndex = 1)

        ' Save opens the map the same way.
        Call New FileStream(Path, FileMode.Open).Close()
    End Sub

    <Fact>
    Public Sub ChoosingAChunkShowsItsBlockAndReloadsTheNestedOnes()
        Dim Path As String = CopyMap()
        Dim Tag As VisualTag = OpenTag(Path)
        Dim Magazines As VisualReflexive = Reflexive(Tag, "Magazines")
        ' Loads and the Strength shown come from blocks nested under the chosen Magazines chunk,
        ' so they change when it does.
        Assert.Equal({"0", "1"}, Chunks(Reflexive(Tag, "Loads")))
        Assert.Equal("10", Box(Tag, "Strength").Text)

        ' This edit is left unsaved in chunk 0 before the switch.
        Box(Magazines, "Rounds").Text = "13"
        ' Chunk 1 has its own Rounds and Skin, and its Loads holds one chunk instead of two, so
        ' the nested lists are rebuilt.
        Magazines.cmbBlock.SelectedIndex = 1
        Assert.Equal("30", Box(Magazines, "Rounds").Text)
        Assert.Equal("bitmaps\rifle", Reference(Magazines, "Skin").cmbReference.Text)
        Assert.Equal({"0"}, Chunks(Reflexive(Tag, "Loads")))
        Assert.Equal("3.5", Box(Tag, "Damage").Text)
        Dim Effects As VisualReflexive = Reflexive(Tag, "Effects")
        Assert.Equal({"0", "1", "2"}, Chunks(Effects))
        ' Choosing Effects chunk 2 shows its Strength, 32, in place of the 10 seen on opening.
        Effects.cmbBlock.SelectedIndex = 2
        Assert.Equal("32", Box(Tag, "Strength").Text)

        ' The edit of the block shown before was written first.
        Assert.Equal(13, BitConverter.ToInt16(File.ReadAllBytes(Path), &H8D0))
    End Sub

    <Fact>
    Public Sub DoubleClickingTheHeaderCollapsesAndExpandsAReflexive()
        ' The rifle tag has an empty Attachments block to set beside its full Magazines.
        Dim Tag As VisualTag = OpenTag(CopyMap(), "weapons\rifle\rifle")
        Dim Empty As VisualReflexive = Reflexive(Tag, "Attachments")
        Dim Magazines As VisualReflexive = Reflexive(Tag, "Magazines")
        Dim Caption As Integer = Empty.Height
        Dim Full As Integer = Magazines.Height
        ' An empty reflexive disables its body and is only as tall as its caption.
        Assert.False(Empty.pnlMain.Enabled)
        Assert.True(Caption < Full)
        ' Empty three levels down too, where its parent reloads it.
        Assert.False(Reflexive(Tag, "Effects").pnlMain.Enabled)
        Assert.Equal(Caption, Reflexive(Tag, "Effects").Height)

        ' The first double-click collapses Magazines to the caption height, and the second
        ' restores the full height.
        DoubleClick(Magazines)
        Assert.Equal(Caption, Magazines.Height)
        DoubleClick(Magazines)
        Assert.Equal(Full, Magazines.Height)
        ' Double-clicking the empty one expands it past the caption height.
        DoubleClick(Empty)
        Assert.True(Empty.Height > Caption)
    End Sub

    Private Shared Sub DoubleClick(ByVal Reflexive As VisualReflexive)
        ' OnDoubleClick is protected, so it is reached through reflection. Invoking it on the
        ' header raises that control's DoubleClick, as a user's double-click would.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Reflexive.pnlHeader, {EventArgs.Empty})
    End Sub

End Class
