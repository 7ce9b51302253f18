''' <summary>
''' Checks what the log window shows for a run and how it moves with the main window. Each test
''' drops files or clicks through ProgramUnderTest, then reads either the text log or the tree of
''' top-level nodes. A node is matched by its untimed text, and its icon is checked against
''' frmLog.ItemIcon.
''' </summary>
Public Class LogWindowTests
    <Fact>
    Public Sub ADroppedZipIsLoggedWithItsEntriesAndTotals()
        Using p As New ProgramUnderTest
            Dim zip As String = p.MakeZip("Hair.zip", p.MakeFile("Hair.package"))

            p.Run(Sub() p.Drop(zip))

            ' A file of a few bytes shows as 0.0 KB, and the CRC is printed as uppercase hex.
            Assert.Matches("(?m)^Processing File ""Hair.zip""...\n  Extracted File ""Hair.package"", File Size: 0.0 KB, CRC: 0x[0-9A-F]+\n", p.Log)
            Assert.Matches("(?m)^Operation Complete in [\d:.]+, Extracted 1 items.\n  1 Package Files\n  0 Sims2Pack Files\n", p.Log)
            Assert.Equal("DBPF Hair.package", File.ReadAllText(Path.Combine(p.Downloads, "Hair.package")))
        End Using
    End Sub

    <Fact>
    Public Sub ADamagedArchiveOrEntryIsMarked()
        Using p As New ProgramUnderTest
            Dim notZip As String = p.MakeFile("NotAZip.zip")
            Dim notRar As String = p.MakeFile("NotARar.rar")
            ' The entry's deflated data, after the local header and its name, is overwritten with
            ' bytes that no inflater takes.
            Dim damaged As String = p.MakeZip("Damaged.zip", p.MakeFile("Lamp.package"))
            Dim bytes As Byte() = File.ReadAllBytes(damaged)
            ' Offset 18 of the 30-byte local header holds the compressed size, so the loop covers
            ' exactly the entry's data.
            For i = 30 + "Lamp.package".Length To 30 + "Lamp.package".Length + BitConverter.ToInt32(bytes, 18) - 1
                bytes(i) = &HFF
            Next
            File.WriteAllBytes(damaged, bytes)

            p.Run(Sub() p.Drop(notZip, notRar, damaged))

            Dim top As TreeNodeCollection = p.LogWindow.ParentNodeCollection
            For Each name In {"NotAZip.zip", "NotARar.rar"}
                ' Single also proves each warning is logged once, at the top level.
                Dim warning As TreeNode = top.Cast(Of TreeNode).Single(Function(tn) ProgramUnderTest.Untimed(tn) = "Error Opening File """ & name & """, may not be a valid archive.")
                Assert.Equal(frmLog.ItemIcon.Warning, CType(warning.ImageIndex, frmLog.ItemIcon))
            Next
            ' The failure is the first child of the archive's own node.
            Dim failed As TreeNode = top.Cast(Of TreeNode).Single(Function(tn) ProgramUnderTest.Untimed(tn) = "Processing File ""Damaged.zip""...").Nodes(0)
            Assert.Equal("Failed to Extract File ""Lamp.package""", failed.Text)
            Assert.Equal(frmLog.ItemIcon.ErrorIcon, CType(failed.ImageIndex, frmLog.ItemIcon))
        End Using
    End Sub

    <Fact>
    Public Sub TheLogWindowFollowsTheMainWindowAndOnlyHidesWhenClosed()
        Using p As New ProgramUnderTest
            p.Main.mnuShowLogWindow.PerformClick()
            p.Pump(200)
            Assert.True(p.LogWindow.Visible)

            p.Main.Location = New Point(50, 60)
            p.Pump(200)
            ' The log window sits right under the main window, and moving it drags the main window
            ' to sit above it.
            Assert.Equal(New Point(50, 60 + p.Main.Height), p.LogWindow.Location)
            p.LogWindow.Location = New Point(120, 400)
            p.Pump(200)
            Assert.Equal(New Point(120, 400 - p.Main.Height), p.Main.Location)

            p.LogWindow.Close()
            p.Pump(200)
            ' Closing only hides the window and clears both the menu check and its saved setting.
            Assert.False(p.LogWindow.IsDisposed Or p.LogWindow.Visible)
            Assert.False(p.Main.mnuShowLogWindow.Checked)
            Assert.False(p.Settings.ShowLogWindow)
        End Using
    End Sub
End Class
