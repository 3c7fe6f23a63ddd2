Imports System.IO
Imports [Shared]

''' <summary>
''' Opens one tag of a map with a plugin in a window with a Save button:
''' Start.exe map plugin class name
''' </summary>
Public Module Start

    <STAThread()>
    Public Sub Main(ByVal Args() As String)
        Dim Window As Form = OpenWindow(Args)
        If Window IsNot Nothing Then Application.Run(Window)
    End Sub

    ''' <summary>
    ''' Shows a message and gives Nothing when an argument or file is missing or the map lacks the tag.
    ''' </summary>
    Public Function OpenWindow(ByVal Args() As String) As Form
        If Args.Length < 4 Then
            MsgBox("Usage: Start.exe map plugin class name", MsgBoxStyle.Information, "Start")
            Return Nothing
        End If
        For Each Path As String In New String() {Args(0), Args(1)}
            If Not File.Exists(Path) Then
                MsgBox("No such file: " & Path, MsgBoxStyle.Critical, "Start")
                Return Nothing
            End If
        Next

        Dim Map As New HaloMapStruct(Args(0))
        Dim Tag As Integer = Map.LocateByTagClassAndFilename(Args(2), Args(3))
        If Tag = -1 Then
            MsgBox("The map has no " & Args(2) & " tag named " & Args(3), MsgBoxStyle.Critical, "Start")
            Return Nothing
        End If

        Dim Window As New Form With {.Text = Args(3) & "." & Args(2), .Size = New Size(800, 600)}
        Dim Scroller As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Dim Editor As New VisualTag With {.Dock = DockStyle.Top}
        Dim Save As New Button With {.Text = "Save", .Dock = DockStyle.Top}
        AddHandler Save.Click, Sub() Editor.Save()
        ' Docking runs from the last control added: Save on top, the scrolling tag below it.
        Scroller.Controls.Add(Editor)
        Window.Controls.Add(Scroller)
        Window.Controls.Add(Save)
        Editor.InitialCall(Map, Tag, Args(1), Map.Magic)
        Return Window
    End Function

End Module
