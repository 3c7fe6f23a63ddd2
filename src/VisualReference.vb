' Edits a reference into a Halo map, either a tag chosen by class and filename or a string-table
' entry, and converts between the combo text and the stored integer. Type must be set before
' InitialCall, because InitialCall branches on it when preparing the list. Value then fills the
' combos. Each text edit is checked against the map, shown red or black, and reported through
' NewReference when valid.
Option Compare Text

Imports [Shared]

Public Class VisualReference

    Public Enum Format
        TagReference = 1
        StringReference = 2
    End Enum

    Private RefType As Format

    Public Property [Type]() As Format
        Get
            Return RefType
        End Get
        Set(ByVal Value As Format)
            RefType = Value
        End Set
    End Property

    Private Map As HaloMapStruct

    Public Property Value() As Integer
        'in the getter, just use the combobox text to find the index in the tag structure and return the ID.
        Get
            Select Case RefType
                Case Format.TagReference
                    ' If short-circuits, so Tags is only indexed when the lookup found a tag; an
                    ' unknown class and filename pair gives -1. A RefType outside the enum returns
                    ' 0.
                    Return CInt(If(Map.LocateByTagClassAndFilename(cmbAux.Text, _
                     cmbReference.Text) = -1, -1, _
                     Map.Tags(Map.LocateByTagClassAndFilename(cmbAux.Text, _
                     cmbReference.Text)).Identifier))
                Case Format.StringReference
                    ' A string that is not in the map gives 0 rather than -1.
                    Return CInt(IIf(Map.FindString(cmbReference.Text) = -1, 0, _
                     Map.FindString(cmbReference.Text)))
            End Select
        End Get
        Set(ByVal Value As Integer)
            Select Case RefType

                Case Format.TagReference
                    Dim x As Integer
                    Try
                        ' With no filter class, the class box takes the referenced tag's own type.
                        ' It is set before the filename because changing cmbReference.Text runs
                        ' the TextChanged check against cmbAux.Text.
                        If TagType = "" Then
                            cmbAux.Text = Map.Tags(Map.LocateByID(Value)).TagType
                        Else
                            cmbAux.Text = TagType
                        End If
                        cmbReference.Text = Map.Tags(Map.LocateByID(Value)).Filename
                    Catch
                        cmbAux.Text = ""
                        cmbReference.Text = ""
                    End Try
                    ' The filename list is built only once, from the class shown on the first
                    ' call; later calls keep it.
                    If cmbReference.Items.Count = 0 Then
                        For x = 0 To Map.TagCount - 1
                            If Map.Tags(x).TagType = cmbAux.Text Then _
                             cmbReference.Items.Add(Map.Tags(x).Filename)
                        Next
                    End If
                Case Format.StringReference
                    ' Setting the text also runs cmbReference_TextChanged, which validates it and
                    ' may raise NewReference.
                    cmbReference.Text = Map.Strings(Value)
                    cmbAux.Text = CStr(Map.Strings(Value).Length)
            End Select
        End Set
    End Property

    'The Tag Type string is the way to filter the results of the btmfile list.
    Dim TagType As String

    'purpose of this call is to set the pre-variables, call any other validations and map assinments, or anything else needed..
    Public Sub InitialCall(ByVal Name As String, ByRef iMap As HaloMapStruct, ByVal Description As String, Optional ByVal [Class] As String = "")
        Map = iMap
        TagType = [Class]
        lblName.Text = Name
        tipDescriptions.SetToolTip(lblName, CStr(IIf(Description = "", "No Description Available.", Description)))
        ' String entries keep map order and skip empty ones. Tag filenames are sorted and are
        ' loaded only by the Value setter.
        Select Case RefType
            Case Format.StringReference
                cmbReference.Sorted = False
                Dim x As Integer
                For x = 0 To Map.StringRefCount - 1
                    If Map.Strings(x) <> "" Then _
                     cmbReference.Items.Add(Map.Strings(x))
                Next
            Case Format.TagReference
                cmbReference.Sorted = True
        End Select
    End Sub

    Public Event NewReference(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub cmbReference_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReference.TextChanged
        Select Case RefType
            Case Format.StringReference
                ' Only names found in the map count as valid; invalid text turns red and raises no
                ' event.
                If Map.IsStringInIndex(cmbReference.Text) = True Then
                    cmbReference.ForeColor = Color.Black
                    cmbAux.Text = CStr(cmbReference.Text.Length)
                    RaiseEvent NewReference(Me, e)
                Else
                    cmbReference.ForeColor = Color.Red
                End If
            Case Format.TagReference
                If Map.IsTagName(cmbReference.Text, cmbAux.Text) = True Then
                    cmbReference.ForeColor = Color.Black
                    RaiseEvent NewReference(Me, e)
                Else
                    cmbReference.ForeColor = Color.Red
                End If
        End Select
    End Sub
End Class
