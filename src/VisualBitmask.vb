' A user control that shows one checkbox per named bit inside a group box and packs their checked
' states into one integer. Callers set Elements and ByteSize, then call InitialCall to build the
' checkboxes. Only after that can Value be read or set, because Value uses each named bit's
' Container. Any checkbox change is passed on as BitChanged. Option Compare Text makes the name
' checks and attribute matches ignore case.
Option Compare Text


Public Class VisualBitmask
    Inherits System.Windows.Forms.UserControl
    'Defines a User control that constructs a Bitmask for that type of bitmask.

    Public Event BitChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Structure Bit
        Dim Value As Byte
        Dim Name As String
        Dim Description As String
        Dim Container As CheckBox
        ''' <summary>
        ''' Attributes other than value, name and info are ignored. The value text is converted to
        ''' Byte, so text that is not a number, or a number above 255, throws.
        ''' </summary>
        Public Sub ReadStruct(ByVal List As System.Xml.XmlAttributeCollection)
            'Reads the passed item list into the structure

            Dim I As Integer
            Dim sName As String

            For I = 0 To List.Count - 1
                sName = List(I).Name
                Select Case sName
                    Case "value"
                        Value = List(I).InnerText
                    Case "name"
                        Name = List(I).InnerText
                    Case "info"
                        Description = List(I).InnerText
                End Select
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' The highest bit index; each bit's shift is Mask minus its Value.
    ''' </summary>
    Private Mask As Byte
    Private Bits() As Bit

    Public Property Value() As Integer
        Get
            Dim I As Integer
            Dim RetValue As Integer = 0

            For I = 0 To Bits.Length - 1
                If Bits(I).Name <> "" Then
                    If Bits(I).Container.Checked = True Then
                        ' With Mask 7 and Value 2, the shift is 5, which adds 32. A bit with Value
                        ' 0 lands on the top bit.
                        RetValue = RetValue Or (1 << (Mask - Bits(I).Value)) 'Assuming bitmask ALWAYS starts at lowest bit
                    End If
                End If
            Next
            Return RetValue
        End Get
        Set(ByVal Value As Integer)
            Dim I As Integer
            For I = 0 To Bits.Length - 1
                If Bits(I).Name <> "" Then
                    ' A bit is checked when its masked value is nonzero. Bits with empty names are
                    ' left untouched.
                    Bits(I).Container.Checked = (Value And (1 << (Mask - Bits(I).Value))) >= 1
                End If
            Next
        End Set
    End Property

    Public Property ByteSize() As Byte
        Get
            Return Mask
        End Get
        Set(ByVal Value As Byte)
            Mask = Value
        End Set
    End Property

    Public Property BitmaskName() As String
        Get
            Return grpBitmask.Text
        End Get
        Set(ByVal Value As String)
            grpBitmask.Text = Value
        End Set
    End Property

    Public Property Elements() As Bit()
        Get
            Return Bits
        End Get
        Set(ByVal Value As Bit())
            Bits = Value
        End Set
    End Property

    Public Sub InitialCall(Optional ByVal Description As String = "No Description Avaliable.")
        'Intial Setup

        Dim I As Integer
        Dim loc As Integer

        ' Without Elements, no checkboxes are made and the height stays the same.
        If Bits Is Nothing Then Exit Sub

        tipDescriptions.SetToolTip(grpBitmask, Description)

        For I = 0 To Bits.Length - 1

            If Bits(I).Name <> "" Then
                ' Each named bit moves the next row down 16 pixels, so the first checkbox sits at
                ' y 16.
                loc += 16
                Me.Height += 16
                With Bits(I)
                    .Container = New CheckBox
                    .Container.BackColor = Color.Transparent
                    .Container.FlatStyle = FlatStyle.Flat
                    .Container.Size = New Size(494, 16)
                    .Container.Location = New Point(8, loc)
                    .Container.Text = .Name
                    .Container.Tag = .Value
                    tipDescriptions.SetToolTip(.Container, IIf(.Description = "", "No Description Available.", .Description))
                    AddHandler .Container.CheckedChanged, AddressOf RaiseChanged
                    grpBitmask.Controls.Add(.Container)
                End With
            End If

        Next
        ' Takes back one row, so the control grows 16 pixels for each named bit after the first.
        Me.Height -= 16

    End Sub

    ''' <summary>
    ''' The sender becomes this control, so listeners can read the whole mask through Value.
    ''' </summary>
    Private Sub RaiseChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Raises the Changed Event
        RaiseEvent BitChanged(Me, e)
    End Sub

End Class
