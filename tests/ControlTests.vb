Imports [Shared]

''' <summary>
''' These tests build each control by hand, with no plugin. Where a test checks events, it counts
''' them in Raised through a lambda handler.
''' </summary>
Public Class ControlTests

    <Fact>
    Public Sub BitmaskShowsABoxANamedBitAndReadsTheMask()
        ' There are three elements, but only the first and last get a name. The assertions expect
        ' no check box for the unnamed middle one.
        Dim Bits(2) As VisualBitmask.Bit
        Bits(0).Name = "Automatic" : Bits(0).Value = 16
        Bits(2).Name = "Scoped" : Bits(2).Value = 14
        Dim Mask As New VisualBitmask With {.Elements = Bits, .ByteSize = 16}
        Mask.InitialCall()
        Dim Raised As Integer
        AddHandler Mask.BitChanged, Sub() Raised += 1

        ' With ByteSize 16, mask 4 should check Scoped (Value 14) and leave Automatic (Value 16)
        ' clear. Setting Value raises BitChanged once.
        Mask.Value = 4
        Dim Boxes As List(Of CheckBox) = All(Of CheckBox)(Mask)
        Assert.Equal({"Automatic", "Scoped"}, Boxes.Select(Function(C) C.Text).OrderBy(Function(T) T))
        Assert.True(Boxes.Single(Function(C) C.Text = "Scoped").Checked)
        Assert.False(Boxes.Single(Function(C) C.Text = "Automatic").Checked)
        Assert.Equal(1, Raised)

        ' Checking Automatic through its box raises BitChanged a second time and adds 1 to the
        ' mask, so 4 becomes 5.
        Boxes.Single(Function(C) C.Text = "Automatic").Checked = True
        Assert.Equal(2, Raised)
        Assert.Equal(5, Mask.Value)
    End Sub

    <Fact>
    Public Sub EnumeratorChoosesTheOptionWithTheValueSet()
        ' Option values need not match their places: Drum sits at index 1 but has value 4.
        Dim Options(1) As VisualEnumerator.ItemStruct
        Options(0).Text = "Box" : Options(0).Value = 0
        Options(1).Text = "Drum" : Options(1).Value = 4
        Dim Enumerator As New VisualEnumerator
        Enumerator.InitialCall(Options, "Feed")
        Dim Raised As Integer
        AddHandler Enumerator.SelectionChanged, Sub() Raised += 1

        Assert.Equal({"Box", "Drum"}, Enumerator.cmbEnum.Items.Cast(Of String))
        ' Setting Value picks the option whose value matches, not the item at that index, and
        ' raises SelectionChanged once.
        Enumerator.Value = 4
        Assert.Equal("Drum", Enumerator.cmbEnum.Text)
        Assert.Equal(4, Enumerator.Value)
        Assert.Equal(1, Raised)

        ' No option has the value: the choice stays.
        Enumerator.Value = 9
        Assert.Equal(4, Enumerator.Value)
    End Sub

    <Fact>
    Public Sub TagReferenceShowsTheTagAndTurnsRedOnAnUnknownName()
        ' sample.map is read from the working directory; its Tags(3) is the bitm tag
        ' "bitmaps\rifle".
        Dim Map As New HaloMapStruct("sample.map")
        Dim Ref As New VisualReference With {.Type = VisualReference.Format.TagReference}
        ' The fourth argument limits the list to bitm tags, so only the two bitmaps are offered.
        Ref.InitialCall("Icon", Map, "", "bitm")
        Dim Raised As Integer
        AddHandler Ref.NewReference, Sub() Raised += 1

        Ref.Value = Map.Tags(3).Identifier
        Assert.Equal("bitm", Ref.cmbAux.Text)
        Assert.Equal("bitmaps\rifle", Ref.cmbReference.Text)
        Assert.Equal({"bitmaps\pistol", "bitmaps\rifle"}, Ref.cmbReference.Items.Cast(Of String))
        Assert.Equal(Color.Black, Ref.cmbReference.ForeColor)
        Assert.Equal(1, Raised)
        Assert.Equal(Map.Tags(3).Identifier, Ref.Value)

        ' A name that no bitm tag has turns the text red without raising NewReference, and Value
        ' then gives -1.
        Ref.cmbReference.Text = "bitmaps\sword"
        Assert.Equal(Color.Red, Ref.cmbReference.ForeColor)
        Assert.Equal(1, Raised)
        Assert.Equal(-1, Ref.Value)
    End Sub

    <Fact>
    Public Sub TagReferenceWithNoClassShowsTheTagsOwnAndBlanksAnUnknownId()
        Dim Map As New HaloMapStruct("sample.map")
        Dim Ref As New VisualReference With {.Type = VisualReference.Format.TagReference}
        Ref.InitialCall("Any", Map, "")

        ' Without a class argument, the class box shows the chosen tag's own class, weap here.
        ' Setting -1 empties both boxes.
        Ref.Value = Map.Tags(1).Identifier
        Assert.Equal("weap", Ref.cmbAux.Text)
        Assert.Equal("weapons\rifle\rifle", Ref.cmbReference.Text)

        Ref.Value = -1
        Assert.Equal("", Ref.cmbAux.Text)
        Assert.Equal("", Ref.cmbReference.Text)
        Assert.Equal(-1, Ref.Value)
    End Sub

    <Fact>
    Public Sub StringReferenceShowsTheStringAndItsLengthAndTurnsRedOnAnUnknownOne()
        Dim Map As New HaloMapStruct("sample.map")
        Dim Ref As New VisualReference With {.Type = VisualReference.Format.StringReference}
        Ref.InitialCall("Label", Map, "")
        Dim Raised As Integer
        AddHandler Ref.NewReference, Sub() Raised += 1

        Assert.Equal(Map.Strings, Ref.cmbReference.Items.Cast(Of String))
        ' Value 3 picks Strings(3), "magazine", and the second box shows its length, 8.
        Ref.Value = 3
        Assert.Equal("magazine", Ref.cmbReference.Text)
        Assert.Equal("8", Ref.cmbAux.Text)
        Assert.Equal(Color.Black, Ref.cmbReference.ForeColor)
        Assert.Equal(1, Raised)
        Assert.Equal(3, Ref.Value)

        ' An unknown string also turns red without an event, but Value falls back to 0 rather than
        ' the -1 given for tags.
        Ref.cmbReference.Text = "sword"
        Assert.Equal(Color.Red, Ref.cmbReference.ForeColor)
        Assert.Equal(1, Raised)
        Assert.Equal(0, Ref.Value)
    End Sub

End Class
