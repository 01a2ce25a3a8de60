' Keeps a list of recently used file paths as a menu item that is also an IList(Of String), with
' each path shown by one menu item. Two parallel lists hold the paths (newest at index 0) and the
' items that display them, and every change keeps them index-aligned. When HasDropDownItems is
' True the items are drop-down children; otherwise they sit inline in the menu holding this item,
' starting at StartIndex, and this item hosts the oldest entry itself. Files turns the list into
' comma-separated text for data binding and back. A click raises ItemClick, then moves that path
' to the top.
Option Compare Text
Option Strict On : Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel

<DefaultBindingProperty("Files")>
Public Class MostRecentlyFiles : Inherits MostRecentlyFilesItem : Implements IList(Of String)

  Public Event ItemClick As EventHandler(Of System.Windows.Forms.LinkClickedEventArgs)

  <Bindable(True)>
  <Description("comma seprated values")>
  <DefaultValue("")>
  Public Property Files As String
    Get
      If Me.Count = 0 Then Return ""
      ' Paths are joined newest first, and the setter's AddRange adds in reverse, so the order
      ' survives a round trip: "a,b" adds b, then a, which gives [a,b] again.
      Return String.Join(",", _EntriesFiles.ToArray)
    End Get
    Set(value As String)
      Try

        ' Clearing first makes the new value replace the list instead of merging with it; Add
        ' drops paths whose files no longer exist, so the result can be shorter than the value.
        Me.Clear()
        If String.IsNullOrEmpty(value) Then Return
        Dim lst = Split(value, ",", -1, CompareMethod.Text)
        If lst Is Nothing OrElse lst.Length = 0 Then Return
        AddRange(lst)

      Catch ex As Exception
        If ErrMsg(ex) Then Stop
      End Try 'TryEnd

    End Set
  End Property

  Public Overridable Sub Clear() Implements ICollection(Of String).Clear
    Try

      ' Only inline mode needs this loop, because drop-down entries go with DropDownItems.Clear
      ' below. It runs backwards so removals don't shift the indices still to visit, and it skips
      ' this item, which stays in its menu.
      If Not Me.HasDropDownItems AndAlso Me.Count > 0 Then
        For i = Me.EndIndex - 1 To Me.StartIndex Step -1
          If Me.MenuItems.Item(i) Is Me Then Continue For
          Me.MenuItems.RemoveAt(i)
        Next
      End If

      Me.DropDownItems.Clear()
      _EntriesFiles.Clear()
      _EntriesItems.Clear()
      ' Disabled while empty; Add enables it again.
      Me.Enabled = False

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd
  End Sub

  Public Sub RemoveAt(Index As Integer) Implements IList(Of String).RemoveAt

    Try

      ' Indices past the end are ignored without an error.
      If Index >= _EntriesFiles.Count Then Return

      Dim item = _EntriesItems.Item(Index)
      ' Inline, this item hosts the oldest entry and stays in its menu: the last entry empties
      ' the list, otherwise the item above it goes and the remaining items are renamed in order.
      If item Is Me AndAlso Me.Count = 1 Then Me.Clear() : Return
      ' Example: paths [a,b,c] on items [X,Y,Me]; RemoveAt(2) removes Y instead, which leaves
      ' items [X,Me], and the loop below names them a and b.
      If item Is Me Then item = _EntriesItems.Item(Index - 1)
      Me.DropDownItems.Remove(item)

      _EntriesItems.Remove(item)
      _EntriesFiles.RemoveAt(Index)

      ' In drop-down mode MenuItems is DropDownItems, so the Remove above covers that mode and
      ' this one covers inline mode.
      Me.MenuItems.Remove(item)
      For i = 0 To _EntriesFiles.Count - 1
        _EntriesItems.Item(i).FileName = _EntriesFiles.Item(i)
      Next

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd
  End Sub

  Public Function Remove(sFileName As String) As Boolean Implements ICollection(Of String).Remove
    Try
      If String.IsNullOrEmpty(sFileName) Then Return False


      ' List.IndexOf uses String equality, which is case-sensitive; Option Compare Text does not
      ' affect it.
      Dim iPos = _EntriesFiles.IndexOf(sFileName)

      If iPos >= 0 Then
        RemoveAt(iPos)
        Return True
      End If

      Return False
    Catch ex As Exception
      If ErrMsg(ex) Then Stop
      Return False
    End Try 'TryEnd

  End Function

  Public Sub Add(sFileName As String) Implements ICollection(Of String).Add

    Try

      ' Empty names and paths of missing files are skipped silently.
      If String.IsNullOrEmpty(sFileName) OrElse Not System.IO.File.Exists(sFileName) Then Return

      Me.Enabled = True

      If _EntriesFiles.Count > 0 Then
        Dim iPos = _EntriesFiles.IndexOf(sFileName)

        If iPos >= 0 Then
          ' Already the newest, so nothing moves.
          If iPos = 0 Then Return

          ' The items keep their places in the menu; only their names rotate. Example: [a,b,c]
          ' with Add(c) gives [c,a,b].
          _EntriesFiles.Remove(sFileName)
          _EntriesFiles.Insert(0, sFileName)

          For i = 0 To _EntriesFiles.Count - 1
            _EntriesItems.Item(i).FileName = _EntriesFiles.Item(i)
          Next

          Return
        End If
      End If

      ' Drops the oldest entries until there is room. With the maximum of 4 and four entries, one
      ' is removed.
      While Me.Count >= _EntriesMaxCount
        RemoveAt(Me.Count - 1)
      End While

      Dim OMostRecentlyFilesItem As MostRecentlyFilesItem
      ' The first entry in inline mode reuses this item itself, already set up by New; later
      ' entries are new items inserted at StartIndex, so the newest is topmost.
      If Me.Count = 0 AndAlso Not Me.HasDropDownItems Then
        Me.FileName = sFileName
        OMostRecentlyFilesItem = Me
      Else
        OMostRecentlyFilesItem = New MostRecentlyFilesItem(Me, sFileName, AddressOf OnClick)
        MenuItems.Insert(StartIndex, OMostRecentlyFilesItem)
      End If

      ' Both lists insert at 0, so the path at index i is always shown by the item at index i.
      _EntriesFiles.Insert(0, sFileName)
      _EntriesItems.Insert(0, OMostRecentlyFilesItem)

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd

  End Sub

  Public ReadOnly Property Count As Integer Implements ICollection(Of String).Count
    Get
      Return _EntriesFiles.Count
    End Get
  End Property

  Public Sub New()
    Me.Initialize(4)
  End Sub

  Public Overloads Sub Initialize(Optional vEntriesMaxCount As Integer = 4)

    Try

      Me.Initialize(Me, Me.DefaultText, AddressOf OnClick)
      Me.Checked = False
      Me.Enabled = False
      ' The field already starts False, so this setter returns at once; StartIndex stays 0 until
      ' OnParentChanged finds this item's position.
      Me.HasDropDownItems = False

      Me.EntriesMaxCount = vEntriesMaxCount

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd

  End Sub

#Region "Properties"

  ''' <summary>
  ''' _EntriesMaxCount is kept between 4 and 16. _EntriesFiles and _EntriesItems always have equal
  ''' length. _StartIndex is the inline position of the first entry.
  ''' </summary>
  Protected _EntriesMaxCount As Integer = 4
  Protected _StartIndex As Integer
  Protected _EntriesFiles As New List(Of String)
  Protected _EntriesItems As New List(Of MostRecentlyFilesItem)

  ''' <summary>
  ''' Wired to every entry item, including this one, so sender is whichever item was clicked.
  ''' </summary>
  Protected Sub OnClick(sender As Object, e As EventArgs)

    Try

      ' The name is taken first: a handler that adds files renames the items.
      Dim sFileName = CType(sender, MostRecentlyFilesItem).FileName

      RaiseEvent ItemClick(Me, New LinkClickedEventArgs(sFileName))
      ' This moves the clicked path to the top. If the file has been deleted, Add returns early
      ' and the list stays unchanged.
      Me.Add(sFileName)

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd

  End Sub

  ''' <summary>
  ''' In drop-down mode this is this item's own drop-down; otherwise it is the collection this item
  ''' sits in, which Clear, Add and RemoveAt index through StartIndex.
  ''' </summary>
  Public ReadOnly Property MenuItems As ToolStripItemCollection
    Get
      Try

        If Me.HasDropDownItems = True Then
          Return Me.DropDownItems
        Else
          Return Me.OwnerDropDownItems
        End If

      Catch ex As Exception
        If ErrMsg(ex) Then Stop
        Return Nothing
      End Try 'TryEnd
    End Get
  End Property

  Public ReadOnly Property StartIndex As Integer
    Get
      Return Me._StartIndex
    End Get
  End Property

  ''' <summary>
  ''' Exclusive end of the inline entries. Because this item is one of them, it sits at EndIndex -
  ''' 1.
  ''' </summary>
  Public ReadOnly Property EndIndex As Integer
    Get
      Return Me._StartIndex + Me.Count
    End Get
  End Property

  <DefaultValue(4)>
  Public Property EntriesMaxCount As Integer
    Get
      Return Me._EntriesMaxCount
    End Get
    Set(value As Integer)
      Try

        ' Clamped, so 2 becomes 4 and 20 becomes 16. A smaller limit then removes the oldest
        ' entries first.
        If value < 4 Then value = 4
        If value > 16 Then value = 16

        If value < Me.Count Then


          While Me.Count > value
            RemoveAt(Me.Count - 1)
          End While
        End If

        Me._EntriesMaxCount = value

      Catch ex As Exception
        If ErrMsg(ex) Then Stop
      End Try 'TryEnd
    End Set
  End Property


#Region "EntriesLimit"

  <DefaultValue(False)>
  <Browsable(True)>
  Public Shadows Property HasDropDownItems As Boolean
    Get
      Try

        Return _HasDropDownItems

      Catch ex As Exception
        If ErrMsg(ex) Then Stop
        Return False
      End Try 'TryEnd
    End Get
    Set(value As Boolean)
      Try

        If _HasDropDownItems = value Then Return

        _HasDropDownItems = value
        ' A mode change resets only StartIndex and the drop-down; it does not move entries that
        ' are already placed.
        If _HasDropDownItems Then
          If MyBase.HasDropDownItems Then Me.DropDownItems.Clear()
          _StartIndex = 0
        Else
          Dim i = Me.OwnerDropDownItems.IndexOf(Me)
          If i < 0 Then
            _StartIndex = 0
          Else
            _StartIndex = i
          End If
        End If

      Catch ex As Exception
        If ErrMsg(ex) Then Stop
      End Try 'TryEnd

    End Set
  End Property
  Private _HasDropDownItems As Boolean

#End Region


#End Region


  Public Sub AddRange(FileNames As IList(Of String))
    Try

      If FileNames Is Nothing OrElse FileNames.Count = 0 Then Return

      ' Adding from the last name to the first leaves the first name newest, at index 0.
      ' Duplicates move to the top instead of being added twice.
      For i = FileNames.Count - 1 To 0 Step -1
        Add(FileNames.Item(i))
      Next

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd
  End Sub

  Public Function IndexOf(vItem As MostRecentlyFilesItem) As Integer
    Return _EntriesItems.IndexOf(vItem)
  End Function


  Public Function IndexOf(sItem As String) As Integer Implements IList(Of String).IndexOf
    Return _EntriesFiles.IndexOf(sItem)
  End Function


  ''' <summary>
  ''' Runs after the item is placed in a strip, so IndexOf(Me) can find its real position. It
  ''' repeats the setter's StartIndex rule.
  ''' </summary>
  Protected Overrides Sub OnParentChanged(oldParent As ToolStrip, newParent As ToolStrip)

    Try

      MyBase.OnParentChanged(oldParent, newParent)
      If _HasDropDownItems Then
        If MyBase.HasDropDownItems Then Me.DropDownItems.Clear()
        _StartIndex = 0
      Else
        Dim i = Me.OwnerDropDownItems.IndexOf(Me)
        If i < 0 Then
          _StartIndex = 0
        Else
          _StartIndex = i
        End If
      End If

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
    End Try 'TryEnd


  End Sub


  Protected Overrides Sub OnOwnerChanged(e As EventArgs)
    MyBase.OnOwnerChanged(e)
    ' Entries added before this item had a menu (Files set first) go above it, in order: the
    ' owner is set just before the collection's Add appends this item.
    If _HasDropDownItems OrElse Me.Owner Is Nothing Then Return
    For Each entry In _EntriesItems
      If entry IsNot Me AndAlso Not Me.MenuItems.Contains(entry) Then Me.MenuItems.Add(entry)
    Next
  End Sub

  Public Function Contains(item As String) As Boolean Implements ICollection(Of String).Contains
    Return _EntriesFiles.Contains(item)
  End Function

  Public Sub CopyTo(array() As String, arrayIndex As Integer) Implements ICollection(Of String).CopyTo
    _EntriesFiles.CopyTo(array, arrayIndex)
  End Sub

  Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of String).IsReadOnly
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Enumerates paths newest first. Changing the list while enumerating makes List's enumerator
  ''' throw.
  ''' </summary>
  Private Function IEnumerableOfStringGetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
    Return _EntriesFiles.GetEnumerator()
  End Function

  Private Sub IListOfStringInsert(index As Integer, item As String) Implements IList(Of String).Insert
    Try

      ' Positional insert is unsupported; the exception is logged and passed to the caller.
      Throw New NotSupportedException()

    Catch ex As Exception
      If ErrMsg(ex) Then Stop
      Throw
    End Try 'TryEnd
  End Sub

  Public Property Item(index As Integer) As String Implements IList(Of String).Item
    Get
      Return _EntriesFiles.Item(index)
    End Get
    Set(value As String)
      ' Unlike Add, this neither checks that the file exists nor looks for duplicates. It renames
      ' both the path and its item.
      _EntriesFiles.Item(index) = value
      _EntriesItems.Item(index).FileName = value
    End Set
  End Property

  Private Function IEnumerableGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return _EntriesFiles.GetEnumerator()
  End Function

End Class
