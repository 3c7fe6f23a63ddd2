Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub StartOpensTheTagInAWindowWhoseSaveButtonWrites()
        Dim Path As String = CopyMap()
        Dim Window As Form = Start.OpenWindow({Path, "weap.xml", "weap", "weapons\rifle\rifle"})
        Window.Show()

        Assert.Equal("200", Box(Window, "Ammo").Text)
        Box(Window, "Ammo").Text = "201"
        All(Of Button)(Window).Single.PerformClick()
        Window.Close()

        ' Ammo is expected &H20 into the rifle's meta, which starts at &H94C, so the write lands
        ' at &H96C. The window holds one button, Save.
        Assert.Equal(201, BitConverter.ToInt32(File.ReadAllBytes(Path), &H96C))
    End Sub

End Class
