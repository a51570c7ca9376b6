Imports SYSMAIN

''' <summary>
''' The tests change shared values such as UID and ConString and read Seen, so they depend on
''' TestHelper turning parallel test runs off.
''' </summary>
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
            Assert.DoesNotContain(F.Tree.ItemList, Function(x) x.ShowCheckBox)
            Dim frm = F.OpenScreen("GL_JE")
            ' The same screen opened twice must give back the window that is already open.
            Assert.Same(frm, F.OpenScreen("GL_JE"))
            ' Single fails unless exactly one tree item sits under the "OW" parent, so the open
            ' screen is listed just once.
            Dim item = F.Tree.ItemList.Single(Function(x) x.ParentItem IsNot Nothing AndAlso x.ParentItem.Name = "OW")
            Assert.Equal("GL_JE", item.Name)
            frm.Close()
            Assert.DoesNotContain(F.Tree.ItemList, Function(x) x.ParentItem IsNot Nothing AndAlso x.ParentItem.Name = "OW")
            ' A user without VIEW gets the permission message and no window.
            UID = "CLERK"
            ' Answer is queued before the blocking call, so the timer closes the permission box
            ' with OK, and Seen(0) keeps that box's text.
            Answer(DialogResult.OK)
            Assert.Null(F.OpenScreen("POST"))
            Assert.Contains("permission to 'VIEW'", Seen(0))
        Finally
            ' UID is restored in Finally, so later tests run as ADMIN even after a failed
            ' assertion.
            UID = "ADMIN"
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StartEndsWhenTheDatabaseCannotBeReached()
        Dim Main = Reflection.Assembly.Load("SYSMAIN").GetType("SYSMAIN.Program").GetMethod("Main")
        ' The connection string and file path are saved, so Finally can restore the string and
        ' delete that file.
        Dim Con As String = ConString, Bin = IO.Path.Combine(Application.StartupPath, "AMEConnection.bin")
        Try
            ' The first call passes /connection arguments naming no_such_db; the second, with no
            ' arguments, is expected to show the "can't be reached" box, which the queued OK
            ' closes.
            Main.Invoke(Nothing, {New String() {"/connection", "Co", "127.0.0.1", "3306", "root", "", "no_such_db"}})
            Answer(DialogResult.OK)
            Main.Invoke(Nothing, {New String() {}})
            Assert.Contains("database can't be reached", Seen(0))
        Finally
            ConString = Con
            IO.File.Delete(Bin)
        End Try
    End Sub
End Class
