' Shows a list of named integer values in a combo box, with a label and tooltip, and converts
' between the selected text and its integer. ItemStruct entries are filled from XML attributes and
' handed over once through InitialCall, then read or written through Value. Selection changes are
' passed on as SelectionChanged. Option Compare Text makes every text match here case-insensitive.
Option Compare Text

Public Class VisualEnumerator

    Public Structure ItemStruct
        Dim Text As String
        Dim Value As Integer
        ''' <summary>
        ''' Only attributes named value or name are read; others are ignored, and a repeated
        ''' attribute overwrites the earlier one.
        ''' </summary>
        Public Sub ReadStruct(ByVal List As System.Xml.XmlAttributeCollection)
            Dim x As Integer
            Dim y As String
            For x = 0 To List.Count - 1
                y = List(x).Name
                If y = "value" Then
                    Me.Value = CInt(List(x).InnerText)
                Else
                    If y = "name" Then
                        Me.Text = List(x).InnerText
                    End If
                End If
            Next
        End Sub
    End Structure

    Private Items() As ItemStruct

    Public Property Value() As Integer
        Get
            Dim x As Integer
            ' Returns the value of the first item whose text equals the shown text; with no match
            ' the getter falls through and returns 0. Items is only set by InitialCall, so that
            ' call must come first.
            For x = 0 To Items.Length - 1
                If cmbEnum.Text = Items(x).Text Then
                    Return (Items(x).Value)
                End If
            Next
        End Get
        Set(ByVal Value As Integer)
            Dim x As Integer
            ' The first item with that value is chosen; with no match the choice stays.
            For x = 0 To Items.Length - 1
                If Items(x).Value = Value Then
                    cmbEnum.SelectedItem = Items(x).Text
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Sub InitialCall(ByRef iItems() As ItemStruct, ByVal Name As String, Optional ByVal Description As String = "No Description Avaliable.")
        Items = iItems
        lblName.Text = Name
        tipDescriptions.SetToolTip(lblName, Description)
        Dim x As Integer
        For x = 0 To Items.Length - 1
            ' Items with empty text stay in Items but get no entry in the list.
            If Items(x).Text <> "" Then _
             cmbEnum.Items.Add(Items(x).Text)
        Next
    End Sub

    Public Event SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub cmbEnum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEnum.SelectedIndexChanged
        RaiseEvent SelectionChanged(Me, e)
    End Sub
End Class
