Imports SYSMAIN

Public Class StartTests
    <Fact>
    Public Sub StartOpensMainWindowAndListsOpenWindows()
        UID = "ADMIN"
        MdiForm("", "", "Test Co")
        Try
            Assert.Equal("Test Co - " & AppMsg, F.Text)
            Assert.True(F.IsMdiContainer)
            Dim frm As New Form With {.Name = "W1", .Text = "Window One", .MdiParent = F}
            frm.Show()
            F.AddToOpenWindows("W1", "", "")
            Dim item = F.Tree.GetItem("W1")
            Assert.Equal("OW", item.ParentItem.Name)
            Assert.Equal("Window One", item.TextMiddle)
            frm.Close()
            Assert.Null(F.Tree.GetItem("W1"))
        Finally
            F.Close()
        End Try
    End Sub
End Class
