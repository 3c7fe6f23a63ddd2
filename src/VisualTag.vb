Imports System.IO
Imports System.Xml
Imports [Shared]

Public Class VisualTag
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim XmlD As XmlDocument

    Private Map As HaloMapStruct

    Private Tag As Integer

    Private List As XmlNodeList

    Public Sub InitialCall(ByRef iMap As HaloMapStruct, ByVal iTag As Integer, ByVal Doc As String, ByVal Magic As Long)

        Dim I As Integer
        Dim Size As Integer

        Map = iMap
        Tag = iTag

        XmlD = New XmlDocument
        ' External DTDs and entities are not fetched while loading.
        XmlD.XmlResolver = Nothing
        XmlD.Load(Doc)
        ' The root element alone, so an XML declaration before it is passed over.
        List = XmlD.SelectNodes("/*")

        vrxMain.cmbBlock.Items.Add("Main")
        vrxMain.cmbBlock.SelectedIndex = 0

        vrxMain.Enabled = False
        For I = 0 To List(0).Attributes.Count - 1
            If List(0).Attributes(I).Name = "size" Then
                ' If the root has no size attribute, Size stays 0.
                Size = List(0).Attributes(I).InnerText
            End If
        Next
        vrxMain.InitialCall(Map, Tag, List(0), Size, Magic, 0, True)
        vrxMain.Enabled = True
        Me.Height = vrxMain.Height

    End Sub

    Public Sub Save()
        ' FileMode.Open needs an existing file and does not truncate it, so only the bytes vrxMain
        ' writes change.
        Dim BWR As New BinaryWriter(New FileStream(Map.MapFile, FileMode.Open))
        Try
            vrxMain.Save(BWR)
        Finally
            BWR.Close()
        End Try
        BWR = Nothing
    End Sub

End Class
