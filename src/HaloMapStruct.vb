Imports System.IO

Namespace Global.Shared

    ''' <summary>
    ''' The map's tag index, tag names and strings, read once from the map file, with the look-ups
    ''' the controls call. The controls read and write the meta themselves through MapFile.
    ''' </summary>
    Public Class HaloMapStruct

        Public Structure TagInfo
            Public TagType As String                    'Our class, e.g. "weap"
            Public Filename As String                   'Our tag name
            Public Identifier As Integer                'Our tag id
            Public MetaOffset As Integer                'Our meta's place in the file
        End Structure

        ''' <summary>
        ''' A count and the file offset of its first block, read from the count/pointer pair at
        ''' Location; Size is the length of one block.
        ''' </summary>
        Public Structure Reflexive
            Public Location As Integer
            Public Count As Integer
            Public Offset As Long
            Public Size As Integer
        End Structure

        Public MapFile As String
        Public Tags() As TagInfo
        Public TagCount As Integer
        Public Strings() As String
        Public StringRefCount As Integer
        ''' <summary>
        ''' Subtracted from a meta address to give its file offset.
        ''' </summary>
        Public Magic As Long

        Public Sub New(ByVal Path As String)
            MapFile = Path
            Dim BR As New BinaryReader(New FileStream(Path, FileMode.Open, FileAccess.Read))

            BR.BaseStream.Seek(&H10, SeekOrigin.Begin)
            Dim IndexOffset As Integer = BR.ReadInt32
            Dim MetaStart As Integer = IndexOffset + BR.ReadInt32

            BR.BaseStream.Seek(&H164, SeekOrigin.Begin)
            StringRefCount = BR.ReadInt32
            BR.ReadInt32()
            Strings = ReadNames(BR, BR.ReadInt32, BR.ReadInt32, StringRefCount)

            BR.BaseStream.Seek(IndexOffset, SeekOrigin.Begin)
            Dim PrimaryMagic As Integer = BR.ReadInt32 - (IndexOffset + 32)
            BR.ReadInt32()
            Dim TagIndex As Integer = BR.ReadInt32 - PrimaryMagic
            BR.BaseStream.Seek(IndexOffset + &H18, SeekOrigin.Begin)
            TagCount = BR.ReadInt32

            BR.BaseStream.Seek(&H2C8, SeekOrigin.Begin)
            Dim NameTable As Integer = BR.ReadInt32
            BR.ReadInt32()
            Dim Names() As String = ReadNames(BR, BR.ReadInt32, NameTable, TagCount)

            ReDim Tags(TagCount - 1)
            BR.BaseStream.Seek(TagIndex, SeekOrigin.Begin)
            For I As Integer = 0 To TagCount - 1
                Dim Chars() As Char = BR.ReadChars(4)
                Array.Reverse(Chars)
                Tags(I).TagType = New String(Chars)
                Tags(I).Identifier = BR.ReadInt32
                Dim MetaAddress As Integer = BR.ReadInt32
                BR.ReadInt32()
                If I = 0 Then Magic = CLng(MetaAddress) - MetaStart
                Tags(I).MetaOffset = CInt(MetaAddress - Magic)
                Tags(I).Filename = Names(I)
            Next

            BR.Close()
        End Sub

        ''' <summary>
        ''' Reads Count zero-terminated strings, each at Table plus the int32 offset kept for it in the
        ''' index at IndexOffset.
        ''' </summary>
        Private Shared Function ReadNames(ByVal BR As BinaryReader, ByVal IndexOffset As Integer, ByVal Table As Integer, ByVal Count As Integer) As String()
            Dim Names(Count - 1) As String
            For I As Integer = 0 To Count - 1
                BR.BaseStream.Seek(IndexOffset + I * 4, SeekOrigin.Begin)
                BR.BaseStream.Seek(Table + BR.ReadInt32, SeekOrigin.Begin)
                Dim Text As New System.Text.StringBuilder
                Dim C As Char = BR.ReadChar
                While C <> ChrW(0)
                    Text.Append(C)
                    C = BR.ReadChar
                End While
                Names(I) = Text.ToString
            Next
            Return Names
        End Function

        Public Function LocateByID(ByVal ID As Integer) As Integer
            For I As Integer = 0 To TagCount - 1
                If Tags(I).Identifier = ID Then Return I
            Next
            Return -1
        End Function

        Public Function LocateByTagClassAndFilename(ByVal TagClass As String, ByVal Filename As String) As Integer
            For I As Integer = 0 To TagCount - 1
                If Tags(I).TagType = TagClass AndAlso Tags(I).Filename = Filename Then Return I
            Next
            Return -1
        End Function

        Public Function IsTagName(ByVal Filename As String, ByVal TagClass As String) As Boolean
            Return LocateByTagClassAndFilename(TagClass, Filename) <> -1
        End Function

        Public Function FindString(ByVal Text As String) As Integer
            Return Array.IndexOf(Strings, Text)
        End Function

        Public Function IsStringInIndex(ByVal Text As String) As Boolean
            Return FindString(Text) <> -1
        End Function

    End Class

End Namespace
