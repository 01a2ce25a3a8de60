Imports System.IO
Imports MostRecentlyFilesLib

Public Class MostRecentlyFilesTests
    ''' <summary>
    ''' Each test instance gets its own new temporary directory, so file names never collide between
    ''' tests.
    ''' </summary>
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function NewFile(sName As String) As String
        Dim sFile = Path.Combine(Dir, sName)
        ' The file must exist on disk, because Add ignores paths that do not exist.
        File.WriteAllText(sFile, sName)
        Return sFile
    End Function

    ' Send, separator, the list, separator, Exit: the RS232 Controller's Input menu.
    Private Function InlineMenu(Optional sFiles As String = Nothing) As MostRecentlyFiles
        ' The list is placed between two separators in a real menu so that the tests can check how
        ' its entries expand inline.
        Dim mru As New MostRecentlyFiles
        If sFiles IsNot Nothing Then mru.Files = sFiles
        Dim menu As New ToolStripMenuItem("Input")
        menu.DropDownItems.AddRange(New ToolStripItem() {New ToolStripMenuItem("Send"), New ToolStripSeparator, mru, New ToolStripSeparator, New ToolStripMenuItem("Exit")})
        Return mru
    End Function

    Private Function Reads(items As ToolStripItemCollection) As String
        ' Drops the directory prefix and collapses double spaces so that a caption reads "&1
        ' mru7".
        Return String.Join(" ; ", items.Cast(Of ToolStripItem).Select(Function(i) If(TypeOf i Is ToolStripSeparator, "(sep)", i.Text.Replace(Dir & Path.DirectorySeparatorChar, "").Replace("  ", " "))))
    End Function

    Private Function Menu(mru As MostRecentlyFiles) As String
        Return Reads(mru.MenuItems)
    End Function

    <Fact>
    Public Sub InlineListKeepsItsCapAndPlace()
        Dim mru = InlineMenu()
        For i = 1 To 7
            mru.Add(NewFile("mru" & i))
        Next
        ' Seven adds under the default cap of four keep only the newest four, with the newest on
        ' top.
        Assert.Equal("Send ; (sep) ; &1 mru7 ; &2 mru6 ; &3 mru5 ; &4 mru4 ; (sep) ; Exit", Menu(mru))

        Assert.True(mru.Remove(Path.Combine(Dir, "mru4")))
        ' Remove returns True for a listed file, and RemoveAt(0) then drops the top entry, mru7.
        mru.RemoveAt(0)
        Assert.Equal("Send ; (sep) ; &1 mru6 ; &2 mru5 ; (sep) ; Exit", Menu(mru))

        mru.Clear()
        ' An empty list shows one disabled placeholder captioned "Recent File" in its place.
        Assert.Equal("Send ; (sep) ; Recent File ; (sep) ; Exit", Menu(mru))
        Assert.False(mru.Enabled)

        mru.Add(NewFile("mru8"))
        mru.RemoveAt(0)
        Assert.Equal("Send ; (sep) ; Recent File ; (sep) ; Exit", Menu(mru))
        Assert.Equal("", mru.Files)
    End Sub

    <Fact>
    Public Sub DropDownListKeepsItsCap()
        Dim mru = InlineMenu()
        ' With HasDropDownItems the entries move into a submenu, and the same cap of four applies.
        mru.HasDropDownItems = True
        For i = 1 To 5
            mru.Add(NewFile("mru" & i))
        Next
        Assert.Equal("&1 mru5 ; &2 mru4 ; &3 mru3 ; &4 mru2", Reads(mru.DropDownItems))
        mru.Remove(Path.Combine(Dir, "mru4"))
        Assert.Equal("&1 mru5 ; &2 mru3 ; &3 mru2", Reads(mru.DropDownItems))
        mru.Clear()
        Assert.Equal(0, mru.DropDownItems.Count)
        Assert.Equal("Send ; (sep) ; Recent File ; (sep) ; Exit", Reads(mru.Owner.Items))
    End Sub

    <Fact>
    Public Sub FilesRoundTripsFirstOnTop()
        Dim sFiles = String.Join(",", {NewFile("a"), NewFile("b"), NewFile("c")})
        Dim mru = InlineMenu()
        mru.Files = sFiles
        ' Files is a comma-joined list with the first entry on top. Setting it and reading it back
        ' returns the same string.
        Assert.Equal(sFiles, mru.Files)
        Assert.Equal("Send ; (sep) ; &1 a ; &2 b ; &3 c ; (sep) ; Exit", Menu(mru))

        Dim restored = InlineMenu(sFiles)
        Assert.Equal(sFiles, restored.Files)
        Assert.Equal("Send ; (sep) ; &1 a ; &2 b ; &3 c ; (sep) ; Exit", Menu(restored))
        ' Item(1) replaces the second entry in place without changing the order.
        restored.Item(1) = NewFile("d")
        Assert.Equal("Send ; (sep) ; &1 a ; &2 d ; &3 c ; (sep) ; Exit", Menu(restored))
        ' Sized for its caption, not for "Recent File".
        Assert.True(restored.GetPreferredSize(Drawing.Size.Empty).Width > New MostRecentlyFiles().GetPreferredSize(Drawing.Size.Empty).Width)
    End Sub

    <Fact>
    Public Sub AddMovesKnownFilesAndIgnoresEmptyOrMissing()
        Dim mru = InlineMenu()
        Dim a = NewFile("a"), b = NewFile("b")
        mru.Add(a)
        mru.Add(b)
        ' Adding a known file moves it to the top rather than duplicating it, so the sequence a,
        ' b, a ends with a first. The empty path and the missing path are ignored.
        mru.Add(a)
        mru.Add("")
        mru.Add(Path.Combine(Dir, "missing"))
        Assert.Equal("Send ; (sep) ; &1 a ; &2 b ; (sep) ; Exit", Menu(mru))
    End Sub

    <Fact>
    Public Sub CapIsClampedAndLoweringItTrims()
        Dim mru = InlineMenu()
        ' The cap is clamped to the range 4 to 16. Lowering it from 16 to 4 with six entries keeps
        ' only the four newest.
        mru.EntriesMaxCount = 2
        Assert.Equal(4, mru.EntriesMaxCount)
        mru.EntriesMaxCount = 20
        Assert.Equal(16, mru.EntriesMaxCount)
        For i = 1 To 6
            mru.Add(NewFile("mru" & i))
        Next
        mru.EntriesMaxCount = 4
        Assert.Equal("Send ; (sep) ; &1 mru6 ; &2 mru5 ; &3 mru4 ; &4 mru3 ; (sep) ; Exit", Menu(mru))
    End Sub

    <Fact>
    Public Sub ClickRaisesItemClickOnceAndMovesTheFileToTheTop()
        Dim mru = InlineMenu()
        Dim clicked As New List(Of String)
        AddHandler mru.ItemClick, Sub(sender, e) clicked.Add(e.LinkText)
        mru.Add(NewFile("a"))
        mru.Add(NewFile("b"))
        ' Index 3 of MenuItems counts Send, the separator, &1 b and then &2 a, so this click is on
        ' a. It raises ItemClick once with the full path and moves a to the top.
        mru.MenuItems(3).PerformClick()
        Assert.Equal({Path.Combine(Dir, "a")}, clicked)
        Assert.Equal("Send ; (sep) ; &1 a ; &2 b ; (sep) ; Exit", Menu(mru))
    End Sub

    <Fact>
    Public Sub CaptionsHaveAccessKeysUpToTen()
        Dim mru = InlineMenu()
        mru.EntriesMaxCount = 11
        For i = 11 To 1 Step -1
            mru.Add(NewFile("f" & i))
        Next
        ' Entries 1 to 9 get &1 to &9, the tenth gets 1&0, and the eleventh gets no access key.
        ' Adding f11 down to f1 leaves f1 on top.
        Assert.Equal("Send ; (sep) ; &1 f1 ; &2 f2 ; &3 f3 ; &4 f4 ; &5 f5 ; &6 f6 ; &7 f7 ; &8 f8 ; &9 f9 ; 1&0 f10 ; 11 f11 ; (sep) ; Exit", Menu(mru))
    End Sub

    <Fact>
    Public Sub ShortenPathnameRules()
        Dim item = InlineMenu()
        ' A short path comes back unchanged. Inner directories are replaced by "..." and the parts
        ' are joined with backslashes. A 36-character name with no separators is cut to its first
        ' 27 characters followed by "...".
        Assert.Equal("/short/file.txt", item.ShortenPathname("/short/file.txt"))
        Assert.Equal("/aaaa\...\dddd\file.txt", item.ShortenPathname("/aaaa/bbbbbbbbbbbbbbbbbbbb/dddd/file.txt"))
        Assert.Equal("abcdefghijklmnopqrstuvwxyza...", item.ShortenPathname("abcdefghijklmnopqrstuvwxyzabcdefghij"))
    End Sub
End Class
