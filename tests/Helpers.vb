Imports [Shared]

' Windows Forms under Mono wants one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

    ''' <summary>
    ''' A fresh copy of the sample map, since Save writes into the map file.
    ''' </summary>
    Function CopyMap() As String
        Dim Path As String = IO.Path.GetTempFileName()
        IO.File.Copy("sample.map", Path, True)
        Return Path
    End Function

    ''' <summary>
    ''' Opens a weap tag of the map at Path with the sample plugin or another, as the start does.
    ''' </summary>
    Function OpenTag(ByVal Path As String, Optional ByVal Name As String = "weapons\pistol\pistol", Optional ByVal Plugin As String = "weap.xml") As VisualTag
        Dim Map As New HaloMapStruct(Path)
        Dim Tag As New VisualTag
        Tag.InitialCall(Map, Map.LocateByTagClassAndFilename("weap", Name), Plugin, Map.Magic)
        Return Tag
    End Function

    ''' <summary>
    ''' A copy of the sample plugin with Text replaced by Changed, and Head put before it.
    ''' </summary>
    Function Plugin(ByVal Text As String, ByVal Changed As String, Optional ByVal Head As String = "") As String
        Dim Path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Path, Head & IO.File.ReadAllText("weap.xml").Replace(Text, Changed))
        Return Path
    End Function

    Function All(Of T As Control)(ByVal Parent As Control) As List(Of T)
        Dim Found As New List(Of T)
        For Each C As Control In Parent.Controls
            If TypeOf C Is T Then Found.Add(DirectCast(C, T))
            Found.AddRange(All(Of T)(C))
        Next
        Return Found
    End Function

    ''' <summary>
    ''' The text box beside the label Name.
    ''' </summary>
    Function Box(ByVal Parent As Control, ByVal Name As String) As TextBox
        Return All(Of Label)(Parent).First(Function(L) L.Text = Name).Parent.Controls.OfType(Of TextBox).First
    End Function

    Function Reflexive(ByVal Parent As Control, ByVal Name As String) As VisualReflexive
        Return All(Of VisualReflexive)(Parent).First(Function(R) R.pnlHeader.Text = Name)
    End Function

    Function Reference(ByVal Parent As Control, ByVal Name As String) As VisualReference
        Return All(Of VisualReference)(Parent).First(Function(R) R.lblName.Text = Name)
    End Function

    Function Chunks(ByVal R As VisualReflexive) As String()
        Return R.cmbBlock.Items.Cast(Of String).ToArray
    End Function

End Module
