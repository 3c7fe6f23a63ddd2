' Stand-in for the outside helper library CLibrary, which can't be had: only the member that the
' controls call.
Namespace CLibrary

    Public Class AdiHelpers

        ''' <summary>
        ''' Part 1 is the high 16 bits of Value, part 2 the low 16 bits.
        ''' </summary>
        Public Shared Function IntSplit(ByVal Value As Integer, ByVal Part As Short) As Short
            Return BitConverter.ToInt16(BitConverter.GetBytes(Value), CInt(IIf(Part = 1, 2, 0)))
        End Function

    End Class

End Namespace
