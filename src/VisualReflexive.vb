Option Compare Text
Option Strict On
Option Explicit On 
Imports CLibrary
Imports System.IO
Imports System.Xml
Imports System.Drawing
Imports [Shared]
''' <summary>
''' Shows and edits one reflexive of a tag: a counted array of fixed-size blocks. A root instance
''' holds a single block at the tag's meta, and nested struct nodes become child instances.
''' </summary>
Public Class VisualReflexive
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

    Private Tag As Integer                              'Our tag index
    Private Map As HaloMapStruct                        'Our map index
    Private List As XmlNodeList                         'Our reflexive node
    Private Offset As Integer                           'Our reflexive offset
    Private Length As Integer                           'Our struct length
    Private Count As Integer                            'Our structs count
    Private ParentOffset As Integer                     'Our parent offset
    Private ParentSize As Integer                       'Our parent size
    Private ParentBlock As Integer                      'Our parent block
    Private Root As Boolean                             'Our root switch       
    Private Reflexive As HaloMapStruct.Reflexive        'Our reflexive
    Private Items() As BlockItem                        'Our reflexive items()
    Private Blocks() As Block                           'Our reflexive blocks()
    ''' <summary>
    ''' Subtracted from stored pointers to turn them into file offsets.
    ''' </summary>
    Private Magic As Long                               'Our magic number
    ''' <summary>
    ''' Holds whichever height is not currently displayed.
    ''' </summary>
    Private Collapsed As Integer = 0                    'Our collapsed height

#End Region

#Region "Start of Code"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Also called again on an existing instance by the parent's ParentBlockChanged. pnlMain and
    ''' Height are reset here so a reload starts from the base height of 88.
    ''' </summary>
    Public Sub InitialCall(ByRef iMap As HaloMapStruct, ByVal iTag As Integer, ByRef iNode As XmlNode,
                    ByVal iParentSize As Integer, ByVal iMagic As Long, Optional ByVal iParentOffset As Integer = 0,
                    Optional ByVal iRoot As Boolean = False)

        'This runs when we start up the control...
        'We basically setup the base for the control
        'We do general stuff, setup controls, load items, etc etc

        'We need our:
        'iMap - our map information - usally refrenced from master
        'iTag - the tag's index number
        'iNode - our current reflexive node "meta" in the xml file
        'iParentSize - our parent size (the size of each block)
        'iParentOffset - our parents location
        'iRoot - set to true if we want to tell it hey, make me the parent

        'Also we need the magic number so that controls can display the correct offsets

        Tag = iTag
        Map = iMap
        Root = iRoot
        List = iNode.ChildNodes

        'Setup our main info and object values
        'We load some things first aswell and
        'shuffle the defaults...

        ParentOffset = iParentOffset

        Magic = iMagic

        'Clear the main panel of controls
        'We basically just start a blank slate...

        ' The controls of an earlier call are disposed, as new ones replace them.
        Do While pnlMain.Controls.Count > 0
            pnlMain.Controls(0).Dispose()
        Loop
        pnlMain.Controls.Clear()

        'Sort of set our height up defaulted..
        'Set the height for our items too
        Me.Height = 88
        ' One entry per child node, with the same index. Children that are neither "struct" nor
        ' "value" leave empty entries.
        ReDim Items(List.Count - 1)

        'Start reading the attributes of the reflexive

        With iNode.Attributes
            For Start As Integer = 0 To .Count - 1

                Select Case .Item(Start).Name
                    'Name? Set our text.....
                    Case "name"
                        pnlHeader.Text = .Item(Start).InnerText
                    'Description? Set our description
                    Case "info"
                        lblDescription.Text = .Item(Start).InnerText
                    'Offset? Good ole offset, meaning the location
                    Case "offset"
                        Try
                            ' Option Compare Text makes this test case-insensitive, so "0X" also
                            ' counts as hex, for example "0x1C" gives 28. A value shorter than two
                            ' characters makes Substring throw, and the Catch then parses it as
                            ' decimal.
                            If .Item(Start).InnerText.Substring(0, 2) = "0x" Then
                                Offset = Convert.ToInt32(.Item(Start).InnerText.Substring(2), 16)
                            Else
                                Offset = Convert.ToInt32(.Item(Start).InnerText, 10)
                            End If

                        Catch b As Exception
                            Try
                                Offset = Convert.ToInt32(.Item(Start).InnerText, 10)
                            Catch a As Exception
                                MsgBox("Failed to load item offset: " & a.Message, MsgBoxStyle.Critical, "You're Boned...")

                            End Try

                        End Try

                        'Only load the reflexive if we are not root...
                        'In our root item we don't need the info it provides
                        'Everything is "refreshed" when sub items are changed
                        If Root = False Then

                            'We open a binary Stream.....

                            Dim BR As New BinaryReader(New FileStream(Map.MapFile, FileMode.Open))
                            'We set the location, size and count for our global reflexive.....
                            BR.BaseStream.Seek(Map.Tags(Tag).MetaOffset + ParentOffset + Me.Offset, SeekOrigin.Begin)
                            ' The position of the count/pointer pair is remembered so
                            ' ReadStruct(True) can read it again later.
                            Me.Reflexive.Location = CInt(BR.BaseStream.Position)
                            ' The reflexive is a count followed by a pointer. Subtracting Magic
                            ' turns the pointer into a file offset; for example, 0x40440000 minus
                            ' a magic of 0x40000000 gives 0x440000.
                            Me.Reflexive.Count = BR.ReadInt32
                            '"Offset"*
                            Me.Reflexive.Offset = BR.ReadInt32 - Me.Magic

                            'The count is used a lot so the count could be read from the reflexive direct
                            'instead of the us having to set these 2 types of vars...
                            Me.Count = Reflexive.Count

                            'We add our combobox items (block counts) 
                            'close our stream and return to nothing...

                            BR.Close()
                            BR = Nothing

                            ' Entries are block numbers as strings, "0" to Count - 1. The handlers
                            ' turn cmbBlock.Text back into an index with CInt. A reload replaces
                            ' the entries of the block shown before.
                            Me.cmbBlock.Items.Clear()
                            For I As Integer = 0 To Reflexive.Count - 1
                                Me.cmbBlock.Items.Add(CStr(I))
                            Next

                        End If
                        'Size...
                    Case "size"

                        Try
                            If .Item(Start).InnerText.Substring(0, 2) = "0x" Then
                                Me.Length = Convert.ToInt32(.Item(Start).InnerText.Substring(2), 16)
                            Else
                                Me.Length = Convert.ToInt32(.Item(Start).InnerText, 10)
                            End If
                        Catch f As Exception
                            Try
                                Me.Length = Convert.ToInt32(.Item(Start).InnerText, 10)
                            Catch a As Exception
                                MsgBox("Sort of handled exception: " & a.Message, MsgBoxStyle.Critical, "Exc3ption!")

                            End Try

                        End Try

                        Me.Reflexive.Size = Me.Length

                End Select

            Next

        End With

        For Start As Integer = 0 To List.Count - 1

            Select Case List.Item(Start).Name

                ' A struct child gets its own VisualReflexive. When this control is not root, the
                ' child's parent offset is this reflexive's Offset, minus MetaOffset for
                ' non-"sbsp" tags, plus block index times Length. For example, Offset 0x1000,
                ' MetaOffset 0x800, block 2 and Length 0x40 give 0x880. ParentOffset is not added:
                ' Offset already is the file offset of this reflexive's blocks. cmbBlock.Text is
                ' still empty at this point, so block 0 is used.
                Case "struct"

                    'Add a structure definition item to our collection and set the type....
                    Items(Start).Type = "struct"
                    Items(Start).Container = New VisualReflexive

                    'Now we store a "instance" of the struct for use...

                    Dim StructInstance As VisualReflexive = DirectCast(Items(Start).Container, VisualReflexive)

                    'If this is the root, we don't need to add the parent offset and whatnot...
                    If Root = True Then

                        StructInstance.InitialCall(Me.Map, Me.Tag, List(Start), Me.Length, Me.Magic, 0)

                    Else

                        'Because this isn't a root, we must add the parent's offset
                        StructInstance.InitialCall(Me.Map, Me.Tag, List(Start), Me.Length, Me.Magic,
                        CInt(Me.Reflexive.Offset - CInt(IIf(Me.Map.Tags(Tag).TagType <> "sbsp", Me.Map.Tags(Tag).MetaOffset, 0))) +
                        CInt(IIf(Me.cmbBlock.Text = "", 0, Me.cmbBlock.Text)) * Me.Length)
                    End If

                    ' Controls docked to the top stack in reverse z-order, so each new control is
                    ' brought to the front to sit below the ones added before it. This keeps the
                    ' panel in the same order as the XML children.
                    StructInstance.Dock = DockStyle.Top

                    'We add 1 to our pnl...
                    Me.Height = Me.Height + StructInstance.Height

                    Me.pnlMain.Controls.Add(StructInstance)

                    StructInstance.BringToFront()

                    'Other thing we can add are values....

                Case "value"
                    Me.Items(Start).LoadStruct(Me.List(Start))

                    Select Case Me.Items(Start).Type

                        Case "integer", "string32", "short", "float", "real"

                            Me.Items(Start).Container = New Windows.Forms.TextBox

                            Dim Temp As New Panel
                            Dim Box As TextBox = DirectCast(Me.Items(Start).Container, TextBox)

                            With Temp
                                .Dock = DockStyle.Top
                                .Height = 40
                                .BorderStyle = BorderStyle.None
                            End With

                            With Box
                                .BorderStyle = BorderStyle.FixedSingle
                                .BackColor = System.Drawing.Color.White
                                .Size = New Size(120, 24)
                                .Location = New Point(0, 8)
                                ' The index into Items, and also into each Blocks().Items, which
                                ' the change handlers use to find where to store an edit.
                                .Tag = Start
                            End With

                            Temp.Controls.Add(Box)

                            'Now our label...
                            With Me.Items(Start)
                                .Lbl = New System.Windows.Forms.Label

                                With .Lbl
                                    .BackColor = Color.Transparent
                                    .Location = New Point(136, 8)
                                    .Size = New Size(Me.Width - 68, 24)
                                    .TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                                    .Text = Me.Items(Start).Name
                                    tipDescriptions.SetToolTip(Me.Items(Start).Lbl, CStr(IIf(Me.Items(Start).Description = "", "No Description Avaliable.", Me.Items(Start).Description)))
                                End With
                                Temp.Controls.Add(.Lbl)

                            End With

                            'We add 1 to our pnl...
                            Me.Height = Me.Height + Temp.Height

                            Me.pnlMain.Controls.Add(Temp)

                            Temp.BringToFront()

                            ' The handler is attached after the initial setup, but later Text
                            ' assignments from ReadStruct and ShowValues still raise it. The
                            ' edited text is stored as a String, and WriteValues converts it with
                            ' CSng, CShort or CInt, so text that is not numeric throws there.
                            AddHandler Box.TextChanged, AddressOf TextBox_Changed


                        Case "bitmask16", "bitmask32"
                            Dim BitMask As New VisualBitmask

                            'Start off with a combobox for splitting options
                            Items(Start).Container = BitMask

                            Dim Options() As VisualBitmask.Bit
                            Dim AttribList As XmlNodeList

                            With Items(Start)

                                AttribList = List.Item(Start).ChildNodes

                                ' The array is sized to all child nodes so bit entries keep their
                                ' XML positions. Children other than "bit" leave default entries.
                                ReDim Options(AttribList.Count - 1)

                                'READ OPTIONS!! Do it, read them NAOOOWOWOW
                                For Start2 As Integer = 0 To AttribList.Count - 1

                                    Select Case AttribList.Item(Start2).Name

                                        Case "bit"
                                            Options(Start2).ReadStruct(AttribList(Start2).Attributes)

                                    End Select

                                Next

                                With BitMask
                                    'Dock it.....
                                    .Dock = DockStyle.Top

                                    .Elements = Options
                                    ' Takes the width from the type name: "bitmask16" gives 16 and
                                    ' "bitmask32" gives 32.
                                    .ByteSize = CByte(Items(Start).Type.Substring(7, 2))
                                    .BitmaskName = Items(Start).Name

                                    .Tag = Start

                                    'Initalize the control now...
                                    .InitialCall("No Description Avaliable.")

                                    AddHandler .BitChanged, AddressOf Bitmask_Changed

                                End With

                            End With

                            'We add 1 to our pnl...
                            Me.Height = Me.Height + BitMask.Height

                            Me.pnlMain.Controls.Add(BitMask)

                            BitMask.BringToFront()


                        Case "enum16", "enum32"
                            Dim Enumerator As New VisualEnumerator

                            Items(Start).Container = Enumerator

                            Dim Options() As VisualEnumerator.ItemStruct = Nothing
                            Dim AttribList As XmlNodeList

                            With Items(Start)

                                AttribList = List.Item(Start).ChildNodes

                                For Start2 As Integer = 0 To AttribList.Count - 1

                                    Select Case AttribList.Item(Start2).Name

                                        Case "option"
                                            ' Entries are written at the child's position Start2
                                            ' while the array grows by one per option, so option
                                            ' nodes are expected to be the only children.
                                            If Options Is Nothing Then
                                                ReDim Options(0)
                                            Else
                                                ReDim Preserve Options(Options.Length)
                                            End If

                                            Options(Start2).ReadStruct(AttribList(Start2).Attributes)

                                    End Select

                                Next

                                With Enumerator
                                    'Dock it.....
                                    .Dock = DockStyle.Top

                                    .InitialCall(Options, Items(Start).Name, Items(Start).Description)

                                    .Tag = Start

                                    AddHandler .SelectionChanged, AddressOf Enumerator_Changed

                                End With

                            End With

                            'We add 1 to our pnl...
                            Me.Height = Me.Height + Enumerator.Height

                            Me.pnlMain.Controls.Add(Enumerator)

                            Enumerator.BringToFront()

                        Case "dependency"

                            Items(Start).Container = New VisualReference

                            Dim RefInstance As VisualReference = DirectCast(Items(Start).Container, VisualReference)
                            With RefInstance

                                .Dock = DockStyle.Top

                                .Type = VisualReference.Format.TagReference

                                .InitialCall(Items(Start).Name, Me.Map, Items(Start).Description, Items(Start).Class)

                                .Tag = Start

                                AddHandler .NewReference, AddressOf Reference_Changed

                            End With

                            'We add 1 to our pnl...
                            Me.Height = Me.Height + RefInstance.Height

                            Me.pnlMain.Controls.Add(RefInstance)

                            RefInstance.BringToFront()


                        Case "stringref"

                            Items(Start).Container = New VisualReference

                            Dim RefInstance As VisualReference = DirectCast(Items(Start).Container, VisualReference)
                            With RefInstance

                                .Dock = DockStyle.Top

                                .Type = VisualReference.Format.StringReference

                                .InitialCall(Items(Start).Name, Me.Map, Items(Start).Description, "")

                                .Tag = Start

                                AddHandler .NewReference, AddressOf Reference_Changed

                            End With

                            'We add 1 to our pnl...
                            Me.Height = Me.Height + RefInstance.Height

                            Me.pnlMain.Controls.Add(RefInstance)

                            RefInstance.BringToFront()


                    End Select

            End Select
        Next

        ' For a root, Count is never read and stays 0, so this only builds one empty block, and
        ' the code below replaces it.
        ReadStruct()

        ' A root has exactly one block, read directly at MetaOffset plus each item's offset,
        ' because there is no count/pointer pair for it.
        If Root Then

            Dim BR As New BinaryReader(New FileStream(Map.MapFile, FileMode.Open))
            'We add the first block
            'Set the size and readstruct info for the block aswell....
            ReDim Blocks(0)
            'We dim our array...
            ReDim Blocks(0).Items(Items.Length - 1)
            'More setup...
            For I3 As Integer = 0 To (Items.Length - 1) Step 1

                ' Struct entries have no case below, so their seek reads nothing and their Value
                ' stays Nothing.
                BR.BaseStream.Seek(Map.Tags(Me.Tag).MetaOffset + Items(I3).Location, SeekOrigin.Begin)

                Blocks(0).Items(I3).Location = CInt(BR.BaseStream.Position)

                Blocks(0).Items(I3).Type = Items(I3).Type
                Blocks(0).Items(I3).Name = Items(I3).Name
                Blocks(0).Items(I3).Size = Items(I3).Size
                Blocks(0).Items(I3).Description = Items(I3).Description
                Select Case Items(I3).Type

                    Case "float", "real"

                        Blocks(0).Items(I3).Value = BR.ReadSingle
                        ' Setting Text raises TextBox_Changed, which stores the text back into
                        ' Blocks(0).
                        Me.Items(I3).Container.Text = CStr(Blocks(0).Items(I3).Value)

                    Case "short"

                        Blocks(0).Items(I3).Value = BR.ReadInt16
                        Me.Items(I3).Container.Text = CStr(Blocks(0).Items(I3).Value)

                    Case "integer"

                        Blocks(0).Items(I3).Value = BR.ReadInt32
                        Me.Items(I3).Container.Text = CStr(Blocks(0).Items(I3).Value)

                    Case "string32"

                        Blocks(0).Items(I3).Value = BR.ReadChars(32)
                        Me.Items(I3).Container.Text = CStr(Blocks(0).Items(I3).Value)

                    Case "stringref"

                        Dim combo As Integer = BR.ReadInt32
                        ' 3840 masks bits 8 to 11 of the split value before shifting, so 0x0A00
                        ' gives 10. Only the index is kept as the value.
                        Dim StrLength As Integer = (CLibrary.AdiHelpers.IntSplit(combo, 1S) And 3840) >> 8
                        Dim index As Short = CLibrary.AdiHelpers.IntSplit(combo, 2S)

                        Blocks(0).Items(I3).Value = index
                        DirectCast(Me.Items(I3).Container, VisualReference).Value = CInt(Blocks(0).Items(I3).Value)

                    Case "bitmask16"

                        Blocks(0).Items(I3).Value = BR.ReadInt16
                        DirectCast(Me.Items(I3).Container, VisualBitmask).Value = CInt(Blocks(0).Items(I3).Value)

                    Case "bitmask32"

                        Blocks(0).Items(I3).Value = BR.ReadInt32
                        DirectCast(Me.Items(I3).Container, VisualBitmask).Value = CInt(Blocks(0).Items(I3).Value)

                    Case "enum16"

                        Blocks(0).Items(I3).Value = BR.ReadInt16
                        DirectCast(Me.Items(I3).Container, VisualEnumerator).Value = CInt(Blocks(0).Items(I3).Value)

                    Case "enum32"

                        Blocks(0).Items(I3).Value = BR.ReadInt32
                        DirectCast(Me.Items(I3).Container, VisualEnumerator).Value = CInt(Blocks(0).Items(I3).Value)

                    ' A dependency keeps four bytes before the Int32 value that is read here.
                    Case "dependency"

                        'We seek forward 4...
                        BR.BaseStream.Seek(4, SeekOrigin.Current)

                        Blocks(0).Items(I3).Value = BR.ReadInt32
                        DirectCast(Me.Items(I3).Container, VisualReference).Value = CInt(Blocks(0).Items(I3).Value)


                End Select
            Next

            BR.Close()
            BR = Nothing

        Else

            ' Setting SelectedIndex raises cmbBlock_SelectedIndexChanged, which shows block 0 and
            ' reloads the child structs through ParentBlockChanged.
            If Me.Reflexive.Count = 0 Then

                Me.pnlMain.Enabled = False

            Else

                Me.pnlDes.Enabled = True
                Me.pnlMain.Enabled = True
                cmbBlock.SelectedIndex = 0

            End If
        End If

        ' Collapsed is the header's frame height without its client panel, plus 11. It always
        ' holds the height that is not currently shown.
        Me.Collapsed = pnlHeader.Height - pnlHeader.ClientPanel.Height + 1 + 10

        ' A reflexive with no blocks starts collapsed. The swap leaves the expanded height in
        ' Collapsed so a double-click can restore it.
        If Not Root Then

            'We remove the scrollable part of the control...
            If Me.Reflexive.Count = 0 Then
                Dim Temp As Integer = Me.Height
                Me.Height = Me.Collapsed
                Me.Collapsed = Temp
                Me.pnlMain.Enabled = False

            End If

        End If

    End Sub

#End Region

#Region "Read Write"

    Public Sub ReadStruct(Optional ByVal ReRead As Boolean = False)
        'This reads the struct into our blocks....
        Dim BR As New BinaryReader(New FileStream(Map.MapFile, FileMode.Open))
        Dim Combo As Integer        'Stringref 
        Dim Length As Integer       'Stringref
        Dim Index As Short          'Stringref

        If ReRead Then

            Blocks = Nothing

            'Seek to offset..
            BR.BaseStream.Seek(ParentOffset + ParentBlock * ParentSize + Me.Reflexive.Location, SeekOrigin.Begin)

            Me.Reflexive.Count = BR.ReadInt32
            Me.Reflexive.Offset = BR.ReadInt32 - Me.Magic


            Me.Count = Me.Reflexive.Count

        End If

        ' This gives Count + 1 entries, and the last one has no Items. WriteValues loops only to
        ' Count - 1. When Count is 0 there is a single empty entry.
        ReDim Blocks(Count)

        'We add our block setup it.....
        For Start As Integer = 0 To Count - 1

            ' This gives List.Count + 1 items. The extra trailing entry keeps Type Nothing and
            ' Location 0, so WriteValues seeks for it but writes nothing.
            ReDim Blocks(Start).Items(List.Count)

        Next

        'We read each item from the reflexive into the block...
        For Start As Integer = 0 To (Me.Count - 1) Step 1

            For Start2 As Integer = 0 To Items.Length - 1 Step 1

                'Major seeking.....
                'Seeks to block start then offsets to item...
                'So we don't have to offset from the last place...

                BR.BaseStream.Seek(
                Me.Reflexive.Offset + Start * Me.Length + Items(Start2).Location +
                CInt(IIf(Me.Map.Tags(Me.Tag).TagType = "sbsp", Me.Map.Tags(Me.Tag).MetaOffset, 0)), SeekOrigin.Begin)

                Blocks(Start).Items(Start2).Type = Items(Start2).Type
                ' The absolute file position is kept, so WriteValues can seek straight to each
                ' field without recomputing the block layout.
                Blocks(Start).Items(Start2).Location =
                CInt(Me.Reflexive.Offset + Start * Me.Length + Me.Items(Start2).Location +
                     CInt(IIf(Me.Map.Tags(Me.Tag).TagType = "sbsp", Me.Map.Tags(Me.Tag).MetaOffset, 0)))
                Blocks(Start).Items(Start2).Name = Items(Start2).Name
                Blocks(Start).Items(Start2).Description = Items(Start2).Description
                Blocks(Start).Items(Start2).Size = Items(Start2).Size

                Select Case Items(Start2).Type

                    Case "float", "real"

                        Blocks(Start).Items(Start2).Value = BR.ReadSingle

                    ' blockindex, id16, list16, id32 and list32 are read here, but ShowValues and
                    ' WriteValues have no case for them, so they are neither shown nor written
                    ' back.
                    Case "short", "blockindex", _
                        "id16", "list16", "enum16", "bitmask16"

                        Blocks(Start).Items(Start2).Value = BR.ReadInt16
                    Case "integer", "id32", "list32", _
                        "enum32", "bitmask32"

                        Blocks(Start).Items(Start2).Value = BR.ReadInt32
                    Case "string32"

                        Blocks(Start).Items(Start2).Value = BR.ReadChars(32)

                    Case "dependency"

                        'We seek forward 4...
                        BR.BaseStream.Seek(4, SeekOrigin.Current)

                        Blocks(Start).Items(Start2).Value = BR.ReadInt32

                    Case "stringref"

                        Combo = BR.ReadInt32
                        Length = (CLibrary.AdiHelpers.IntSplit(Combo, 1S) And 3840) >> 8
                        Index = CLibrary.AdiHelpers.IntSplit(Combo, 2S)

                        Blocks(Start).Items(Start2).Value = Index

                End Select


            Next

        Next

        BR.Close()
        BR = Nothing

    End Sub

    ''' <summary>
    ''' Pushes one block's values into the controls. Each assignment raises the control's change
    ''' handler, which stores into the block named by cmbBlock.Text.
    ''' </summary>
    Public Sub ShowValues(ByVal Block As Integer)

        For Start As Integer = 0 To Items.Length - 1

            'With {Block index}...block isn't always first block
            'we set the text to "count based offsets"...
            Select Case Items(Start).Type

                Case "integer", "float", "real", "short", "string32"

                    Items(Start).Container.Text = CStr(Blocks(Block).Items(Start).Value)

                Case "bitmask16", "bitmask32"

                    CType(Items(Start).Container, VisualBitmask).Value = CInt(Blocks(Block).Items(Start).Value)

                Case "enum16", "enum32"

                    CType(Items(Start).Container, VisualEnumerator).Value = CInt(Blocks(Block).Items(Start).Value)

                Case "dependency", "stringref"

                    CType(Items(Start).Container, VisualReference).Value = CInt(Blocks(Block).Items(Start).Value)

            End Select

        Next

    End Sub

    Public Sub WriteValues(ByRef BW As BinaryWriter)
        'This writes our blocks back into the map....

        Dim Temp As String          'General purpose string


        For Start As Integer = 0 To Count - 1

            For Start2 As Integer = 0 To Blocks(Start).Items.Length - 1 Step 1

                'Major seeking.....
                'Seeks to block start then offsets to item...
                'So we don't have to offset from the last place...

                BW.BaseStream.Seek(Blocks(Start).Items(Start2).Location, SeekOrigin.Begin)

                Select Case Blocks(Start).Items(Start2).Type

                    Case "float", "real"

                        BW.Write(CSng(Blocks(Start).Items(Start2).Value))

                    Case "short", "bitmask16", "enum16"

                        BW.Write(CShort(Blocks(Start).Items(Start2).Value))

                    Case "integer", "bitmask32", "enum32"

                        BW.Write(CInt(Blocks(Start).Items(Start2).Value))

                    Case "string32"

                        ' Each character is written through the writer's encoding. At most 32
                        ' chars are written, followed by one zero byte when the text is shorter.
                        Temp = CStr(Blocks(Start).Items(Start2).Value)

                        For I As Integer = 0 To Math.Min(Temp.Length, 32) - 1

                            BW.Write(Temp.Chars(I))

                        Next

                        If Temp.Length < 32 Then BW.Write(CByte(0))

                    Case "dependency"

                        ' The seek happens before CInt. If the value cannot be converted, the four
                        ' 0xFF bytes land in the value slot, which reads back as -1.
                        Try
                            'We seek forward 4...
                            BW.BaseStream.Seek(4, SeekOrigin.Current)

                            BW.Write(CInt(Blocks(Start).Items(Start2).Value))
                        Catch f As Exception

                            For II As Short = 0 To 3

                                BW.Write(Byte.MaxValue)

                            Next

                        End Try

                    Case "stringref"

                        Try
                            BW.Write(CShort(Blocks(Start).Items(Start2).Value))
                            BW.Write(CShort(Me.Map.Strings(CInt(Blocks(Start).Items(Start2).Value)).Length) << 8)
                            MsgBox(Hex$(CInt(Blocks(Start).Items(Start2).Value)))
                        Catch f As Exception

                            BW.BaseStream.Seek(Blocks(Start).Items(Start2).Location, SeekOrigin.Begin)
                            BW.Write(CShort(1))
                            BW.Write(CShort(Me.Map.Strings(1).Length) << 8)

                        End Try


                End Select
            Next


        Next

    End Sub

    ''' <summary>
    ''' Writes this control's values, then recurses into every struct child, so one writer saves the
    ''' whole tree.
    ''' </summary>
    Public Sub Save(ByRef BW As BinaryWriter)

        'We just write all the values we already loaded....
        If Me.Root Then

            For Start As Integer = 0 To Items.Length - 1

                BW.BaseStream.Seek(Blocks(0).Items(Start).Location, SeekOrigin.Begin)

                Select Case Blocks(0).Items(Start).Type

                    Case "float", "real"

                        BW.Write(CSng(Blocks(0).Items(Start).Value))

                    Case "short", "bitmask16", "enum16"

                        BW.Write(CShort(Blocks(0).Items(Start).Value))

                    Case "integer", "bitmask32", "enum32"

                        BW.Write(CInt(Blocks(0).Items(Start).Value))

                    Case "string32"

                        Dim Temp As String = CStr(Blocks(0).Items(Start).Value)

                        For I As Integer = 0 To Math.Min(Temp.Length, 32) - 1

                            BW.Write(Temp.Chars(I))

                        Next

                        If Temp.Length < 32 Then BW.Write(CByte(0))

                    Case "dependency"

                        Try
                            'We seek forward 4...
                            BW.BaseStream.Seek(4, SeekOrigin.Current)

                            BW.Write(CInt(Blocks(0).Items(Start).Value))
                        Catch f As Exception

                            For II As Short = 0 To 3

                                BW.Write(Byte.MaxValue)

                            Next

                        End Try

                    Case "stringref"

                        Try
                            BW.Write(CShort(Blocks(0).Items(Start).Value))
                            BW.Write(CShort(Me.Map.Strings(CInt(Blocks(0).Items(Start).Value)).Length) << 8)
                        Catch f As Exception
                            BW.BaseStream.Seek(Blocks(0).Items(Start).Location, SeekOrigin.Begin)
                            BW.Write(CShort(1))
                            BW.Write(CShort(Me.Map.Strings(1).Length) << 8)
                        End Try


                End Select
            Next

        Else

            WriteValues(BW)

        End If

        For Start As Integer = 0 To Items.Length - 1

            If Items(Start).Type = "struct" Then

                Dim StructInstance As VisualReflexive = DirectCast(Items(Start).Container, VisualReflexive)

                StructInstance.Save(BW)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Saves the whole subtree before ParentBlock changes and the children are reloaded, so edits
    ''' made to the previously shown block are written first. Each child is then re-initialised at
    ''' the offset of the block now selected here.
    ''' </summary>
    Public Sub ParentBlockChanged(ByVal iParentBlock As Integer)

        Dim BW As New BinaryWriter(New FileStream(Map.MapFile, FileMode.Open))

        Try
            Me.Save(BW)
        Finally
            BW.Close()
        End Try
        BW = Nothing

        ParentBlock = iParentBlock
        'We loop all of our controls and stuff...
        For II As Integer = 0 To Me.Items.Length - 1

            If Me.Items(II).Type = "struct" Then

                Dim InstanceStruct As VisualReflexive = DirectCast(Items(II).Container, VisualReflexive)

                With InstanceStruct

                    'We set the block to 0, cause SOMETHING has to be there if we change
                    'the ref count...

                    If .pnlMain.Enabled = True Then
                        ' pnlMain is enabled only when the child has at least one block. Setting
                        ' an index on an empty list would throw.
                        .cmbBlock.SelectedIndex = 0
                    End If

                    'YEAH! Recall the puppy!
                    .InitialCall(Me.Map, Me.Tag, Me.List(II), Me.Length, Me.Magic,
                    CInt(Me.Reflexive.Offset - CInt(IIf(Me.Map.Tags(Me.Tag).TagType <> "sbsp", Me.Map.Tags(Me.Tag).MetaOffset, 0))) +
                    CInt(IIf(Me.cmbBlock.Text = "", 0, Me.cmbBlock.Text)) * Me.Length)

                    'Reread and show values of a child that has blocks....
                    If .Count > 0 Then
                        .cmbBlock.SelectedIndex = 0
                        .ShowValues(0)
                    End If

                End With

            End If
        Next


    End Sub

    ''' <summary>
    ''' Root controls always edit block 0. Otherwise the block index is parsed from the combo text,
    ''' which holds the block number as a string.
    ''' </summary>
    Private Sub Bitmask_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Bitmask As VisualBitmask = DirectCast(sender, VisualBitmask)

        If Root Then

            'If we are root...
            Me.Blocks(0).Items(CInt(Bitmask.Tag)).Value = Bitmask.Value

        Else

            'Otherwise....
            Me.Blocks(CInt(Me.cmbBlock.Text)).Items(CInt(Bitmask.Tag)).Value = Bitmask.Value

        End If

    End Sub

    Private Sub TextBox_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Box As TextBox = DirectCast(sender, TextBox)

        If Root Then

            'If we are root...
            Me.Blocks(0).Items(CInt(Box.Tag)).Value = Box.Text


        Else

            'Otherwise....
            Me.Blocks(CInt(Me.cmbBlock.Text)).Items(CInt(Box.Tag)).Value = Box.Text

        End If

    End Sub

    Private Sub Enumerator_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Enumerator As VisualEnumerator = DirectCast(sender, VisualEnumerator)

        If Root Then

            'If we are root...
            Me.Blocks(0).Items(CInt(Enumerator.Tag)).Value = Enumerator.Value

        Else

            'Otherwise....
            Me.Blocks(CInt(Me.cmbBlock.Text)).Items(CInt(Enumerator.Tag)).Value = Enumerator.Value

        End If

    End Sub

    Private Sub Reference_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Reference As VisualReference = DirectCast(sender, VisualReference)

        If Root Then

            'If we are root...
            Me.Blocks(0).Items(CInt(Reference.Tag)).Value = Reference.Value

        Else

            'Otherwise....
            Me.Blocks(CInt(Me.cmbBlock.Text)).Items(CInt(Reference.Tag)).Value = Reference.Value

        End If

    End Sub

    Private Sub cmbBlock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBlock.SelectedIndexChanged
        'We show our values first
        'we should keep track of the last block we had...

        If CStr(Me.cmbBlock.Items(0)) = "Main" Then Exit Sub

        ' Values are shown first, then the change is passed down so nested structs follow the
        ' selected block.
        ShowValues(CInt(Me.cmbBlock.Text))
        ParentBlockChanged(CInt(Me.cmbBlock.Text))

    End Sub

    Private Sub pnlHeader_ButtonClick(ByVal sender As Object, ByVal e As TD.SandBar.ToolBarItemEventArgs) Handles pnlHeader.ButtonClick


    End Sub

    ''' <summary>
    ''' Double-click swaps the shown height with the stored one, toggling between collapsed and
    ''' expanded.
    ''' </summary>
    Private Sub pnlHeader_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHeader.DoubleClick

        Dim Temp As Integer = Me.Height

        Me.Height = Collapsed
        Collapsed = Temp

    End Sub

#End Region

#Region "Structures"

    ''' <summary>
    ''' One field's definition from the XML. Copies inside Blocks also carry that field's value and
    ''' absolute location.
    ''' </summary>
    Public Structure BlockItem

        Public Lbl As Windows.Forms.Label               'Our label
        Public Type As String                           'Our type in a string
        Public Name As String                           'Our name value
        Public Value As Object                          'Our value (can be multiple types)
        Public Size As Integer                          'In the event of a string32, and maybe other types     
        Public [Class] As String                        'Our class if present
        Public Location As Integer                      'Our location
        Public Container As Windows.Forms.Control       'Our container (acts as complicated value)                       
        Public Description As String                    'Description (tooltip)
        Public Sub LoadStruct(ByVal Struct As XmlNode)

            With Struct.Attributes
                For I As Integer = 0 To .Count - 1 Step 1

                    Select Case .Item(I).Name

                        Case "name"
                            Me.Name = .Item(I).InnerText

                        Case "offset"

                            Try
                                If .Item(I).InnerText.Substring(0, 2) = "0x" Then
                                    Me.Location = Convert.ToInt32(.Item(I).InnerText.Substring(2), 16)
                                Else
                                    Me.Location = Convert.ToInt32(.Item(I).InnerText, 10)
                                End If
                            Catch f As Exception

                                Me.Location = Convert.ToInt32(.Item(I).InnerText, 10)

                            End Try

                        Case "size"
                            ' Parsed as decimal only, so a "0x" value here throws.
                            Me.Size = Convert.ToInt32(.Item(I).InnerText, 10)

                        Case "info"

                            Me.Description = .Item(I).InnerText

                        Case "type"

                            Me.Type = .Item(I).InnerText

                        Case "class"

                            Me.Class = .Item(I).InnerText
                    End Select

                Next
            End With

        End Sub

    End Structure

    ''' <summary>
    ''' One instance of the reflexive. Items runs parallel to the control's Items array.
    ''' </summary>
    Public Structure Block
        Public Offset As Long                           'Our offset
        Public Size As Integer                          'Our size
        Public Items() As BlockItem                     'Our item in the reflexive (our type)
    End Structure

#End Region

End Class
