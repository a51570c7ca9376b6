Imports SYSMAIN

Public Class StartTests
    <Fact>
    Public Sub StartOpensMainWindowAndListsOpenWindows()
        UID = "ADMIN"
        MdiForm("", "", "Test Co")
        Try
            Assert.Equal("Test Co - " & AppMsg, F.Text)
            Assert.True(F.IsMdiContainer)
            Assert.Equal("Make Journal Entry", F.Tree.GetItem("GL_JE", "GL_JE").TextMiddle)
            Assert.Equal("Post Transactions", F.Tree.GetItem("POST", "POST").TextMiddle)
            Dim frm = F.OpenScreen("GL_JE")
            Assert.Same(frm, F.OpenScreen("GL_JE"))
            Dim item = F.Tree.ItemList.Single(Function(x) x.ParentItem IsNot Nothing AndAlso x.ParentItem.Name = "OW")
            Assert.Equal("GL_JE", item.Name)
            frm.Close()
            Assert.DoesNotContain(F.Tree.ItemList, Function(x) x.ParentItem IsNot Nothing AndAlso x.ParentItem.Name = "OW")
        Finally
            F.Close()
        End Try
    End Sub
End Class
